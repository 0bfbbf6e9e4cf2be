Option Strict On
Namespace AutoFTPManager
Partial Class frmsplash
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents trmsplash As System.Windows.Forms.Timer
    Friend WithEvents picsplash As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmsplash))
        Me.picsplash = New System.Windows.Forms.PictureBox
        Me.trmsplash = New System.Windows.Forms.Timer(components)
        Me.SuspendLayout()
        '
        'picsplash
        '
        Me.picsplash.Image = CType(resources.GetObject("picsplash.Image"), System.Drawing.Image)
        Me.picsplash.Location = New System.Drawing.Point(0, 0)
        Me.picsplash.Name = "picsplash"
        Me.picsplash.Size = New System.Drawing.Size(488, 360)
        Me.picsplash.TabIndex = 0
        Me.picsplash.TabStop = False
        '
        'trmsplash
        '
        Me.trmsplash.Enabled = True
        Me.trmsplash.Interval = 5000
        '
        'frmsplash
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(480, 350)
        Me.Controls.Add(Me.picsplash)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmsplash"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
