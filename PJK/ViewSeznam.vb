Namespace PJK
    ''' <summary>
    ''' Common window of the detail lists: a ListView of a 2-D array p2d(column, item), column 0 the
    ''' ID, column 1 the text, further columns shown too. Closing hides the window, so it can be
    ''' shown again, and raises CloseForm.
    ''' </summary>
    Public MustInherit Class ViewSeznam
        Inherits Form

        ''' <summary>
        ''' Raised when the window has been closed.
        ''' </summary>
        Public Event CloseForm()

        Protected ReadOnly LV As New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False,
                                                    .HideSelection = False, .Dock = DockStyle.Fill}
        Protected ReadOnly PTlacitka As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40,
                                                                  .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
        Private ReadOnly nazevSloupce As String

        Protected Sub New(titulek As String, nazevSloupce As String)
            Text = titulek
            Me.nazevSloupce = nazevSloupce
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            MinimizeBox = False
            ClientSize = New Size(600, 450)
            Dim BZavrit As New Button With {.Text = "Zavřít", .Size = New Size(90, 28), .DialogResult = DialogResult.Cancel}
            AddHandler BZavrit.Click, Sub() Close()
            PTlacitka.Controls.Add(BZavrit)
            CancelButton = BZavrit
            AddHandler LV.DoubleClick, Sub() Vyber()
            Controls.Add(LV)
            Controls.Add(PTlacitka)
            Naplnit(Nothing)
        End Sub

        ''' <summary>
        ''' Fills the list from p2d (Nothing shows it empty) and shows the window (non-modal).
        ''' </summary>
        Public Sub ShowIn(p2d As Object)
            Naplnit(p2d)
            If Not Visible Then Show()
            Activate()
        End Sub

        Private Sub Naplnit(p2d As Object)
            Dim pole As Array = TryCast(p2d, Array)
            If pole IsNot Nothing AndAlso pole.Rank <> 2 Then pole = Nothing
            LV.BeginUpdate()
            LV.Items.Clear()
            LV.Columns.Clear()
            LV.Columns.Add("ID", 80)
            LV.Columns.Add(nazevSloupce, 260)
            If pole IsNot Nothing Then
                For j As Integer = 2 To pole.GetLength(0) - 1
                    LV.Columns.Add("", 150)
                Next
                For i As Integer = 0 To pole.GetLength(1) - 1
                    If pole.GetLength(0) < 2 OrElse CStr(pole.GetValue(1, i)) = "" Then Continue For
                    Dim radek(pole.GetLength(0) - 1) As String
                    For j As Integer = 0 To radek.Length - 1
                        radek(j) = CStr(pole.GetValue(j, i))
                    Next
                    LV.Items.Add(New ListViewItem(radek))
                Next
            End If
            LV.EndUpdate()
        End Sub

        ''' <summary>
        ''' The text (column 1) of the selected row, "" when none is selected.
        ''' </summary>
        Protected Function Vybrany() As String
            If LV.SelectedItems.Count = 0 Then Return ""
            Return LV.SelectedItems(0).SubItems(1).Text
        End Function

        ''' <summary>
        ''' A pick in the list (double click); the plain lists do nothing.
        ''' </summary>
        Protected Overridable Sub Vyber()
        End Sub

        ''' <summary>
        ''' Mono's ShowDialog disables every open form, this one too when it was shown (and hidden)
        ''' before; the dialog enables itself again.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible AndAlso Modal AndAlso Not Enabled Then Enabled = True
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If e.Cancel OrElse e.CloseReason <> CloseReason.UserClosing Then Return
            If Not Modal Then
                e.Cancel = True
                Hide()
            End If
            RaiseEvent CloseForm()
        End Sub
    End Class
End Namespace
