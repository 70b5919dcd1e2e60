Imports System.Xml

Namespace PJK
    ''' <summary>
    ''' Creates stock cards in the accounting program through an XML import (xml\zalkarty.xml).
    ''' </summary>
    Public Class ZalozKarty
        ''' <summary>
        ''' Raised on the calling thread when the import has ended: "" or the error text.
        ''' </summary>
        Public Event EndZalozKarty(chyba As String)

        ''' <summary>
        ''' One card per item of seznam, in the background: code (the EAN when the code is empty),
        ''' EAN, name, the store sklad and the price group cenSkupina. s has no effect.
        ''' </summary>
        Public Sub ZalozKarty(pathPohoda As String, ico As String, database As String, uzivatel As String, heslo As String, sklad As String,
                              seznam As List(Of NactiZasoby.DataZasoby), s As String, cenSkupina As String, logFile As String)
            Dim rowPoh As New Konstanty.RowPohoda(pathPohoda, ico, database, uzivatel, heslo, "", "")
            Dim polozky As New Dictionary(Of String, Action(Of XmlWriter))
            For Each zasoba As NactiZasoby.DataZasoby In seznam
                polozky.Add("karta" & (polozky.Count + 1), Sub(writer) Karta(writer, zasoba, sklad, cenSkupina))
            Next
            Dim dejLog As New DejLog
            dejLog.SaveLog(logFile, "Zakládání karet v Pohodě: " & polozky.Count & ".")
            PohodaDotaz.NaPozadi(
                Function() If(polozky.Count > 0, PohodaDotaz.Posli(rowPoh, "zalkarty", "Založení karet", polozky), Nothing),
                Sub(v, chyba)
                    If chyba <> "" Then dejLog.SaveLogChyba(logFile, chyba)
                    RaiseEvent EndZalozKarty(chyba)
                End Sub)
        End Sub

        ''' <summary>
        ''' stk:stock &gt; stk:stockHeader (stockType card, code, EAN, name, storage, typePrice).
        ''' </summary>
        Private Shared Sub Karta(writer As XmlWriter, karta As NactiZasoby.DataZasoby, sklad As String, cenSkupina As String)
            writer.WriteStartElement("stk", "stock", Nothing)
            writer.WriteAttributeString("version", "2.0")
            writer.WriteStartElement("stk", "stockHeader", Nothing)
            writer.WriteElementString("stk", "stockType", Nothing, "card")
            writer.WriteElementString("stk", "code", Nothing, If(String.IsNullOrEmpty(karta.Kod), karta.Ean, karta.Kod))
            writer.WriteElementString("stk", "EAN", Nothing, karta.Ean)
            writer.WriteElementString("stk", "name", Nothing, karta.Nazev)
            For Each prvek In {New String() {"storage", sklad}, New String() {"typePrice", cenSkupina}}
                If String.IsNullOrEmpty(prvek(1)) Then Continue For
                writer.WriteStartElement("stk", prvek(0), Nothing)
                writer.WriteElementString("typ", "ids", Nothing, prvek(1))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Sub
    End Class
End Namespace
