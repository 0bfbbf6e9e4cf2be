Namespace AutoFTPManager
Partial Public Class frmQuickConnect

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

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtRemoteFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblheading As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbleditproperty As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkAnonymous As System.Windows.Forms.CheckBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtHostName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmQuickConnect))
		Me.btnOk = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.txtRemoteFolder = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.lblheading = New System.Windows.Forms.Label
		Me.PictureBox3 = New System.Windows.Forms.PictureBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.lbleditproperty = New System.Windows.Forms.Label
		Me.txtPort = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.chkAnonymous = New System.Windows.Forms.CheckBox
		Me.txtUser = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtHostName = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnOk
		'
		Me.btnOk.Location = New System.Drawing.Point(202, 205)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(72, 23)
		Me.btnOk.TabIndex = 5
		Me.btnOk.Text = "&OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(282, 205)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(72, 23)
		Me.btnCancel.TabIndex = 6
		Me.btnCancel.Text = "&Cancel"
		'
		'txtRemoteFolder
		'
		Me.txtRemoteFolder.Location = New System.Drawing.Point(96, 256)
		Me.txtRemoteFolder.Name = "txtRemoteFolder"
		Me.txtRemoteFolder.Size = New System.Drawing.Size(180, 20)
		Me.txtRemoteFolder.TabIndex = 4564
		Me.txtRemoteFolder.Text = "/"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(8, 256)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(81, 33)
		Me.Label5.TabIndex = 55756
		Me.Label5.Text = "Remote Folder"
		'
		'lblheading
		'
		Me.lblheading.Location = New System.Drawing.Point(35, 6)
		Me.lblheading.Name = "lblheading"
		Me.lblheading.Size = New System.Drawing.Size(338, 50)
		Me.lblheading.TabIndex = 28
		Me.lblheading.Text = "Quick connect profile allow you to quickly transfer files using the File Manager." & _
		" Specify the FTP server name, login name and password to connect to the FTP serv" & _
		"er."
		'
		'PictureBox3
		'
		Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
		Me.PictureBox3.Location = New System.Drawing.Point(7, 7)
		Me.PictureBox3.Name = "PictureBox3"
		Me.PictureBox3.Size = New System.Drawing.Size(24, 24)
		Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox3.TabIndex = 21
		Me.PictureBox3.TabStop = False
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.lbleditproperty)
		Me.GroupBox1.Controls.Add(Me.txtPort)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.txtPassword)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.chkAnonymous)
		Me.GroupBox1.Controls.Add(Me.txtUser)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.txtHostName)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Location = New System.Drawing.Point(11, 54)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(344, 144)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "FTP Connection Details"
		'
		'lbleditproperty
		'
		Me.lbleditproperty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbleditproperty.Location = New System.Drawing.Point(8, 14)
		Me.lbleditproperty.Name = "lbleditproperty"
		Me.lbleditproperty.Size = New System.Drawing.Size(328, 32)
		Me.lbleditproperty.TabIndex = 27
		Me.lbleditproperty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lbleditproperty.Visible = False
		'
		'txtPort
		'
		Me.txtPort.Location = New System.Drawing.Point(104, 115)
		Me.txtPort.Name = "txtPort"
		Me.txtPort.Size = New System.Drawing.Size(48, 20)
		Me.txtPort.TabIndex = 3
		Me.txtPort.Text = "21"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(8, 115)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(41, 23)
		Me.Label4.TabIndex = 3
		Me.Label4.Text = "Port"
		'
		'txtPassword
		'
		Me.txtPassword.Location = New System.Drawing.Point(104, 83)
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.Size = New System.Drawing.Size(224, 20)
		Me.txtPassword.TabIndex = 2
		Me.txtPassword.Text = ""
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(8, 83)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(81, 23)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "Password"
		'
		'chkAnonymous
		'
		Me.chkAnonymous.Location = New System.Drawing.Point(168, 117)
		Me.chkAnonymous.Name = "chkAnonymous"
		Me.chkAnonymous.Size = New System.Drawing.Size(96, 19)
		Me.chkAnonymous.TabIndex = 4
		Me.chkAnonymous.Text = "Anonymous"
		'
		'txtUser
		'
		Me.txtUser.Location = New System.Drawing.Point(104, 51)
		Me.txtUser.Name = "txtUser"
		Me.txtUser.Size = New System.Drawing.Size(224, 20)
		Me.txtUser.TabIndex = 1
		Me.txtUser.Text = ""
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 51)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(81, 13)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "Login Name"
		'
		'txtHostName
		'
		Me.txtHostName.Location = New System.Drawing.Point(104, 21)
		Me.txtHostName.Name = "txtHostName"
		Me.txtHostName.Size = New System.Drawing.Size(224, 20)
		Me.txtHostName.TabIndex = 0
		Me.txtHostName.Text = ""
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 21)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(81, 23)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Host Name"
		'
		'frmQuickConnect
		'
		Me.AcceptButton = Me.btnOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(362, 232)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.PictureBox3)
		Me.Controls.Add(Me.lblheading)
		Me.Controls.Add(Me.txtRemoteFolder)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOk)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmQuickConnect"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Quick Connect"
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
