Partial Class replacedirectory
    Inherits System.Windows.Forms.Form

    'Form 替代 Dispose 以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents nomconfig As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.nomconfig = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Voulez vous le Remplacer ?"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 32)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 32)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Oui"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(152, 32)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(48, 32)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Non"
        '
        'nomconfig
        '
        Me.nomconfig.Location = New System.Drawing.Point(88, 40)
        Me.nomconfig.Name = "nomconfig"
        Me.nomconfig.Size = New System.Drawing.Size(32, 20)
        Me.nomconfig.TabIndex = 3
        Me.nomconfig.Text = ""
        Me.nomconfig.Visible = False
        '
        'replacedirectory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(208, 69)
        Me.ControlBox = False
        Me.Controls.Add(Me.nomconfig)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "replacedirectory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remplacer le dossier ?"
        Me.ResumeLayout(False)

    End Sub

End Class
