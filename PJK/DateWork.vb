Namespace PJK
    Public Class DateWork
        ''' <summary>
        ''' Now as date and time text that Date.TryParse reads back, e.g. "2026-12-15 10:05:00".
        ''' </summary>
        Public Function GetDnesDateTime() As String
            Return Date.Now.ToString("yyyy-MM-dd HH:mm:ss")
        End Function

        ''' <summary>
        ''' Now as a stamp for file names, e.g. "20261215100500".
        ''' </summary>
        Public Function GetDnesStamp() As String
            Return Date.Now.ToString("yyyyMMddHHmmss")
        End Function
    End Class
End Namespace
