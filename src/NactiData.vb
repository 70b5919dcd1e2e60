' Moves the data files from the folder entered in Hlavni.TBDBPath into the Import folder under the
' working directory. It then loads every .dat file found there into Hlavni.LVData and, if asked,
' archives them. Dej is the entry point: it disables the main form and moves either all files or
' one file chosen in a ViewFile dialog through PrenesSoubor. It then calls ImportDat and, in
' automatic mode, clicks BKontrData itself. ImportDat enables and activates the form again when it
' ends, and every step writes to the log named by Hlavni.LogFileName through dejLog.
Imports PJK

Public Class NactiData
    ReadOnly messPJ As New MessagePJ
    ReadOnly dejLog As New DejLog
    ''' <summary>
    ''' Holds the message about badly formed lines found by ImportDat; it is shown at the end of
    ''' ImportDat outside automatic mode, and nothing in this class sets it back to empty.
    ''' </summary>
    Dim chyba As String = ""
    Dim ok As Boolean = True
    'Načte názvy souborů
    Public Function DejSpecFile(path As String, subStr As String) As List(Of String)
        ' Returns bare file names without the folder, in the order Directory.GetFiles gives them;
        ' only the name is lower-cased, not subStr, so subStr must be passed in lower case, as Dej
        ' passes ".dat".
        Dim spFile As List(Of String) = New List(Of String)
        For i = 0 To System.IO.Directory.GetFiles(path).Count - 1
            Dim name As String = IO.Path.GetFileName(System.IO.Directory.GetFiles(path)(i))
            If name.ToLower.Contains(subStr) Then spFile.Add(name)
        Next
        Return spFile
    End Function
    'Přesouvá soubor, podle systému a podadresáře
    Private Function PrenesSoubor(folderKam As String, folderOdkud As String, poradi As Integer, selFile As String) As Boolean
        ' poradi indexes a fresh listing of folderOdkud, so the caller must keep it below the
        ' current file count; the result is True only when a file was really moved, and a name
        ' that does not match selFile or lacks ".dat" anywhere in it stays in place.
        PrenesSoubor = False
        Dim nazev As String = IO.Path.GetFileName(System.IO.Directory.GetFiles(folderOdkud)(poradi))
        If selFile = nazev Or selFile = "vse" Then

            If nazev.ToLower.Contains(".dat") Then
                dejLog.SaveLog(Hlavni.LogFileName, "Přenos souboru " & selFile & " z " & folderOdkud & " do " & folderKam)
                Dim odkud As String = System.IO.Directory.GetFiles(folderOdkud)(poradi)
                ' folderKam needs no trailing separator: a source named "a.dat" becomes
                ' folderKam & "/a.dat".
                Dim kam As String = folderKam & "/" & IO.Path.GetFileName(odkud)
                ' File.Move throws if the target exists, so an older copy in the destination is
                ' deleted first and the new file replaces it.
                If System.IO.File.Exists(kam) Then System.IO.File.Delete(kam)
                System.IO.File.Move(odkud, kam)
                PrenesSoubor = True
                dejLog.SaveLog(Hlavni.LogFileName, "Přenos dokončen")
            End If
        End If
    End Function
    'Hlavní funkce pro načtení dat
    Sub Dej()
        ' The form stays disabled for the whole transfer; ImportDat or one of the error branches
        ' below enables it again.
        Hlavni.Enabled = False
        With Hlavni
            dejLog.SaveLog(.LogFileName, "Spuštěn přenos dat z adresáře SReader\Apps.")
            Dim pathImport As String = .TBDBPath.Text
            Dim prenesDat As Boolean = False
            Dim pathImportExists As Boolean = False
            Dim pathDataExists As Boolean = False
            Try
                If pathImport <> "" Then
                    ' A path that already contains "Data" anywhere is used as it is, while for
                    ' example "X/Apps" becomes "X/Apps/Data".
                    If Not pathImport.Contains("Data") Then pathImport = pathImport & "/Data"
                    pathImportExists = IO.Directory.Exists(pathImport)
                    Dim pathData = IO.Directory.GetCurrentDirectory & "/Import"
                    pathDataExists = IO.Directory.Exists(pathData)
                    If pathImportExists Then
                        ' Counts all files, not only .dat ones, because PrenesSoubor indexes the
                        ' whole listing of pathImport.
                        Dim celek = System.IO.Directory.GetFiles(pathImport).Count
                        Dim i As Integer = 0
                        Dim spFile As List(Of String) = DejSpecFile(pathImport, ".dat")
                        If pathDataExists Then
                            If spFile.Count > 0 Then
                                If .ChBZpracZarPostupne.Checked Then
                                    dejLog.SaveLog(.LogFileName, "Přenos dat - dle zařízení.")
                                    Hlavni.Enabled = False
                                    ' selFile is emptied before the dialog, so if it is still
                                    ' empty when the dialog closes, no file is moved.
                                    Hlavni.selFile = ""
                                    Dim vF = New ViewFile(spFile, True)
                                    vF.ShowDialog()
                                Else
                                    dejLog.SaveLog(.LogFileName, "Přenos dat - všechny zařízení.")
                                    Hlavni.selFile = "vse"
                                End If
                                If Hlavni.selFile <> "" Then
                                    ' A moved file leaves the listing, so the same index then
                                    ' points to the next file and only a skipped file advances i.
                                    ' For example, with a.dat, b.txt and c.dat in "vse" mode:
                                    ' a.dat is moved at i=0 and the count drops to 2; b.txt is
                                    ' skipped, so i becomes 1; c.dat is moved and the count drops
                                    ' to 1, which equals i and ends the loop.
                                    While i <> celek
                                        If PrenesSoubor(pathData, pathImport, i, Hlavni.selFile) = False Then
                                            i += 1
                                        Else
                                            prenesDat = True
                                            If Hlavni.selFile <> "vse" Then
                                                Exit While
                                            End If
                                        End If
                                        celek = System.IO.Directory.GetFiles(pathImport).Count
                                    End While
                                End If
                            End If
                        End If
                    End If
                    ' The summary and the missing-folder errors are reported only when ChBAutomat
                    ' is unchecked.
                    If Not .ChBAutomat.Checked Then
                        If Not prenesDat Then
                            If Not .ChBAutomat.Checked Then
                                dejLog.SaveLogChyba(.LogFileName, "Nebyly načteny žádné soubory z adresáře aplikace SReader\Apps.")
                                messPJ.ShowIn("Chyba", "Nebyl načteny žádné soubory z adresáře aplikace SReader\Apps.")
                            Else
                                dejLog.SaveLogChyba(.LogFileName, "Automat - nebyly načteny žádné soubory z adresáře aplikace SReader\Apps.")
                            End If
                        Else
                            If Not Hlavni.ChBAutomat.Checked Then
                                messPJ.ShowIn("Info", "Data přenesena.")
                                dejLog.SaveLog(.LogFileName, "Data přenesena.")
                            Else
                                dejLog.SaveLog(.LogFileName, "Automat - data přenesena.")
                            End If
                        End If
                        If Not pathImportExists Then
                            dejLog.SaveLogChyba(.LogFileName, "Cesta k adresáři ""Import"" v software SmallReader nenalezena.")
                            messPJ.ShowIn("Chyba", "Cesta k adresáři ""Import"" v software SmallReader nenalezena.")
                        End If
                        If Not pathDataExists Then
                            dejLog.SaveLogChyba(.LogFileName, "Cesta k adresáři ""Data"" v software SmallReader nenalezena.")
                            messPJ.ShowIn("Chyba", "Cesta k adresáři ""Data"" v software SmallReader nenalezena.")
                        End If
                    End If
                    ' Runs whenever a path was entered, even if nothing was moved or a folder is
                    ' missing, so files already waiting in Import are loaded as well.
                    ImportDat()
                    If Hlavni.LVData.Items.Count > 0 Then
                        Hlavni.BKontrData.Enabled = True
                    End If
                    ' In automatic mode the form is enabled and the data check behind BKontrData
                    ' starts at once, without user action.
                    If .ChBAutomat.Checked Then
                        .Enabled = True
                        .Activate()
                        .BKontrData.Enabled = True
                        .BKontrData.PerformClick()
                    End If
                Else
                    dejLog.SaveLogChyba(.LogFileName, "Není zadána cesta k datům z SReaderu!")
                    messPJ.ShowIn("Chyba", "Není zadána cesta k datům z SReaderu!")
                    .Enabled = True
                    .Activate()
                End If
            Catch ex As Exception
                ' Exceptions thrown while moving or while reading files in ImportDat end here, and
                ' the form is enabled again so it does not stay locked.
                dejLog.SaveLogChyba(.LogFileName, ex.Message)
                messPJ.ShowIn("Chyba", "Nahlášena chyba: " + ex.Message)
                .Enabled = True
                .Activate()
            End Try
        End With
    End Sub
    'Načte soubory
    Private Sub ImportDat()
        ' Only the top-level files of Import are read, not those already moved into its Archiv
        ' subfolder.
        Dim pathData = IO.Directory.GetCurrentDirectory & "/Import"
        Dim di As New IO.DirectoryInfo(pathData)
        Dim aryFi As IO.FileInfo()
        Dim fi As IO.FileInfo
        dejLog.SaveLog(Hlavni.LogFileName, "Spuštěno načtení dat.")
        aryFi = di.GetFiles("*.*")
        For Each fi In aryFi
            Dim archiv As String = fi.FullName
            Dim doArchivu As String = IO.Directory.GetCurrentDirectory & "/Import/Archiv/" & fi.Name

            Dim radky(2) As String
            Dim itm As ListViewItem
            With Hlavni
                ' Only .dat files are parsed, but every file in Import, whatever its extension,
                ' goes through the archive step below.
                If fi.Extension.ToLower = ".dat" Then
                    dejLog.SaveLog(Hlavni.LogFileName, "Načtení souboru: " & fi.FullName)
                    Using sr As New IO.StreamReader(fi.FullName)
                        Do While Not sr.EndOfStream
                            '--- Rozdělí řádek na jednotlivé položky.
                            radky = sr.ReadLine.Split(";"c)
                            ' Lines with 6, 8 or 9 fields are taken. Fields 1 and 5 are dropped,
                            ' and field 0 becomes the item text. Fields 2, 3 and 4 go to subitems
                            ' 1, 2 and 5, with two empty columns between them, and the file name
                            ' goes to subitem 6.
                            If radky.Length = 6 Or radky.Length = 8 Or radky.Length = 9 Then
                                itm = .LVData.Items.Add(radky(0))
                                itm.SubItems.Add(radky(2))
                                itm.SubItems.Add(radky(3))
                                itm.SubItems.Add("")
                                itm.SubItems.Add("")
                                itm.SubItems.Add(radky(4))
                                itm.SubItems.Add(fi.Name)
                                ' Fields 6 to 8 fill the last three columns, or empty text when
                                ' the line is shorter, so each item always has ten columns; a
                                ' 6-field line gets three empty ones.
                                If radky.Length > 6 Then itm.SubItems.Add(radky(6)) Else itm.SubItems.Add("")
                                If radky.Length > 7 Then itm.SubItems.Add(radky(7)) Else itm.SubItems.Add("")
                                If radky.Length > 8 Then itm.SubItems.Add(radky(8)) Else itm.SubItems.Add("")
                            Else
                                ' A bad line adds no item and is logged once per line, and reading
                                ' goes on with the next line.
                                dejLog.SaveLogChyba(Hlavni.LogFileName, "Některý řádek načítaných dat má nesprávný tvar." & vbCrLf & "Počet položek oddělených ';' není 6 - 8.")
                                chyba = "Některý řádek načítaných dat má nesprávný tvar." & vbCrLf & "Počet položek oddělených ';' není 6 - 8."
                                ok = False
                            End If
                        Loop
                    End Using
                End If
                If .ChBArchiv.Checked Then
                    dejLog.SaveLog(Hlavni.LogFileName, "Přesun souboru do arcivu: " & archiv)
                    Try
                        If System.IO.File.Exists(doArchivu) Then System.IO.File.Delete(doArchivu)
                        ' The timestamp is the four-digit year followed by month, day, hour,
                        ' minute and second, two digits each, so it is 14 digits long.
                        Dim dati_sys = CStr(DateTime.Now.Year) & DateTime.Now.Month.ToString("D2") & DateTime.Now.Day.ToString("D2") & DateTime.Now.Hour.ToString("D2") & DateTime.Now.Minute.ToString("D2") & DateTime.Now.Second.ToString("D2")
                        Dim fname = IO.Path.GetFileName(archiv)
                        ' Keeps the folder part up to the last "/" and puts the timestamp and an
                        ' underscore before the name, so a.dat is stored as Archiv/<14
                        ' digits>_a.dat.
                        doArchivu = doArchivu.Substring(0, doArchivu.LastIndexOf("/") + 1) + dati_sys + "_" + fname
                        System.IO.File.Move(archiv, doArchivu)
                    Catch ex As Exception
                        dejLog.SaveLogChyba(Hlavni.LogFileName, ex.Message & " " & archiv)
                    End Try
                Else
                    dejLog.SaveLog(Hlavni.LogFileName, "Nebyl nastaven přesun souboru do arcivu: " & archiv & " - nepřesunuto")
                End If
            End With
        Next
        ' Enables the form that Dej disabled at its start.
        Hlavni.Enabled = True
        Hlavni.Activate()
        If Not Hlavni.ChBAutomat.Checked Then
            If chyba <> "" Then
                dejLog.SaveLogChyba(Hlavni.LogFileName, chyba)
                messPJ.ShowIn("Chyba", chyba)
            End If
        End If
    End Sub
End Class
