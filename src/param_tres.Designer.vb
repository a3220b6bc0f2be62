Partial Class paramètres
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents OKPORT As System.Windows.Forms.Button
    Friend WithEvents CANCELPORT As System.Windows.Forms.Button
    Friend WithEvents Com1 As System.Windows.Forms.RadioButton
    Friend WithEvents Com2 As System.Windows.Forms.RadioButton
    Friend WithEvents contraste As System.Windows.Forms.TextBox
    Friend WithEvents param1 As System.Windows.Forms.Label
    Friend WithEvents param2 As System.Windows.Forms.Label
    Friend WithEvents checkreverse As System.Windows.Forms.CheckBox
    Friend WithEvents param4 As System.Windows.Forms.Label
    Friend WithEvents param3 As System.Windows.Forms.Label
    Friend WithEvents tpsscroll As System.Windows.Forms.TextBox
    Friend WithEvents backlight As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents T51CHECK As System.Windows.Forms.CheckBox
    Friend WithEvents DELAI As System.Windows.Forms.Label
    Friend WithEvents delaisec As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents periodesec As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NUMETCHECK As System.Windows.Forms.CheckBox
    Friend WithEvents T40CHECK As System.Windows.Forms.CheckBox
    Friend WithEvents Com3 As System.Windows.Forms.RadioButton
    Friend WithEvents Com4 As System.Windows.Forms.RadioButton
    Friend WithEvents portrecup As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Com1 = New System.Windows.Forms.RadioButton
        Me.Com2 = New System.Windows.Forms.RadioButton
        Me.OKPORT = New System.Windows.Forms.Button
        Me.CANCELPORT = New System.Windows.Forms.Button
        Me.contraste = New System.Windows.Forms.TextBox
        Me.param1 = New System.Windows.Forms.Label
        Me.param2 = New System.Windows.Forms.Label
        Me.checkreverse = New System.Windows.Forms.CheckBox
        Me.param4 = New System.Windows.Forms.Label
        Me.param3 = New System.Windows.Forms.Label
        Me.tpsscroll = New System.Windows.Forms.TextBox
        Me.backlight = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.T40CHECK = New System.Windows.Forms.CheckBox
        Me.NUMETCHECK = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.periodesec = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.delaisec = New System.Windows.Forms.TextBox
        Me.DELAI = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.T51CHECK = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Com3 = New System.Windows.Forms.RadioButton
        Me.Com4 = New System.Windows.Forms.RadioButton
        Me.portrecup = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Com1
        '
        Me.Com1.Location = New System.Drawing.Point(16, 8)
        Me.Com1.Name = "Com1"
        Me.Com1.TabIndex = 0
        Me.Com1.Text = "COM1"
        '
        'Com2
        '
        Me.Com2.Location = New System.Drawing.Point(16, 40)
        Me.Com2.Name = "Com2"
        Me.Com2.TabIndex = 1
        Me.Com2.Text = "COM2"
        '
        'OKPORT
        '
        Me.OKPORT.Location = New System.Drawing.Point(24, 408)
        Me.OKPORT.Name = "OKPORT"
        Me.OKPORT.Size = New System.Drawing.Size(64, 32)
        Me.OKPORT.TabIndex = 2
        Me.OKPORT.Text = "OK"
        '
        'CANCELPORT
        '
        Me.CANCELPORT.Location = New System.Drawing.Point(128, 408)
        Me.CANCELPORT.Name = "CANCELPORT"
        Me.CANCELPORT.Size = New System.Drawing.Size(64, 32)
        Me.CANCELPORT.TabIndex = 3
        Me.CANCELPORT.Text = "CANCEL"
        '
        'contraste
        '
        Me.contraste.Location = New System.Drawing.Point(80, 24)
        Me.contraste.MaxLength = 2
        Me.contraste.Name = "contraste"
        Me.contraste.Size = New System.Drawing.Size(48, 20)
        Me.contraste.TabIndex = 5
        Me.contraste.Text = "34"
        '
        'param1
        '
        Me.param1.Location = New System.Drawing.Point(48, 88)
        Me.param1.Name = "param1"
        Me.param1.Size = New System.Drawing.Size(56, 32)
        Me.param1.TabIndex = 6
        Me.param1.Text = "Contraste             (24-48)"
        Me.param1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'param2
        '
        Me.param2.Location = New System.Drawing.Point(48, 120)
        Me.param2.Name = "param2"
        Me.param2.Size = New System.Drawing.Size(56, 24)
        Me.param2.TabIndex = 7
        Me.param2.Text = "Blacklight (1-255)"
        Me.param2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'checkreverse
        '
        Me.checkreverse.Location = New System.Drawing.Point(128, 192)
        Me.checkreverse.Name = "checkreverse"
        Me.checkreverse.Size = New System.Drawing.Size(16, 24)
        Me.checkreverse.TabIndex = 9
        Me.checkreverse.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'param4
        '
        Me.param4.Location = New System.Drawing.Point(48, 200)
        Me.param4.Name = "param4"
        Me.param4.Size = New System.Drawing.Size(64, 23)
        Me.param4.TabIndex = 10
        Me.param4.Text = "Reverse"
        '
        'param3
        '
        Me.param3.Location = New System.Drawing.Point(48, 160)
        Me.param3.Name = "param3"
        Me.param3.Size = New System.Drawing.Size(64, 24)
        Me.param3.TabIndex = 11
        Me.param3.Text = "Tps Scroll (1-255)"
        Me.param3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tpsscroll
        '
        Me.tpsscroll.Location = New System.Drawing.Point(80, 96)
        Me.tpsscroll.MaxLength = 3
        Me.tpsscroll.Name = "tpsscroll"
        Me.tpsscroll.Size = New System.Drawing.Size(48, 20)
        Me.tpsscroll.TabIndex = 12
        Me.tpsscroll.Text = "30"
        '
        'backlight
        '
        Me.backlight.Location = New System.Drawing.Point(80, 56)
        Me.backlight.MaxLength = 3
        Me.backlight.Name = "backlight"
        Me.backlight.Size = New System.Drawing.Size(48, 20)
        Me.backlight.TabIndex = 13
        Me.backlight.Text = "150"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.T40CHECK)
        Me.GroupBox1.Controls.Add(Me.NUMETCHECK)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.periodesec)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.delaisec)
        Me.GroupBox1.Controls.Add(Me.DELAI)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.T51CHECK)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 232)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 168)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Trame Publicité"
        '
        'T40CHECK
        '
        Me.T40CHECK.Location = New System.Drawing.Point(160, 136)
        Me.T40CHECK.Name = "T40CHECK"
        Me.T40CHECK.Size = New System.Drawing.Size(16, 24)
        Me.T40CHECK.TabIndex = 24
        Me.T40CHECK.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'NUMETCHECK
        '
        Me.NUMETCHECK.Location = New System.Drawing.Point(160, 104)
        Me.NUMETCHECK.Name = "NUMETCHECK"
        Me.NUMETCHECK.Size = New System.Drawing.Size(16, 24)
        Me.NUMETCHECK.TabIndex = 23
        Me.NUMETCHECK.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 24)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Alternance trame 40  ?"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 24)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Alternance Numéro d'étage ?"
        '
        'periodesec
        '
        Me.periodesec.Location = New System.Drawing.Point(152, 80)
        Me.periodesec.MaxLength = 3
        Me.periodesec.Name = "periodesec"
        Me.periodesec.Size = New System.Drawing.Size(48, 20)
        Me.periodesec.TabIndex = 20
        Me.periodesec.Text = "5"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 24)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Période de déclenchement"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'delaisec
        '
        Me.delaisec.Location = New System.Drawing.Point(152, 48)
        Me.delaisec.MaxLength = 3
        Me.delaisec.Name = "delaisec"
        Me.delaisec.Size = New System.Drawing.Size(48, 20)
        Me.delaisec.TabIndex = 18
        Me.delaisec.Text = "5"
        '
        'DELAI
        '
        Me.DELAI.Location = New System.Drawing.Point(8, 48)
        Me.DELAI.Name = "DELAI"
        Me.DELAI.Size = New System.Drawing.Size(128, 24)
        Me.DELAI.TabIndex = 17
        Me.DELAI.Text = "Délai entre 2 affichages (2-300s)"
        Me.DELAI.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Utilisation de la trame 51 ?"
        '
        'T51CHECK
        '
        Me.T51CHECK.Location = New System.Drawing.Point(152, 16)
        Me.T51CHECK.Name = "T51CHECK"
        Me.T51CHECK.Size = New System.Drawing.Size(16, 24)
        Me.T51CHECK.TabIndex = 16
        Me.T51CHECK.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tpsscroll)
        Me.GroupBox2.Controls.Add(Me.backlight)
        Me.GroupBox2.Controls.Add(Me.contraste)
        Me.GroupBox2.Location = New System.Drawing.Point(40, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(136, 160)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Réglage Afficheur"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(200, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 24)
        Me.Label1.TabIndex = 4
        Me.Label1.Visible = False
        '
        'Com3
        '
        Me.Com3.Location = New System.Drawing.Point(128, 8)
        Me.Com3.Name = "Com3"
        Me.Com3.TabIndex = 16
        Me.Com3.Text = "COM3"
        '
        'Com4
        '
        Me.Com4.Location = New System.Drawing.Point(128, 40)
        Me.Com4.Name = "Com4"
        Me.Com4.TabIndex = 17
        Me.Com4.Text = "COM4"
        '
        'portrecup
        '
        Me.portrecup.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.portrecup.Location = New System.Drawing.Point(184, 160)
        Me.portrecup.Name = "portrecup"
        Me.portrecup.Size = New System.Drawing.Size(32, 16)
        Me.portrecup.TabIndex = 18
        Me.portrecup.Visible = False
        '
        'paramètres
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(224, 445)
        Me.Controls.Add(Me.portrecup)
        Me.Controls.Add(Me.Com4)
        Me.Controls.Add(Me.Com3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.param3)
        Me.Controls.Add(Me.param4)
        Me.Controls.Add(Me.checkreverse)
        Me.Controls.Add(Me.param2)
        Me.Controls.Add(Me.param1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CANCELPORT)
        Me.Controls.Add(Me.OKPORT)
        Me.Controls.Add(Me.Com2)
        Me.Controls.Add(Me.Com1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "paramètres"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sélection du port"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
