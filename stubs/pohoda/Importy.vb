' Stand-in for the accounting program Pohoda (a host that is not rebuilt here), not Pohoda: the
' imports of stock cards (into SKz) and of documents (into Doklady and DokladyPol). A card or
' document that names a store, address or stock item missing in the agenda is refused whole.
Imports System.Xml
Imports Mono.Data.Sqlite

Module Importy
    ''' <summary>
    ''' stk:stock &gt; stk:stockHeader (code, EAN, name, unit, storage/typ:ids "store" or
    ''' "store/category", typePrice/typ:ids) becomes a row of SKz (and of SKzBuf).
    ''' </summary>
    Function Karta(spojeni As SqliteConnection, stock As XmlElement) As Action(Of XmlWriter)
        Dim hlavicka As XmlElement = Prvek(stock, "stockHeader")
        Dim ulozeni As String() = Text(hlavicka, "storage", "ids").Split("/"c)
        Dim sklad As String = ulozeni(0)
        If sklad = "" Then Throw New ChybaAgendy("Zásoba " & Text(hlavicka, "code") & " nemá zadaný sklad.")
        KontrolaSkladu(spojeni, sklad)
        Dim mj As String = Text(hlavicka, "unit")
        Dim id As Long = Vloz(spojeni, "INSERT INTO SKz (IDS, Nazev, EAN, Sklad, Cleneni, CenSkup, MJ) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                              Text(hlavicka, "code"), Text(hlavicka, "name"), Text(hlavicka, "EAN"), sklad,
                              If(ulozeni.Length > 1, ulozeni(1), Nothing), Text(hlavicka, "typePrice", "ids"), If(mj = "", "ks", mj))
        Vloz(spojeni, "INSERT INTO SKzBuf (RefSKz, Servis) VALUES (@p0, 0)", id)
        Return Vytvoreno(stock, id)
    End Function

    ''' <summary>
    ''' A document (prijemka, vydejka, inventoryLists, order, prodejka, prevodka): its header
    ''' (date, partnerIdentity/typ:id, store, centre or centreDestination, contract, orderType or
    ''' paymentType, text, intNote or note) and its items (quantity, unit, stockItem/typ:stockItem/
    ''' typ:id, text).
    ''' </summary>
    Function Doklad(spojeni As SqliteConnection, dokument As XmlElement) As Action(Of XmlWriter)
        Dim typ As String = dokument.LocalName
        Dim h As XmlElement = Prvek(dokument, typ & "Header")
        Dim polozky As List(Of XmlElement) = Deti(Prvek(dokument, typ & "Detail"))

        Dim adresa As String = Text(h, "partnerIdentity", "id")
        If adresa <> "" AndAlso Radky(spojeni, "SELECT ID FROM Adresy WHERE ID = @p0", adresa).Count = 0 Then
            Throw New ChybaAgendy("Adresa s ID " & adresa & " v adresáři není.")
        End If
        Dim sklad As String = Text(h, "store", "ids")
        If sklad <> "" Then KontrolaSkladu(spojeni, sklad)
        For Each polozka In polozky
            Dim idZasoby As String = Text(polozka, "stockItem", "stockItem", "id")
            If idZasoby <> "" AndAlso Radky(spojeni, "SELECT ID FROM SKz WHERE ID = @p0", idZasoby).Count = 0 Then
                Throw New ChybaAgendy("Zásoba s ID " & idZasoby & " ve skladu není.")
            End If
        Next

        Dim id As Long = Vloz(spojeni, "INSERT INTO Doklady (Typ, Podtyp, Datum, RefAdresa, Sklad, Stredisko, Zakazka, Text, Poznamka, Uzivatel) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                              typ, Text(h, "orderType") & Text(h, "paymentType", "paymentType"), Text(h, "date"), Prazdne(adresa), Prazdne(sklad),
                              Prazdne(Text(h, "centre", "ids") & Text(h, "centreDestination", "ids")), Prazdne(Text(h, "contract", "ids")),
                              Text(h, "text"), Text(h, "intNote") & Text(h, "note"), Uzivatel)
        For Each polozka In polozky
            Vloz(spojeni, "INSERT INTO DokladyPol (RefDoklad, RefSKz, Text, Mnozstvi, MJ) VALUES (@p0, @p1, @p2, @p3, @p4)",
                 id, Prazdne(Text(polozka, "stockItem", "stockItem", "id")), Text(polozka, "text"),
                 Val(Text(polozka, "quantity").Replace(",", ".")), Text(polozka, "unit"))
        Next
        Return Vytvoreno(dokument, id)
    End Function

    Private Sub KontrolaSkladu(spojeni As SqliteConnection, sklad As String)
        If Radky(spojeni, "SELECT ID FROM Sklady WHERE IDS = @p0", sklad).Count = 0 Then
            Throw New ChybaAgendy("Sklad " & sklad & " v agendě není.")
        End If
    End Sub

    ''' <summary>
    ''' Nothing (NULL) for an empty text.
    ''' </summary>
    Private Function Prazdne(text As String) As String
        Return If(text = "", Nothing, text)
    End Function

    ''' <summary>
    ''' &lt;prefix:xxxResponse version state="ok"&gt; &gt; rdc:producedDetails &gt; rdc:id, in the
    ''' request element's namespace (e.g. pri:prijemkaResponse, stk:stockResponse).
    ''' </summary>
    Private Function Vytvoreno(pozadavek As XmlElement, id As Long) As Action(Of XmlWriter)
        Return Sub(w)
                   w.WriteStartElement(pozadavek.Prefix, pozadavek.LocalName & "Response", pozadavek.NamespaceURI)
                   w.WriteAttributeString("version", "2.0")
                   w.WriteAttributeString("state", "ok")
                   w.WriteStartElement("rdc", "producedDetails", Nothing)
                   Zapis(w, "rdc", "id", id.ToString)
                   w.WriteEndElement()
                   w.WriteEndElement()
               End Sub
    End Function
End Module
