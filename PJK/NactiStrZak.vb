Namespace PJK
    ''' <summary>
    ''' Centres and contracts from the accounting program, kept in data\&lt;ico&gt;_strediska.txt
    ''' (ID;IDS;name) and data\&lt;ico&gt;_zakazky.txt (ID;IDS;name;closed 1 or 0).
    ''' </summary>
    Public Class NactiStrZak
        ''' <summary>
        ''' The lists (column, item) of centres and contracts; Nothing for a kind not loaded or on an
        ''' error.
        ''' </summary>
        Public Event DejData(p2dStr As Object, p2dZak As Object, chyba As String)

        Private Shared ReadOnly DruhStrediska As New PohodaDotaz.Druh("strediska", PohodaDotaz.Seznam("lCen", "Centre"), "lCen:centre",
            Function(c) PohodaDotaz.Hodnoty(c, "cen:id", "cen:code", "cen:name"))

        ''' <summary>
        ''' Loads the chosen kinds in the background and raises DejData; closed contracts only with
        ''' uzavrene. multiLicence has no effect.
        ''' </summary>
        Public Sub NactiStrZak(rowPoh As Konstanty.RowPohoda, multiLicence As Boolean, strediska As Boolean, zakazky As Boolean, uzavrene As Boolean)
            Dim druhZakazky As New PohodaDotaz.Druh("zakazky", PohodaDotaz.Seznam("lCon", "Contract"), "lCon:contract",
                Function(z)
                    Dim uzavreno As Boolean = PohodaDotaz.Hodnota(z, "con:contractState") = "closed"
                    If uzavreno AndAlso Not uzavrene Then Return Nothing
                    Return PohodaDotaz.Hodnoty(z, "con:id", "typ:numberRequested", "con:text").Concat({If(uzavreno, "1", "0")}).ToArray
                End Function)
            PohodaDotaz.NactiNaPozadi(rowPoh, "strzak", "Seznam středisek a zakázek",
                Sub(v, chyba) RaiseEvent DejData(PohodaDotaz.NaPole(v(0)), PohodaDotaz.NaPole(v(1)), chyba),
                If(strediska, DruhStrediska, Nothing), If(zakazky, druhZakazky, Nothing))
        End Sub

        ''' <summary>
        ''' The centres of data\&lt;ico&gt;_strediska.txt (column, item); Nothing without the file.
        ''' </summary>
        Public Function NactiStrediska(ico As String) As String(,)
            Return PohodaDotaz.NaPole(PohodaDotaz.Nacti(ico, "strediska"))
        End Function

        ''' <summary>
        ''' The contracts of the file, the closed ones only with uzavrene.
        ''' </summary>
        Public Function NactiZak(ico As String, uzavrene As Boolean) As String(,)
            Dim radky As List(Of String()) = PohodaDotaz.Nacti(ico, "zakazky")
            If radky IsNot Nothing AndAlso Not uzavrene Then radky = radky.Where(Function(r) r.Length < 4 OrElse r(3) <> "1").ToList
            Return PohodaDotaz.NaPole(radky)
        End Function
    End Class
End Namespace
