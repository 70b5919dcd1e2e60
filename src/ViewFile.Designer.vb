<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewFile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewFile))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RBZarizeni = New System.Windows.Forms.RadioButton()
        Me.RBDatum = New System.Windows.Forms.RadioButton()
        Me.BOk = New System.Windows.Forms.Button()
        Me.LPocFile = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TBHledej = New System.Windows.Forms.TextBox()
        Me.LVFile = New System.Windows.Forms.ListView()
        Me.BVse = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RBZarizeni)
        Me.GroupBox1.Controls.Add(Me.RBDatum)
        Me.GroupBox1.Location = New System.Drawing.Point(161, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 31)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hledat dle:"
        '
        'RBZarizeni
        '
        Me.RBZarizeni.AutoSize = True
        Me.RBZarizeni.Location = New System.Drawing.Point(74, 12)
        Me.RBZarizeni.Name = "RBZarizeni"
        Me.RBZarizeni.Size = New System.Drawing.Size(67, 17)
        Me.RBZarizeni.TabIndex = 27
        Me.RBZarizeni.TabStop = True
        Me.RBZarizeni.Text = "Zařízení"
        Me.RBZarizeni.UseVisualStyleBackColor = True
        '
        'RBDatum
        '
        Me.RBDatum.AutoSize = True
        Me.RBDatum.Location = New System.Drawing.Point(6, 12)
        Me.RBDatum.Name = "RBDatum"
        Me.RBDatum.Size = New System.Drawing.Size(62, 17)
        Me.RBDatum.TabIndex = 28
        Me.RBDatum.TabStop = True
        Me.RBDatum.Text = "Datumu"
        Me.RBDatum.UseVisualStyleBackColor = True
        '
        'BOk
        '
        Me.BOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BOk.Image = My.Resources.Resources.Ok_20px01
        Me.BOk.Location = New System.Drawing.Point(541, 267)
        Me.BOk.Name = "BOk"
        Me.BOk.Size = New System.Drawing.Size(75, 23)
        Me.BOk.TabIndex = 40
        Me.BOk.Text = "Ok"
        Me.BOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BOk.UseVisualStyleBackColor = True
        '
        'LPocFile
        '
        Me.LPocFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LPocFile.AutoSize = True
        Me.LPocFile.Location = New System.Drawing.Point(104, 264)
        Me.LPocFile.Name = "LPocFile"
        Me.LPocFile.Size = New System.Drawing.Size(48, 13)
        Me.LPocFile.TabIndex = 39
        Me.LPocFile.Text = "LPocFile"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 264)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Počet souborů:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Hledej"
        '
        'TBHledej
        '
        Me.TBHledej.Location = New System.Drawing.Point(55, 17)
        Me.TBHledej.Name = "TBHledej"
        Me.TBHledej.Size = New System.Drawing.Size(100, 20)
        Me.TBHledej.TabIndex = 35
        '
        'LVFile
        '
        Me.LVFile.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVFile.FullRowSelect = True
        Me.LVFile.HideSelection = False
        Me.LVFile.Location = New System.Drawing.Point(12, 43)
        Me.LVFile.Name = "LVFile"
        Me.LVFile.Size = New System.Drawing.Size(604, 218)
        Me.LVFile.TabIndex = 36
        Me.LVFile.UseCompatibleStateImageBehavior = False
        Me.LVFile.View = System.Windows.Forms.View.Details
        '
        'BVse
        '
        Me.BVse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BVse.Image = CType(resources.GetObject("BVse.Image"), System.Drawing.Image)
        Me.BVse.Location = New System.Drawing.Point(460, 267)
        Me.BVse.Name = "BVse"
        Me.BVse.Size = New System.Drawing.Size(75, 23)
        Me.BVse.TabIndex = 42
        Me.BVse.Text = "Vše"
        Me.BVse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BVse.UseVisualStyleBackColor = True
        '
        'ViewFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(628, 297)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BOk)
        Me.Controls.Add(Me.LPocFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TBHledej)
        Me.Controls.Add(Me.LVFile)
        Me.Controls.Add(Me.BVse)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ViewFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zvolte soubor pro zpracování"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RBZarizeni As RadioButton
    Friend WithEvents RBDatum As RadioButton
    Friend WithEvents BOk As Button
    Friend WithEvents LPocFile As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TBHledej As TextBox
    Friend WithEvents LVFile As ListView
    Friend WithEvents BVse As Button
End Class
