Namespace PJK
    ''' <summary>
    ''' The list of handheld users with their Pohoda logins (see CisUsersFunkce); each change is
    ''' saved at once.
    ''' </summary>
    Public Class CisUsers
        Inherits Form

        ''' <summary>
        ''' Raised after the window has been closed.
        ''' </summary>
        Public Event CloseForm()

        ''' <summary>
        ''' Rows are added in uzivatele order by Obnov, so SelectedIndices(0) indexes straight into
        ''' uzivatele; sorting or filtering the view would break that match.
        ''' </summary>
        Private ReadOnly LVUsers As New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False,
                                                       .HideSelection = False, .Bounds = New Rectangle(8, 8, 424, 186)}
        Private ReadOnly PPole As New Panel With {.Bounds = New Rectangle(8, 200, 424, 110)}
        Private ReadOnly TBJmeno, TBLogin, TBHeslo As TextBox
        ''' <summary>
        ''' The one Crypt used both to decrypt a selected password and to encrypt the typed one,
        ''' always with Application.ProductName as key and the miniCrypt variant.
        ''' </summary>
        Private ReadOnly crypt As New Crypt
        ''' <summary>
        ''' Rows of {name, login, encrypted password}, filled by ShowIn before the dialog opens and
        ''' shared by both handlers.
        ''' </summary>
        Private uzivatele As List(Of String())
        Private miniCrypt As Boolean

        Public Sub New()
            JakoDialog(Me, "Uživatelé", New Size(440, 360))
            LVUsers.Columns.Add("Uživatel (čtečka)", 200)
            LVUsers.Columns.Add("Login SW Pohoda", 200)
            AddHandler LVUsers.SelectedIndexChanged, AddressOf LVUsers_SelectedIndexChanged
            TBJmeno = PridejPole(PPole, "Uživatel (čtečka)", 0, 280)
            TBLogin = PridejPole(PPole, "Login SW Pohoda", 1, 280)
            TBHeslo = PridejPole(PPole, "Heslo SW Pohoda", 2, 280, True)
            Dim x As Integer = 8
            ' The buttons are laid out 108 px apart (100 wide plus an 8 px gap), at x = 8, 116,
            ' 224 and 332; their Text picks the action in Tlacitko_Click, so a caption change must
            ' match its Select Case.
            For Each tlacitko In {New Button With {.Text = "Přidat"}, New Button With {.Text = "Změnit"},
                                  New Button With {.Text = "Smazat"}, New Button With {.Text = "Zavřít", .DialogResult = DialogResult.Cancel}}
                tlacitko.Bounds = New Rectangle(x, 322, 100, 28)
                x += 108
                AddHandler tlacitko.Click, AddressOf Tlacitko_Click
                Controls.Add(tlacitko)
                ' Zavřít's Cancel result closes the modal dialog and makes Esc press it; its Click
                ' falls to Case Else and saves nothing.
                If tlacitko.DialogResult = DialogResult.Cancel Then CancelButton = tlacitko
            Next
            Controls.AddRange({LVUsers, PPole})
        End Sub

        ''' <summary>
        ''' Shows the list modal; passwords are encrypted in the variant miniCrypt chooses.
        ''' </summary>
        Public Sub ShowIn(miniCrypt As Boolean)
            Me.miniCrypt = miniCrypt
            uzivatele = CisUsersFunkce.NactiUzivatele
            ' The list is read fresh from the file each time ShowIn runs, so the view shows what
            ' is saved.
            Obnov()
            ShowDialog()
            RaiseEvent CloseForm()
        End Sub

        Private Sub Obnov()
            LVUsers.Items.Clear()
            For Each u In uzivatele
                LVUsers.Items.Add(New ListViewItem({u(0), u(1)}))
            Next
            ' Fields are emptied after every save, so the next entry starts blank until a row is
            ' selected.
            TBJmeno.Text = ""
            TBLogin.Text = ""
            TBHeslo.Text = ""
        End Sub

        Private Sub LVUsers_SelectedIndexChanged(sender As Object, e As EventArgs)
            ' Obnov's Items.Clear also raises this with no selection; returning keeps the fields
            ' empty.
            If LVUsers.SelectedIndices.Count = 0 Then Return
            Dim u As String() = uzivatele(LVUsers.SelectedIndices(0))
            TBJmeno.Text = u(0)
            TBLogin.Text = u(1)
            ' A password that does not decrypt with this key and variant comes back as "", leaving
            ' the field empty.
            TBHeslo.Text = crypt.DeCrypt(u(2), Application.ProductName, miniCrypt)
        End Sub

        Private Sub Tlacitko_Click(sender As Object, e As EventArgs)
            Dim vybrany As Integer = If(LVUsers.SelectedIndices.Count > 0, LVUsers.SelectedIndices(0), -1)
            ' The row is built before the action is known. An empty password encrypts to "".
            Dim u As String() = {TBJmeno.Text.Trim, TBLogin.Text.Trim, crypt.EnCrypt(TBHeslo.Text, Application.ProductName, miniCrypt)}
            Select Case CType(sender, Button).Text
                Case "Přidat"
                    If u(0) = "" Then Return
                    ' Přidat replaces any user of the same name, ignoring case: adding "Jana"
                    ' while "jana" exists removes the old row and appends the new one at the end.
                    uzivatele.RemoveAll(Function(x) String.Equals(x(0), u(0), StringComparison.OrdinalIgnoreCase))
                    uzivatele.Add(u)
                Case "Změnit"
                    If u(0) = "" OrElse vybrany < 0 Then Return
                    ' Změnit overwrites the selected row in place, name included, so a renamed
                    ' user keeps its position.
                    uzivatele(vybrany) = u
                Case "Smazat"
                    If vybrany < 0 Then Return
                    uzivatele.RemoveAt(vybrany)
                Case Else
                    Return
            End Select
            ' Only reached after a change; every early Return and Case Else leave the file
            ' untouched.
            CisUsersFunkce.UlozUzivatele(uzivatele)
            Obnov()
        End Sub
    End Class
End Namespace
