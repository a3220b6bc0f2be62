Partial Class configuration
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents config As System.Windows.Forms.ComboBox
    Friend WithEvents OKbuton As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.config = New System.Windows.Forms.ComboBox
        Me.OKbuton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'config
        '
        Me.config.Location = New System.Drawing.Point(8, 8)
        Me.config.Name = "config"
        Me.config.Size = New System.Drawing.Size(392, 21)
        Me.config.TabIndex = 0
        '
        'OKbuton
        '
        Me.OKbuton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKbuton.Location = New System.Drawing.Point(328, 40)
        Me.OKbuton.Name = "OKbuton"
        Me.OKbuton.Size = New System.Drawing.Size(72, 32)
        Me.OKbuton.TabIndex = 1
        Me.OKbuton.Text = "OK"
        '
        'configuration
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 77)
        Me.ControlBox = False
        Me.Controls.Add(Me.OKbuton)
        Me.Controls.Add(Me.config)
        Me.Name = "configuration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
