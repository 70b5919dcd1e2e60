Namespace PJK
    ''' <summary>
    ''' A message window: ShowIn shows it modal; MessagePJ(text, caption) sets the text of a window
    ''' that the caller shows and closes itself.
    ''' </summary>
    Public Class MessagePJ
        Inherits Form

        Private ReadOnly LText As New Label
        Private ReadOnly BOk As New Button

        Public Sub New()
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(420, 150)
            LText.SetBounds(12, 12, 396, 90)
            LText.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            BOk.Text = "OK"
            BOk.SetBounds(170, 112, 80, 28)
            BOk.Anchor = AnchorStyles.Bottom
            BOk.DialogResult = DialogResult.OK
            AcceptButton = BOk
            Controls.Add(LText)
            Controls.Add(BOk)
        End Sub

        ''' <summary>
        ''' Shows the text under the caption and waits until the window is closed. Called off the
        ''' thread of the open forms, it shows the window on that thread.
        ''' </summary>
        Public Sub ShowIn(caption As String, text As String)
            Dim hlavni As Form = If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
            If hlavni IsNot Nothing AndAlso hlavni.InvokeRequired Then
                hlavni.Invoke(New Action(Of String, String)(AddressOf ShowIn), caption, text)
                Return
            End If
            Dim okno As New MessagePJ
            okno.MessagePJ(text, caption)
            okno.BOk.Visible = True
            okno.ShowDialog()
            okno.Dispose()
        End Sub

        Public Sub MessagePJ(text As String, caption As String)
            Me.Text = caption
            LText.Text = text
            BOk.Visible = False
            LText.Refresh()
        End Sub
    End Class
End Namespace
