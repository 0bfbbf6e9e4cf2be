Option Strict On
Option Explicit On 

Namespace AutoFTPManager
Partial Class frmSiteBackUp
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

    Friend WithEvents imlBackup As System.Windows.Forms.ImageList
    Friend WithEvents ofdSource As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tabWelcome As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSiteBackUp))
        Me.imlBackup = New System.Windows.Forms.ImageList(Me.components)
        Me.ofdSource = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabWelcome = New System.Windows.Forms.TabPage
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnBackup = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.tabWelcome.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlBackup
        '
        Me.imlBackup.ImageSize = New System.Drawing.Size(32, 32)
        Me.imlBackup.ImageStream = CType(resources.GetObject("imlBackup.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlBackup.TransparentColor = System.Drawing.Color.Transparent
        '
        'ofdSource
        '
        Me.ofdSource.Multiselect = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabWelcome)
        Me.TabControl1.ItemSize = New System.Drawing.Size(57, 18)
        Me.TabControl1.Location = New System.Drawing.Point(5, 7)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(430, 328)
        Me.TabControl1.TabIndex = 0
        '
        'tabWelcome
        '
        Me.tabWelcome.Controls.Add(Me.btnRestore)
        Me.tabWelcome.Controls.Add(Me.btnBackup)
        Me.tabWelcome.Controls.Add(Me.Label6)
        Me.tabWelcome.Controls.Add(Me.Label7)
        Me.tabWelcome.Controls.Add(Me.Label5)
        Me.tabWelcome.Controls.Add(Me.Label4)
        Me.tabWelcome.Controls.Add(Me.Label1)
        Me.tabWelcome.Location = New System.Drawing.Point(4, 22)
        tabWelcome.Name = "tabWelcome"
        Me.tabWelcome.Size = New System.Drawing.Size(422, 302)
        Me.tabWelcome.TabIndex = 0
        Me.tabWelcome.Text = "Welcome"
        '
        'btnRestore
        '
        Me.btnRestore.ImageIndex = 1
        Me.btnRestore.ImageList = Me.imlBackup
        Me.btnRestore.Location = New System.Drawing.Point(16, 172)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(54, 52)
        Me.btnRestore.TabIndex = 1
        '
        'btnBackup
        '
        Me.btnBackup.ImageIndex = 0
        Me.btnBackup.ImageList = Me.imlBackup
        Me.btnBackup.Location = New System.Drawing.Point(16, 92)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(54, 52)
        Me.btnBackup.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(88, 192)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(328, 56)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Restore Wizard helps in restoring previously backed-up data so as to retain previo" & _
        "us system state"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(88, 176)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(240, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "&Restore  Wizard"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(88, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(328, 56)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Backup Wizard helps you to take backup of website so you can prevent data loss, d" & _
        "amage and to save previous changes done"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(88, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(240, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "&Backup  Wizard"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(408, 40)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Welcome to Backup and Recovery Tools"
        '
        'frmSiteBackUp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(440, 341)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmSiteBackUp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager - Backup and Restoration Utility"
        Me.TabControl1.ResumeLayout(False)
        Me.tabWelcome.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
