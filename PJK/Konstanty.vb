Namespace PJK
    Public Class Konstanty
        ''' <summary>
        ''' The accounting program's settings: its folder (holding pohoda.exe), the customer's ICO,
        ''' the database, the user and password, and the two import switches.
        ''' </summary>
        Public Class RowPohoda
            Public pathPohoda As String
            Public icZak As String
            Public database As String
            Public nameUziv As String
            Public passUziv As String
            Public nevyzadovatZalohu As Boolean
            Public autoAktualizace As Boolean

            Public Sub New(pathPohoda As String, icZak As String, database As String, nameUziv As String,
                           passUziv As String, nevyzadovatZalohu As String, autoAktualizace As String)
                Me.pathPohoda = pathPohoda
                Me.icZak = icZak
                Me.database = database
                Me.nameUziv = nameUziv
                Me.passUziv = passUziv
                Boolean.TryParse(nevyzadovatZalohu, Me.nevyzadovatZalohu)
                Boolean.TryParse(autoAktualizace, Me.autoAktualizace)
            End Sub
        End Class
    End Class
End Namespace
