Namespace PJK
    ''' <summary>
    ''' A non-modal progress window with a text (LProgress) and a bar (PB).
    ''' </summary>
    Public Class Progress
        Inherits Form

        Public ReadOnly LProgress As New Label
        Public ReadOnly PB As New ProgressBar

        Public Sub New()
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            ControlBox = False
            ClientSize = New Size(420, 90)
            ' The label (y 10 to 50) and the bar (y 56 to 78) fit inside the 420 × 90 client area,
            ' with 12-pixel margins at both sides.
            LProgress.SetBounds(12, 10, 396, 40)
            PB.SetBounds(12, 56, 396, 22)
            Controls.Add(LProgress)
            Controls.Add(PB)
        End Sub

        ''' <summary>
        ''' Sets the bar's style, then shows the caption and text through the two-argument overload.
        ''' </summary>
        Public Sub ShowIn(styl As ProgressBarStyle, caption As String, text As String, text2 As String, text3 As String)
            PB.Style = styl
            ShowIn(caption, text)
        End Sub

        Public Sub ShowIn(caption As String, text As String)
            Me.Text = caption
            LProgress.Text = text
            ' The window is shown only when hidden, so repeated calls just update it, and Refresh
            ' repaints at once while the caller keeps working.
            If Not Visible Then Show()
            Refresh()
        End Sub
    End Class
End Namespace
