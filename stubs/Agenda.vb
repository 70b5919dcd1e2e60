' Part of the stand-ins in stubs/ (not the accounting program's code): opens the stand-in agenda,
' a SQLite file <database>.db beside the running .exe, made from agenda.sql when it is missing.
' Both stand-ins (pohoda.exe and sqlserver.exe) compile this file, so they share one agenda.
Imports System.IO
Imports Mono.Data.Sqlite

Public Module Agenda
    Public Function Otevri(database As String) As SqliteConnection
        Dim slozka As String = AppDomain.CurrentDomain.BaseDirectory
        Dim soubor As String = Path.Combine(slozka, database & ".db")
        Dim nova As Boolean = Not File.Exists(soubor)
        Dim spojeni As New SqliteConnection("Data Source=" & soubor & ";Version=3;")
        spojeni.Open()
        If nova Then
            Using prikaz As SqliteCommand = spojeni.CreateCommand()
                prikaz.CommandText = File.ReadAllText(Path.Combine(slozka, "agenda.sql"))
                prikaz.ExecuteNonQuery()
            End Using
        End If
        Return spojeni
    End Function
End Module
