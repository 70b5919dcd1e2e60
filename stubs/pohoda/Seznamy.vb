' Stand-in for the accounting program Pohoda (a host that is not rebuilt here), not Pohoda: the
' answers to the list requests (stock, addresses, stores, centres, contracts, received orders),
' read from the stand-in agenda in Pohoda-like element names.
Imports System.Xml
Imports Mono.Data.Sqlite

Module Seznamy
    ''' <summary>
    ''' lStk:listStock &gt; lStk:stock &gt; stk:stockHeader. Each lStk:requestStock filters by
    ''' ftr:EAN, ftr:store/typ:ids (the store) and ftr:storage/typ:ids (a storage category, alone
    ''' or as "store/category"); a request without filter lists all. Cards found by several
    ''' requests are listed once.
    ''' </summary>
    Function Zasoby(spojeni As SqliteConnection, pozadavek As XmlElement) As Action(Of XmlWriter)
        Dim pozadavky As List(Of XmlElement) = Deti(pozadavek, "requestStock")
        If pozadavky.Count = 0 Then pozadavky.Add(Nothing)
        Dim karty As New List(Of Dictionary(Of String, String))
        Dim nalezene As New HashSet(Of String)
        For Each req As XmlElement In pozadavky
            Dim sql As String = "SELECT * FROM SKz WHERE (@p0 = '' OR upper(EAN) = upper(@p0)) AND (@p1 = '' OR Sklad = @p1)" &
                " AND (@p2 = '' OR Cleneni = @p2 OR Sklad || '/' || Cleneni = @p2) ORDER BY ID"
            For Each zasoba In Radky(spojeni, sql, Text(req, "filter", "EAN"), Text(req, "filter", "store", "ids"), Text(req, "filter", "storage", "ids"))
                If nalezene.Add(zasoba("ID")) Then karty.Add(zasoba)
            Next
        Next
        Return Seznam("lStk", "listStock", "stock", karty,
            Sub(w, zasoba)
                Obal(w, "stk", "stockHeader",
                    Sub()
                        Zapis(w, "stk", "id", zasoba("ID"))
                        Zapis(w, "stk", "stockType", "card")
                        Sloupce(w, "stk", zasoba, "code=IDS", "EAN=EAN", "name=Nazev", "shortName=SText", "unit=MJ")
                        ZapisIds(w, "stk", "storage", zasoba("Sklad") & If(zasoba("Cleneni") = "", "", "/" & zasoba("Cleneni")))
                        ZapisIds(w, "stk", "typePrice", zasoba("CenSkup"))
                        Sloupce(w, "stk", zasoba, "sellingPrice=ProdejKc", "sellingPriceVAT=ProdejDPH", "sellingRateVAT=RelDPHp")
                    End Sub)
            End Sub)
    End Function

    ''' <summary>
    ''' lAdb:listAddressBook &gt; lAdb:addressbook &gt; adb:addressbookHeader &gt; adb:id,
    ''' adb:identity &gt; typ:address (company, name, city, street, zip, ico).
    ''' </summary>
    Function Adresy(spojeni As SqliteConnection) As Action(Of XmlWriter)
        Return Seznam("lAdb", "listAddressBook", "addressbook", Radky(spojeni, "SELECT * FROM Adresy ORDER BY ID"),
            Sub(w, adresa)
                Obal(w, "adb", "addressbookHeader",
                    Sub()
                        Zapis(w, "adb", "id", adresa("ID"))
                        Obal(w, "adb", "identity",
                            Sub() Obal(w, "typ", "address",
                                Sub() Sloupce(w, "typ", adresa, "company=Firma", "name=Jmeno", "city=Obec", "street=Ulice", "zip=PSC", "ico=ICO")))
                    End Sub)
            End Sub)
    End Function

    ''' <summary>
    ''' lst:listStore &gt; lst:store &gt; sto:id, sto:ids, sto:name, sto:storage &gt;
    ''' sto:itemStorage (typ:ids "store/category", sto:name the category).
    ''' </summary>
    Function Sklady(spojeni As SqliteConnection) As Action(Of XmlWriter)
        Return Seznam("lst", "listStore", "store", Radky(spojeni, "SELECT * FROM Sklady ORDER BY ID"),
            Sub(w, sklad)
                Sloupce(w, "sto", sklad, "id=ID", "ids=IDS", "name=Nazev")
                Obal(w, "sto", "storage",
                    Sub()
                        For Each cleneni In Radky(spojeni, "SELECT Nazev FROM SkladyCleneni WHERE RefSklad = @p0 ORDER BY ID", sklad("ID"))
                            Obal(w, "sto", "itemStorage",
                                Sub()
                                    Zapis(w, "typ", "ids", sklad("IDS") & "/" & cleneni("Nazev"))
                                    Zapis(w, "sto", "name", cleneni("Nazev"))
                                End Sub)
                        Next
                    End Sub)
            End Sub)
    End Function

    ''' <summary>
    ''' lCen:listCentre &gt; lCen:centre &gt; cen:centreHeader &gt; cen:id, cen:code, cen:name.
    ''' </summary>
    Function Strediska(spojeni As SqliteConnection) As Action(Of XmlWriter)
        Return Seznam("lCen", "listCentre", "centre", Radky(spojeni, "SELECT * FROM Strediska ORDER BY ID"),
            Sub(w, stredisko)
                Obal(w, "cen", "centreHeader", Sub() Sloupce(w, "cen", stredisko, "id=ID", "code=IDS", "name=Nazev"))
            End Sub)
    End Function

    ''' <summary>
    ''' lCon:listContract &gt; lCon:contract &gt; con:contractDesc &gt; con:id,
    ''' con:number/typ:numberRequested, con:text, con:contractState ("closed" or "open").
    ''' </summary>
    Function Zakazky(spojeni As SqliteConnection) As Action(Of XmlWriter)
        Return Seznam("lCon", "listContract", "contract", Radky(spojeni, "SELECT * FROM Zakazky ORDER BY ID"),
            Sub(w, zakazka)
                Obal(w, "con", "contractDesc",
                    Sub()
                        Zapis(w, "con", "id", zakazka("ID"))
                        Obal(w, "con", "number", Sub() Zapis(w, "typ", "numberRequested", zakazka("IDS")))
                        Zapis(w, "con", "text", zakazka("Nazev"))
                        Zapis(w, "con", "contractState", If(zakazka("Uzavreno") = "1", "closed", "open"))
                    End Sub)
            End Sub)
    End Function

    ''' <summary>
    ''' lst:listOrder &gt; lst:order &gt; ord:orderHeader (id, orderType receivedOrder,
    ''' number/typ:numberRequested, date, partnerIdentity &gt; typ:id + typ:address/typ:company,
    ''' text, isExecuted) and ord:orderDetail &gt; ord:orderItem (id, text, quantity, delivered,
    ''' unit, stockItem &gt; typ:stockItem &gt; typ:id, typ:ids, typ:EAN). Settled ones too.
    ''' </summary>
    Function Objednavky(spojeni As SqliteConnection) As Action(Of XmlWriter)
        Dim sql As String = "SELECT o.*, a.Firma FROM ObjPrij o LEFT JOIN Adresy a ON a.ID = o.RefAdresa ORDER BY o.ID"
        Return Seznam("lst", "listOrder", "order", Radky(spojeni, sql),
            Sub(w, obj)
                Obal(w, "ord", "orderHeader",
                    Sub()
                        Zapis(w, "ord", "id", obj("ID"))
                        Zapis(w, "ord", "orderType", "receivedOrder")
                        Obal(w, "ord", "number", Sub() Zapis(w, "typ", "numberRequested", obj("Cislo")))
                        Zapis(w, "ord", "date", obj("Datum"))
                        Obal(w, "ord", "partnerIdentity",
                            Sub()
                                Zapis(w, "typ", "id", obj("RefAdresa"))
                                Obal(w, "typ", "address", Sub() Zapis(w, "typ", "company", obj("Firma")))
                            End Sub)
                        Zapis(w, "ord", "text", obj("Text"))
                        Zapis(w, "ord", "isExecuted", If(obj("Vyrizeno") = "1", "true", "false"))
                    End Sub)
                Obal(w, "ord", "orderDetail", Sub() PolozkyObjednavky(w, spojeni, obj("ID")))
            End Sub)
    End Function

    Private Sub PolozkyObjednavky(w As XmlWriter, spojeni As SqliteConnection, idObj As String)
        Dim sql As String = "SELECT p.*, s.IDS, s.EAN FROM ObjPrijPol p LEFT JOIN SKz s ON s.ID = p.RefSKz WHERE p.RefObj = @p0 ORDER BY p.ID"
        For Each pol In Radky(spojeni, sql, idObj)
            Obal(w, "ord", "orderItem",
                Sub()
                    Sloupce(w, "ord", pol, "id=ID", "text=Text", "quantity=Mnozstvi", "delivered=Dodano", "unit=MJ")
                    If pol("RefSKz") = "" Then Return
                    Obal(w, "ord", "stockItem",
                        Sub() Obal(w, "typ", "stockItem",
                            Sub() Sloupce(w, "typ", pol, "id=RefSKz", "ids=IDS", "EAN=EAN")))
                End Sub)
        Next
    End Sub

    ''' <summary>
    ''' &lt;prefix:nazev version state="ok"&gt; with one &lt;prefix:polozka version&gt; a row.
    ''' </summary>
    Private Function Seznam(prefix As String, nazev As String, polozka As String, radky As List(Of Dictionary(Of String, String)),
                            obsah As Action(Of XmlWriter, Dictionary(Of String, String))) As Action(Of XmlWriter)
        Return Sub(w)
                   w.WriteStartElement(prefix, nazev, Nothing)
                   w.WriteAttributeString("version", "2.0")
                   w.WriteAttributeString("state", "ok")
                   For Each radek In radky
                       w.WriteStartElement(prefix, polozka, Nothing)
                       w.WriteAttributeString("version", "2.0")
                       obsah(w, radek)
                       w.WriteEndElement()
                   Next
                   w.WriteEndElement()
               End Sub
    End Function

    ''' <summary>
    ''' One element per "element=Column" pair with the row's value (empty ones left out).
    ''' </summary>
    Private Sub Sloupce(w As XmlWriter, prefix As String, radek As Dictionary(Of String, String), ParamArray dvojice As String())
        For Each d As String In dvojice
            Dim casti As String() = d.Split("="c)
            Zapis(w, prefix, casti(0), radek(casti(1)))
        Next
    End Sub

    ''' <summary>
    ''' &lt;prefix:nazev&gt; around what obsah writes.
    ''' </summary>
    Private Sub Obal(w As XmlWriter, prefix As String, nazev As String, obsah As Action)
        w.WriteStartElement(prefix, nazev, Nothing)
        obsah()
        w.WriteEndElement()
    End Sub
End Module
