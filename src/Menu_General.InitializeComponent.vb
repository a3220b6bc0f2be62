Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Menu_General))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.newmenu = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.newbuton = New System.Windows.Forms.Button()
        Me.openbuton = New System.Windows.Forms.Button()
        Me.exitbuton = New System.Windows.Forms.Button()
        Me.editbuton = New System.Windows.Forms.Button()
        Me.downloadbuton = New System.Windows.Forms.Button()
        Me.settingsbuton = New System.Windows.Forms.Button()
        Me.helpbuton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ImagePrincipale = New System.Windows.Forms.PictureBox()
        Me.ascenseur = New System.Windows.Forms.TrackBar()
        Me.Etage = New System.Windows.Forms.Label()
        Me.editsave = New System.Windows.Forms.Button()
        Me.editerase1 = New System.Windows.Forms.Button()
        Me.editfilling1 = New System.Windows.Forms.Button()
        Me.editblack1 = New System.Windows.Forms.Button()
        Me.editwhite1 = New System.Windows.Forms.Button()
        Me.editfullrectangle1 = New System.Windows.Forms.Button()
        Me.editemptyrectangle1 = New System.Windows.Forms.Button()
        Me.editline1 = New System.Windows.Forms.Button()
        Me.editpencil1 = New System.Windows.Forms.Button()
        Me.editemptycircle1 = New System.Windows.Forms.Button()
        Me.editfullcircle1 = New System.Windows.Forms.Button()
        Me.editbutondesactivate = New System.Windows.Forms.Button()
        Me.editpencil2 = New System.Windows.Forms.Button()
        Me.editfilling2 = New System.Windows.Forms.Button()
        Me.editline2 = New System.Windows.Forms.Button()
        Me.editwhite2 = New System.Windows.Forms.Button()
        Me.editblack2 = New System.Windows.Forms.Button()
        Me.editemptyrectangle2 = New System.Windows.Forms.Button()
        Me.editfullrectangle2 = New System.Windows.Forms.Button()
        Me.editemptycircle2 = New System.Windows.Forms.Button()
        Me.editfullcircle2 = New System.Windows.Forms.Button()
        Me.chemindossier = New System.Windows.Forms.Label()
        Me.port = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ascensup = New System.Windows.Forms.Button()
        Me.ascensdown = New System.Windows.Forms.Button()
        Me.annuler = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.uploadbuton = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Texte = New System.Windows.Forms.TextBox()
        Me.envoitext = New System.Windows.Forms.Button()
        Me.Textebox1 = New System.Windows.Forms.Label()
        Me.downloadbutontot = New System.Windows.Forms.Button()
        Me.echange = New System.Windows.Forms.Button()
        Me.imageinit = New System.Windows.Forms.TextBox()
        Me.avecimage = New System.Windows.Forms.Button()
        Me.imagedest = New System.Windows.Forms.TextBox()
        Me.TypeInit = New System.Windows.Forms.TextBox()
        Me.TypeDest = New System.Windows.Forms.TextBox()
        Me.Bibliothèque = New System.Windows.Forms.Button()
        Me.deuxtiers = New System.Windows.Forms.Label()
        Me.image2tierscheck = New System.Windows.Forms.CheckBox()
        Me.importimage = New System.Windows.Forms.Button()
        Me.policebutton = New System.Windows.Forms.Button()
        Me.uploadbutontot = New System.Windows.Forms.Button()
        Me.editerase2 = New System.Windows.Forms.Button()
        Me.MSComm2 = New AxMSCommLib.AxMSComm()
        Me.fleche3 = New System.Windows.Forms.PictureBox()
        CType(Me.ascenseur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSComm2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem8, Me.MenuItem13})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.newmenu, Me.MenuItem3, Me.MenuItem7})
        Me.MenuItem1.Text = "Config"
        '
        'newmenu
        '
        Me.newmenu.Index = 0
        Me.newmenu.Text = "Nouveau"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "Ouvrir"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "Sortir"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9, Me.MenuItem10, Me.MenuItem4, Me.MenuItem5, Me.MenuItem11, Me.MenuItem12})
        Me.MenuItem8.Text = "Modes"
        '
        'MenuItem9
        '
        Me.MenuItem9.Enabled = False
        Me.MenuItem9.Index = 0
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem14})
        Me.MenuItem9.Text = "Editer"
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = False
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "Entrer Mode édition"
        '
        'MenuItem14
        '
        Me.MenuItem14.Enabled = False
        Me.MenuItem14.Index = 1
        Me.MenuItem14.Text = "Sortir du mode édition"
        '
        'MenuItem10
        '
        Me.MenuItem10.Enabled = False
        Me.MenuItem10.Index = 1
        Me.MenuItem10.Text = "charger image dans LCD"
        '
        'MenuItem4
        '
        Me.MenuItem4.Enabled = False
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "charger config dans LCD"
        '
        'MenuItem5
        '
        Me.MenuItem5.Enabled = False
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "Visualiser image depuis LCD"
        '
        'MenuItem11
        '
        Me.MenuItem11.Enabled = False
        Me.MenuItem11.Index = 4
        Me.MenuItem11.Text = "paramètres"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 5
        Me.MenuItem12.Text = "Aide"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 2
        Me.MenuItem13.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem15, Me.MenuItem16, Me.MenuItem17, Me.MenuItem18, Me.MenuItem19, Me.MenuItem20, Me.MenuItem21, Me.MenuItem22})
        Me.MenuItem13.Text = "Edit"
        '
        'MenuItem15
        '
        Me.MenuItem15.Enabled = False
        Me.MenuItem15.Index = 0
        Me.MenuItem15.Text = "Sauver"
        '
        'MenuItem16
        '
        Me.MenuItem16.Enabled = False
        Me.MenuItem16.Index = 1
        Me.MenuItem16.Text = "stylo"
        '
        'MenuItem17
        '
        Me.MenuItem17.Enabled = False
        Me.MenuItem17.Index = 2
        Me.MenuItem17.Text = "Ligne"
        '
        'MenuItem18
        '
        Me.MenuItem18.Enabled = False
        Me.MenuItem18.Index = 3
        Me.MenuItem18.Text = "Cercle"
        '
        'MenuItem19
        '
        Me.MenuItem19.Enabled = False
        Me.MenuItem19.Index = 4
        Me.MenuItem19.Text = "cercle Plein"
        '
        'MenuItem20
        '
        Me.MenuItem20.Enabled = False
        Me.MenuItem20.Index = 5
        Me.MenuItem20.Text = "Rectangle"
        '
        'MenuItem21
        '
        Me.MenuItem21.Enabled = False
        Me.MenuItem21.Index = 6
        Me.MenuItem21.Text = "Rectangle plein"
        '
        'MenuItem22
        '
        Me.MenuItem22.Enabled = False
        Me.MenuItem22.Index = 7
        Me.MenuItem22.Text = "Remplissage"
        '
        'newbuton
        '
        Me.newbuton.AccessibleDescription = ""
        Me.newbuton.AccessibleName = ""
        Me.newbuton.Image = CType(resources.GetObject("newbuton.Image"), System.Drawing.Image)
        Me.newbuton.Location = New System.Drawing.Point(8, 16)
        Me.newbuton.Name = "newbuton"
        Me.newbuton.Size = New System.Drawing.Size(40, 40)
        Me.newbuton.TabIndex = 0
        Me.newbuton.Tag = ""
        '
        'openbuton
        '
        Me.openbuton.AccessibleDescription = "tesr"
        Me.openbuton.AccessibleName = ""
        Me.openbuton.AllowDrop = True
        Me.openbuton.Image = CType(resources.GetObject("openbuton.Image"), System.Drawing.Image)
        Me.openbuton.Location = New System.Drawing.Point(56, 16)
        Me.openbuton.Name = "openbuton"
        Me.openbuton.Size = New System.Drawing.Size(40, 40)
        Me.openbuton.TabIndex = 1
        Me.openbuton.Tag = "test"
        '
        'exitbuton
        '
        Me.exitbuton.Image = CType(resources.GetObject("exitbuton.Image"), System.Drawing.Image)
        Me.exitbuton.Location = New System.Drawing.Point(104, 16)
        Me.exitbuton.Name = "exitbuton"
        Me.exitbuton.Size = New System.Drawing.Size(40, 40)
        Me.exitbuton.TabIndex = 3
        '
        'editbuton
        '
        Me.editbuton.Enabled = False
        Me.editbuton.Image = CType(resources.GetObject("editbuton.Image"), System.Drawing.Image)
        Me.editbuton.Location = New System.Drawing.Point(152, 16)
        Me.editbuton.Name = "editbuton"
        Me.editbuton.Size = New System.Drawing.Size(40, 40)
        Me.editbuton.TabIndex = 4
        '
        'downloadbuton
        '
        Me.downloadbuton.AccessibleName = ""
        Me.downloadbuton.Enabled = False
        Me.downloadbuton.Image = CType(resources.GetObject("downloadbuton.Image"), System.Drawing.Image)
        Me.downloadbuton.Location = New System.Drawing.Point(200, 16)
        Me.downloadbuton.Name = "downloadbuton"
        Me.downloadbuton.Size = New System.Drawing.Size(40, 40)
        Me.downloadbuton.TabIndex = 5
        '
        'settingsbuton
        '
        Me.settingsbuton.Enabled = False
        Me.settingsbuton.Image = CType(resources.GetObject("settingsbuton.Image"), System.Drawing.Image)
        Me.settingsbuton.Location = New System.Drawing.Point(440, 16)
        Me.settingsbuton.Name = "settingsbuton"
        Me.settingsbuton.Size = New System.Drawing.Size(40, 40)
        Me.settingsbuton.TabIndex = 6
        '
        'helpbuton
        '
        Me.helpbuton.Image = CType(resources.GetObject("helpbuton.Image"), System.Drawing.Image)
        Me.helpbuton.Location = New System.Drawing.Point(488, 16)
        Me.helpbuton.Name = "helpbuton"
        Me.helpbuton.Size = New System.Drawing.Size(40, 40)
        Me.helpbuton.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, -24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(592, 32)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'ImagePrincipale
        '
        Me.ImagePrincipale.AccessibleDescription = ""
        Me.ImagePrincipale.AccessibleName = ""
        Me.ImagePrincipale.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ImagePrincipale.Location = New System.Drawing.Point(152, 112)
        Me.ImagePrincipale.Name = "ImagePrincipale"
        Me.ImagePrincipale.Size = New System.Drawing.Size(384, 192)
        Me.ImagePrincipale.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImagePrincipale.TabIndex = 9
        Me.ImagePrincipale.TabStop = False
        Me.ImagePrincipale.Tag = ""
        '
        'ascenseur
        '
        Me.ascenseur.AccessibleName = ""
        Me.ascenseur.AutoSize = False
        Me.ascenseur.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ascenseur.Enabled = False
        Me.ascenseur.LargeChange = 1
        Me.ascenseur.Location = New System.Drawing.Point(8, 88)
        Me.ascenseur.Maximum = 77
        Me.ascenseur.Minimum = 1
        Me.ascenseur.Name = "ascenseur"
        Me.ascenseur.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ascenseur.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ascenseur.Size = New System.Drawing.Size(42, 280)
        Me.ascenseur.TabIndex = 1
        Me.ascenseur.TickFrequency = 0
        Me.ascenseur.Value = 1
        '
        'Etage
        '
        Me.Etage.Font = New System.Drawing.Font("Times New Roman", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Etage.Location = New System.Drawing.Point(72, 80)
        Me.Etage.Name = "Etage"
        Me.Etage.Size = New System.Drawing.Size(448, 24)
        Me.Etage.TabIndex = 11
        Me.Etage.Text = "Image 01"
        '
        'editsave
        '
        Me.editsave.Enabled = False
        Me.editsave.Image = CType(resources.GetObject("editsave.Image"), System.Drawing.Image)
        Me.editsave.Location = New System.Drawing.Point(104, 104)
        Me.editsave.Name = "editsave"
        Me.editsave.Size = New System.Drawing.Size(32, 32)
        Me.editsave.TabIndex = 14
        Me.editsave.Visible = False
        '
        'editerase1
        '
        Me.editerase1.Image = CType(resources.GetObject("editerase1.Image"), System.Drawing.Image)
        Me.editerase1.Location = New System.Drawing.Point(48, 200)
        Me.editerase1.Name = "editerase1"
        Me.editerase1.Size = New System.Drawing.Size(32, 32)
        Me.editerase1.TabIndex = 15
        Me.editerase1.Visible = False
        '
        'editfilling1
        '
        Me.editfilling1.BackColor = System.Drawing.SystemColors.Control
        Me.editfilling1.Image = CType(resources.GetObject("editfilling1.Image"), System.Drawing.Image)
        Me.editfilling1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.editfilling1.Location = New System.Drawing.Point(88, 200)
        Me.editfilling1.Name = "editfilling1"
        Me.editfilling1.Size = New System.Drawing.Size(32, 32)
        Me.editfilling1.TabIndex = 16
        Me.editfilling1.Visible = False
        '
        'editblack1
        '
        Me.editblack1.BackColor = System.Drawing.SystemColors.Control
        Me.editblack1.Image = CType(resources.GetObject("editblack1.Image"), System.Drawing.Image)
        Me.editblack1.Location = New System.Drawing.Point(48, 240)
        Me.editblack1.Name = "editblack1"
        Me.editblack1.Size = New System.Drawing.Size(32, 32)
        Me.editblack1.TabIndex = 17
        Me.editblack1.Visible = False
        '
        'editwhite1
        '
        Me.editwhite1.BackColor = System.Drawing.SystemColors.Control
        Me.editwhite1.Image = CType(resources.GetObject("editwhite1.Image"), System.Drawing.Image)
        Me.editwhite1.Location = New System.Drawing.Point(88, 240)
        Me.editwhite1.Name = "editwhite1"
        Me.editwhite1.Size = New System.Drawing.Size(32, 32)
        Me.editwhite1.TabIndex = 18
        Me.editwhite1.Visible = False
        '
        'editfullrectangle1
        '
        Me.editfullrectangle1.BackColor = System.Drawing.SystemColors.Control
        Me.editfullrectangle1.Image = CType(resources.GetObject("editfullrectangle1.Image"), System.Drawing.Image)
        Me.editfullrectangle1.Location = New System.Drawing.Point(88, 320)
        Me.editfullrectangle1.Name = "editfullrectangle1"
        Me.editfullrectangle1.Size = New System.Drawing.Size(32, 32)
        Me.editfullrectangle1.TabIndex = 19
        Me.editfullrectangle1.Visible = False
        '
        'editemptyrectangle1
        '
        Me.editemptyrectangle1.BackColor = System.Drawing.SystemColors.Control
        Me.editemptyrectangle1.Image = CType(resources.GetObject("editemptyrectangle1.Image"), System.Drawing.Image)
        Me.editemptyrectangle1.Location = New System.Drawing.Point(48, 320)
        Me.editemptyrectangle1.Name = "editemptyrectangle1"
        Me.editemptyrectangle1.Size = New System.Drawing.Size(32, 32)
        Me.editemptyrectangle1.TabIndex = 20
        Me.editemptyrectangle1.Visible = False
        '
        'editline1
        '
        Me.editline1.BackColor = System.Drawing.SystemColors.Control
        Me.editline1.Image = CType(resources.GetObject("editline1.Image"), System.Drawing.Image)
        Me.editline1.Location = New System.Drawing.Point(88, 280)
        Me.editline1.Name = "editline1"
        Me.editline1.Size = New System.Drawing.Size(32, 32)
        Me.editline1.TabIndex = 21
        Me.editline1.Visible = False
        '
        'editpencil1
        '
        Me.editpencil1.BackColor = System.Drawing.SystemColors.Control
        Me.editpencil1.Image = CType(resources.GetObject("editpencil1.Image"), System.Drawing.Image)
        Me.editpencil1.Location = New System.Drawing.Point(48, 280)
        Me.editpencil1.Name = "editpencil1"
        Me.editpencil1.Size = New System.Drawing.Size(32, 32)
        Me.editpencil1.TabIndex = 22
        Me.editpencil1.Visible = False
        '
        'editemptycircle1
        '
        Me.editemptycircle1.BackColor = System.Drawing.SystemColors.Control
        Me.editemptycircle1.Image = CType(resources.GetObject("editemptycircle1.Image"), System.Drawing.Image)
        Me.editemptycircle1.Location = New System.Drawing.Point(48, 360)
        Me.editemptycircle1.Name = "editemptycircle1"
        Me.editemptycircle1.Size = New System.Drawing.Size(32, 32)
        Me.editemptycircle1.TabIndex = 23
        Me.editemptycircle1.Visible = False
        '
        'editfullcircle1
        '
        Me.editfullcircle1.BackColor = System.Drawing.SystemColors.Control
        Me.editfullcircle1.Image = CType(resources.GetObject("editfullcircle1.Image"), System.Drawing.Image)
        Me.editfullcircle1.Location = New System.Drawing.Point(88, 360)
        Me.editfullcircle1.Name = "editfullcircle1"
        Me.editfullcircle1.Size = New System.Drawing.Size(32, 32)
        Me.editfullcircle1.TabIndex = 24
        Me.editfullcircle1.Visible = False
        '
        'editbutondesactivate
        '
        Me.editbutondesactivate.Image = CType(resources.GetObject("editbutondesactivate.Image"), System.Drawing.Image)
        Me.editbutondesactivate.Location = New System.Drawing.Point(152, 16)
        Me.editbutondesactivate.Name = "editbutondesactivate"
        Me.editbutondesactivate.Size = New System.Drawing.Size(40, 40)
        Me.editbutondesactivate.TabIndex = 25
        Me.editbutondesactivate.Visible = False
        '
        'editpencil2
        '
        Me.editpencil2.BackColor = System.Drawing.SystemColors.Control
        Me.editpencil2.Enabled = False
        Me.editpencil2.Image = CType(resources.GetObject("editpencil2.Image"), System.Drawing.Image)
        Me.editpencil2.Location = New System.Drawing.Point(48, 280)
        Me.editpencil2.Name = "editpencil2"
        Me.editpencil2.Size = New System.Drawing.Size(32, 32)
        Me.editpencil2.TabIndex = 26
        Me.editpencil2.Visible = False
        '
        'editfilling2
        '
        Me.editfilling2.BackColor = System.Drawing.SystemColors.Control
        Me.editfilling2.Enabled = False
        Me.editfilling2.Image = CType(resources.GetObject("editfilling2.Image"), System.Drawing.Image)
        Me.editfilling2.Location = New System.Drawing.Point(88, 200)
        Me.editfilling2.Name = "editfilling2"
        Me.editfilling2.Size = New System.Drawing.Size(32, 32)
        Me.editfilling2.TabIndex = 27
        Me.editfilling2.Visible = False
        '
        'editline2
        '
        Me.editline2.BackColor = System.Drawing.SystemColors.Control
        Me.editline2.Enabled = False
        Me.editline2.Image = CType(resources.GetObject("editline2.Image"), System.Drawing.Image)
        Me.editline2.Location = New System.Drawing.Point(88, 280)
        Me.editline2.Name = "editline2"
        Me.editline2.Size = New System.Drawing.Size(32, 32)
        Me.editline2.TabIndex = 28
        Me.editline2.Visible = False
        '
        'editwhite2
        '
        Me.editwhite2.BackColor = System.Drawing.SystemColors.Control
        Me.editwhite2.Enabled = False
        Me.editwhite2.Image = CType(resources.GetObject("editwhite2.Image"), System.Drawing.Image)
        Me.editwhite2.Location = New System.Drawing.Point(88, 240)
        Me.editwhite2.Name = "editwhite2"
        Me.editwhite2.Size = New System.Drawing.Size(32, 32)
        Me.editwhite2.TabIndex = 29
        Me.editwhite2.Visible = False
        '
        'editblack2
        '
        Me.editblack2.BackColor = System.Drawing.SystemColors.Control
        Me.editblack2.Enabled = False
        Me.editblack2.Image = CType(resources.GetObject("editblack2.Image"), System.Drawing.Image)
        Me.editblack2.Location = New System.Drawing.Point(48, 240)
        Me.editblack2.Name = "editblack2"
        Me.editblack2.Size = New System.Drawing.Size(32, 32)
        Me.editblack2.TabIndex = 30
        Me.editblack2.Visible = False
        '
        'editemptyrectangle2
        '
        Me.editemptyrectangle2.BackColor = System.Drawing.SystemColors.Control
        Me.editemptyrectangle2.Enabled = False
        Me.editemptyrectangle2.Image = CType(resources.GetObject("editemptyrectangle2.Image"), System.Drawing.Image)
        Me.editemptyrectangle2.Location = New System.Drawing.Point(48, 320)
        Me.editemptyrectangle2.Name = "editemptyrectangle2"
        Me.editemptyrectangle2.Size = New System.Drawing.Size(32, 32)
        Me.editemptyrectangle2.TabIndex = 32
        Me.editemptyrectangle2.Visible = False
        '
        'editfullrectangle2
        '
        Me.editfullrectangle2.BackColor = System.Drawing.SystemColors.Control
        Me.editfullrectangle2.Enabled = False
        Me.editfullrectangle2.Image = CType(resources.GetObject("editfullrectangle2.Image"), System.Drawing.Image)
        Me.editfullrectangle2.Location = New System.Drawing.Point(88, 320)
        Me.editfullrectangle2.Name = "editfullrectangle2"
        Me.editfullrectangle2.Size = New System.Drawing.Size(32, 32)
        Me.editfullrectangle2.TabIndex = 33
        Me.editfullrectangle2.Visible = False
        '
        'editemptycircle2
        '
        Me.editemptycircle2.BackColor = System.Drawing.SystemColors.Control
        Me.editemptycircle2.Enabled = False
        Me.editemptycircle2.Image = CType(resources.GetObject("editemptycircle2.Image"), System.Drawing.Image)
        Me.editemptycircle2.Location = New System.Drawing.Point(48, 360)
        Me.editemptycircle2.Name = "editemptycircle2"
        Me.editemptycircle2.Size = New System.Drawing.Size(32, 32)
        Me.editemptycircle2.TabIndex = 34
        Me.editemptycircle2.Visible = False
        '
        'editfullcircle2
        '
        Me.editfullcircle2.BackColor = System.Drawing.SystemColors.Control
        Me.editfullcircle2.Enabled = False
        Me.editfullcircle2.Image = CType(resources.GetObject("editfullcircle2.Image"), System.Drawing.Image)
        Me.editfullcircle2.Location = New System.Drawing.Point(88, 360)
        Me.editfullcircle2.Name = "editfullcircle2"
        Me.editfullcircle2.Size = New System.Drawing.Size(32, 32)
        Me.editfullcircle2.TabIndex = 35
        Me.editfullcircle2.Visible = False
        '
        'chemindossier
        '
        Me.chemindossier.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.chemindossier.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chemindossier.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chemindossier.Location = New System.Drawing.Point(128, 368)
        Me.chemindossier.Name = "chemindossier"
        Me.chemindossier.Size = New System.Drawing.Size(400, 24)
        Me.chemindossier.TabIndex = 36
        Me.chemindossier.Text = "C:\Program Files\MELBENOR\SolriRen\"
        '
        'port
        '
        Me.port.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.port.ForeColor = System.Drawing.Color.Red
        Me.port.Location = New System.Drawing.Point(528, 368)
        Me.port.Name = "port"
        Me.port.Size = New System.Drawing.Size(64, 24)
        Me.port.TabIndex = 37
        Me.port.Text = "COM1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PictureBox1.Location = New System.Drawing.Point(472, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(128, 64)
        Me.PictureBox1.TabIndex = 38
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'ascensup
        '
        Me.ascensup.Enabled = False
        Me.ascensup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ascensup.Location = New System.Drawing.Point(8, 64)
        Me.ascensup.Name = "ascensup"
        Me.ascensup.Size = New System.Drawing.Size(32, 24)
        Me.ascensup.TabIndex = 39
        Me.ascensup.Text = "++"
        '
        'ascensdown
        '
        Me.ascensdown.Enabled = False
        Me.ascensdown.Location = New System.Drawing.Point(8, 368)
        Me.ascensdown.Name = "ascensdown"
        Me.ascensdown.Size = New System.Drawing.Size(32, 24)
        Me.ascensdown.TabIndex = 40
        Me.ascensdown.Text = "--"
        '
        'annuler
        '
        Me.annuler.Location = New System.Drawing.Point(48, 176)
        Me.annuler.Name = "annuler"
        Me.annuler.Size = New System.Drawing.Size(72, 16)
        Me.annuler.TabIndex = 41
        Me.annuler.Text = "Annuler"
        Me.annuler.Visible = False
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(152, 336)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(24, 24)
        Me.RadioButton1.TabIndex = 42
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "1"
        Me.RadioButton1.Visible = False
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(184, 336)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(32, 24)
        Me.RadioButton2.TabIndex = 43
        Me.RadioButton2.Text = "2"
        Me.RadioButton2.Visible = False
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(224, 336)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(32, 24)
        Me.RadioButton3.TabIndex = 44
        Me.RadioButton3.Text = "3"
        Me.RadioButton3.Visible = False
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(264, 336)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(32, 24)
        Me.RadioButton4.TabIndex = 45
        Me.RadioButton4.Text = "4"
        Me.RadioButton4.Visible = False
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(304, 336)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(32, 24)
        Me.RadioButton5.TabIndex = 46
        Me.RadioButton5.Text = "5"
        Me.RadioButton5.Visible = False
        '
        'uploadbuton
        '
        Me.uploadbuton.Enabled = False
        Me.uploadbuton.Image = CType(resources.GetObject("uploadbuton.Image"), System.Drawing.Image)
        Me.uploadbuton.Location = New System.Drawing.Point(296, 16)
        Me.uploadbuton.Name = "uploadbuton"
        Me.uploadbuton.Size = New System.Drawing.Size(40, 40)
        Me.uploadbuton.TabIndex = 49
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(88, 112)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(16, 16)
        Me.CheckBox1.TabIndex = 50
        Me.CheckBox1.Text = "Checktexte"
        Me.CheckBox1.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(48, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Texte"
        Me.Label1.Visible = False
        '
        'Texte
        '
        Me.Texte.Enabled = False
        Me.Texte.Location = New System.Drawing.Point(48, 144)
        Me.Texte.MaxLength = 3
        Me.Texte.Name = "Texte"
        Me.Texte.Size = New System.Drawing.Size(48, 20)
        Me.Texte.TabIndex = 52
        Me.Texte.Text = ""
        Me.Texte.Visible = False
        '
        'envoitext
        '
        Me.envoitext.Location = New System.Drawing.Point(104, 144)
        Me.envoitext.Name = "envoitext"
        Me.envoitext.Size = New System.Drawing.Size(32, 24)
        Me.envoitext.TabIndex = 53
        Me.envoitext.Text = ">>"
        Me.envoitext.Visible = False
        '
        'Textebox1
        '
        Me.Textebox1.AllowDrop = True
        Me.Textebox1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Textebox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 131.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textebox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Textebox1.Location = New System.Drawing.Point(152, 112)
        Me.Textebox1.Name = "Textebox1"
        Me.Textebox1.Size = New System.Drawing.Size(384, 192)
        Me.Textebox1.TabIndex = 54
        Me.Textebox1.Text = "  1  "
        Me.Textebox1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Textebox1.Visible = False
        '
        'downloadbutontot
        '
        Me.downloadbutontot.AccessibleName = ""
        Me.downloadbutontot.Enabled = False
        Me.downloadbutontot.Image = CType(resources.GetObject("downloadbutontot.Image"), System.Drawing.Image)
        Me.downloadbutontot.Location = New System.Drawing.Point(248, 16)
        Me.downloadbutontot.Name = "downloadbutontot"
        Me.downloadbutontot.Size = New System.Drawing.Size(40, 40)
        Me.downloadbutontot.TabIndex = 55
        '
        'echange
        '
        Me.echange.Location = New System.Drawing.Point(536, 112)
        Me.echange.Name = "echange"
        Me.echange.Size = New System.Drawing.Size(64, 32)
        Me.echange.TabIndex = 56
        Me.echange.Text = "Faire 1 Echange"
        Me.echange.Visible = False
        '
        'imageinit
        '
        Me.imageinit.Location = New System.Drawing.Point(536, 152)
        Me.imageinit.Name = "imageinit"
        Me.imageinit.ReadOnly = True
        Me.imageinit.Size = New System.Drawing.Size(32, 20)
        Me.imageinit.TabIndex = 57
        Me.imageinit.Text = ""
        Me.imageinit.Visible = False
        '
        'avecimage
        '
        Me.avecimage.Location = New System.Drawing.Point(536, 176)
        Me.avecimage.Name = "avecimage"
        Me.avecimage.Size = New System.Drawing.Size(64, 32)
        Me.avecimage.TabIndex = 58
        Me.avecimage.Text = "Avec l'image"
        Me.avecimage.Visible = False
        '
        'imagedest
        '
        Me.imagedest.Location = New System.Drawing.Point(536, 216)
        Me.imagedest.Name = "imagedest"
        Me.imagedest.ReadOnly = True
        Me.imagedest.Size = New System.Drawing.Size(32, 20)
        Me.imagedest.TabIndex = 59
        Me.imagedest.Text = ""
        Me.imagedest.Visible = False
        '
        'TypeInit
        '
        Me.TypeInit.Location = New System.Drawing.Point(568, 152)
        Me.TypeInit.Name = "TypeInit"
        Me.TypeInit.ReadOnly = True
        Me.TypeInit.Size = New System.Drawing.Size(16, 20)
        Me.TypeInit.TabIndex = 60
        Me.TypeInit.Text = ""
        Me.TypeInit.Visible = False
        '
        'TypeDest
        '
        Me.TypeDest.Location = New System.Drawing.Point(568, 216)
        Me.TypeDest.Name = "TypeDest"
        Me.TypeDest.ReadOnly = True
        Me.TypeDest.Size = New System.Drawing.Size(16, 20)
        Me.TypeDest.TabIndex = 61
        Me.TypeDest.Text = ""
        Me.TypeDest.Visible = False
        '
        'Bibliothèque
        '
        Me.Bibliothèque.Location = New System.Drawing.Point(104, 56)
        Me.Bibliothèque.Name = "Bibliothèque"
        Me.Bibliothèque.Size = New System.Drawing.Size(16, 16)
        Me.Bibliothèque.TabIndex = 62
        Me.Bibliothèque.Visible = False
        '
        'deuxtiers
        '
        Me.deuxtiers.BackColor = System.Drawing.SystemColors.Control
        Me.deuxtiers.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.deuxtiers.Image = CType(resources.GetObject("deuxtiers.Image"), System.Drawing.Image)
        Me.deuxtiers.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.deuxtiers.Location = New System.Drawing.Point(400, 96)
        Me.deuxtiers.Name = "deuxtiers"
        Me.deuxtiers.Size = New System.Drawing.Size(16, 216)
        Me.deuxtiers.TabIndex = 63
        Me.deuxtiers.Visible = False
        '
        'image2tierscheck
        '
        Me.image2tierscheck.Location = New System.Drawing.Point(152, 312)
        Me.image2tierscheck.Name = "image2tierscheck"
        Me.image2tierscheck.TabIndex = 64
        Me.image2tierscheck.Text = "Image 2 tiers"
        Me.image2tierscheck.Visible = False
        '
        'importimage
        '
        Me.importimage.Enabled = False
        Me.importimage.Image = CType(resources.GetObject("importimage.Image"), System.Drawing.Image)
        Me.importimage.Location = New System.Drawing.Point(392, 16)
        Me.importimage.Name = "importimage"
        Me.importimage.Size = New System.Drawing.Size(40, 40)
        Me.importimage.TabIndex = 65
        '
        'policebutton
        '
        Me.policebutton.Enabled = False
        Me.policebutton.Image = CType(resources.GetObject("policebutton.Image"), System.Drawing.Image)
        Me.policebutton.Location = New System.Drawing.Point(536, 16)
        Me.policebutton.Name = "policebutton"
        Me.policebutton.Size = New System.Drawing.Size(40, 40)
        Me.policebutton.TabIndex = 66
        '
        'uploadbutontot
        '
        Me.uploadbutontot.Enabled = False
        Me.uploadbutontot.Image = CType(resources.GetObject("uploadbutontot.Image"), System.Drawing.Image)
        Me.uploadbutontot.Location = New System.Drawing.Point(344, 16)
        Me.uploadbutontot.Name = "uploadbutontot"
        Me.uploadbutontot.Size = New System.Drawing.Size(40, 40)
        Me.uploadbutontot.TabIndex = 67
        '
        'editerase2
        '
        Me.editerase2.Image = CType(resources.GetObject("editerase2.Image"), System.Drawing.Image)
        Me.editerase2.Location = New System.Drawing.Point(48, 200)
        Me.editerase2.Name = "editerase2"
        Me.editerase2.Size = New System.Drawing.Size(32, 32)
        Me.editerase2.TabIndex = 68
        Me.editerase2.Visible = False
        '
        'MSComm2
        '
        Me.MSComm2.Enabled = True
        Me.MSComm2.Location = New System.Drawing.Point(544, 264)
        Me.MSComm2.Name = "MSComm2"
        Me.MSComm2.OcxState = CType(resources.GetObject("MSComm2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSComm2.Size = New System.Drawing.Size(38, 38)
        Me.MSComm2.TabIndex = 69
        Me.MSComm2.Visible = False
        '
        'fleche3
        '
        Me.fleche3.Image = CType(resources.GetObject("fleche3.Image"), System.Drawing.Image)
        Me.fleche3.Location = New System.Drawing.Point(40, 56)
        Me.fleche3.Name = "fleche3"
        Me.fleche3.Size = New System.Drawing.Size(432, 48)
        Me.fleche3.TabIndex = 72
        Me.fleche3.TabStop = False
        '
        'Menu_General
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.Menu = Me.MainMenu1
        Me.ClientSize = New System.Drawing.Size(600, 393)
        Me.ControlBox = False
        Me.Controls.Add(Me.fleche3)
        Me.Controls.Add(Me.MSComm2)
        Me.Controls.Add(Me.uploadbutontot)
        Me.Controls.Add(Me.policebutton)
        Me.Controls.Add(Me.importimage)
        Me.Controls.Add(Me.image2tierscheck)
        Me.Controls.Add(Me.Bibliothèque)
        Me.Controls.Add(Me.TypeDest)
        Me.Controls.Add(Me.TypeInit)
        Me.Controls.Add(Me.imagedest)
        Me.Controls.Add(Me.imageinit)
        Me.Controls.Add(Me.Texte)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.avecimage)
        Me.Controls.Add(Me.echange)
        Me.Controls.Add(Me.downloadbutontot)
        Me.Controls.Add(Me.Textebox1)
        Me.Controls.Add(Me.envoitext)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.uploadbuton)
        Me.Controls.Add(Me.RadioButton5)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.annuler)
        Me.Controls.Add(Me.ascensdown)
        Me.Controls.Add(Me.ascensup)
        Me.Controls.Add(Me.port)
        Me.Controls.Add(Me.chemindossier)
        Me.Controls.Add(Me.editpencil1)
        Me.Controls.Add(Me.editfullcircle1)
        Me.Controls.Add(Me.editemptycircle1)
        Me.Controls.Add(Me.editline1)
        Me.Controls.Add(Me.editemptyrectangle1)
        Me.Controls.Add(Me.editfullrectangle1)
        Me.Controls.Add(Me.editwhite1)
        Me.Controls.Add(Me.editblack1)
        Me.Controls.Add(Me.editfilling1)
        Me.Controls.Add(Me.editerase1)
        Me.Controls.Add(Me.editsave)
        Me.Controls.Add(Me.Etage)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.helpbuton)
        Me.Controls.Add(Me.settingsbuton)
        Me.Controls.Add(Me.downloadbuton)
        Me.Controls.Add(Me.editbuton)
        Me.Controls.Add(Me.exitbuton)
        Me.Controls.Add(Me.openbuton)
        Me.Controls.Add(Me.newbuton)
        Me.Controls.Add(Me.editbutondesactivate)
        Me.Controls.Add(Me.editpencil2)
        Me.Controls.Add(Me.editfilling2)
        Me.Controls.Add(Me.ImagePrincipale)
        Me.Controls.Add(Me.editwhite2)
        Me.Controls.Add(Me.editblack2)
        Me.Controls.Add(Me.editline2)
        Me.Controls.Add(Me.editfullrectangle2)
        Me.Controls.Add(Me.editfullcircle2)
        Me.Controls.Add(Me.editemptycircle2)
        Me.Controls.Add(Me.editemptyrectangle2)
        Me.Controls.Add(Me.ascenseur)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.deuxtiers)
        Me.Controls.Add(Me.editerase2)
        Me.Name = "Menu_General"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SolriRen 4.03b FR"
        CType(Me.ascenseur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSComm2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

#End Region

End Class
