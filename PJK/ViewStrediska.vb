Namespace PJK
    ''' <summary>
    ''' The list of centres (see ViewSeznam).
    ''' </summary>
    Public Class ViewStrediska
        Inherits ViewSeznam

        Public Sub New()
            MyBase.New("Střediska", "Středisko")
        End Sub
    End Class
End Namespace
