' Main window of a loader that reads addresses, warehouses, cost centres, orders, received orders,
' services and stock through the PJK loaders and copies each result file into the configured
' Dropbox data folder. Command-line switches select an unattended run: the Load handler starts one
' loader, and that loader's DejData handler sends the file and closes the form. An interactive run
' starts from BImpAPripDat_Click and is chained through the DejData handlers:
' warehouses/addresses, then cost centres/orders, then received orders, then services, then stock,
' and finally a message. Any step that reports an error stops the chain in IsChyba. The P2d*
' arrays hold the loaded code lists and feed the combo boxes and lookup windows.
Imports System.IO

Public Class Hlavni

    ''' <summary>
    ''' Each Load* flag marks an unattended run for one data set. A set flag makes that loader's
    ''' completion handler close the form, and it stops FormClosed from saving the other settings.
    ''' </summary>
    Public Property LoadZasoby As Boolean = False 'načítání dat a přenos do dropboxu
    Public Property LoadZakazky As Boolean = False
    Public Property LoadSklady As Boolean = False
    ''' <summary>
    ''' Warehouse name taken from a "sklad:" argument and passed to the stock loader in an
    ''' unattended stock run; empty means no warehouse is given.
    ''' </summary>
    Public Property SkladForLoad As String = ""
    Public Property LoadServisy As Boolean = False
    Public Property LoadObjednavkyP As Boolean = False
    Public Property OnLine As Boolean = False
    Public Property LogFileName As String
    ''' <summary>
    ''' RowPoh, RowSql and RowNast are not assigned in this file; the loaders read their icZak,
    ''' MultiLicence and MiniCrypt values, so they must be filled before the Load handler starts any
    ''' loader.
    ''' </summary>
    Public Property RowPoh As PJK.Konstanty.RowPohoda
    Public Property RowSql As PJK.SqlWork.RowSqlLogin
    Public Property RowNast As PJK.Nastaveni.RowNast
    ''' <summary>
    ''' Set to 2 by BSkladZ_Click and not read in this file.
    ''' </summary>
    Public Property Skl As Integer = 0
    Public Property LVDataHeight As Integer = 0

    Public toolTip1 As New ToolTip
    Public selFile As String = ""
    ''' <summary>
    ''' When True, IsChyba restores the saved import parameters, and BImpAPripDat_Click does not
    ''' save or reset them again.
    ''' </summary>
    Public sledovani As Boolean = False
    Public newFile As Boolean = False
    ''' <summary>
    ''' When True, a finished stock load clicks the listening button again instead of showing the
    ''' completion message, and IsChyba clears it.
    ''' </summary>
    Public newPozadavek As Boolean = False

    Private ReadOnly obslNast As New ObsluhaNastaveni
    Private ReadOnly messPJ As New PJK.MessagePJ
    Private ReadOnly sablNast As New PJK.SablNast
    Private ReadOnly progress As New PJK.Progress
    Private ReadOnly fWork As New PJK.FileWork
    Private ReadOnly dWork As New PJK.DateWork
    Private ReadOnly sWork As New PJK.StringWork
    Private ReadOnly nasl As New Naslouchat
    Private ReadOnly dejLog As New PJK.DejLog
    Private ReadOnly typSabl As String = "zarizeni"
    Private WithEvents Nastaveni As New PJK.Nastaveni
    Private WithEvents SablNastRen As New PJK.SablRename
    Private WithEvents CisUsers As New PJK.CisUsers
    Private WithEvents NactiAdrSkl As New PJK.NactiAdrSkl
    Private WithEvents NactiStr_Zak As New PJK.NactiStrZak
    Private WithEvents NactiSrv As New PJK.NactiServisy
    Private WithEvents NactiObj As New PJK.NactiObj
    Private WithEvents NactiZas As New PJK.NactiZasoby
    Private WithEvents KontrZas As New KontrolaZasob
    Private WithEvents ViewSklady As New PJK.ViewSklady
    ''' <summary>
    ''' Tells DejSkladOk which combo receives the warehouse chosen in ViewSklady: 1 is the source
    ''' CBSklad, 2 is the target CBSkladPrev, and any other value drops the choice.
    ''' </summary>
    Private sklVolano As Integer = 1
    Private WithEvents ViewAdresy As New PJK.ViewAdresa
    Private WithEvents ViewStred As New PJK.ViewStrediska
    Private WithEvents ViewZak As New PJK.ViewZakazky
    ''' <summary>
    ''' P2dAdresa, P2dSklad, P2dStred and P2dZakaz are late-bound two-dimensional arrays;
    ''' NactiComboBoxy reads display texts from index 1 of the first dimension, over the length of
    ''' the second.
    ''' </summary>
    Public Property P2dAdresa
    Public Property P2dSklad
    Public Property P2dStred
    Public Property P2dZakaz
    ''' <summary>
    ''' Jagged array from NactiCleneni; only its first element, a list of names that may contain
    ''' Nothing, is read.
    ''' </summary>
    Public Property P2dCleneni
    Public Property ListObj As List(Of PJK.NactiObj.RowObj)
    Public Property ListZas As List(Of PJK.NactiZasoby.DataZasoby)

    ''' <summary>
    ''' Pairs of document type and device name. GetNameZar uses them to prefix the Dropbox file name
    ''' and to extend the first line of the uploaded file; a non-empty list after a stock load means
    ''' external requests were served first.
    ''' </summary>
    Public SaveNazZar As New List(Of RowDoklNazZar)
    Public Class RowDoklNazZar
        Public Property Doklad As String
        Public Property NazevZar As String
        Public Sub New(doklad As String, nazevZar As String)
            Me.Doklad = doklad
            Me.NazevZar = nazevZar
        End Sub
    End Class
    ''' <summary>
    ''' Set of import options, one flag or text per data set; only the instance rowImpDat is kept
    ''' here, and this file reads none of its properties.
    ''' </summary>
    Public Class RowImpData
        Public Property Automat As Boolean
        Public Property Adresy As Boolean
        Public Property SkladVychozi As String
        Public Property Sklady As Boolean
        Public Property Zakazky As Boolean
        Public Property ZakUzavreno As Boolean
        Public Property Strediska As Boolean
        Public Property Servisy As Boolean
        Public Property Objednavky As Boolean
        Public Property ObjVyrizeno As Boolean
        Public Property Zasoby As Boolean
        Public Property ZasDleCleneni As Boolean
        Public Property ZasSklad As String
        Public Property ZalKarty As Boolean
        Public Property ZalKarCenSk As String
        Public Property MoveDataToArchiv As Boolean
        Public Property ZarZpracPostupne As Boolean
    End Class
    Public rowImpDat As New RowImpData

    ''' <summary>
    ''' Reads the log file name and settings, parses the switches, makes sure the working folders
    ''' exist, starts an unattended loader if one was requested, and then always loads the code
    ''' lists and fills the combos.
    ''' </summary>
    Private Sub Hlavni_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LogFileName = dejLog.GetFileNameLog
        obslNast.NactiNast()
        obslNast.LoadNastOstatni()
        Dim hl As String = "Program spuštěn."
        ' Switches other than "/sklady" must equal the argument exactly, ignoring case; "/sklady"
        ' only has to be contained in it. A "sklad:" argument counts only when "/zasoby" came
        ' earlier in the list, because the test reads LoadZasoby as it stands at that point. For
        ' example, "/zasoby sklad:HL" gives SkladForLoad "HL", while "sklad:HL /zasoby" leaves it
        ' empty.
        For Each command As String In My.Application.CommandLineArgs
            If command.ToLower.Contains("sklad:") And LoadZasoby Then
                SkladForLoad = command.Replace("sklad:", "")
                hl &= " " & SkladForLoad
            End If
            If command.ToLower = "/zasoby" Then
                LoadZasoby = True
                hl &= " - Automat zasoby"
            End If
            If command.ToLower = "/zakazky" Then
                LoadZakazky = True
                hl &= " - Automat zakazky"
            End If
            If command.ToLower.Contains("/sklady") Then
                LoadSklady = True
                hl &= " - Automat sklady"
            End If
            If command.ToLower = "/servisy" Then
                LoadServisy = True
                hl &= " - Automat servisy"
            End If
            If command.ToLower = "/objednavkyp" Then
                LoadObjednavkyP = True
                hl &= " - Automat objednavky"
            End If
            If command.ToLower = "/online" Then
                OnLine = True
                hl &= " - Automat online"
            End If
        Next
        dejLog.SaveLog(LogFileName, hl)
        WindowState = FormWindowState.Maximized
        BKontrData.Enabled = False
        BExpData.Enabled = False
        LVData.View = View.Details
        ' Relative paths, so the folders are created under the current working directory, which
        ' SendFileToDB also uses for its "data" source folder.
        If Directory.Exists("log") = False Then
            Directory.CreateDirectory("log")
        End If
        If Directory.Exists("xml") = False Then
            Directory.CreateDirectory("xml")
        End If
        If Directory.Exists("xml/response") = False Then
            Directory.CreateDirectory("xml/response")
        End If
        If Directory.Exists("Data") = False Then
            Directory.CreateDirectory("Data")
        End If
        If Directory.Exists("Import") = False Then
            Directory.CreateDirectory("Import")
        End If
        If Directory.Exists("Import/Archiv") = False Then
            Directory.CreateDirectory("Import/Archiv")
        End If
        If ChBZalozKarty.Checked Then
            TBCenSkp.Enabled = True
        Else
            TBCenSkp.Enabled = False
        End If
        Dim napoveda As New Help
        napoveda.NastavNapovedu()

        ' Each unattended branch disables the form and shows a marquee progress window. The
        ' matching DejData handler enables the form again before closing it, so the form stays
        ' inactive until the load answers.
        If LoadZasoby = True Then
            Enabled = False
            Dim pom1 As String = "Vytvoření seznamu zásob pro SReader."
            If SkladForLoad.Equals("") = False Then pom1 &= " - " & SkladForLoad
            dejLog.SaveLog(LogFileName, pom1)
            progress.ShowIn(ProgressBarStyle.Marquee, "Automat", pom1, "", "")
            NactiZas.DejZasoby(RowPoh, SkladForLoad, False, True)
        End If

        If LoadZakazky = True Then
            Enabled = False
            progress.ShowIn(ProgressBarStyle.Marquee, "Automat", "Vytvoření seznamu zakázek pro SReader.", "", "")
            dejLog.SaveLog(LogFileName, "Vytvoření seznamu zakázek pro SReader.")
            NactiStr_Zak.NactiStrZak(RowPoh, RowNast.MultiLicence, False, True, False)
        End If
        If LoadSklady Then
            Enabled = False
            progress.ShowIn(ProgressBarStyle.Marquee, "Automat", "Vytvoření seznamu skladů pro SReader.", "", "")
            dejLog.SaveLog(LogFileName, "Vytvoření seznamu skladů pro SReader.")
            NactiAdrSkl.NactiAdrSkl(RowPoh, False, True, False, RowNast.MultiLicence)
        End If
        If LoadServisy = True Then
            Dim autoservis As String = ""
            If ChBAutoservis.Checked Then autoservis = "autoservis"
            Enabled = False
            progress.ShowIn(ProgressBarStyle.Marquee, "Automat", "Vytvoření seznamu servisů pro SReader.", "", "")
            dejLog.SaveLog(LogFileName, "Vytvoření seznamu servisů pro SReader.")
            ' An unattended service run reads only records whose DatVyrizeno is null; "autoservis"
            ' is passed only when the ChBAutoservis box is checked.
            NactiSrv.Nacti(RowSql, autoservis, "DatVyrizeno is null", True, RowPoh.icZak)
        End If
        If LoadObjednavkyP = True Then
            Enabled = False
            progress.ShowIn(ProgressBarStyle.Marquee, "Automat", "Vytvoření seznamu objednávek přijatých.", "", "")
            dejLog.SaveLog(LogFileName, "Vytvoření seznamu objednávek pro SReader.")
            NactiObj.Nacti(RowPoh, True, False, False)
        End If

        ' These code lists load even in unattended runs, before the asynchronous loader has
        ' answered, so the combos and lookup windows always have data.
        dejLog.SaveLog(LogFileName, "Načtení adres při startu.")
        P2dAdresa = NactiAdrSkl.NactiAdresy(RowPoh.icZak)
        dejLog.SaveLog(LogFileName, "Načtení skladů při startu.")
        P2dSklad = NactiAdrSkl.NactiSklady(RowPoh.icZak)
        dejLog.SaveLog(LogFileName, "Načtení středisek při startu.")
        P2dStred = NactiStr_Zak.NactiStrediska(RowPoh.icZak)
        dejLog.SaveLog(LogFileName, "Načtení zakázek při startu.")
        P2dZakaz = NactiStr_Zak.NactiZak(RowPoh.icZak, ChbZakUzav.Checked)
        NactiComboBoxy()
        If OnLine = True Then
            dejLog.SaveLog(LogFileName, "Automatické spuštění online naslouchání.")
            ' Clicked once the window is shown: Mono hangs when listening hides and shows again a
            ' window that is still in its Load.
            BeginInvoke(New MethodInvoker(AddressOf BNaslouchat.PerformClick))
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the address, warehouse, cost-centre and order combos from the P2d arrays and skips
    ''' blank entries. Each combo is cleared first when its checkbox is set; it is cleared again
    ''' whenever its array has at least one column. If an array is Nothing or empty and the box is
    ''' unchecked, the old items stay.
    ''' </summary>
    Private Sub NactiComboBoxy()
        dejLog.SaveLog(LogFileName, "Spuštěno načítání Comboboxů.")
        If ChBAdresy.Checked Then CBAdr.Items.Clear()
        If ChBSkl.Checked Then
            CBSklad.Items.Clear()
            CBSkladPrev.Items.Clear()
            CBZasSkl.Items.Clear()
        End If
        If ChBStr.Checked Then CBStred.Items.Clear()
        If ChBZak.Checked Then CBZak.Items.Clear()

        If IsNothing(P2dAdresa) = False Then
            ' Column count of the array; a zero-width array leaves the combo as it is.
            If P2dAdresa.getLength(1) > 0 Then
                CBAdr.Items.Clear()
                For i As Integer = 0 To P2dAdresa.getlength(1) - 1 Step 1
                    If P2dAdresa(1, i) <> "" Then CBAdr.Items.Add(P2dAdresa(1, i))
                Next
            End If
        End If

        If IsNothing(P2dSklad) = False Then
            If P2dSklad.getlength(1) > 0 Then
                CBSklad.Items.Clear()
                CBSkladPrev.Items.Clear()
                CBZasSkl.Items.Clear()
                For i As Integer = 0 To P2dSklad.getlength(1) - 1 Step 1
                    If P2dSklad(1, i) <> "" Then
                        CBSklad.Items.Add(P2dSklad(1, i))
                        CBSkladPrev.Items.Add(P2dSklad(1, i))
                        ' With ChbZasCleneni checked, the stock warehouse combo takes breakdown
                        ' names instead of warehouses.
                        If ChbZasCleneni.Checked = False Then CBZasSkl.Items.Add(P2dSklad(1, i))
                    End If
                Next
            End If
            ' The breakdown list is fetched only when P2dSklad is not Nothing, because this block
            ' sits inside the warehouse check.
            If ChbZasCleneni.Checked = True Then
                P2dCleneni = NactiAdrSkl.NactiCleneni(RowPoh.icZak)

                If IsNothing(P2dCleneni) = False Then
                    ' Replaces the stock combo items only when the first breakdown list has
                    ' entries; Nothing entries are skipped.
                    If P2dCleneni(0).length > 0 Then
                        CBZasSkl.Items.Clear()
                        For j As Integer = 0 To P2dCleneni(0).length - 1 Step 1
                            If IsNothing(P2dCleneni(0)(j)) = False Then
                                CBZasSkl.Items.Add(P2dCleneni(0)(j))
                            End If
                        Next
                    End If
                End If
            End If
        End If

        If IsNothing(P2dStred) = False Then
            If P2dStred.getLength(1) > 0 Then
                CBStred.Items.Clear()
                For i As Integer = 0 To P2dStred.getlength(1) - 1 Step 1
                    If P2dStred(1, i) <> "" Then CBStred.Items.Add(P2dStred(1, i))
                Next
            End If
        End If

        If IsNothing(P2dZakaz) = False Then
            If P2dZakaz.getlength(1) > 0 Then
                CBZak.Items.Clear()
                For i As Integer = 0 To P2dZakaz.getlength(1) - 1 Step 1
                    If P2dZakaz(1, i) <> "" Then CBZak.Items.Add(P2dZakaz(1, i))
                Next
            End If
        End If
        dejLog.SaveLog(LogFileName, "Ukončeno načítání Comboboxů.")
    End Sub
    ''' <summary>
    ''' After an unattended run the other settings are not saved, so a scheduled run leaves the
    ''' user's stored choices untouched.
    ''' </summary>
    Private Sub Hlavni_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Dim obsl As New ObsluhaNastaveni
        If LoadZasoby = False And LoadZakazky = False And LoadServisy = False And LoadSklady = False And LoadObjednavkyP = False Then
            obsl.SaveNastOstatni()
        End If
    End Sub
    Private Sub Logo_Click(sender As Object, e As EventArgs) Handles Logo.Click
        dejLog.SaveLog(LogFileName, "Kliknuto na logo.")
        System.Diagnostics.Process.Start("https://www.vendor.example/")
    End Sub
    Private Sub BSkladZ_Click(sender As Object, e As EventArgs) Handles BSkladZ.Click
        Me.Enabled = False
        Skl = 2
        dejLog.SaveLog(LogFileName, "Spuštěn číselník skladů - zásoby.")
        ViewSklady.ShowIn(P2dSklad)
        dejLog.SaveLog(LogFileName, "Ukončen číselník skladů - zásoby.")
    End Sub
    ''' <summary>
    ''' Removes from a path the part that starts at "SID-" and runs through the next backslash.
    ''' Example: "C:\a\SID-12\b" gives pos1 4 and pos2 10, so the result is "C:\a\" plus "b", that
    ''' is "C:\a\b". When "SID-" is missing or sits at index 0, the path is returned as it is. When
    ''' no backslash follows it, only the part before it is kept. An empty path gives "".
    ''' </summary>
    Private Function DejPathOk(path As String) As String
        DejPathOk = ""
        If path.Length > 0 Then
            Dim pos1 As Integer = path.IndexOf("SID-")
            If pos1 > 0 Then
                DejPathOk = path.Substring(0, pos1)
                Dim pos2 As Integer = path.IndexOf("\", pos1)
                If pos2 > 0 Then
                    Dim pom As Integer = path.Length - 1 - pos2
                    DejPathOk &= path.Substring(pos2 + 1, pom)
                End If
            Else
                DejPathOk = path
            End If
        End If
    End Function
    Private Sub Set_LVData_Height()
        LVDataHeight = LVData.Height
    End Sub
    ''' <summary>
    ''' Warns, but still accepts the path, unless it contains all of "dropbox", "sreader" and "apps"
    ''' in any case; the text box is updated either way. An empty path changes nothing.
    ''' </summary>
    Private Sub Kontr_path(PathDB As String)
        If PathDB <> "" Then
            If PathDB.ToLower.Contains("dropbox") <> True Or PathDB.ToLower.Contains("sreader") <> True Or PathDB.ToLower.Contains("apps") <> True Then
                dejLog.SaveLogChyba(LogFileName, "Zadaná cesta nevypadá jako cesta do adresáře DropBox aplikace SReader (např. C:\Dropbox\Apps\SReader). Prosím zkontrolujte ji!")
                messPJ.ShowIn("Chyba", "Zadaná cesta nevypadá jako cesta do adresáře DropBox aplikace SReader (např. C:\Dropbox\Apps\SReader)." & vbNewLine & "Prosím zkontrolujte ji!")
            End If
            TBDBPath.Text = PathDB
        End If
    End Sub
    Private Sub TBDBPath_Leave(sender As Object, e As EventArgs) Handles TBDBPath.Leave
        Kontr_path(TBDBPath.Text)
    End Sub
    ''' <summary>
    ''' Handles CisUsers.CloseForm and does nothing when it is raised.
    ''' </summary>
    Private Sub Konec_cisUsers() Handles CisUsers.CloseForm
    End Sub
    Private Sub ChBKontrSkl_CheckedChanged(sender As Object, e As EventArgs) Handles ChBKontrSkl.CheckedChanged
        CBSkladPrev.Enabled = ChBKontrSkl.Checked
        BSkladPrev.Enabled = ChBKontrSkl.Checked
    End Sub
    ''' <summary>
    ''' The form is enabled again as soon as CisUsers.ShowIn returns, instead of in a CloseForm
    ''' handler.
    ''' </summary>
    Private Sub BUzivatele_Click(sender As Object, e As EventArgs) Handles BUzivatele.Click
        Me.Enabled = False
        dejLog.SaveLog(LogFileName, "Spuštěn číselník uživatelů.")
        CisUsers.ShowIn(RowNast.MiniCrypt)
        Me.Enabled = True
        dejLog.SaveLog(LogFileName, "Ukončen číselník uživatelů.")
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Reloads the settings through a new ObsluhaNastaveni once the settings window reports that it
    ''' has closed.
    ''' </summary>
    Private Sub Konec_nastaveni() Handles Nastaveni.CloseForm
        Dim obsl As New ObsluhaNastaveni
        dejLog.SaveLog(LogFileName, "Ukončeno nastavení parametrů.")
        obsl.NactiNast()
    End Sub
    Private Sub BNastaveni_Click(sender As Object, e As EventArgs) Handles BNastaveni.Click
        Me.Enabled = False
        dejLog.SaveLog(LogFileName, "Spuštěno nastavení parametrů.")
        Nastaveni.ShowIn(False, True, False, RowPoh, RowSql, RowNast, LogFileName)
        Me.Enabled = True
        Me.Activate()
    End Sub
    Private Sub BPathSReader_Click(sender As Object, e As EventArgs) Handles BPathSReader.Click
        Try
            With FBD1
                .ShowDialog()
                Kontr_path(.SelectedPath)
            End With
        Catch ex As Exception
            dejLog.SaveLogChyba(LogFileName, ex.Message)
            messPJ.ShowIn("Chyba", "Nahlášená chyba: " & ex.Message)
        End Try
    End Sub
    Private Sub BObnova_Click(sender As Object, e As EventArgs) Handles BObnova.Click
        Dim rec As New RecoveryFile
        rec.Recovery()
    End Sub
    Private Sub BNaslouchat_Click(sender As Object, e As EventArgs) Handles BNaslouchat.Click
        ' Listening needs a Dropbox path, because SendFileToDB writes its output under TBDBPath.
        If TBDBPath.Text <> "" Then
            dejLog.SaveLog(LogFileName, "Spuštěno online naslouchání.")
            Naslouchat.ShowDialog()
        Else
            dejLog.SaveLogChyba(LogFileName, "Není zadána cesta k datům.")
            messPJ.ShowIn("Chyba", "Není zadána cesta k datům")
        End If
    End Sub
    Private Sub BKonec_Click(sender As Object, e As EventArgs) Handles BKonec.Click
        dejLog.SaveLog(LogFileName, "Ukončeno tlačítkem konec.")
        Me.Close()
    End Sub
    ''' <summary>
    ''' KontrNastSql returns an empty string when the SQL settings are complete and an error text
    ''' otherwise. On failure it is called again for the log and for the message box.
    ''' </summary>
    Private Sub BExpData_Click(sender As Object, e As EventArgs) Handles BExpData.Click
        Dim KontrSql As New KontrolaNast
        If KontrSql.KontrNastSql(False).Equals(String.Empty) Then
            Me.Enabled = False
            Dim export As New ExportDat
            Dim pom As String = ""
            ' The form stays disabled here, so re-enabling it is left to the export.
            export.SpustExport(pom, True)
        Else
            dejLog.SaveLogChyba(LogFileName, KontrSql.KontrNastSql(False))
            messPJ.ShowIn("Chyba", KontrSql.KontrNastSql(False))
            Me.Enabled = True
            Me.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Clears the list and disables the check and export buttons, so they cannot act on stale rows
    ''' while NactiData loads new ones.
    ''' </summary>
    Private Sub BNacteniDat_Click(sender As Object, e As EventArgs) Handles BNacteniDat.Click
        LVData.Items.Clear()
        BKontrData.Enabled = False
        BExpData.Enabled = False
        Dim imp As New NactiData
        imp.Dej()
    End Sub
    Private Sub BKontrData_Click(sender As Object, e As EventArgs) Handles BKontrData.Click
        Me.Enabled = False
        Dim kontr As New KontrolaZasob
        ' The form is disabled before the check starts, so re-enabling it is left to the check.
        kontr.KontrolaNactenychDat("", True, 1)
    End Sub
    Private Sub ZavriSkladDetail() Handles ViewSklady.CloseForm
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Raised when a warehouse is confirmed in ViewSklady; an empty name leaves both combos
    ''' unchanged.
    ''' </summary>
    Private Sub DejSkladOk(sklad As String) Handles ViewSklady.CloseFormOk
        If sklad <> "" Then
            If sklVolano = 1 Then
                CBSklad.Text = sklad
            ElseIf sklVolano = 2 Then
                CBSkladPrev.Text = sklad
            End If
        End If
    End Sub
    Private Sub BSklad_Click(sender As Object, e As EventArgs) Handles BSklad.Click ' zdroj
        Me.Enabled = False
        sklVolano = 1
        dejLog.SaveLog(LogFileName, "Spuštěn číselník skladů.")
        ViewSklady.ShowIn(P2dSklad)
        dejLog.SaveLog(LogFileName, "Ukončen číselník skladů.")
    End Sub
    ''' <summary>
    ''' Enter selects the first item that starts with the typed text, through FindString, which
    ''' ignores case. The text is cleared first, so with no match the combo ends up empty; for
    ''' example, typing "hl" with items "Hlavní" and "Hala" selects "Hlavní". The other two KeyUp
    ''' handlers work the same way.
    ''' </summary>
    Private Sub CBSklad_KeyUp(sender As Object, e As KeyEventArgs) Handles CBSklad.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim hl As Integer = CBSklad.FindString(CBSklad.Text)
            CBSklad.Text = ""
            If hl > -1 Then CBSklad.SelectedIndex = hl
        End If
    End Sub
    Private Sub BSkladPrev_Click(sender As Object, e As EventArgs) Handles BSkladPrev.Click ' cil
        Me.Enabled = False
        sklVolano = 2
        dejLog.SaveLog(LogFileName, "Spuštěn číselník skladů - převodka.")
        ViewSklady.ShowIn(P2dSklad)
        dejLog.SaveLog(LogFileName, "Ukončen číselník skladů - převodka.")
    End Sub
    Private Sub CBSkladPrev_KeyUp(sender As Object, e As KeyEventArgs) Handles CBSkladPrev.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim hl As Integer = CBSkladPrev.FindString(CBSkladPrev.Text)
            CBSkladPrev.Text = ""
            If hl > -1 Then CBSkladPrev.SelectedIndex = hl
        End If
    End Sub
    Private Sub CBAdr_KeyUp(sender As Object, e As KeyEventArgs) Handles CBAdr.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim hl As Integer = CBAdr.FindString(CBAdr.Text)
            CBAdr.Text = ""
            If hl > -1 Then CBAdr.SelectedIndex = hl
        End If
    End Sub
    Private Sub ZavriAdresuDetail() Handles ViewAdresy.CloseForm
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' The address, cost-centre and order lookups disable the form, and their CloseForm handlers
    ''' enable it again.
    ''' </summary>
    Private Sub BAdresa_Click(sender As Object, e As EventArgs) Handles BAdresa.Click
        Me.Enabled = False
        ViewAdresy.ShowIn(P2dAdresa)
    End Sub
    Private Sub ZavriStredDetail() Handles ViewStred.CloseForm
        Me.Enabled = True
    End Sub
    Private Sub BStred_Click(sender As Object, e As EventArgs) Handles BStred.Click
        Me.Enabled = False
        ViewStred.ShowIn(P2dStred)
    End Sub
    Private Sub ZavriZakDetail() Handles ViewZak.CloseForm
        Me.Enabled = True
    End Sub
    Private Sub BZak_Click(sender As Object, e As EventArgs) Handles BZak.Click
        Me.Enabled = False
        ViewZak.ShowIn(P2dZakaz)
    End Sub
    ''' <summary>
    ''' Common error end of every loader step: it hides the progress window, logs and shows the
    ''' text, and restores the import parameters saved when listening was active. It then clears the
    ''' new-file and new-request flags and gives control back to the user.
    ''' </summary>
    Private Sub IsChyba(chyba As String)
        progress.Hide()
        dejLog.SaveLog(LogFileName, "Nahláčena chyba - " & chyba)
        messPJ.ShowIn("Chyba", chyba)
        If sledovani = True Then
            dejLog.SaveLog(LogFileName, "Vráceno původní nastavení parametrů importu.")
            nasl.SetOldParamImportu()
            sledovani = False
        End If
        newFile = False
        newPozadavek = False
        Me.Enabled = True
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Last step of the loading chain. Stock rows are kept and sent only when there are any. An
    ''' unattended stock run then closes the form. Otherwise, a pending external request restarts
    ''' listening; if device names were recorded, the import parameters are restored and the user is
    ''' warned that a reload may be needed; else completion is reported.
    ''' </summary>
    Private Sub NactiZas_dejData(ByVal seznamZas As List(Of PJK.NactiZasoby.DataZasoby), ByVal chyba As String, ByVal loadZas As Boolean) Handles NactiZas.DejData
        progress.Hide()
        If chyba.Equals(String.Empty) Then
            If seznamZas.Count > 0 Then
                ListZas = seznamZas
                dejLog.SaveLog(LogFileName, "Odeslání načtených zásob do Dropboxu.")
                SendFileToDB("zasoby", RowPoh.icZak)
            End If
            Me.Enabled = True
            If LoadZasoby = True Then
                dejLog.SaveLog(LogFileName, "Automatické načtení zásob dokončeno.")
                Me.Close()
            Else
                If newPozadavek = True Then
                    newPozadavek = False
                    dejLog.SaveLog(LogFileName, "Online naslouchání spuštěno.")
                    BNaslouchat.PerformClick()
                Else
                    Me.Activate()
                    If SaveNazZar.Count > 0 Then
                        dejLog.SaveLog(LogFileName, "Vráceno původní nastavení parametrů importu.")
                        nasl.SetOldParamImportu()
                        SaveNazZar.Clear()
                        dejLog.SaveLog(LogFileName, "Přednostně byly vyřízeny externí požadavky." & vbNewLine & "Je možné, že bude třaba provést požadované načtení znovu.")
                        messPJ.ShowIn("Chyba", "Přednostně byly vyřízeny externí požadavky." & vbNewLine & "Je možné, že bude třaba provést požadované načtení znovu.")
                    Else
                        dejLog.SaveLog(LogFileName, "Načtení dokončeno.")
                        messPJ.ShowIn("Info", "Načtení dokončeno.")
                    End If
                End If
            End If
        Else
            IsChyba(chyba)
        End If
    End Sub
    ''' <summary>
    ''' Headers and items are uploaded separately and only when non-empty, and the items file gets
    ''' the device name recorded for "servisy". The interactive chain continues with the stock load
    ''' for the warehouse or breakdown chosen in CBZasSkl.
    ''' </summary>
    Private Sub NactiSrv_DejData(ByVal result As Boolean, listServ As List(Of PJK.NactiServisy.RowServ), ByVal listServPol As List(Of PJK.NactiServisy.RowServPol), ByVal chyba As String) Handles NactiSrv.DejDataPol2
        If chyba.Equals(String.Empty) Then
            If listServ.Count > 0 Then
                dejLog.SaveLog(LogFileName, "Odeslání načtených hlaviček servisů do Dropboxu.")
                SendFileToDB("servisy", RowPoh.icZak)
            End If
            If listServPol.Count > 0 Then
                dejLog.SaveLog(LogFileName, "Odeslání načtených položek servisů do Dropboxu.")
                SendFileToDB("servisy_pol", RowPoh.icZak)
            End If
            If LoadServisy = True Then
                dejLog.SaveLog(LogFileName, "Automatické načtení servisů dokončeno.")
                ' Mono closes no disabled form, so the form is enabled first, as after "/zasoby".
                Me.Enabled = True
                Me.Close()
            Else
                Dim pom As String = "Načtení všech požadovaných dat."
                pom &= " - zásoby s EAN kódem"
                progress.LProgress.Text = pom
                dejLog.SaveLog(LogFileName, pom)
                NactiZas.DejZasoby(RowPoh, CBZasSkl.Text, ChbZasCleneni.Checked, ChBZasoby.Checked, LogFileName)
            End If
        Else
            IsChyba(chyba)
        End If
    End Sub
    ''' <summary>
    ''' Received orders are uploaded as header and item files. The interactive chain goes on to the
    ''' services, reading only records whose DatVyrizeno is null; ChBServ decides whether they are
    ''' loaded at all.
    ''' </summary>
    Private Sub NactiObj_dejData(chyba As String, ByVal seznamObj As List(Of PJK.NactiObj.RowObj), ByVal listObjPol As List(Of PJK.NactiObj.RowObjPol)) Handles NactiObj.DejData
        If chyba.Equals(String.Empty) Then
            If seznamObj.Count > 0 Then
                Me.ListObj = seznamObj
                dejLog.SaveLog(LogFileName, "Odeslání načtených hlaviček objednávekP do Dropboxu.")
                SendFileToDB("objp", RowPoh.icZak)
            End If
            If listObjPol.Count > 0 Then
                dejLog.SaveLog(LogFileName, "Odeslání načtených položek objednávekP do Dropboxu.")
                SendFileToDB("objp_pol", RowPoh.icZak)
            End If
            If LoadObjednavkyP = True Then
                dejLog.SaveLog(LogFileName, "Automatické načtení objednávekP dokončeno.")
                ' Mono closes no disabled form, so the form is enabled first, as after "/zasoby".
                Me.Enabled = True
                Me.Close()
            Else
                Dim pom As String = "Načtení všech požadovaných dat."
                pom &= " - servisy"
                progress.LProgress.Text = pom
                dejLog.SaveLog(LogFileName, pom)
                Dim autoservis As String = ""
                If ChBAutoservis.Checked Then autoservis = "autoservis"
                NactiSrv.Nacti(RowSql, autoservis, "DatVyrizeno is null", ChBServ.Checked, RowPoh.icZak)
            End If
        Else
            IsChyba(chyba)
        End If
    End Sub
    ''' <summary>
    ''' The cost-centre array is only kept, while the order array is also uploaded. The combos are
    ''' refilled before the received-order step, so new cost centres and orders show at once.
    ''' </summary>
    Private Sub NactiStr_Zak_DejData(p2dStr As Object, p2dZak As Object, chyba As String) Handles NactiStr_Zak.DejData
        If chyba = "" Then
            If IsNothing(p2dStr) = False Then P2dStred = p2dStr
            If IsNothing(p2dZak) = False Then
                P2dZakaz = p2dZak
                dejLog.SaveLog(LogFileName, "Odeslání načtených zakázek do Dropboxu.")
                SendFileToDB("zakazky", RowPoh.icZak)
            End If
            If LoadZakazky = True Then
                dejLog.SaveLog(LogFileName, "Automatické načtení zakázek dokončeno.")
                ' Mono closes no disabled form, so the form is enabled first, as after "/zasoby".
                Me.Enabled = True
                Me.Close()
            Else
                NactiComboBoxy()
                Dim pom As String = "Načtení všech požadovaných dat."
                pom &= " - objednávky"
                progress.LProgress.Text = pom
                dejLog.SaveLog(LogFileName, pom)
                ' The two flags pass whether received orders are wanted and whether completed ones
                ' are included.
                NactiObj.Nacti(RowPoh, ChBObj.Checked, False, ChBObjVyrizene.Checked)
            End If
        Else
            IsChyba(chyba)
        End If
    End Sub
    ''' <summary>
    ''' First completion in the chain. Warehouses are uploaded whenever the loader returns them;
    ''' addresses are only kept. The progress text then lists the cost centres and/or orders
    ''' requested for the next step.
    ''' </summary>
    Private Sub NactiAdrSkl_DejData(p2dAdr As Object, p2dSkl As Object, p2dCle As Object, chyba As String) Handles NactiAdrSkl.DejData
        If chyba = "" Then
            If IsNothing(p2dAdr) = False Then P2dAdresa = p2dAdr
            If IsNothing(p2dSkl) = False Then
                P2dSklad = p2dSkl
                dejLog.SaveLog(LogFileName, "Odeslání načtených skladů do Dropboxu.")
                SendFileToDB("sklady", RowPoh.icZak)
            End If
            If LoadSklady Then
                dejLog.SaveLog(LogFileName, "Automatické načtení skladů dokončeno.")
                ' Mono closes no disabled form, so the form is enabled first, as after "/zasoby".
                Me.Enabled = True
                Me.Close()
            Else
                Dim pom As String = "Načtení všech požadovaných dat."
                If ChBStr.Checked Then pom &= " - střediska"
                If ChBZak.Checked Then pom &= " - zakázky"
                progress.LProgress.Text = pom
                dejLog.SaveLog(LogFileName, pom)
                NactiStr_Zak.NactiStrZak(RowPoh, RowNast.MultiLicence, ChBStr.Checked, ChBZak.Checked, ChbZakUzav.Checked)
            End If
        Else
            IsChyba(chyba)
        End If
    End Sub
    ''' <summary>
    ''' Starts the interactive chain after the settings check passes. Outside listening mode it
    ''' saves the current import parameters, resets them and adds all requested documents before the
    ''' first loader runs; if no device names are recorded, the saved parameters are restored at
    ''' once through the Naslouchat form.
    ''' </summary>
    Private Sub BImpAPripDat_Click(sender As Object, e As EventArgs) Handles BImpAPripDat.Click
        Dim kontr As String = obslNast.KontrNastaveni(RowPoh, RowSql, RowNast)
        If kontr.Equals(String.Empty) Then
            Me.Enabled = False
            Dim pom As String = "Načtení všech požadovaných dat."
            dejLog.SaveLog(LogFileName, "Načtení všech požadovaných dat.")
            If sledovani = False Then
                nasl.SaveParamImportu()
                nasl.ResetParamImportu()
                nasl.AddAllPozDoc()
                If SaveNazZar.Count = 0 Then Naslouchat.SetOldParamImportu()
            End If
            If ChBAdresy.Checked Then pom &= " - adresy"
            If ChBSkl.Checked Then pom &= " - sklady"
            progress.ShowIn(ProgressBarStyle.Marquee, "Načtení dat", pom, "", "")
            dejLog.SaveLog(LogFileName, pom)
            ' The two checkbox values say whether addresses and warehouses are read; the
            ' unattended run in the Load handler passes False and True instead.
            NactiAdrSkl.NactiAdrSkl(RowPoh, ChBAdresy.Checked, ChBSkl.Checked, True, RowNast.MultiLicence)
        Else
            dejLog.SaveLog(LogFileName, "Nahláčena chyba - " & kontr)
            messPJ.ShowIn("Chyba", kontr)
            Me.Enabled = True
            Me.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Copies "&lt;current dir&gt;/data/[icZak_]typ.txt" to the Dropbox folder and overwrites any
    ''' older copy; a missing source file sends nothing. Example: typ "servisy_pol", icZak "12" and
    ''' a SaveNazZar pair ("servisy", "T1") read "data/12_servisy_pol.txt" and write
    ''' "&lt;path&gt;/Data/T1_servisy_pol.txt".
    ''' </summary>
    Private Sub SendFileToDB(ByVal typ As String, ByVal icZak As String)
        Dim path As String = Directory.GetCurrentDirectory & "/data/"
        If IsNothing(icZak) = False Then
            If icZak.Equals("") = False Then path &= icZak & "_"
        End If
        path &= typ & ".txt"

        If File.Exists(path) Then
            Dim pathDB As String = TBDBPath.Text
            ' "/Data" is appended only when the path does not already contain "Data" with that
            ' exact casing; the result of GetLomeno then follows.
            If pathDB.Contains("Data") = False Then pathDB &= "/Data"
            pathDB &= fWork.GetLomeno(pathDB)
            Dim pathDBT As String = pathDB
            Dim pomTyp = typ
            ' Item files ("_pol") share the device name of their header type, so both files of one
            ' document type get the same prefix.
            If typ.Contains("_pol") Then pomTyp = pomTyp.Replace("_pol", "")
            pathDBT &= GetNameZar(pomTyp, True)
            pathDBT &= typ & ".txt"
            ' Only the first line is rewritten. A line that parses as a date gets " - device"
            ' appended. Any other first line is kept, and a new line with the current date-time
            ' and device name goes in front of it. An empty source still creates an empty target
            ' file.
            Dim b As Boolean = True
            Using sr As New StreamReader(path)
                Using sw As New StreamWriter(pathDBT, False)
                    While Not sr.EndOfStream
                        Dim radek As String = sr.ReadLine
                        If b Then
                            Dim dat As Date = Nothing
                            If Date.TryParse(radek, dat) = False Then
                                sw.WriteLine(AddNazZar(dWork.GetDnesDateTime, GetNameZar(pomTyp, False)))
                                sw.WriteLine(radek)
                            Else
                                sw.WriteLine(AddNazZar(radek, GetNameZar(pomTyp, False)))
                            End If
                            b = False
                        Else
                            sw.WriteLine(radek)
                        End If
                    End While
                End Using
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Appends " - " and the device name to the date text; with an empty name the text is returned
    ''' unchanged.
    ''' </summary>
    Private Function AddNazZar(ByVal txtDate As String, ByVal pomTyp As String) As String
        If pomTyp <> "" Then
            txtDate &= " - " & pomTyp
        End If
        Return txtDate
    End Function
    ''' <summary>
    ''' Returns the device name of the first SaveNazZar entry whose Doklad equals typ exactly, with
    ''' a trailing "_" when podtrh is True, for use in file names. With no match it returns "", so
    ''' neither the file name nor the header line changes.
    ''' </summary>
    Private Function GetNameZar(ByVal typ As String, podtrh As Boolean) As String
        For Each polo In SaveNazZar
            If polo.Doklad.Equals(typ) Then
                Dim pom As String = polo.NazevZar
                If podtrh = True Then pom &= "_"
                Return pom
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Reloads the order list with or without closed orders to match the checkbox and rebuilds the
    ''' combos at once.
    ''' </summary>
    Private Sub ChbZakUzav_CheckedChanged(sender As Object, e As EventArgs) Handles ChbZakUzav.CheckedChanged
        P2dZakaz = NactiStr_Zak.NactiZak(RowPoh.icZak, ChbZakUzav.Checked)
        NactiComboBoxy()
    End Sub
    ''' <summary>
    ''' The stock warehouse combo switches between warehouse names and breakdown names, so it has to
    ''' be rebuilt.
    ''' </summary>
    Private Sub ChbZasCleneni_CheckedChanged(sender As Object, e As EventArgs) Handles ChbZasCleneni.CheckedChanged
        NactiComboBoxy()
    End Sub

    ''' <summary>
    ''' The price-group text box is usable only while card creation is checked; the Load handler
    ''' applies the same rule to the stored starting state.
    ''' </summary>
    Private Sub ChBZalozKarty_CheckedChanged(sender As Object, e As EventArgs) Handles ChBZalozKarty.CheckedChanged
        If ChBZalozKarty.Checked Then
            TBCenSkp.Enabled = True
        Else
            TBCenSkp.Enabled = False
        End If
    End Sub

End Class
