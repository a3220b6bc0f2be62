Partial Public Class replacefile
    Inherits System.Windows.Forms.Form

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nomconfig As System.Windows.Forms.TextBox
    Friend WithEvents remplacerfichier As System.Windows.Forms.Button
    Friend WithEvents nerienfaire As System.Windows.Forms.Button
    Friend WithEvents asc As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents racine As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.remplacerfichier = New System.Windows.Forms.Button
        Me.nerienfaire = New System.Windows.Forms.Button
        Me.nomconfig = New System.Windows.Forms.TextBox
        Me.asc = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.racine = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(120, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Voulez vous la Remplacer ?"
        '
        'remplacerfichier
        '
        Me.remplacerfichier.Location = New System.Drawing.Point(16, 64)
        Me.remplacerfichier.Name = "remplacerfichier"
        Me.remplacerfichier.Size = New System.Drawing.Size(48, 32)
        Me.remplacerfichier.TabIndex = 1
        Me.remplacerfichier.Text = "Oui"
        '
        'nerienfaire
        '
        Me.nerienfaire.Location = New System.Drawing.Point(328, 64)
        Me.nerienfaire.Name = "nerienfaire"
        Me.nerienfaire.Size = New System.Drawing.Size(48, 32)
        Me.nerienfaire.TabIndex = 2
        Me.nerienfaire.Text = "Non"
        '
        'nomconfig
        '
        Me.nomconfig.Location = New System.Drawing.Point(192, 64)
        Me.nomconfig.Name = "nomconfig"
        Me.nomconfig.Size = New System.Drawing.Size(32, 20)
        Me.nomconfig.TabIndex = 3
        Me.nomconfig.Text = ""
        Me.nomconfig.Visible = False
        '
        'asc
        '
        Me.asc.Location = New System.Drawing.Point(192, 88)
        Me.asc.Name = "asc"
        Me.asc.Size = New System.Drawing.Size(32, 20)
        Me.asc.TabIndex = 4
        Me.asc.Text = ""
        Me.asc.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.Location = New System.Drawing.Point(8, 32)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(344, 21)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 5
        '
        'racine
        '
        Me.racine.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.racine.Location = New System.Drawing.Point(352, 32)
        Me.racine.Name = "racine"
        Me.racine.Size = New System.Drawing.Size(24, 24)
        Me.racine.TabIndex = 6
        Me.racine.Text = ".."
        Me.racine.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'replacefile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 109)
        Me.ControlBox = False
        Me.Controls.Add(Me.racine)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.asc)
        Me.Controls.Add(Me.nomconfig)
        Me.Controls.Add(Me.nerienfaire)
        Me.Controls.Add(Me.remplacerfichier)
        Me.Controls.Add(Me.Label1)
        Me.Name = "replacefile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remplacer l'image ?"
        Me.ResumeLayout(False)

    End Sub

End Class
