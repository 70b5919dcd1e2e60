Namespace PJK
    ''' <summary>
    ''' The list of addresses (see ViewSeznam).
    ''' </summary>
    Public Class ViewAdresa
        Inherits ViewSeznam

        Public Sub New()
            MyBase.New("Adresy", "Firma")
        End Sub
    End Class
End Namespace
