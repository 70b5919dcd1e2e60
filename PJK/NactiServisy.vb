Imports System.Data.SqlClient

Namespace PJK
    ''' <summary>
    ''' Reads the services (Serv) and their items (Servpol) from Pohoda's SQL database in the
    ''' background and writes them for the handheld to data\[ico_]servisy.txt and
    ''' data\[ico_]servisy_pol.txt.
    ''' </summary>
    Public Class NactiServisy
        ''' <summary>
        ''' Comes on the thread that called Nacti: result False and the error in chyba when reading
        ''' failed, otherwise True with the lists and "".
        ''' </summary>
        Public Event DejDataPol2(result As Boolean, services As List(Of RowServ), items As List(Of RowServPol), chyba As String)

        ''' <summary>
        ''' One service: its ID, number, date, firm, description and, for car service, the
        ''' vehicle registration.
        ''' </summary>
        Public Class RowServ
            Public ID As String = ""
            Public Cislo As String = ""
            Public Datum As String = ""
            Public Firma As String = ""
            Public Popis As String = ""
            Public SPZ As String = ""
        End Class

        ''' <summary>
        ''' One item of a service: the service's ID (RefAg) and number, the stock card (RefSKz), code,
        ''' text, quantity and unit.
        ''' </summary>
        Public Class RowServPol
            Public RefAg As String = ""
            Public Cislo As String = ""
            Public RefSKz As String = ""
            Public Kod As String = ""
            Public SText As String = ""
            Public Mnozstvi As String = ""
            Public MJ As String = ""
        End Class

        Private Class Vysledek
            Public Servisy As New List(Of RowServ)
            Public Polozky As New List(Of RowServPol)
            Public Chyba As String = ""
        End Class

        ''' <summary>
        ''' Starts reading the services that podminka (a WHERE condition, e.g. "DatVyrizeno is
        ''' null") keeps; autoservis = "autoservis" adds the SPZ. With servisy False nothing is read
        ''' and DejDataPol2 comes with empty lists.
        ''' </summary>
        Public Sub Nacti(rowSql As SqlWork.RowSqlLogin, autoservis As String, podminka As String, Optional servisy As Boolean = True, Optional ico As String = "")
            Dim auto As Boolean = autoservis = "autoservis"
            PohodaDotaz.NaPozadi(Function() If(servisy, Cti(rowSql, auto, podminka, ico), New Vysledek),
                                 Sub(v, chyba) RaiseEvent DejDataPol2(v.Chyba = "", v.Servisy, v.Polozky, v.Chyba))
        End Sub

        ''' <summary>
        ''' Reads Serv and Servpol and writes both files; an error goes into Chyba with empty lists.
        ''' </summary>
        Private Function Cti(rowSql As SqlWork.RowSqlLogin, autoservis As Boolean, podminka As String, ico As String) As Vysledek
            Dim v As New Vysledek
            Dim sqlWork As New SqlWork
            Dim kde As String = If(String.IsNullOrEmpty(podminka), "", " WHERE " & podminka)
            Try
                Using spojeni As New SqlConnection(sqlWork.GetSqlLogin(rowSql.ServerName, rowSql.NameLogin, rowSql.PassLogin, rowSql.Database, rowSql.NoMicrosoft))
                    spojeni.Open()
                    Dim prikaz As New SqlCommand("SELECT [ID], [Cislo], [Datum], [Firma], [Popis]" & If(autoservis, ", [SPZ]", "") &
                                                 " FROM [Serv]" & kde & " ORDER BY [Cislo]", spojeni)
                    Dim cisla As New Dictionary(Of String, String)
                    Using reader As SqlDataReader = prikaz.ExecuteReader()
                        While reader.Read()
                            Dim s As New RowServ
                            s.ID = sqlWork.GetValueSql("ID", reader)
                            s.Cislo = sqlWork.GetValueSql("Cislo", reader)
                            s.Datum = sqlWork.GetValueSql("Datum", reader)
                            s.Firma = sqlWork.GetValueSql("Firma", reader)
                            s.Popis = sqlWork.GetValueSql("Popis", reader)
                            If autoservis Then s.SPZ = sqlWork.GetValueSql("SPZ", reader)
                            v.Servisy.Add(s)
                            cisla(s.ID) = s.Cislo
                        End While
                    End Using
                    prikaz.CommandText = "SELECT [RefAg], [RefSKz], [Kod], [SText], [Mnozstvi], [MJ] FROM [Servpol]" &
                        " WHERE [RefAg] IN (SELECT [ID] FROM [Serv]" & kde & ") ORDER BY [RefAg], [OrderFld]"
                    Using reader As SqlDataReader = prikaz.ExecuteReader()
                        While reader.Read()
                            Dim p As New RowServPol
                            p.RefAg = sqlWork.GetValueSql("RefAg", reader)
                            If cisla.ContainsKey(p.RefAg) Then p.Cislo = cisla(p.RefAg)
                            p.RefSKz = sqlWork.GetValueSql("RefSKz", reader)
                            p.Kod = sqlWork.GetValueSql("Kod", reader)
                            p.SText = sqlWork.GetValueSql("SText", reader)
                            p.Mnozstvi = sqlWork.GetValueSql("Mnozstvi", reader)
                            p.MJ = sqlWork.GetValueSql("MJ", reader)
                            v.Polozky.Add(p)
                        End While
                    End Using
                End Using
                PohodaDotaz.Uloz(ico, "servisy", v.Servisy.Select(Function(s) If(autoservis, {s.ID, s.Cislo, s.Datum, s.Firma, s.Popis, s.SPZ},
                                                                                  {s.ID, s.Cislo, s.Datum, s.Firma, s.Popis})))
                PohodaDotaz.Uloz(ico, "servisy_pol", v.Polozky.Select(Function(p) {p.RefAg, p.Cislo, p.RefSKz, p.Kod, p.SText, p.Mnozstvi, p.MJ}))
            Catch ex As Exception
                Return New Vysledek With {.Chyba = ex.Message}
            End Try
            Return v
        End Function
    End Class
End Namespace
