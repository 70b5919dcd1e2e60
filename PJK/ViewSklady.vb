Namespace PJK
    ''' <summary>
    ''' The list of stores; a pick (double click or OK) raises CloseFormOk with the store's name and
    ''' closes the window.
    ''' </summary>
    Public Class ViewSklady
        Inherits ViewSeznam

        Public Event CloseFormOk(sklad As String)

        Public Sub New()
            MyBase.New("Sklady", "Sklad")
            Dim BOk As New Button With {.Text = "OK", .Size = New Size(90, 28)}
            AddHandler BOk.Click, Sub() Vyber()
            PTlacitka.Controls.Add(BOk)
            AcceptButton = BOk
        End Sub

        Protected Overrides Sub Vyber()
            If Vybrany() = "" Then Return
            RaiseEvent CloseFormOk(Vybrany())
            Close()
        End Sub
    End Class
End Namespace
