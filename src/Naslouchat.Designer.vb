<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Naslouchat
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Naslouchat))
        Me.BKonec = New PJControls.PJButton()
        Me.LSledovat = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'BKonec
        '
        Me.BKonec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BKonec.BackColor = System.Drawing.Color.Tomato
        Me.BKonec.BottomShadow = 4
        Me.BKonec.EndShadow = 4
        Me.BKonec.FlatAppearance.BorderSize = 0
        Me.BKonec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BKonec.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BKonec.Location = New System.Drawing.Point(382, 160)
        Me.BKonec.Name = "BKonec"
        Me.BKonec.NewBorderColor = System.Drawing.Color.Black
        Me.BKonec.NewBorderSize = 1
        Me.BKonec.Radius = 10
        Me.BKonec.Shadow = True
        Me.BKonec.Size = New System.Drawing.Size(108, 38)
        Me.BKonec.StartShadow = 0
        Me.BKonec.TabIndex = 4
        Me.BKonec.Text = "Ukončit"
        Me.BKonec.TopShadow = 0
        Me.BKonec.UseVisualStyleBackColor = False
        '
        'LSledovat
        '
        Me.LSledovat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LSledovat.Location = New System.Drawing.Point(-1, 11)
        Me.LSledovat.Name = "LSledovat"
        Me.LSledovat.Size = New System.Drawing.Size(501, 145)
        Me.LSledovat.TabIndex = 3
        Me.LSledovat.Text = "Probíhá on-line sledování"
        Me.LSledovat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Naslouchat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PaleGreen
        Me.ClientSize = New System.Drawing.Size(499, 208)
        Me.Controls.Add(Me.BKonec)
        Me.Controls.Add(Me.LSledovat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Naslouchat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Naslouchám ..."
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BKonec As PJControls.PJButton
    Friend WithEvents LSledovat As Label
End Class
