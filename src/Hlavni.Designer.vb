<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Hlavni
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Hlavni))
        Me.BKontrData = New PJControls.PJButton()
        Me.BNacteniDat = New PJControls.PJButton()
        Me.ChBAutoservis = New System.Windows.Forms.CheckBox()
        Me.BExpData = New PJControls.PJButton()
        Me.ChbZakUzav = New System.Windows.Forms.CheckBox()
        Me.TBIntNote = New PJControls.PJTextBox()
        Me.BNastaveni = New PJControls.PJButton()
        Me.BUzivatele = New PJControls.PJButton()
        Me.ChBAdresy = New System.Windows.Forms.CheckBox()
        Me.ChBStr = New System.Windows.Forms.CheckBox()
        Me.ChBObjVyrizene = New System.Windows.Forms.CheckBox()
        Me.ChBZak = New System.Windows.Forms.CheckBox()
        Me.ChBServ = New System.Windows.Forms.CheckBox()
        Me.ChBSkl = New System.Windows.Forms.CheckBox()
        Me.BImpAPripDat = New PJControls.PJButton()
        Me.ChBObj = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ChbZasCleneni = New System.Windows.Forms.CheckBox()
        Me.ChBZalozKarty = New System.Windows.Forms.CheckBox()
        Me.ChBZpracZarPostupne = New System.Windows.Forms.CheckBox()
        Me.ChBZasoby = New System.Windows.Forms.CheckBox()
        Me.TBCenSkp = New PJControls.PJTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ChBArchiv = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CBZasSkl = New PJControls.PJComboBox()
        Me.BSkladZ = New PJControls.PJButton()
        Me.BKonec = New PJControls.PJButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BZak = New PJControls.PJButton()
        Me.CBSklad = New PJControls.PJComboBox()
        Me.CBZak = New PJControls.PJComboBox()
        Me.LOdb = New System.Windows.Forms.Label()
        Me.BStred = New PJControls.PJButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBStred = New PJControls.PJComboBox()
        Me.ChBBezAdr = New System.Windows.Forms.CheckBox()
        Me.BAdresa = New PJControls.PJButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CBAdr = New PJControls.PJComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CBSkladPrev = New PJControls.PJComboBox()
        Me.ChBKontrSkl = New System.Windows.Forms.CheckBox()
        Me.BSkladPrev = New PJControls.PJButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.BSklad = New PJControls.PJButton()
        Me.TBDPH2 = New PJControls.PJTextBox()
        Me.TBDPH1 = New PJControls.PJTextBox()
        Me.TBDPH3 = New PJControls.PJTextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Poznamka = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Skladzdroj = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Soubor = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Nazev = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Id = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Kod = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Mnozstvi = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EAN = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Agenda = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Skladcil = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LVData = New System.Windows.Forms.ListView()
        Me.BNaslouchat = New PJControls.PJButton()
        Me.BObnova = New PJControls.PJButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.BPathSReader = New PJControls.PJButton()
        Me.LDBPath = New System.Windows.Forms.Label()
        Me.TBDBPath = New System.Windows.Forms.TextBox()
        Me.PSReader = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ChBAutomat = New System.Windows.Forms.CheckBox()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PSReader.SuspendLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BKontrData
        '
        Me.BKontrData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BKontrData.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BKontrData.BottomShadow = 4
        Me.BKontrData.EndShadow = 4
        Me.BKontrData.FlatAppearance.BorderSize = 0
        Me.BKontrData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BKontrData.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BKontrData.Location = New System.Drawing.Point(1024, 641)
        Me.BKontrData.Name = "BKontrData"
        Me.BKontrData.NewBorderColor = System.Drawing.Color.Black
        Me.BKontrData.NewBorderSize = 1
        Me.BKontrData.Radius = 10
        Me.BKontrData.Shadow = True
        Me.BKontrData.Size = New System.Drawing.Size(140, 36)
        Me.BKontrData.StartShadow = 0
        Me.BKontrData.TabIndex = 61
        Me.BKontrData.Text = "Kontrola dat"
        Me.BKontrData.TopShadow = 0
        Me.BKontrData.UseVisualStyleBackColor = False
        '
        'BNacteniDat
        '
        Me.BNacteniDat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNacteniDat.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BNacteniDat.BottomShadow = 4
        Me.BNacteniDat.EndShadow = 4
        Me.BNacteniDat.FlatAppearance.BorderSize = 0
        Me.BNacteniDat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BNacteniDat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BNacteniDat.Location = New System.Drawing.Point(844, 641)
        Me.BNacteniDat.Name = "BNacteniDat"
        Me.BNacteniDat.NewBorderColor = System.Drawing.Color.Black
        Me.BNacteniDat.NewBorderSize = 1
        Me.BNacteniDat.Radius = 10
        Me.BNacteniDat.Shadow = True
        Me.BNacteniDat.Size = New System.Drawing.Size(140, 36)
        Me.BNacteniDat.StartShadow = 0
        Me.BNacteniDat.TabIndex = 60
        Me.BNacteniDat.Text = "Načtení dat"
        Me.BNacteniDat.TopShadow = 0
        Me.BNacteniDat.UseVisualStyleBackColor = False
        '
        'ChBAutoservis
        '
        Me.ChBAutoservis.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChBAutoservis.AutoSize = True
        Me.ChBAutoservis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBAutoservis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChBAutoservis.Location = New System.Drawing.Point(716, 47)
        Me.ChBAutoservis.Margin = New System.Windows.Forms.Padding(1)
        Me.ChBAutoservis.Name = "ChBAutoservis"
        Me.ChBAutoservis.Size = New System.Drawing.Size(89, 20)
        Me.ChBAutoservis.TabIndex = 54
        Me.ChBAutoservis.Text = "Autoservis"
        Me.ChBAutoservis.UseVisualStyleBackColor = True
        '
        'BExpData
        '
        Me.BExpData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BExpData.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BExpData.BottomShadow = 4
        Me.BExpData.EndShadow = 4
        Me.BExpData.FlatAppearance.BorderSize = 0
        Me.BExpData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BExpData.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BExpData.Location = New System.Drawing.Point(844, 683)
        Me.BExpData.Name = "BExpData"
        Me.BExpData.NewBorderColor = System.Drawing.Color.Black
        Me.BExpData.NewBorderSize = 1
        Me.BExpData.Radius = 10
        Me.BExpData.Shadow = True
        Me.BExpData.Size = New System.Drawing.Size(140, 36)
        Me.BExpData.StartShadow = 0
        Me.BExpData.TabIndex = 59
        Me.BExpData.Text = "Odeslání dat"
        Me.BExpData.TopShadow = 0
        Me.BExpData.UseVisualStyleBackColor = False
        '
        'ChbZakUzav
        '
        Me.ChbZakUzav.AutoSize = True
        Me.ChbZakUzav.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChbZakUzav.ForeColor = System.Drawing.Color.White
        Me.ChbZakUzav.Location = New System.Drawing.Point(30, 95)
        Me.ChbZakUzav.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ChbZakUzav.Name = "ChbZakUzav"
        Me.ChbZakUzav.Size = New System.Drawing.Size(116, 19)
        Me.ChbZakUzav.TabIndex = 33
        Me.ChbZakUzav.Text = "Včetně uzavřeno"
        Me.ChbZakUzav.UseVisualStyleBackColor = True
        '
        'TBIntNote
        '
        Me.TBIntNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBIntNote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBIntNote.BottomShadow = 2
        Me.TBIntNote.EndShadow = 2
        Me.TBIntNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TBIntNote.Location = New System.Drawing.Point(9, 690)
        Me.TBIntNote.Name = "TBIntNote"
        Me.TBIntNote.NewBorderColor = System.Drawing.Color.Navy
        Me.TBIntNote.Radius = 5
        Me.TBIntNote.Shadow = True
        Me.TBIntNote.Size = New System.Drawing.Size(829, 23)
        Me.TBIntNote.StartShadow = 3
        Me.TBIntNote.TabIndex = 57
        Me.TBIntNote.TopShadow = 3
        '
        'BNastaveni
        '
        Me.BNastaveni.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNastaveni.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BNastaveni.BottomShadow = 4
        Me.BNastaveni.EndShadow = 4
        Me.BNastaveni.FlatAppearance.BorderSize = 0
        Me.BNastaveni.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BNastaveni.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BNastaveni.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BNastaveni.Image = My.Resources.Resources.kolo04
        Me.BNastaveni.Location = New System.Drawing.Point(698, 11)
        Me.BNastaveni.Name = "BNastaveni"
        Me.BNastaveni.NewBorderColor = System.Drawing.Color.Black
        Me.BNastaveni.NewBorderSize = 1
        Me.BNastaveni.Radius = 10
        Me.BNastaveni.Shadow = True
        Me.BNastaveni.Size = New System.Drawing.Size(140, 32)
        Me.BNastaveni.StartShadow = 0
        Me.BNastaveni.TabIndex = 56
        Me.BNastaveni.Text = "Nastavení"
        Me.BNastaveni.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BNastaveni.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BNastaveni.TopShadow = 0
        Me.BNastaveni.UseVisualStyleBackColor = False
        '
        'BUzivatele
        '
        Me.BUzivatele.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BUzivatele.BackColor = System.Drawing.Color.PowderBlue
        Me.BUzivatele.BottomShadow = 4
        Me.BUzivatele.EndShadow = 4
        Me.BUzivatele.FlatAppearance.BorderSize = 0
        Me.BUzivatele.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BUzivatele.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BUzivatele.Location = New System.Drawing.Point(552, 10)
        Me.BUzivatele.Name = "BUzivatele"
        Me.BUzivatele.NewBorderColor = System.Drawing.Color.Black
        Me.BUzivatele.NewBorderSize = 1
        Me.BUzivatele.Radius = 10
        Me.BUzivatele.Shadow = True
        Me.BUzivatele.Size = New System.Drawing.Size(140, 32)
        Me.BUzivatele.StartShadow = 0
        Me.BUzivatele.TabIndex = 55
        Me.BUzivatele.Text = "Uživatelé"
        Me.BUzivatele.TopShadow = 0
        Me.BUzivatele.UseVisualStyleBackColor = False
        '
        'ChBAdresy
        '
        Me.ChBAdresy.AutoSize = True
        Me.ChBAdresy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBAdresy.ForeColor = System.Drawing.Color.White
        Me.ChBAdresy.Location = New System.Drawing.Point(13, 27)
        Me.ChBAdresy.Margin = New System.Windows.Forms.Padding(10, 10, 3, 3)
        Me.ChBAdresy.Name = "ChBAdresy"
        Me.ChBAdresy.Size = New System.Drawing.Size(69, 20)
        Me.ChBAdresy.TabIndex = 30
        Me.ChBAdresy.Text = "Adresy"
        Me.ChBAdresy.UseVisualStyleBackColor = True
        '
        'ChBStr
        '
        Me.ChBStr.AutoSize = True
        Me.ChBStr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBStr.ForeColor = System.Drawing.Color.White
        Me.ChBStr.Location = New System.Drawing.Point(153, 27)
        Me.ChBStr.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ChBStr.Name = "ChBStr"
        Me.ChBStr.Size = New System.Drawing.Size(83, 20)
        Me.ChBStr.TabIndex = 32
        Me.ChBStr.Text = "Střediska"
        Me.ChBStr.UseVisualStyleBackColor = True
        '
        'ChBObjVyrizene
        '
        Me.ChBObjVyrizene.AutoSize = True
        Me.ChBObjVyrizene.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBObjVyrizene.ForeColor = System.Drawing.Color.White
        Me.ChBObjVyrizene.Location = New System.Drawing.Point(170, 95)
        Me.ChBObjVyrizene.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ChBObjVyrizene.Name = "ChBObjVyrizene"
        Me.ChBObjVyrizene.Size = New System.Drawing.Size(110, 19)
        Me.ChBObjVyrizene.TabIndex = 16
        Me.ChBObjVyrizene.Text = "Včetně vyřízeno"
        Me.ChBObjVyrizene.UseVisualStyleBackColor = True
        '
        'ChBZak
        '
        Me.ChBZak.AutoSize = True
        Me.ChBZak.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBZak.ForeColor = System.Drawing.Color.White
        Me.ChBZak.Location = New System.Drawing.Point(13, 71)
        Me.ChBZak.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ChBZak.Name = "ChBZak"
        Me.ChBZak.Size = New System.Drawing.Size(77, 20)
        Me.ChBZak.TabIndex = 31
        Me.ChBZak.Text = "Zakázky"
        Me.ChBZak.UseVisualStyleBackColor = True
        '
        'ChBServ
        '
        Me.ChBServ.AutoSize = True
        Me.ChBServ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBServ.ForeColor = System.Drawing.Color.White
        Me.ChBServ.Location = New System.Drawing.Point(153, 49)
        Me.ChBServ.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ChBServ.Name = "ChBServ"
        Me.ChBServ.Size = New System.Drawing.Size(71, 20)
        Me.ChBServ.TabIndex = 21
        Me.ChBServ.Text = "Servisy"
        Me.ChBServ.UseVisualStyleBackColor = True
        '
        'ChBSkl
        '
        Me.ChBSkl.AutoSize = True
        Me.ChBSkl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBSkl.ForeColor = System.Drawing.Color.White
        Me.ChBSkl.Location = New System.Drawing.Point(13, 49)
        Me.ChBSkl.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ChBSkl.Name = "ChBSkl"
        Me.ChBSkl.Size = New System.Drawing.Size(68, 20)
        Me.ChBSkl.TabIndex = 22
        Me.ChBSkl.Text = "Sklady"
        Me.ChBSkl.UseVisualStyleBackColor = True
        '
        'BImpAPripDat
        '
        Me.BImpAPripDat.BackColor = System.Drawing.Color.Yellow
        Me.BImpAPripDat.BottomShadow = 4
        Me.BImpAPripDat.EndShadow = 4
        Me.BImpAPripDat.FlatAppearance.BorderSize = 0
        Me.BImpAPripDat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BImpAPripDat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BImpAPripDat.ForeColor = System.Drawing.Color.Black
        Me.BImpAPripDat.Location = New System.Drawing.Point(13, 330)
        Me.BImpAPripDat.Name = "BImpAPripDat"
        Me.BImpAPripDat.NewBorderColor = System.Drawing.Color.Black
        Me.BImpAPripDat.NewBorderSize = 1
        Me.BImpAPripDat.Radius = 10
        Me.BImpAPripDat.Shadow = True
        Me.BImpAPripDat.Size = New System.Drawing.Size(200, 38)
        Me.BImpAPripDat.StartShadow = 0
        Me.BImpAPripDat.TabIndex = 29
        Me.BImpAPripDat.Text = "Aktualizovat ze SW Pohoda"
        Me.BImpAPripDat.TopShadow = 0
        Me.BImpAPripDat.UseVisualStyleBackColor = False
        '
        'ChBObj
        '
        Me.ChBObj.AutoSize = True
        Me.ChBObj.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBObj.ForeColor = System.Drawing.Color.White
        Me.ChBObj.Location = New System.Drawing.Point(153, 71)
        Me.ChBObj.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ChBObj.Name = "ChBObj"
        Me.ChBObj.Size = New System.Drawing.Size(99, 20)
        Me.ChBObj.TabIndex = 23
        Me.ChBObj.Text = "Objednávky"
        Me.ChBObj.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.SteelBlue
        Me.GroupBox2.Controls.Add(Me.ChbZakUzav)
        Me.GroupBox2.Controls.Add(Me.ChBAdresy)
        Me.GroupBox2.Controls.Add(Me.ChBStr)
        Me.GroupBox2.Controls.Add(Me.ChBObjVyrizene)
        Me.GroupBox2.Controls.Add(Me.ChBZak)
        Me.GroupBox2.Controls.Add(Me.ChBServ)
        Me.GroupBox2.Controls.Add(Me.ChBSkl)
        Me.GroupBox2.Controls.Add(Me.BImpAPripDat)
        Me.GroupBox2.Controls.Add(Me.ChBObj)
        Me.GroupBox2.Controls.Add(Me.ChbZasCleneni)
        Me.GroupBox2.Controls.Add(Me.ChBZalozKarty)
        Me.GroupBox2.Controls.Add(Me.ChBZpracZarPostupne)
        Me.GroupBox2.Controls.Add(Me.ChBZasoby)
        Me.GroupBox2.Controls.Add(Me.TBCenSkp)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.ChBArchiv)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.CBZasSkl)
        Me.GroupBox2.Controls.Add(Me.BSkladZ)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(844, 257)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 378)
        Me.GroupBox2.TabIndex = 70
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import a příprava dat ze SW Pohoda do zařízení"
        '
        'ChbZasCleneni
        '
        Me.ChbZasCleneni.AutoSize = True
        Me.ChbZasCleneni.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChbZasCleneni.ForeColor = System.Drawing.Color.White
        Me.ChbZasCleneni.Location = New System.Drawing.Point(30, 190)
        Me.ChbZasCleneni.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ChbZasCleneni.Name = "ChbZasCleneni"
        Me.ChbZasCleneni.Size = New System.Drawing.Size(142, 19)
        Me.ChbZasCleneni.TabIndex = 28
        Me.ChbZasCleneni.Text = "Použít členění skladů"
        Me.ChbZasCleneni.UseVisualStyleBackColor = True
        '
        'ChBZalozKarty
        '
        Me.ChBZalozKarty.AutoSize = True
        Me.ChBZalozKarty.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBZalozKarty.ForeColor = System.Drawing.Color.White
        Me.ChBZalozKarty.Location = New System.Drawing.Point(13, 215)
        Me.ChBZalozKarty.Name = "ChBZalozKarty"
        Me.ChBZalozKarty.Size = New System.Drawing.Size(226, 20)
        Me.ChBZalozKarty.TabIndex = 22
        Me.ChBZalozKarty.Text = "Založit karty pro nenalezené kódy"
        Me.ChBZalozKarty.UseVisualStyleBackColor = True
        '
        'ChBZpracZarPostupne
        '
        Me.ChBZpracZarPostupne.AutoSize = True
        Me.ChBZpracZarPostupne.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBZpracZarPostupne.ForeColor = System.Drawing.Color.White
        Me.ChBZpracZarPostupne.Location = New System.Drawing.Point(13, 299)
        Me.ChBZpracZarPostupne.Name = "ChBZpracZarPostupne"
        Me.ChBZpracZarPostupne.Size = New System.Drawing.Size(209, 20)
        Me.ChBZpracZarPostupne.TabIndex = 25
        Me.ChBZpracZarPostupne.Text = "Zpracovávat zařízení postupně"
        Me.ChBZpracZarPostupne.UseVisualStyleBackColor = True
        '
        'ChBZasoby
        '
        Me.ChBZasoby.AutoSize = True
        Me.ChBZasoby.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBZasoby.ForeColor = System.Drawing.Color.White
        Me.ChBZasoby.Location = New System.Drawing.Point(13, 121)
        Me.ChBZasoby.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ChBZasoby.Name = "ChBZasoby"
        Me.ChBZasoby.Size = New System.Drawing.Size(72, 20)
        Me.ChBZasoby.TabIndex = 25
        Me.ChBZasoby.Text = "Zásoby"
        Me.ChBZasoby.UseVisualStyleBackColor = True
        '
        'TBCenSkp
        '
        Me.TBCenSkp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBCenSkp.BottomShadow = 2
        Me.TBCenSkp.EndShadow = 2
        Me.TBCenSkp.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TBCenSkp.Location = New System.Drawing.Point(136, 241)
        Me.TBCenSkp.Name = "TBCenSkp"
        Me.TBCenSkp.NewBorderColor = System.Drawing.Color.Navy
        Me.TBCenSkp.Radius = 5
        Me.TBCenSkp.Shadow = True
        Me.TBCenSkp.Size = New System.Drawing.Size(100, 23)
        Me.TBCenSkp.StartShadow = 3
        Me.TBCenSkp.TabIndex = 26
        Me.TBCenSkp.TopShadow = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.SystemColors.Control
        Me.Label8.Location = New System.Drawing.Point(10, 141)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(277, 15)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Import zásob je možné omezit na konkrétní sklad "
        '
        'ChBArchiv
        '
        Me.ChBArchiv.AutoSize = True
        Me.ChBArchiv.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBArchiv.ForeColor = System.Drawing.Color.White
        Me.ChBArchiv.Location = New System.Drawing.Point(13, 273)
        Me.ChBArchiv.Name = "ChBArchiv"
        Me.ChBArchiv.Size = New System.Drawing.Size(232, 20)
        Me.ChBArchiv.TabIndex = 24
        Me.ChBArchiv.Text = "Přesouvat stažená data do archivu"
        Me.ChBArchiv.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(26, 244)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(94, 15)
        Me.Label18.TabIndex = 21
        Me.Label18.Text = "Cenová skupina"
        '
        'CBZasSkl
        '
        Me.CBZasSkl.BottomShadow = 2
        Me.CBZasSkl.EndShadow = 2
        Me.CBZasSkl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CBZasSkl.FormattingEnabled = True
        Me.CBZasSkl.Location = New System.Drawing.Point(13, 162)
        Me.CBZasSkl.Name = "CBZasSkl"
        Me.CBZasSkl.NewBorderColor = System.Drawing.Color.Navy
        Me.CBZasSkl.NewButtonColor = System.Drawing.Color.CornflowerBlue
        Me.CBZasSkl.Radius = 5
        Me.CBZasSkl.Shadow = True
        Me.CBZasSkl.Size = New System.Drawing.Size(134, 24)
        Me.CBZasSkl.StartShadow = 3
        Me.CBZasSkl.TabIndex = 27
        Me.CBZasSkl.TopShadow = 3
        '
        'BSkladZ
        '
        Me.BSkladZ.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BSkladZ.BottomShadow = 4
        Me.BSkladZ.EndShadow = 4
        Me.BSkladZ.FlatAppearance.BorderSize = 0
        Me.BSkladZ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BSkladZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BSkladZ.ForeColor = System.Drawing.Color.Black
        Me.BSkladZ.Location = New System.Drawing.Point(153, 157)
        Me.BSkladZ.Name = "BSkladZ"
        Me.BSkladZ.NewBorderColor = System.Drawing.Color.Black
        Me.BSkladZ.NewBorderSize = 1
        Me.BSkladZ.Radius = 10
        Me.BSkladZ.Shadow = True
        Me.BSkladZ.Size = New System.Drawing.Size(59, 32)
        Me.BSkladZ.StartShadow = 0
        Me.BSkladZ.TabIndex = 26
        Me.BSkladZ.Text = "Detail"
        Me.BSkladZ.TopShadow = 0
        Me.BSkladZ.UseVisualStyleBackColor = False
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
        Me.BKonec.Image = My.Resources.Resources.konec03
        Me.BKonec.Location = New System.Drawing.Point(1024, 683)
        Me.BKonec.Name = "BKonec"
        Me.BKonec.NewBorderColor = System.Drawing.Color.Black
        Me.BKonec.NewBorderSize = 1
        Me.BKonec.Radius = 10
        Me.BKonec.Shadow = True
        Me.BKonec.Size = New System.Drawing.Size(140, 36)
        Me.BKonec.StartShadow = 0
        Me.BKonec.TabIndex = 58
        Me.BKonec.Text = "Konec"
        Me.BKonec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BKonec.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BKonec.TopShadow = 0
        Me.BKonec.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(452, 13)
        Me.Label2.TabIndex = 71
        Me.Label2.Text = "Parametry: /zasoby (může být i) sklad:01 | /zakazky | /servisy | /objednavkyp | /s" & _
    "klady | /online"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.Control
        Me.Label7.Location = New System.Drawing.Point(10, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 15)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "(Založení karet)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.Control
        Me.Label3.Location = New System.Drawing.Point(10, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 15)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "(Inventura)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.SteelBlue
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.BZak)
        Me.GroupBox1.Controls.Add(Me.CBSklad)
        Me.GroupBox1.Controls.Add(Me.CBZak)
        Me.GroupBox1.Controls.Add(Me.LOdb)
        Me.GroupBox1.Controls.Add(Me.BStred)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CBStred)
        Me.GroupBox1.Controls.Add(Me.ChBBezAdr)
        Me.GroupBox1.Controls.Add(Me.BAdresa)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.CBAdr)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CBSkladPrev)
        Me.GroupBox1.Controls.Add(Me.ChBKontrSkl)
        Me.GroupBox1.Controls.Add(Me.BSkladPrev)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.BSklad)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(844, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 237)
        Me.GroupBox1.TabIndex = 69
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Pro data ze zařízení do SW Pohoda"
        '
        'BZak
        '
        Me.BZak.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BZak.BottomShadow = 4
        Me.BZak.EndShadow = 4
        Me.BZak.FlatAppearance.BorderSize = 0
        Me.BZak.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BZak.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BZak.ForeColor = System.Drawing.Color.Black
        Me.BZak.Location = New System.Drawing.Point(254, 196)
        Me.BZak.Name = "BZak"
        Me.BZak.NewBorderColor = System.Drawing.Color.Black
        Me.BZak.NewBorderSize = 1
        Me.BZak.Radius = 10
        Me.BZak.Shadow = True
        Me.BZak.Size = New System.Drawing.Size(59, 32)
        Me.BZak.StartShadow = 0
        Me.BZak.TabIndex = 42
        Me.BZak.Text = "Detail"
        Me.BZak.TopShadow = 0
        Me.BZak.UseVisualStyleBackColor = False
        '
        'CBSklad
        '
        Me.CBSklad.BottomShadow = 2
        Me.CBSklad.EndShadow = 2
        Me.CBSklad.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CBSklad.FormattingEnabled = True
        Me.CBSklad.Location = New System.Drawing.Point(115, 20)
        Me.CBSklad.Name = "CBSklad"
        Me.CBSklad.NewBorderColor = System.Drawing.Color.Navy
        Me.CBSklad.NewButtonColor = System.Drawing.Color.CornflowerBlue
        Me.CBSklad.Radius = 5
        Me.CBSklad.Shadow = True
        Me.CBSklad.Size = New System.Drawing.Size(134, 24)
        Me.CBSklad.StartShadow = 3
        Me.CBSklad.TabIndex = 34
        Me.CBSklad.TopShadow = 3
        '
        'CBZak
        '
        Me.CBZak.BottomShadow = 2
        Me.CBZak.EndShadow = 2
        Me.CBZak.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CBZak.FormattingEnabled = True
        Me.CBZak.Location = New System.Drawing.Point(115, 200)
        Me.CBZak.Name = "CBZak"
        Me.CBZak.NewBorderColor = System.Drawing.Color.Navy
        Me.CBZak.NewButtonColor = System.Drawing.Color.CornflowerBlue
        Me.CBZak.Radius = 5
        Me.CBZak.Shadow = True
        Me.CBZak.Size = New System.Drawing.Size(134, 24)
        Me.CBZak.StartShadow = 3
        Me.CBZak.TabIndex = 41
        Me.CBZak.TopShadow = 3
        '
        'LOdb
        '
        Me.LOdb.AutoSize = True
        Me.LOdb.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LOdb.ForeColor = System.Drawing.SystemColors.Control
        Me.LOdb.Location = New System.Drawing.Point(7, 114)
        Me.LOdb.Name = "LOdb"
        Me.LOdb.Size = New System.Drawing.Size(45, 15)
        Me.LOdb.TabIndex = 8
        Me.LOdb.Text = "Adresa"
        '
        'BStred
        '
        Me.BStred.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BStred.BottomShadow = 4
        Me.BStred.EndShadow = 4
        Me.BStred.FlatAppearance.BorderSize = 0
        Me.BStred.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BStred.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BStred.ForeColor = System.Drawing.Color.Black
        Me.BStred.Location = New System.Drawing.Point(254, 158)
        Me.BStred.Name = "BStred"
        Me.BStred.NewBorderColor = System.Drawing.Color.Black
        Me.BStred.NewBorderSize = 1
        Me.BStred.Radius = 10
        Me.BStred.Shadow = True
        Me.BStred.Size = New System.Drawing.Size(59, 32)
        Me.BStred.StartShadow = 0
        Me.BStred.TabIndex = 40
        Me.BStred.Text = "Detail"
        Me.BStred.TopShadow = 0
        Me.BStred.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(10, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Výchozí sklad"
        '
        'CBStred
        '
        Me.CBStred.BottomShadow = 2
        Me.CBStred.EndShadow = 2
        Me.CBStred.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CBStred.FormattingEnabled = True
        Me.CBStred.Location = New System.Drawing.Point(115, 162)
        Me.CBStred.Name = "CBStred"
        Me.CBStred.NewBorderColor = System.Drawing.Color.Navy
        Me.CBStred.NewButtonColor = System.Drawing.Color.CornflowerBlue
        Me.CBStred.Radius = 5
        Me.CBStred.Shadow = True
        Me.CBStred.Size = New System.Drawing.Size(134, 24)
        Me.CBStred.StartShadow = 3
        Me.CBStred.TabIndex = 39
        Me.CBStred.TopShadow = 3
        '
        'ChBBezAdr
        '
        Me.ChBBezAdr.AutoSize = True
        Me.ChBBezAdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBBezAdr.ForeColor = System.Drawing.SystemColors.Control
        Me.ChBBezAdr.Location = New System.Drawing.Point(115, 137)
        Me.ChBBezAdr.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ChBBezAdr.Name = "ChBBezAdr"
        Me.ChBBezAdr.Size = New System.Drawing.Size(161, 19)
        Me.ChBBezAdr.TabIndex = 11
        Me.ChBBezAdr.Text = "Doklady bez adresy (P,V)"
        Me.ChBBezAdr.UseVisualStyleBackColor = True
        '
        'BAdresa
        '
        Me.BAdresa.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BAdresa.BottomShadow = 4
        Me.BAdresa.EndShadow = 4
        Me.BAdresa.FlatAppearance.BorderSize = 0
        Me.BAdresa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BAdresa.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BAdresa.ForeColor = System.Drawing.Color.Black
        Me.BAdresa.Location = New System.Drawing.Point(254, 105)
        Me.BAdresa.Name = "BAdresa"
        Me.BAdresa.NewBorderColor = System.Drawing.Color.Black
        Me.BAdresa.NewBorderSize = 1
        Me.BAdresa.Radius = 10
        Me.BAdresa.Shadow = True
        Me.BAdresa.Size = New System.Drawing.Size(59, 32)
        Me.BAdresa.StartShadow = 0
        Me.BAdresa.TabIndex = 38
        Me.BAdresa.Text = "Detail"
        Me.BAdresa.TopShadow = 0
        Me.BAdresa.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(7, 205)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 15)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Zakázka"
        '
        'CBAdr
        '
        Me.CBAdr.BottomShadow = 2
        Me.CBAdr.EndShadow = 2
        Me.CBAdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CBAdr.FormattingEnabled = True
        Me.CBAdr.Location = New System.Drawing.Point(115, 109)
        Me.CBAdr.Name = "CBAdr"
        Me.CBAdr.NewBorderColor = System.Drawing.Color.Navy
        Me.CBAdr.NewButtonColor = System.Drawing.Color.CornflowerBlue
        Me.CBAdr.Radius = 5
        Me.CBAdr.Shadow = True
        Me.CBAdr.Size = New System.Drawing.Size(134, 24)
        Me.CBAdr.StartShadow = 3
        Me.CBAdr.TabIndex = 37
        Me.CBAdr.TopShadow = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.Control
        Me.Label4.Location = New System.Drawing.Point(7, 167)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 15)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Středisko"
        '
        'CBSkladPrev
        '
        Me.CBSkladPrev.BottomShadow = 2
        Me.CBSkladPrev.EndShadow = 2
        Me.CBSkladPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CBSkladPrev.FormattingEnabled = True
        Me.CBSkladPrev.Location = New System.Drawing.Point(115, 71)
        Me.CBSkladPrev.Name = "CBSkladPrev"
        Me.CBSkladPrev.NewBorderColor = System.Drawing.Color.Navy
        Me.CBSkladPrev.NewButtonColor = System.Drawing.Color.CornflowerBlue
        Me.CBSkladPrev.Radius = 5
        Me.CBSkladPrev.Shadow = True
        Me.CBSkladPrev.Size = New System.Drawing.Size(134, 24)
        Me.CBSkladPrev.StartShadow = 3
        Me.CBSkladPrev.TabIndex = 36
        Me.CBSkladPrev.TopShadow = 3
        '
        'ChBKontrSkl
        '
        Me.ChBKontrSkl.AutoSize = True
        Me.ChBKontrSkl.ForeColor = System.Drawing.SystemColors.Control
        Me.ChBKontrSkl.Location = New System.Drawing.Point(115, 48)
        Me.ChBKontrSkl.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.ChBKontrSkl.Name = "ChBKontrSkl"
        Me.ChBKontrSkl.Size = New System.Drawing.Size(156, 19)
        Me.ChBKontrSkl.TabIndex = 19
        Me.ChBKontrSkl.Text = "Použít sklad při kontrole"
        Me.ChBKontrSkl.UseVisualStyleBackColor = True
        '
        'BSkladPrev
        '
        Me.BSkladPrev.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BSkladPrev.BottomShadow = 4
        Me.BSkladPrev.EndShadow = 4
        Me.BSkladPrev.FlatAppearance.BorderSize = 0
        Me.BSkladPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BSkladPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BSkladPrev.ForeColor = System.Drawing.Color.Black
        Me.BSkladPrev.Location = New System.Drawing.Point(254, 67)
        Me.BSkladPrev.Name = "BSkladPrev"
        Me.BSkladPrev.NewBorderColor = System.Drawing.Color.Black
        Me.BSkladPrev.NewBorderSize = 1
        Me.BSkladPrev.Radius = 10
        Me.BSkladPrev.Shadow = True
        Me.BSkladPrev.Size = New System.Drawing.Size(59, 32)
        Me.BSkladPrev.StartShadow = 0
        Me.BSkladPrev.TabIndex = 35
        Me.BSkladPrev.Text = "Detail"
        Me.BSkladPrev.TopShadow = 0
        Me.BSkladPrev.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.Control
        Me.Label11.Location = New System.Drawing.Point(4, 76)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(106, 15)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Sklad cíl převodka"
        '
        'BSklad
        '
        Me.BSklad.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BSklad.BottomShadow = 4
        Me.BSklad.EndShadow = 4
        Me.BSklad.FlatAppearance.BorderSize = 0
        Me.BSklad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BSklad.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BSklad.ForeColor = System.Drawing.Color.Black
        Me.BSklad.Location = New System.Drawing.Point(255, 16)
        Me.BSklad.Name = "BSklad"
        Me.BSklad.NewBorderColor = System.Drawing.Color.Black
        Me.BSklad.NewBorderSize = 1
        Me.BSklad.Radius = 10
        Me.BSklad.Shadow = True
        Me.BSklad.Size = New System.Drawing.Size(59, 32)
        Me.BSklad.StartShadow = 0
        Me.BSklad.TabIndex = 34
        Me.BSklad.Text = "Detail"
        Me.BSklad.TopShadow = 0
        Me.BSklad.UseVisualStyleBackColor = False
        '
        'TBDPH2
        '
        Me.TBDPH2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBDPH2.BottomShadow = 2
        Me.TBDPH2.EndShadow = 2
        Me.TBDPH2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TBDPH2.Location = New System.Drawing.Point(304, 28)
        Me.TBDPH2.Name = "TBDPH2"
        Me.TBDPH2.NewBorderColor = System.Drawing.Color.Navy
        Me.TBDPH2.Radius = 5
        Me.TBDPH2.Shadow = True
        Me.TBDPH2.Size = New System.Drawing.Size(63, 23)
        Me.TBDPH2.StartShadow = 3
        Me.TBDPH2.TabIndex = 68
        Me.TBDPH2.TopShadow = 3
        '
        'TBDPH1
        '
        Me.TBDPH1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBDPH1.BottomShadow = 2
        Me.TBDPH1.EndShadow = 2
        Me.TBDPH1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TBDPH1.Location = New System.Drawing.Point(235, 28)
        Me.TBDPH1.Name = "TBDPH1"
        Me.TBDPH1.NewBorderColor = System.Drawing.Color.Navy
        Me.TBDPH1.Radius = 5
        Me.TBDPH1.Shadow = True
        Me.TBDPH1.Size = New System.Drawing.Size(63, 23)
        Me.TBDPH1.StartShadow = 3
        Me.TBDPH1.TabIndex = 67
        Me.TBDPH1.TopShadow = 3
        '
        'TBDPH3
        '
        Me.TBDPH3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBDPH3.BottomShadow = 2
        Me.TBDPH3.EndShadow = 2
        Me.TBDPH3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TBDPH3.Location = New System.Drawing.Point(166, 28)
        Me.TBDPH3.Name = "TBDPH3"
        Me.TBDPH3.NewBorderColor = System.Drawing.Color.Navy
        Me.TBDPH3.Radius = 5
        Me.TBDPH3.Shadow = True
        Me.TBDPH3.Size = New System.Drawing.Size(63, 23)
        Me.TBDPH3.StartShadow = 3
        Me.TBDPH3.TabIndex = 66
        Me.TBDPH3.TopShadow = 3
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label15.Location = New System.Drawing.Point(304, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 16)
        Me.Label15.TabIndex = 65
        Me.Label15.Text = "plná"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label14.Location = New System.Drawing.Point(235, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 16)
        Me.Label14.TabIndex = 64
        Me.Label14.Text = "2 snížená"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label13.Location = New System.Drawing.Point(166, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 16)
        Me.Label13.TabIndex = 63
        Me.Label13.Text = "1 snížená"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label12.Location = New System.Drawing.Point(83, 31)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 16)
        Me.Label12.TabIndex = 62
        Me.Label12.Text = "Sazby DPH"
        '
        'Poznamka
        '
        Me.Poznamka.Text = "Poznámka"
        Me.Poznamka.Width = 200
        '
        'Skladzdroj
        '
        Me.Skladzdroj.Text = "Sklad zdroj"
        Me.Skladzdroj.Width = 100
        '
        'Soubor
        '
        Me.Soubor.Text = "Soubor"
        Me.Soubor.Width = 230
        '
        'Nazev
        '
        Me.Nazev.Text = "Název"
        Me.Nazev.Width = 200
        '
        'Id
        '
        Me.Id.Text = "Id"
        '
        'Kod
        '
        Me.Kod.Text = "Kód"
        Me.Kod.Width = 100
        '
        'Mnozstvi
        '
        Me.Mnozstvi.Text = "ks"
        Me.Mnozstvi.Width = 40
        '
        'EAN
        '
        Me.EAN.Text = "EAN"
        Me.EAN.Width = 100
        '
        'Agenda
        '
        Me.Agenda.Text = "Agenda"
        Me.Agenda.Width = 80
        '
        'Skladcil
        '
        Me.Skladcil.Text = "Sklad cíl"
        Me.Skladcil.Width = 100
        '
        'LVData
        '
        Me.LVData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Agenda, Me.EAN, Me.Mnozstvi, Me.Kod, Me.Id, Me.Nazev, Me.Soubor, Me.Skladzdroj, Me.Skladcil, Me.Poznamka})
        Me.LVData.HideSelection = False
        Me.LVData.Location = New System.Drawing.Point(9, 70)
        Me.LVData.Name = "LVData"
        Me.LVData.Size = New System.Drawing.Size(829, 489)
        Me.LVData.TabIndex = 48
        Me.LVData.TabStop = False
        Me.LVData.UseCompatibleStateImageBehavior = False
        Me.LVData.View = System.Windows.Forms.View.Details
        '
        'BNaslouchat
        '
        Me.BNaslouchat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNaslouchat.BackColor = System.Drawing.Color.GreenYellow
        Me.BNaslouchat.BottomShadow = 4
        Me.BNaslouchat.EndShadow = 4
        Me.BNaslouchat.FlatAppearance.BorderSize = 0
        Me.BNaslouchat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BNaslouchat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BNaslouchat.Location = New System.Drawing.Point(118, 6)
        Me.BNaslouchat.Name = "BNaslouchat"
        Me.BNaslouchat.NewBorderColor = System.Drawing.Color.Black
        Me.BNaslouchat.NewBorderSize = 1
        Me.BNaslouchat.Radius = 10
        Me.BNaslouchat.Shadow = True
        Me.BNaslouchat.Size = New System.Drawing.Size(135, 38)
        Me.BNaslouchat.StartShadow = 0
        Me.BNaslouchat.TabIndex = 17
        Me.BNaslouchat.Text = "On-line sledování"
        Me.BNaslouchat.TopShadow = 0
        Me.BNaslouchat.UseVisualStyleBackColor = False
        '
        'BObnova
        '
        Me.BObnova.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BObnova.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BObnova.BottomShadow = 4
        Me.BObnova.EndShadow = 4
        Me.BObnova.FlatAppearance.BorderSize = 0
        Me.BObnova.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BObnova.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BObnova.Location = New System.Drawing.Point(59, 49)
        Me.BObnova.Name = "BObnova"
        Me.BObnova.NewBorderColor = System.Drawing.Color.Black
        Me.BObnova.NewBorderSize = 1
        Me.BObnova.Radius = 10
        Me.BObnova.Shadow = True
        Me.BObnova.Size = New System.Drawing.Size(194, 38)
        Me.BObnova.StartShadow = 0
        Me.BObnova.TabIndex = 16
        Me.BObnova.Text = "Obnova souboru z archivu"
        Me.BObnova.TopShadow = 0
        Me.BObnova.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.Olive
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.BNaslouchat)
        Me.Panel3.Controls.Add(Me.BObnova)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Location = New System.Drawing.Point(576, 565)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(262, 102)
        Me.Panel3.TabIndex = 53
        Me.Panel3.TabStop = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.Control
        Me.Label10.Location = New System.Drawing.Point(3, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Další funkce"
        '
        'BPathSReader
        '
        Me.BPathSReader.BackColor = System.Drawing.Color.CornflowerBlue
        Me.BPathSReader.BottomShadow = 4
        Me.BPathSReader.EndShadow = 4
        Me.BPathSReader.FlatAppearance.BorderSize = 0
        Me.BPathSReader.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BPathSReader.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BPathSReader.Location = New System.Drawing.Point(3, 49)
        Me.BPathSReader.Name = "BPathSReader"
        Me.BPathSReader.NewBorderColor = System.Drawing.Color.Black
        Me.BPathSReader.NewBorderSize = 1
        Me.BPathSReader.Radius = 10
        Me.BPathSReader.Shadow = True
        Me.BPathSReader.Size = New System.Drawing.Size(123, 38)
        Me.BPathSReader.StartShadow = 0
        Me.BPathSReader.TabIndex = 28
        Me.BPathSReader.Text = "Vyberte cestu"
        Me.BPathSReader.TopShadow = 0
        Me.BPathSReader.UseVisualStyleBackColor = False
        '
        'LDBPath
        '
        Me.LDBPath.AutoSize = True
        Me.LDBPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LDBPath.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.LDBPath.Location = New System.Drawing.Point(3, 4)
        Me.LDBPath.Name = "LDBPath"
        Me.LDBPath.Size = New System.Drawing.Size(501, 16)
        Me.LDBPath.TabIndex = 27
        Me.LDBPath.Text = "Cesta do adresáře aplikace SReader - Dropbox (např. C:\Dropbox\Apps\SReader)"
        '
        'TBDBPath
        '
        Me.TBDBPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBDBPath.Location = New System.Drawing.Point(3, 23)
        Me.TBDBPath.Name = "TBDBPath"
        Me.TBDBPath.Size = New System.Drawing.Size(556, 20)
        Me.TBDBPath.TabIndex = 2
        '
        'PSReader
        '
        Me.PSReader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PSReader.BackColor = System.Drawing.Color.SteelBlue
        Me.PSReader.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PSReader.Controls.Add(Me.BPathSReader)
        Me.PSReader.Controls.Add(Me.LDBPath)
        Me.PSReader.Controls.Add(Me.TBDBPath)
        Me.PSReader.Location = New System.Drawing.Point(9, 565)
        Me.PSReader.Name = "PSReader"
        Me.PSReader.Size = New System.Drawing.Size(566, 102)
        Me.PSReader.TabIndex = 52
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label6.Location = New System.Drawing.Point(11, 670)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(166, 16)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "Interní poznánka k dokladu"
        '
        'ChBAutomat
        '
        Me.ChBAutomat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChBAutomat.AutoSize = True
        Me.ChBAutomat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ChBAutomat.Location = New System.Drawing.Point(552, 46)
        Me.ChBAutomat.Margin = New System.Windows.Forms.Padding(1)
        Me.ChBAutomat.Name = "ChBAutomat"
        Me.ChBAutomat.Size = New System.Drawing.Size(162, 20)
        Me.ChBAutomat.TabIndex = 49
        Me.ChBAutomat.Text = "Zpracovat automaticky"
        Me.ChBAutomat.UseVisualStyleBackColor = True
        '
        'Logo
        '
        Me.Logo.Image = My.Resources.Resources.logo_draralio_30x60pix
        Me.Logo.Location = New System.Drawing.Point(9, 10)
        Me.Logo.Name = "Logo"
        Me.Logo.Size = New System.Drawing.Size(68, 33)
        Me.Logo.TabIndex = 50
        Me.Logo.TabStop = False
        '
        'Hlavni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(1170, 729)
        Me.Controls.Add(Me.BKontrData)
        Me.Controls.Add(Me.BNacteniDat)
        Me.Controls.Add(Me.ChBAutoservis)
        Me.Controls.Add(Me.BExpData)
        Me.Controls.Add(Me.TBIntNote)
        Me.Controls.Add(Me.BNastaveni)
        Me.Controls.Add(Me.BUzivatele)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.BKonec)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TBDPH2)
        Me.Controls.Add(Me.TBDPH1)
        Me.Controls.Add(Me.TBDPH3)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.LVData)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PSReader)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ChBAutomat)
        Me.Controls.Add(Me.Logo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Hlavni"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "draraLio Small reader v8.3"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.PSReader.ResumeLayout(False)
        Me.PSReader.PerformLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BKontrData As PJControls.PJButton
    Friend WithEvents BNacteniDat As PJControls.PJButton
    Friend WithEvents ChBAutoservis As CheckBox
    Friend WithEvents BExpData As PJControls.PJButton
    Friend WithEvents ChbZakUzav As CheckBox
    Friend WithEvents TBIntNote As PJControls.PJTextBox
    Friend WithEvents BNastaveni As PJControls.PJButton
    Friend WithEvents BUzivatele As PJControls.PJButton
    Friend WithEvents ChBAdresy As CheckBox
    Friend WithEvents ChBStr As CheckBox
    Friend WithEvents ChBObjVyrizene As CheckBox
    Friend WithEvents ChBZak As CheckBox
    Friend WithEvents ChBServ As CheckBox
    Friend WithEvents ChBSkl As CheckBox
    Friend WithEvents BImpAPripDat As PJControls.PJButton
    Friend WithEvents ChBObj As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ChbZasCleneni As CheckBox
    Friend WithEvents ChBZalozKarty As CheckBox
    Friend WithEvents ChBZpracZarPostupne As CheckBox
    Friend WithEvents ChBZasoby As CheckBox
    Friend WithEvents TBCenSkp As PJControls.PJTextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents ChBArchiv As CheckBox
    Friend WithEvents Label18 As Label
    Friend WithEvents CBZasSkl As PJControls.PJComboBox
    Friend WithEvents BSkladZ As PJControls.PJButton
    Friend WithEvents BKonec As PJControls.PJButton
    Friend WithEvents Label2 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents BZak As PJControls.PJButton
    Friend WithEvents CBSklad As PJControls.PJComboBox
    Friend WithEvents CBZak As PJControls.PJComboBox
    Friend WithEvents LOdb As Label
    Friend WithEvents BStred As PJControls.PJButton
    Friend WithEvents Label1 As Label
    Friend WithEvents CBStred As PJControls.PJComboBox
    Friend WithEvents ChBBezAdr As CheckBox
    Friend WithEvents BAdresa As PJControls.PJButton
    Friend WithEvents Label5 As Label
    Friend WithEvents CBAdr As PJControls.PJComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents CBSkladPrev As PJControls.PJComboBox
    Friend WithEvents ChBKontrSkl As CheckBox
    Friend WithEvents BSkladPrev As PJControls.PJButton
    Friend WithEvents Label11 As Label
    Friend WithEvents BSklad As PJControls.PJButton
    Friend WithEvents TBDPH2 As PJControls.PJTextBox
    Friend WithEvents TBDPH1 As PJControls.PJTextBox
    Friend WithEvents TBDPH3 As PJControls.PJTextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents FBD1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Poznamka As ColumnHeader
    Friend WithEvents Skladzdroj As ColumnHeader
    Friend WithEvents Soubor As ColumnHeader
    Friend WithEvents Nazev As ColumnHeader
    Friend WithEvents Id As ColumnHeader
    Friend WithEvents Kod As ColumnHeader
    Friend WithEvents Mnozstvi As ColumnHeader
    Friend WithEvents EAN As ColumnHeader
    Friend WithEvents Agenda As ColumnHeader
    Friend WithEvents Skladcil As ColumnHeader
    Friend WithEvents LVData As ListView
    Friend WithEvents BNaslouchat As PJControls.PJButton
    Friend WithEvents BObnova As PJControls.PJButton
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents BPathSReader As PJControls.PJButton
    Friend WithEvents LDBPath As Label
    Friend WithEvents TBDBPath As TextBox
    Friend WithEvents PSReader As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents ChBAutomat As CheckBox
    Friend WithEvents Logo As PictureBox
End Class
