Namespace PJK
    ''' <summary>
    ''' Addresses and stores from the accounting program, kept in data\&lt;ico&gt;_adresy.txt
    ''' (ID;company;name;city;street;zip;ICO) and data\&lt;ico&gt;_sklady.txt
    ''' (ID;IDS;name;categories joined by "|").
    ''' </summary>
    Public Class NactiAdrSkl
        ''' <summary>
        ''' The lists (column, item) of addresses and stores, and the storage categories ((0) an array
        ''' of names); Nothing for a kind not loaded or on an error.
        ''' </summary>
        Public Event DejData(p2dAdr As Object, p2dSkl As Object, p2dCle As Object, chyba As String)

        Private Shared ReadOnly DruhAdresy As New PohodaDotaz.Druh("adresy", PohodaDotaz.Seznam("lAdb", "AddressBook"), "lAdb:addressbook",
            Function(a) PohodaDotaz.Hodnoty(a, "adb:id", "typ:company", "typ:name", "typ:city", "typ:street", "typ:zip", "typ:ico"))

        Private Shared ReadOnly DruhSklady As New PohodaDotaz.Druh("sklady", PohodaDotaz.Seznam("lst", "Store"), "lst:store",
            Function(s) PohodaDotaz.Hodnoty(s, "sto:id", "sto:ids", "sto:name").Concat(
                {String.Join("|", s.GetElementsByTagName("sto:itemStorage").Cast(Of Xml.XmlElement).Select(Function(c) PohodaDotaz.Hodnota(c, "sto:name")))}).ToArray)

        ''' <summary>
        ''' Loads the chosen kinds in the background and raises DejData. b and multiLicence have no
        ''' effect.
        ''' </summary>
        Public Sub NactiAdrSkl(rowPoh As Konstanty.RowPohoda, adresy As Boolean, sklady As Boolean, b As Boolean, multiLicence As Boolean)
            PohodaDotaz.NactiNaPozadi(rowPoh, "adrskl", "Seznam adres a skladů",
                Sub(v, chyba) RaiseEvent DejData(PohodaDotaz.NaPole(v(0)), PohodaDotaz.NaPole(v(1)), Cleneni(v(1)), chyba),
                If(adresy, DruhAdresy, Nothing), If(sklady, DruhSklady, Nothing))
        End Sub

        ''' <summary>
        ''' The addresses of data\&lt;ico&gt;_adresy.txt (column, item); Nothing without the file.
        ''' </summary>
        Public Function NactiAdresy(ico As String) As String(,)
            Return PohodaDotaz.NaPole(PohodaDotaz.Nacti(ico, "adresy"))
        End Function

        ''' <summary>
        ''' The stores of data\&lt;ico&gt;_sklady.txt (column, item); Nothing without the file.
        ''' </summary>
        Public Function NactiSklady(ico As String) As String(,)
            Return PohodaDotaz.NaPole(PohodaDotaz.Nacti(ico, "sklady"))
        End Function

        ''' <summary>
        ''' (0) is the array of the storage category names of all stores; Nothing without the file.
        ''' </summary>
        Public Function NactiCleneni(ico As String) As Object
            Return Cleneni(PohodaDotaz.Nacti(ico, "sklady"))
        End Function

        Private Function Cleneni(radky As List(Of String())) As Object
            If radky Is Nothing Then Return Nothing
            Dim nazvy As String() = radky.Where(Function(r) r.Length > 3).SelectMany(Function(r) r(3).Split("|"c)).Where(Function(x) x <> "").Distinct.ToArray
            Return New Object() {nazvy}
        End Function
    End Class
End Namespace
