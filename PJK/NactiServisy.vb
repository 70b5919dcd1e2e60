Imports System.ComponentModel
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

        Private rowSql As SqlWork.RowSqlLogin
        Private autoservis As Boolean
        Private podminka As String
        Private ico As String

        ''' <summary>
        ''' Starts reading the services that podminka (a WHERE condition, e.g. "DatVyrizeno is
        ''' null") keeps; autoservis = "autoservis" adds the SPZ. With servisy False nothing is read
        ''' and DejDataPol2 comes with empty lists.
        ''' </summary>
        Public Sub Nacti(rowSql As SqlWork.RowSqlLogin, autoservis As String, podminka As String, Optional servisy As Boolean = True, Optional ico As String = "")
            Me.rowSql = rowSql
            Me.autoservis = autoservis = "autoservis"
            Me.podminka = podminka
            Me.ico = ico
            Dim bgw As New BackgroundWorker
            AddHandler bgw.DoWork, Sub(sender, e) e.Result = If(servisy, Cti(), New Vysledek)
            AddHandler bgw.RunWorkerCompleted, AddressOf Hotovo
            bgw.RunWorkerAsync()
        End Sub

        Private Sub Hotovo(sender As Object, e As RunWorkerCompletedEventArgs)
            Dim v As Vysledek = e.Result
            RaiseEvent DejDataPol2(v.Chyba = "", v.Servisy, v.Polozky, v.Chyba)
        End Sub

        ''' <summary>
        ''' Reads Serv and Servpol and writes both files; an error goes into Chyba with empty lists.
        ''' </summary>
        Private Function Cti() As Vysledek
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
                Zapis("servisy", v.Servisy.Select(Function(s) Radek(s.ID, s.Cislo, s.Datum, s.Firma, s.Popis) & If(autoservis, ";" & Radek(s.SPZ), "")))
                Zapis("servisy_pol", v.Polozky.Select(Function(p) Radek(p.RefAg, p.Cislo, p.RefSKz, p.Kod, p.SText, p.Mnozstvi, p.MJ)))
            Catch ex As Exception
                Return New Vysledek With {.Chyba = ex.Message}
            End Try
            Return v
        End Function

        ''' <summary>
        ''' The values joined by ";", with ";" and line breaks inside a value replaced.
        ''' </summary>
        Private Function Radek(ParamArray hodnoty As String()) As String
            Return String.Join(";", hodnoty.Select(Function(h) h.Replace(";", ",").Replace(vbCr, " ").Replace(vbLf, " ")))
        End Function

        ''' <summary>
        ''' Writes data\[ico_]typ.txt under the current directory: the date line, then the rows.
        ''' </summary>
        Private Sub Zapis(typ As String, radky As IEnumerable(Of String))
            Dim slozka As String = Path.Combine(Directory.GetCurrentDirectory(), "data")
            Directory.CreateDirectory(slozka)
            Dim nazev As String = If(String.IsNullOrEmpty(ico), "", ico & "_") & typ & ".txt"
            Using sw As New StreamWriter(Path.Combine(slozka, nazev), False)
                sw.WriteLine(New DateWork().GetDnesDateTime())
                For Each r In radky
                    sw.WriteLine(r)
                Next
            End Using
        End Sub
    End Class
End Namespace
