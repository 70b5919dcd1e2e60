Namespace PJK
    ''' <summary>
    ''' The settings files in the current directory: nastav.txt (plain lines: 0 Pohoda folder, 1 SQL
    ''' server, 2 database, 3 SQL login, 4 Pohoda user, 5 NoMicrosoft, 6 nevyzadovatZalohu,
    ''' 7 autoAktualizace, 8 MiniCrypt) and nastav.ini (one value per line, each encrypted with Crypt
    ''' under the library's key: 0 ICO, 1 SQL password, 2 Pohoda password, 3 EditSabl,
    ''' 4 DatPlatnosti, 5 PlatNeomezovat, 6 SkrytSQL, 7 PovolitZalKarty, 8 PocZarizeni, 9 Vytvoreno,
    ''' 10 MultiLicence, 11 and 12 unused, 13 PassNastaveni, 14 HidePassNastaveni).
    ''' </summary>
    Public Class ZpracNast
        Private Const SouborIni As String = "nastav.ini"
        Private Const KlicIni As String = "PJK.ZpracNast.nastav"
        Private ReadOnly dejLog As New DejLog
        Private ReadOnly crypt As New Crypt

        ''' <summary>
        ''' The lines of the file; a missing file gives an empty list.
        ''' </summary>
        Public Function LoadNast(fileName As String) As List(Of String)
            If Not File.Exists(fileName) Then Return New List(Of String)
            Return File.ReadAllLines(fileName).ToList
        End Function

        Public Sub SaveNast(fileName As String, list As List(Of String))
            File.WriteAllLines(fileName, list)
        End Sub

        ''' <summary>
        ''' The decrypted values of nastav.ini (a line that does not decrypt gives ""); a missing file
        ''' gives an empty list. zobrazitChybu shows a problem in a message, logovat writes it to
        ''' logFile.
        ''' </summary>
        Public Function LoadIni(zobrazitChybu As Boolean, logovat As Boolean, logFile As String, miniCrypt As Boolean) As List(Of String)
            Dim list As New List(Of String)
            Try
                If Not File.Exists(SouborIni) Then
                    If logovat Then dejLog.SaveLog(logFile, "Soubor " & SouborIni & " neexistuje.")
                    Return list
                End If
                For Each radek As String In File.ReadAllLines(SouborIni)
                    list.Add(crypt.DeCrypt(radek, KlicIni, miniCrypt))
                Next
            Catch ex As Exception
                If logovat Then dejLog.SaveLogChyba(logFile, "Čtení " & SouborIni & ": " & ex.Message)
                If zobrazitChybu Then Call New MessagePJ().ShowIn("Chyba", "Nepodařilo se načíst " & SouborIni & ": " & ex.Message)
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Writes the values to nastav.ini, each line encrypted, in the order LoadIni returns them.
        ''' </summary>
        Public Sub SaveIni(list As List(Of String), miniCrypt As Boolean)
            File.WriteAllLines(SouborIni, list.Select(Function(h) crypt.EnCrypt(h, KlicIni, miniCrypt)))
        End Sub
    End Class
End Namespace
