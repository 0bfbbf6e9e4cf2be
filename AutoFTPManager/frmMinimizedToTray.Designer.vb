Namespace AutoFTPManager
Partial Class frmMinimizedToTray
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

    Friend WithEvents lblApplicationIcon As System.Windows.Forms.Label
    Friend WithEvents lblminimizeToTray As System.Windows.Forms.Label
    Friend WithEvents chkDontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMinimizedToTray))
        Me.lblApplicationIcon = New System.Windows.Forms.Label
        Me.lblminimizeToTray = New System.Windows.Forms.Label
        Me.chkDontShowAgain = New System.Windows.Forms.CheckBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblApplicationIcon
        '
        Me.lblApplicationIcon.Image = CType(resources.GetObject("lblApplicationIcon.Image"), System.Drawing.Image)
        Me.lblApplicationIcon.Location = New System.Drawing.Point(8, 8)
        Me.lblApplicationIcon.Name = "lblApplicationIcon"
        Me.lblApplicationIcon.Size = New System.Drawing.Size(40, 48)
        Me.lblApplicationIcon.TabIndex = 3
        '
        'lblminimizeToTray
        '
        Me.lblminimizeToTray.Location = New System.Drawing.Point(64, 16)
        Me.lblminimizeToTray.Name = "lblminimizeToTray"
        Me.lblminimizeToTray.Size = New System.Drawing.Size(304, 48)
        Me.lblminimizeToTray.TabIndex = 2
        Me.lblminimizeToTray.Text = "Auto FTP Manager is running in background. To restore Auto FTP Manager, double-cl" & _
        "ick on its icon in the system tray area of the task bar."
        '
        'chkDontShowAgain
        '
        Me.chkDontShowAgain.Location = New System.Drawing.Point(64, 72)
        Me.chkDontShowAgain.Name = "chkDontShowAgain"
        Me.chkDontShowAgain.Size = New System.Drawing.Size(208, 24)
        Me.chkDontShowAgain.TabIndex = 4
        Me.chkDontShowAgain.Text = "Don't show this message again"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(289, 99)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 24)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "&Ok"
        '
        'frmMinimizedToTray
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(378, 134)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkDontShowAgain)
        Me.Controls.Add(Me.lblminimizeToTray)
        Me.Controls.Add(Me.lblApplicationIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMinimizedToTray"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
