Namespace PJK
    ''' <summary>
    ''' Dated log files under log\ in the current directory, one line per entry.
    ''' </summary>
    Public Class DejLog
        Private Shared ReadOnly zamek As New Object

        ''' <summary>
        ''' Name of today's log file, e.g. "log\log_20261215.txt".
        ''' </summary>
        Public Function GetFileNameLog() As String
            Return Path.Combine("log", "log_" & Date.Now.ToString("yyyyMMdd") & ".txt")
        End Function

        Public Sub SaveLog(fileName As String, text As String)
            Zapis(fileName, text, False)
        End Sub

        ''' <summary>
        ''' Same as SaveLog, with the line marked as an error.
        ''' </summary>
        Public Sub SaveLogChyba(fileName As String, text As String)
            Zapis(fileName, text, True)
        End Sub

        Private Sub Zapis(fileName As String, text As String, chyba As Boolean)
            If String.IsNullOrEmpty(fileName) Then fileName = GetFileNameLog()
            Try
                SyncLock zamek
                    Dim slozka As String = Path.GetDirectoryName(fileName)
                    If slozka <> "" AndAlso Not Directory.Exists(slozka) Then Directory.CreateDirectory(slozka)
                    Dim radek As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & If(chyba, " CHYBA: ", " ") & text
                    File.AppendAllText(fileName, radek & Environment.NewLine)
                End SyncLock
            Catch ex As Exception
                ' A log that cannot be written must not stop the program.
            End Try
        End Sub
    End Class
End Namespace
