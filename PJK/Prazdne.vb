Namespace PJK
    ' Hlavni creates these three; none of their members is called, so they stay empty.
    Public Class StringWork
    End Class

    Public Class SablNast
    End Class

    Public Class SablRename
    End Class
End Namespace
