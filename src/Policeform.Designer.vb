Partial Class Policeform
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to make sure properties are cleaned up.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents Okbutton As System.Windows.Forms.Button
    Friend WithEvents taillenormale As System.Windows.Forms.TextBox
    Friend WithEvents taille2tiers As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents annulbutton As System.Windows.Forms.Button
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Okbutton = New System.Windows.Forms.Button
        Me.annulbutton = New System.Windows.Forms.Button
        Me.taillenormale = New System.Windows.Forms.TextBox
        Me.taille2tiers = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'Okbutton
        '
        Me.Okbutton.Location = New System.Drawing.Point(24, 88)
        Me.Okbutton.Name = "Okbutton"
        Me.Okbutton.Size = New System.Drawing.Size(56, 32)
        Me.Okbutton.TabIndex = 0
        Me.Okbutton.Text = "OK"
        '
        'annulbutton
        '
        Me.annulbutton.Location = New System.Drawing.Point(160, 88)
        Me.annulbutton.Name = "annulbutton"
        Me.annulbutton.Size = New System.Drawing.Size(56, 32)
        Me.annulbutton.TabIndex = 1
        Me.annulbutton.Text = "Annuler"
        '
        'taillenormale
        '
        Me.taillenormale.Location = New System.Drawing.Point(88, 32)
        Me.taillenormale.Name = "taillenormale"
        Me.taillenormale.Size = New System.Drawing.Size(24, 20)
        Me.taillenormale.TabIndex = 3
        Me.taillenormale.Text = ""
        '
        'taille2tiers
        '
        Me.taille2tiers.Location = New System.Drawing.Point(88, 64)
        Me.taille2tiers.Name = "taille2tiers"
        Me.taille2tiers.Size = New System.Drawing.Size(24, 20)
        Me.taille2tiers.TabIndex = 4
        Me.taille2tiers.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Police"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 23)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Taille Normale"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 23)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Taille 2/3"
        '
        'Label
        '
        Me.Label.Location = New System.Drawing.Point(128, 96)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(8, 24)
        Me.Label.TabIndex = 8
        Me.Label.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.ItemHeight = 13
        Me.ComboBox1.Location = New System.Drawing.Point(88, 8)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(136, 21)
        Me.ComboBox1.TabIndex = 9
        '
        'Policeform
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(232, 125)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.taille2tiers)
        Me.Controls.Add(Me.taillenormale)
        Me.Controls.Add(Me.annulbutton)
        Me.Controls.Add(Me.Okbutton)
        Me.Controls.Add(Me.Label)
        Me.Name = "Policeform"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Police de caractère"
        Me.ResumeLayout(False)

    End Sub

End Class
