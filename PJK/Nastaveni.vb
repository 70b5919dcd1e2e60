Namespace PJK
    ''' <summary>
    ''' The settings dialog: the accounting program's folder, ICO, database, user and password, the
    ''' SQL login and the switches; OK saves nastav.txt and nastav.ini (see ZpracNast).
    ''' </summary>
    Partial Public Class Nastaveni
        Inherits Form

        ''' <summary>
        ''' Raised after the dialog has been closed (with OK or without).
        ''' </summary>
        Public Event CloseForm()

        ''' <summary>
        ''' The SQL group starts at 186, six pixels under the bottom of this group (8 + 172).
        ''' </summary>
        Private ReadOnly GBPohoda As New GroupBox With {.Text = "SW Pohoda", .Bounds = New Rectangle(8, 8, 464, 172)}
        Private ReadOnly GBSql As New GroupBox With {.Text = "SQL server", .Bounds = New Rectangle(8, 186, 464, 140)}
        ''' <summary>
        ''' Top is set only in ShowIn, either 8 under the SQL group or in its place when that group
        ''' is hidden.
        ''' </summary>
        Private ReadOnly PDole As New Panel With {.Size = New Size(464, 110), .Left = 8}
        ''' <summary>
        ''' These are assigned once in New by PridejPole, which ReadOnly fields allow inside the
        ''' constructor.
        ''' </summary>
        Private ReadOnly TBPath, TBIco, TBDatabase, TBUziv, TBHeslo, TBServer, TBLogin, TBSqlHeslo As TextBox
        ''' <summary>
        ''' Set on the SQL group's row 3 (y 22 + 3 × 28 = 106, here 108), at x 130 in line with the
        ''' text boxes.
        ''' </summary>
        Private ReadOnly ChBNoMicrosoft As New CheckBox With {.Text = "Přihlášení SQL účtem (ne účtem Windows)", .Bounds = New Rectangle(130, 108, 320, 22)}
        Private ReadOnly ChBNevyzadovatZalohu As New CheckBox With {.Text = "Nevyžadovat zálohu při importu", .Bounds = New Rectangle(0, 0, 440, 22)}
        Private ReadOnly ChBAutoAktualizace As New CheckBox With {.Text = "Automatická aktualizace", .Bounds = New Rectangle(0, 24, 440, 22)}
        Private ReadOnly ChBMiniCrypt As New CheckBox With {.Text = "Jednoduché šifrování hesel", .Bounds = New Rectangle(0, 48, 440, 22)}
        Private ReadOnly BOk As New Button With {.Text = "OK", .Bounds = New Rectangle(280, 78, 86, 28)}
        Private ReadOnly BStorno As New Button With {.Text = "Storno", .Bounds = New Rectangle(376, 78, 86, 28), .DialogResult = DialogResult.Cancel}
        Private ReadOnly FBD As New FolderBrowserDialog With {.Description = "Adresář SW Pohoda (s pohoda.exe)"}
        ''' <summary>
        ''' This comes from ShowIn, and BOk_Click reads the values the dialog does not edit from it,
        ''' so ShowIn must run before OK can save.
        ''' </summary>
        Private nast As RowNast
        Private logFile As String
        Private ReadOnly dejLog As New DejLog

        Public Sub New()
            ' The 450 height is only a start; ShowIn resizes the dialog to fit the panel.
            JakoDialog(Me, "Nastavení", New Size(480, 450))
            ' A width of 282 puts the box at 130 to 412, which leaves room for the "..." button at
            ' 418.
            TBPath = PridejPole(GBPohoda, "Adresář SW Pohoda", 0, 282)
            Dim BPath As New Button With {.Text = "...", .Bounds = New Rectangle(418, 21, 36, 23)}
            AddHandler BPath.Click, AddressOf BPath_Click
            GBPohoda.Controls.Add(BPath)
            TBIco = PridejPole(GBPohoda, "IČO", 1)
            TBDatabase = PridejPole(GBPohoda, "Databáze", 2)
            TBUziv = PridejPole(GBPohoda, "Uživatel", 3)
            ' Rows 0 to 4 take y from 22 to 134, so the last box ends at 157, inside the group's
            ' 172 height.
            TBHeslo = PridejPole(GBPohoda, "Heslo", 4, heslo:=True)
            TBServer = PridejPole(GBSql, "Server", 0)
            TBLogin = PridejPole(GBSql, "Login", 1)
            TBSqlHeslo = PridejPole(GBSql, "Heslo", 2, heslo:=True)
            GBSql.Controls.Add(ChBNoMicrosoft)
            PDole.Controls.AddRange({ChBNevyzadovatZalohu, ChBAutoAktualizace, ChBMiniCrypt, BOk, BStorno})
            AddHandler BOk.Click, AddressOf BOk_Click
            ' BOk has no DialogResult, so Enter or a click only runs BOk_Click, and the dialog
            ' closes only once that handler sets DialogResult after a good save.
            AcceptButton = BOk
            ' BStorno's Cancel result, like Esc, closes the dialog without saving anything.
            CancelButton = BStorno
            Controls.AddRange({GBPohoda, GBSql, PDole})
        End Sub

        ''' <summary>
        ''' Shows the dialog modal, filled from the rows; the SQL group is hidden when
        ''' rowNast.SkrytSQL. The three switches are not used by this dialog.
        ''' </summary>
        Public Sub ShowIn(b1 As Boolean, b2 As Boolean, b3 As Boolean, rowPoh As Konstanty.RowPohoda,
                          rowSql As SqlWork.RowSqlLogin, rowNast As RowNast, logFile As String)
            nast = rowNast
            Me.logFile = logFile
            TBPath.Text = rowPoh.pathPohoda
            TBIco.Text = rowPoh.icZak
            TBDatabase.Text = rowPoh.database
            TBUziv.Text = rowPoh.nameUziv
            TBHeslo.Text = rowPoh.passUziv
            ChBNevyzadovatZalohu.Checked = rowPoh.nevyzadovatZalohu
            ChBAutoAktualizace.Checked = rowPoh.autoAktualizace
            TBServer.Text = rowSql.ServerName
            TBLogin.Text = rowSql.NameLogin
            TBSqlHeslo.Text = rowSql.PassLogin
            ChBNoMicrosoft.Checked = rowSql.NoMicrosoft
            ChBMiniCrypt.Checked = rowNast.MiniCrypt
            GBSql.Visible = Not rowNast.SkrytSQL
            ' With the SQL group shown, Top = 326 + 8 = 334 and the height is 334 + 110 + 8 = 452.
            ' With it hidden, Top = 186 and the height is 304.
            PDole.Top = If(rowNast.SkrytSQL, GBSql.Top, GBSql.Bottom + 8)
            ClientSize = New Size(480, PDole.Bottom + 8)
            ShowDialog()
            ' This runs after ShowDialog returns, whichever button closed it.
            RaiseEvent CloseForm()
        End Sub

        Private Sub BPath_Click(sender As Object, e As EventArgs)
            ' The browser opens at the folder already typed in.
            FBD.SelectedPath = TBPath.Text
            If FBD.ShowDialog(Me) = DialogResult.OK Then TBPath.Text = FBD.SelectedPath
        End Sub

        Private Sub BOk_Click(sender As Object, e As EventArgs)
            Dim zpracNast As New ZpracNast
            Try
                ' The order of the values in both lists sets their positions in the files. The ICO
                ' and both passwords are saved only through SaveIni, not here.
                zpracNast.SaveNast("nastav.txt", New List(Of String) From {
                    TBPath.Text, TBServer.Text, TBDatabase.Text, TBLogin.Text, TBUziv.Text,
                    ChBNoMicrosoft.Checked.ToString, ChBNevyzadovatZalohu.Checked.ToString,
                    ChBAutoAktualizace.Checked.ToString, ChBMiniCrypt.Checked.ToString})
                With nast
                    ' Apart from the ICO and passwords, every value here comes from nast
                    ' unchanged. The two empty strings keep their positions, and the MiniCrypt
                    ' check box is passed as SaveIni's switch.
                    zpracNast.SaveIni(New List(Of String) From {
                        TBIco.Text, TBSqlHeslo.Text, TBHeslo.Text, .EditSabl.ToString, .DatPlatnosti,
                        .PlatNeomezovat.ToString, .SkrytSQL.ToString, .PovolitZalKarty.ToString,
                        .PocZarizeni.ToString, .Vytvoreno, .MultiLicence.ToString, "", "",
                        .PassNastaveni, .HidePassNastaveni.ToString}, ChBMiniCrypt.Checked)
                End With
                dejLog.SaveLog(logFile, "Uloženo nastavení (nastav.txt a nastav.ini).")
            Catch ex As Exception
                dejLog.SaveLogChyba(logFile, "Uložení nastavení: " & ex.Message)
                ' Returning without setting DialogResult keeps the dialog open with the entered
                ' values, so OK can be tried again.
                Call New MessagePJ().ShowIn("Chyba", "Nastavení se nepodařilo uložit: " & ex.Message)
                Return
            End Try
            ' Setting DialogResult ends ShowDialog in ShowIn, which then raises CloseForm.
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>
    ''' Building the dialogs in code.
    ''' </summary>
    Friend Module Formulare
        ''' <summary>
        ''' A fixed dialog in the middle of the screen, without a taskbar button.
        ''' </summary>
        Friend Sub JakoDialog(f As Form, titulek As String, velikost As Size)
            f.Text = titulek
            f.StartPosition = FormStartPosition.CenterScreen
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.MinimizeBox = False
            f.MaximizeBox = False
            f.ShowInTaskbar = False
            ' ClientSize leaves out the border and caption, so the size given is the area free for
            ' controls.
            f.ClientSize = velikost
        End Sub

        ''' <summary>
        ''' A label and a text box on the given row of a container.
        ''' </summary>
        Friend Function PridejPole(kam As Control, popis As String, radek As Integer, Optional sirka As Integer = 320,
                                   Optional heslo As Boolean = False) As TextBox
            ' Rows are 28 pixels apart, so row 2 sits at y = 78. The label goes 3 pixels lower to
            ' line up with the box text.
            Dim y As Integer = 22 + radek * 28
            ' The label spans x 10 to 130, where the text box starts.
            kam.Controls.Add(New Label With {.Text = popis, .Bounds = New Rectangle(10, y + 3, 120, 20)})
            Dim pole As New TextBox With {.Bounds = New Rectangle(130, y, sirka, 23)}
            If heslo Then pole.PasswordChar = "*"c
            kam.Controls.Add(pole)
            Return pole
        End Function
    End Module
End Namespace
