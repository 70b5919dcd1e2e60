' Watches a data folder from a background worker and hands found files over to the form Hlavni for
' processing. Load takes a snapshot of the import settings from Hlavni's controls or shows a short
' progress message, hides Hlavni, and starts BGW1 with the folder path. The worker repeatedly
' calls Wait, which animates LSledovat and calls SeeFile about every 300 ms until a ".dat" or
' ".poz" name appears or konec is set. On completion the flags are copied to Hlavni and the form
' closes itself with miniClose set. FormClosed then either restores settings and clicks
' BNacteniDat, or builds settings from request files and clicks BImpAPripDat.
Imports System.IO
Imports PJK

Public Class Naslouchat
    ''' <summary>
    ''' Runs the polling loop off the UI thread; its completed event comes back on the form's
    ''' thread, which is why that handler can close the form directly.
    ''' </summary>
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    Private ReadOnly messPJ As New MessagePJ
    ReadOnly dWork As New DateWork
    ReadOnly dejLog As New DejLog

    ''' <summary>
    ''' Stop flag shared by the worker loop and the UI thread. SeeFile errors, a found file,
    ''' FormClosed and BKonec_Click all set it.
    ''' </summary>
    Dim konec As Boolean = False
    ''' <summary>
    ''' Set when a ".dat" name is seen, and copied to Hlavni on completion. If both this and
    ''' newPozadavek are set, FormClosed takes the data-file branch.
    ''' </summary>
    Dim newFile As Boolean = False
    Dim newPozadavek As Boolean = False       'je true, pokud se zjistí sobor z pozadavkem na import
    ''' <summary>
    ''' True only when the worker ended because a file was found, so FormClosed starts processing
    ''' instead of just restoring Hlavni.
    ''' </summary>
    Dim miniClose As Boolean = False

    Dim logFileName As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only ever sets the flags to True. Clearing them is left to Load and BKonec_Click. Matching
    ''' is by substring, so a name like "a.data" also counts as ".dat". An exception is logged,
    ''' ends the polling and is shown on the form's thread.
    ''' </summary>
    Private Sub SeeFile(pathData As String)
        ' With an empty path nothing is scanned, both flags stay False, and polling continues
        ' until the form is closed.
        If pathData <> "" Then
            Try
                For i As Integer = 0 To Directory.GetFiles(pathData).Count - 1
                    Dim fil As String = Path.GetFileName(Directory.GetFiles(pathData)(i))
                    If fil.ToLower.Contains(".dat") Then
                        newFile = True
                        dejLog.SaveLog(logFileName, "Nalezen sobor: " + fil + " - bude zpracován")
                    End If
                    If fil.ToLower.Contains(".poz") Then
                        newPozadavek = True
                        dejLog.SaveLog(logFileName, "Nalezen sobor: " + fil + " - bude zpracován")
                    End If
                Next
            Catch ex As Exception
                dejLog.SaveLogChyba(logFileName, ex.Message)
                konec = True
                ' SeeFile runs on the worker thread, so the message box is marshalled to the
                ' form's thread.
                BeginInvoke(Sub() messPJ.ShowIn("Chyba", "Nahlášena chyba: " + ex.Message))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loops for cas seconds in 100 ms sleeps. fontSizek counts ticks, so the body runs on every
    ''' third tick (values 1, 2, then 3 &gt; 2, then reset to 0 and incremented back to 1), which is
    ''' roughly every 300 ms plus the scan time.
    ''' </summary>
    Private Sub Wait(cas As Integer, pathData As String)
        Dim start As DateTime = DateTime.Now
        Dim ende As DateTime = start.AddSeconds(cas)
        Dim fontSize As Integer = 10
        Dim fontSizek As Integer = 1
        Dim Naraste As Boolean = True
        ' start is refreshed on each tick, so it acts as the current time compared against the
        ' fixed deadline ende.
        While start < ende
            start = DateTime.Now
            System.Threading.Thread.Sleep(100)
            If fontSizek > 2 Then
                ' The font is built on the worker thread and only assigned to the label through
                ' BeginInvoke.
                Dim pismo As New Font("Microsoft Sans Serif", fontSize, FontStyle.Underline Or FontStyle.Bold)
                BeginInvoke(Sub() LSledovat.Font = pismo)
                If Naraste Then
                    fontSize += 1
                Else
                    fontSize += -1
                End If
                ' The size bounces between 10 and 30: it rises 10→30, turns at 30, falls back to
                ' 10, and turns again. Each check runs after that step's change.
                If fontSize = 30 Then Naraste = False
                Call SeeFile(pathData)
                ' Either kind of file ends both this loop and the outer loop in BGW1_DoWork.
                If newFile Or newPozadavek Then konec = True
                If fontSize = 10 Then Naraste = True
                fontSizek = 0
            End If
            fontSizek += 1
            ' Forcing start to the deadline leaves at once instead of sleeping out the rest of the
            ' cas seconds.
            If konec Then start = ende
        End While
    End Sub

    ''' <summary>
    ''' Hlavni.newFile and newPozadavek show whether this form is reopened after a processing run
    ''' started by the listener.
    ''' </summary>
    Private Sub Naslouchat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        newFile = False
        newPozadavek = False
        miniClose = False

        With Hlavni
            logFileName = .LogFileName

            If Not (.newFile Or .newPozadavek) Then
                ' sledovani keeps the first snapshot from being overwritten by settings that
                ' request files set on later reopenings.
                If Not .sledovani Then
                    Call SaveParamImportu()
                    .sledovani = True
                End If
            Else
                Dim pom As String = ""
                Me.WindowState = FormWindowState.Minimized
                dejLog.SaveLog(logFileName, "Byla přenesena data.")
                Dim vys As New MessagePJ
                vys.MessagePJ("Byla přenesena data * ", "Info")
                vys.Show()
                ' 20 steps of 100 ms give about 2 seconds, with one "* " appended per step. This
                ' runs on the UI thread, so the forms do not respond meanwhile.
                Dim i As Integer = 1
                Do
                    pom += "* "
                    System.Threading.Thread.Sleep(100)
                    vys.MessagePJ("Byla přenesena data " + pom, "Info")
                    i += 1
                Loop Until i > 20
                vys.Close()
            End If
            ' A previous close left konec True; without clearing it, the worker would stop at
            ' once.
            konec = False
            Hlavni.newFile = False
            Hlavni.newPozadavek = False

            ' Hlavni stays hidden while listening; FormClosed makes it visible again.
            .WindowState = FormWindowState.Minimized
            .Visible = False
            ' A two-element array, of which only index 0 is read, by BGW1_DoWork as the folder
            ' path.
            Dim arguments(1) As Object
            Dim pathData As String = GetPathData()
            arguments(0) = pathData
            BGW1.RunWorkerAsync(arguments)
        End With

    End Sub

    ''' <summary>
    ''' Appends "/Data" unless the text already ends with "Data" (ordinal, case-sensitive). For
    ''' example, "C:\DB" becomes "C:\DB/Data", while "C:\DB\Data" stays unchanged. Empty stays
    ''' empty, which disables scanning and request handling.
    ''' </summary>
    Private Function GetPathData() As String
        Dim pathData As String = Hlavni.TBDBPath.Text
        If pathData.Length > 0 Then
            If Not pathData.EndsWith("Data", StringComparison.Ordinal) Then pathData += "/Data"
        End If
        Return pathData
    End Function

    ''' <summary>
    ''' The reset must come first, because AddAllPozDoc handles a request type only while its
    ''' checkbox is cleared.
    ''' </summary>
    Private Sub SetParamImportu()
        Call ResetParamImportu()
        Call AddAllPozDoc()
    End Sub

    ''' <summary>
    ''' Records the part of the name before the first underscore with the request type. For example,
    ''' "abc_zasoby.poz" adds ("zasoby", "abc"). The part "pozadavek" is skipped, and that match is
    ''' case-sensitive.
    ''' </summary>
    Private Sub AddNazZar(fileName As String, dokl As String)
        Dim words = fileName.Split(New Char() {"_"c})
        If words.Length > 0 Then
            If Not words(0).Equals("pozadavek") Then
                Hlavni.SaveNazZar.Add(New Hlavni.RowDoklNazZar(dokl, words(0)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The target is relative to the current directory and prefixed with the day stamp. An older
    ''' copy of the same name is replaced, because File.Move throws if the target exists.
    ''' </summary>
    Private Sub MoveToArchiv(fil As String, pomName As String)
        ' Import/Archiv must already exist under the current directory, or File.Move throws.
        Dim pomnam As String = Directory.GetCurrentDirectory + "/Import/Archiv/" + dWork.GetDnesStamp + "_" + pomName
        If File.Exists(pomnam) Then File.Delete(pomnam)
        File.Move(fil, pomnam)
    End Sub

    ''' <summary>
    ''' Returns the last line containing "Sklad:" with every "Sklad:" removed and nothing trimmed.
    ''' For example, "Sklad: 01" gives " 01". Returns an empty string if no line matches.
    ''' </summary>
    Private Function GetSklad(fil As String) As String
        Dim pom As String = ""
        Using reader As New StreamReader(fil)
            Do Until reader.EndOfStream
                Dim line As String = reader.ReadLine
                If line.Length > 0 Then
                    If line.Contains("Sklad:") Then
                        pom = line.Replace("Sklad:", "")
                    End If
                End If
            Loop
            reader.Close()
        End Using
        Return pom
    End Function

    ''' <summary>
    ''' True at the first line containing testTxt; the match is case-sensitive. Returning inside
    ''' Using still disposes the reader.
    ''' </summary>
    Private Function GetFileParam(fil As String, testTxt As String) As Boolean
        Using reader As New StreamReader(fil)
            Do Until reader.EndOfStream
                Dim line As String = reader.ReadLine
                If line.Length > 0 Then
                    If line.Contains(testTxt) Then Return True
                End If
            Loop
            reader.Close()
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Only the first request file of each type is handled per pass, because its checkbox is then
    ''' set. Other files of the same type stay in the folder; files of unknown types are archived.
    ''' ResetParamImportu must run first so the checkboxes start cleared.
    ''' </summary>
    Public Sub AddAllPozDoc()
        With Hlavni
            ' Cleared so SaveNazZar holds only the requests of this pass.
            .SaveNazZar.Clear()

            dejLog.SaveLog(logFileName, "Nastavení parametrů dle požadavku.")

            Dim pathData As String = GetPathData()
            If pathData.Length > 0 Then
                ' GetFiles returns an array taken before the loop, so moving files to the archive
                ' during iteration does not disturb it.
                For Each fil In Directory.GetFiles(pathData)
                    Dim pomfil As String = Path.GetFileName(fil)
                    If pomfil.ToLower.Contains(".poz") Then
                        If pomfil.ToLower.Contains("_zasoby.poz") And Not .ChBZasoby.Checked Then
                            .ChBZasoby.Checked = True
                            ' The file is read here, before MoveToArchiv takes it out of the
                            ' folder.
                            .CBZasSkl.Text = GetSklad(fil)
                            Call AddNazZar(pomfil, "zasoby")
                            Call MoveToArchiv(fil, pomfil)
                        End If
                        If pomfil.ToLower.Contains("_sklady.poz") And Not .ChBSkl.Checked Then
                            .ChBSkl.Checked = True
                            Call AddNazZar(pomfil, "sklady")
                            Call MoveToArchiv(fil, pomfil)
                        End If
                        If pomfil.ToLower.Contains("_servisy.poz") And Not .ChBServ.Checked Then
                            .ChBServ.Checked = True
                            Call AddNazZar(pomfil, "servisy")
                            Call MoveToArchiv(fil, pomfil)
                        End If
                        If pomfil.ToLower.Contains("_objp.poz") And Not .ChBObj.Checked Then
                            .ChBObj.Checked = True
                            ' As with GetSklad, the option is read before the file is archived.
                            .ChBObjVyrizene.Checked = GetFileParam(fil, "Vyrizene:Ano")
                            Call AddNazZar(pomfil, "objp")
                            Call MoveToArchiv(fil, pomfil)
                        End If
                        If pomfil.ToLower.Contains("_zakazky.poz") And Not .ChBZak.Checked Then
                            .ChBZak.Checked = True
                            .ChbZakUzav.Checked = GetFileParam(fil, "Uzavrene:Ano")
                            Call AddNazZar(pomfil, "zakazky")
                            Call MoveToArchiv(fil, pomfil)
                        End If
                        ' A request of an unknown type is archived unhandled, so that it does not
                        ' start the handling again and again.
                        If Not {"_zasoby.poz", "_sklady.poz", "_servisy.poz", "_objp.poz", "_zakazky.poz"}.Any(Function(t) pomfil.ToLower.Contains(t)) Then Call MoveToArchiv(fil, pomfil)
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Uložení aktuálního nastvení parametrů importu
    ''' </summary>
    Public Sub SaveParamImportu()
        ' Copies the same controls into rowImpDat that SetOldParamImportu copies back and
        ' ResetParamImportu clears; a new parameter has to be added to all three.
        With Hlavni
            dejLog.SaveLog(logFileName, "Uložení nastavených parametrů.")
            .rowImpDat.Automat = .ChBAutomat.Checked
            .rowImpDat.SkladVychozi = .CBSklad.Text
            .rowImpDat.ZarZpracPostupne = .ChBZpracZarPostupne.Checked
            .rowImpDat.Adresy = .ChBAdresy.Checked
            .rowImpDat.Sklady = .ChBSkl.Checked
            .rowImpDat.Zakazky = .ChBZak.Checked
            .rowImpDat.ZakUzavreno = .ChbZakUzav.Checked
            .rowImpDat.Strediska = .ChBStr.Checked
            .rowImpDat.Servisy = .ChBServ.Checked
            .rowImpDat.Objednavky = .ChBObj.Checked
            .rowImpDat.ObjVyrizeno = .ChBObjVyrizene.Checked
            .rowImpDat.Zasoby = .ChBZasoby.Checked
            .rowImpDat.ZasDleCleneni = .ChbZasCleneni.Checked
            .rowImpDat.ZasSklad = .CBZasSkl.Text
            .rowImpDat.ZalKarty = .ChBZalozKarty.Checked
            .rowImpDat.ZalKarCenSk = .TBCenSkp.Text
            .rowImpDat.MoveDataToArchiv = .ChBArchiv.Checked
        End With
    End Sub

    ''' <summary>
    ''' Pokud v importu máme něco jiného, tak uložíme a nastavíme tak jak má být
    ''' </summary>
    Public Sub SetOldParamImportu()
        ' Used before data-file processing and on a plain close, so Hlavni returns to the snapshot
        ' taken when listening first started.
        With Hlavni
            dejLog.SaveLog(logFileName, "Vráceno původní nastavení parametrů importu.")
            .ChBAutomat.Checked = .rowImpDat.Automat
            .CBSklad.Text = .rowImpDat.SkladVychozi
            .ChBZpracZarPostupne.Checked = .rowImpDat.ZarZpracPostupne
            .ChBAdresy.Checked = .rowImpDat.Adresy
            .ChBSkl.Checked = .rowImpDat.Sklady
            .ChBZak.Checked = .rowImpDat.Zakazky
            .ChbZakUzav.Checked = .rowImpDat.ZakUzavreno
            .ChBStr.Checked = .rowImpDat.Strediska
            .ChBServ.Checked = .rowImpDat.Servisy
            .ChBObj.Checked = .rowImpDat.Objednavky
            .ChBObjVyrizene.Checked = .rowImpDat.ObjVyrizeno
            .ChBZasoby.Checked = .rowImpDat.Zasoby
            .ChbZasCleneni.Checked = .rowImpDat.ZasDleCleneni
            .CBZasSkl.Text = .rowImpDat.ZasSklad
            .ChBZalozKarty.Checked = .rowImpDat.ZalKarty
            .TBCenSkp.Text = .rowImpDat.ZalKarCenSk
            .ChBArchiv.Checked = .rowImpDat.MoveDataToArchiv
        End With
    End Sub

    ''' <summary>
    ''' Only the controls are cleared; rowImpDat is left as it is, so the snapshot survives for
    ''' SetOldParamImportu.
    ''' </summary>
    Public Sub ResetParamImportu()
        With Hlavni
            dejLog.SaveLog(logFileName, "Reset parametrů do nuly.")
            .ChBAutomat.Checked = False
            .CBSklad.Text = ""
            .ChBAdresy.Checked = False
            .ChBSkl.Checked = False
            .ChBZak.Checked = False
            .ChbZakUzav.Checked = False
            .ChBStr.Checked = False
            .ChBServ.Checked = False
            .ChBObj.Checked = False
            .ChBObjVyrizene.Checked = False
            .ChBZasoby.Checked = False
            .ChbZasCleneni.Checked = False
            .CBZasSkl.Text = ""
            .ChBZalozKarty.Checked = False
            .TBCenSkp.Text = ""
            .ChBArchiv.Checked = False
            .ChBZpracZarPostupne.Checked = False
        End With
    End Sub

    ''' <summary>
    ''' Runs both for the self-close from BGW1_RunWorkerCompleted (miniClose True) and for a user
    ''' close. Setting konec stops a worker that is still polling.
    ''' </summary>
    Private Sub Naslouchat_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        konec = True
        With Hlavni
            .Visible = True
            ' Mono disables the other forms while this dialog is open, and a disabled form's buttons
            ' take no PerformClick.
            .Enabled = True
            If miniClose And newFile Then
                Call SetOldParamImportu()
                ' After restoring the snapshot, automatic, non-sequential processing is forced for
                ' the data run.
                .ChBAutomat.Checked = True
                .ChBZpracZarPostupne.Checked = False
                miniClose = False
                .BNacteniDat.PerformClick()
            ElseIf miniClose And newPozadavek Then
                Call SetParamImportu()
                miniClose = False
                .BImpAPripDat.PerformClick()
            Else
                Call SetOldParamImportu()
                .WindowState = FormWindowState.Maximized
                ' Clearing these makes the next Load treat the opening as a fresh start of
                ' listening.
                .newFile = False
                .newPozadavek = False
            End If
            miniClose = False
        End With
    End Sub

#Region "BackgroundWorker 1"
    ''' <summary>
    ''' Each Wait lasts at most 100 seconds; the outer loop repeats until konec is set.
    ''' </summary>
    Private Sub BGW1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        Dim pathData As String = e.Argument(0)

        While Not konec
            Call Wait(100, pathData)
        End While
    End Sub

    ''' <summary>
    ''' Copies the flags so the next Load and FormClosed know why listening stopped. Only a found
    ''' file closes the form from here; otherwise the close came from the user.
    ''' </summary>
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        Hlavni.newFile = newFile
        Hlavni.newPozadavek = newPozadavek
        If newFile Or newPozadavek Then
            dejLog.SaveLog(logFileName, "Online naslouchání přerušeno pro zpracování dat.")
            miniClose = True
            Me.Close()
        Else
            dejLog.SaveLog(logFileName, "Online naslouchání ukončeno.")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Clearing sledovani makes the next start take a fresh snapshot. Clearing the flags sends the
    ''' completion handler and FormClosed down the plain-close path, even if a file was found just
    ''' before.
    ''' </summary>
    Private Sub BKonec_Click(sender As Object, e As EventArgs) Handles BKonec.Click
        Hlavni.sledovani = False
        konec = True
        newFile = False
        newPozadavek = False
        Me.Close()
    End Sub
End Class
