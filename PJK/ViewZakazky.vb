Namespace PJK
    ''' <summary>
    ''' The list of contracts (see ViewSeznam).
    ''' </summary>
    Public Class ViewZakazky
        Inherits ViewSeznam

        Public Sub New()
            MyBase.New("Zakázky", "Zakázka")
        End Sub
    End Class
End Namespace
