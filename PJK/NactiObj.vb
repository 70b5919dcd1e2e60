Imports System.Xml

Namespace PJK
    ''' <summary>
    ''' Received orders from the accounting program, kept in data\&lt;ico&gt;_objp.txt
    ''' (ID;number;date;address ID;company;text;settled 1 or 0) and data\&lt;ico&gt;_objp_pol.txt
    ''' (ID;order ID;stock ID;code;EAN;text;quantity;delivered;unit).
    ''' </summary>
    Public Class NactiObj
        ''' <summary>
        ''' The orders and their items; empty lists when not loaded or on an error.
        ''' </summary>
        Public Event DejData(chyba As String, seznam As List(Of RowObj), polozky As List(Of RowObjPol))

        ''' <summary>
        ''' Loads the received orders (settled ones only with vyrizene) in the background when
        ''' objednavky, and raises DejData. b has no effect.
        ''' </summary>
        Public Sub Nacti(rowPoh As Konstanty.RowPohoda, objednavky As Boolean, b As Boolean, vyrizene As Boolean)
            Dim vybrat As Func(Of XmlElement, Boolean) = Function(o) vyrizene OrElse PohodaDotaz.Hodnota(o, "ord:orderHeader/ord:isExecuted") <> "true"
            Dim pozadavek As Action(Of XmlWriter) = PohodaDotaz.Seznam("lst", "Order", Nothing, "receivedOrder")
            Dim druhObj As New PohodaDotaz.Druh("objp", pozadavek, "lst:order",
                Function(o) If(Not vybrat(o), Nothing,
                    PohodaDotaz.Hodnoty(o, "ord:orderHeader/ord:id", "ord:orderHeader/typ:numberRequested", "ord:orderHeader/ord:date",
                                        "ord:partnerIdentity/typ:id", "ord:partnerIdentity/typ:company", "ord:orderHeader/ord:text").Concat(
                        {If(PohodaDotaz.Hodnota(o, "ord:orderHeader/ord:isExecuted") = "true", "1", "0")}).ToArray))
            Dim druhPol As New PohodaDotaz.Druh("objp_pol", pozadavek, "ord:orderItem",
                Function(p)
                    Dim o As XmlElement = p.ParentNode.ParentNode
                    If Not vybrat(o) Then Return Nothing
                    Dim r As String() = PohodaDotaz.Hodnoty(p, "ord:id", "", "typ:id", "typ:ids", "typ:EAN", "ord:text", "ord:quantity", "ord:delivered", "ord:unit")
                    r(1) = PohodaDotaz.Hodnota(o, "ord:orderHeader/ord:id")
                    Return r
                End Function)
            PohodaDotaz.NactiNaPozadi(rowPoh, "objp", "Seznam přijatých objednávek",
                Sub(v, chyba) RaiseEvent DejData(chyba, If(v(0), New List(Of String())).Select(Function(r) New RowObj(r)).ToList,
                                                 If(v(1), New List(Of String())).Select(Function(r) New RowObjPol(r)).ToList),
                If(objednavky, druhObj, Nothing), If(objednavky, druhPol, Nothing))
        End Sub

        ''' <summary>
        ''' A received order (a row of objp).
        ''' </summary>
        Public Class RowObj
            Public Property Id As String
            Public Property Cislo As String
            Public Property Datum As String
            Public Property IdAdresy As String
            Public Property Firma As String
            Public Property Text As String
            Public Property Vyrizeno As Boolean

            Friend Sub New(r As String())
                Id = r(0) : Cislo = r(1) : Datum = r(2) : IdAdresy = r(3) : Firma = r(4) : Text = r(5) : Vyrizeno = r(6) = "1"
            End Sub
        End Class

        ''' <summary>
        ''' An item of a received order (a row of objp_pol).
        ''' </summary>
        Public Class RowObjPol
            Public Property Id As String
            Public Property IdObj As String
            Public Property IdZasoby As String
            Public Property Kod As String
            Public Property Ean As String
            Public Property Text As String
            Public Property Mnozstvi As String
            Public Property Dodano As String
            Public Property Jednotka As String

            Friend Sub New(r As String())
                Id = r(0) : IdObj = r(1) : IdZasoby = r(2) : Kod = r(3) : Ean = r(4) : Text = r(5) : Mnozstvi = r(6) : Dodano = r(7) : Jednotka = r(8)
            End Sub
        End Class
    End Class
End Namespace
