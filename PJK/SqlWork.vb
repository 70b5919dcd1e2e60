Imports System.Data.SqlClient

Namespace PJK
    Public Class SqlWork
        ''' <summary>
        ''' The SQL Server login: server, database, login name and password; NoMicrosoft chooses a
        ''' SQL login instead of Windows (integrated) security.
        ''' </summary>
        Public Class RowSqlLogin
            Public Property ServerName As String = ""
            Public Property Database As String = ""
            Public Property NameLogin As String = ""
            Public Property PassLogin As String = ""
            Public Property NoMicrosoft As Boolean = False
        End Class

        ''' <summary>
        ''' The connection string: a SQL login when noMicrosoft, integrated security otherwise.
        ''' </summary>
        Public Function GetSqlLogin(server As String, login As String, heslo As String, database As String, noMicrosoft As Boolean) As String
            Dim builder As New SqlConnectionStringBuilder
            builder.DataSource = server
            builder.InitialCatalog = database
            If noMicrosoft Then
                builder.UserID = login
                builder.Password = heslo
            Else
                builder.IntegratedSecurity = True
            End If
            Return builder.ConnectionString
        End Function

        ''' <summary>
        ''' The column's value as text, "" for NULL.
        ''' </summary>
        Public Function GetValueSql(sloupec As String, reader As IDataReader) As String
            Dim hodnota As Object = reader(sloupec)
            If hodnota Is Nothing OrElse IsDBNull(hodnota) Then Return ""
            Return CStr(hodnota)
        End Function
    End Class
End Namespace
