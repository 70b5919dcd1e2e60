Imports System.Xml

Namespace PJK
    ''' <summary>
    ''' Stock from the accounting program, kept in data\&lt;ico&gt;_zasoby.txt, one row a card in the
    ''' order of the DataZasoby values.
    ''' </summary>
    Public Class NactiZasoby
        ''' <summary>
        ''' The stock cards (empty when not loaded or on an error); loadZas is the zasoby flag.
        ''' </summary>
        Public Event DejData(seznam As List(Of DataZasoby), chyba As String, loadZas As Boolean)

        ''' <summary>
        ''' Loads the stock in the background when zasoby and raises DejData: of the store sklad, or
        ''' with cleneni of the storage category sklad; all stock when sklad is empty.
        ''' </summary>
        Public Sub DejZasoby(rowPoh As Konstanty.RowPohoda, sklad As String, cleneni As Boolean, zasoby As Boolean, Optional logFile As String = "")
            Dim filtr As Action(Of XmlWriter) = Nothing
            If Not String.IsNullOrEmpty(sklad) Then
                filtr = Sub(writer)
                            writer.WriteStartElement("ftr", "filter", Nothing)
                            writer.WriteStartElement("ftr", If(cleneni, "storage", "store"), Nothing)
                            writer.WriteElementString("typ", "ids", Nothing, sklad)
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                        End Sub
            End If
            Dim druh As New PohodaDotaz.Druh("zasoby", PohodaDotaz.Seznam("lStk", "Stock", filtr), "lStk:stock", AddressOf Radek)
            Dim dejLog As New DejLog
            If zasoby Then dejLog.SaveLog(logFile, "Načítání zásob z Pohody" & If(String.IsNullOrEmpty(sklad), ".", " - " & sklad & "."))
            PohodaDotaz.NactiNaPozadi(rowPoh, "zasoby", "Seznam zásob",
                Sub(v, chyba)
                    Dim seznam As List(Of DataZasoby) = If(v(0), New List(Of String())).Select(
                        Function(r) New DataZasoby(r(0), r(1), r(2), r(3), r(4), r(5), r(6), r(7), r(8), r(9), r(10), r(11), r(12), r(13))).ToList
                    If zasoby AndAlso chyba = "" Then dejLog.SaveLog(logFile, "Načteno zásob: " & seznam.Count & ".")
                    RaiseEvent DejData(seznam, chyba, zasoby)
                End Sub,
                If(zasoby, druh, Nothing))
        End Sub

        ''' <summary>
        ''' The DataZasoby values of an lStk:stock; the storage "store/category" is split in two.
        ''' </summary>
        Private Shared Function Radek(stock As XmlElement) As String()
            Dim r As String() = PohodaDotaz.Hodnoty(stock, "stk:id", "stk:code", "stk:EAN", "stk:shortName", "stk:name", "", "", "stk:unit",
                                                    "stk:typePrice/typ:ids", "stk:sellingPrice", "stk:sellingPriceVAT", "stk:sellingRateVAT",
                                                    "stk:stockType", "stk:storage/typ:ids")
            Dim ulozeni As String() = r(13).Split({"/"c}, 2)
            r(5) = ulozeni(0)
            If ulozeni.Length > 1 Then r(6) = ulozeni(1)
            Return r
        End Function

        ''' <summary>
        ''' A stock card: ID, code, EAN, short name, name, store, storage category, unit, price
        ''' group, selling price, selling price with VAT, VAT rate, stock type and the storage as the
        ''' accounting program writes it ("store/category").
        ''' </summary>
        Public Class DataZasoby
            Public Property Id As String
            Public Property Kod As String
            Public Property Ean As String
            Public Property Zkratka As String
            Public Property Nazev As String
            Public Property Sklad As String
            Public Property Cleneni As String
            Public Property Jednotka As String
            Public Property CenovaSkupina As String
            Public Property Cena As String
            Public Property CenaDPH As String
            Public Property SazbaDPH As String
            Public Property Typ As String
            Public Property Ulozeni As String

            Public Sub New(id As String, kod As String, ean As String, zkratka As String, nazev As String, sklad As String, cleneni As String,
                           jednotka As String, cenovaSkupina As String, cena As String, cenaDPH As String, sazbaDPH As String, typ As String, ulozeni As String)
                Me.Id = id
                Me.Kod = kod
                Me.Ean = ean
                Me.Zkratka = zkratka
                Me.Nazev = nazev
                Me.Sklad = sklad
                Me.Cleneni = cleneni
                Me.Jednotka = jednotka
                Me.CenovaSkupina = cenovaSkupina
                Me.Cena = cena
                Me.CenaDPH = cenaDPH
                Me.SazbaDPH = sazbaDPH
                Me.Typ = typ
                Me.Ulozeni = ulozeni
            End Sub
        End Class
    End Class
End Namespace
