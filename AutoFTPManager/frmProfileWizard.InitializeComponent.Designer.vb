Namespace AutoFTPManager
Partial Friend Class frmProfileWizard
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProfileWizard))
        Me.ToolTipCtrl = New System.Windows.Forms.ToolTip(components)
        Me.trvProfile = New System.Windows.Forms.TreeView
        Me.imlProfile = New System.Windows.Forms.ImageList(components)
        Me.txtLoginRetries = New System.Windows.Forms.TextBox()
        Me.txtDataTimeout = New System.Windows.Forms.TextBox()
        Me.txtSerTimeout = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtServerPort = New System.Windows.Forms.TextBox()
        Me.txtHostName = New System.Windows.Forms.TextBox()
        Me.txtIgnoringList = New System.Windows.Forms.TextBox()
        Me.chkSubFolder = New System.Windows.Forms.CheckBox()
        Me.txtRemoteFolder = New System.Windows.Forms.TextBox()
        Me.txtLocalFolder = New System.Windows.Forms.TextBox()
        Me.dtsertimeout = New System.Windows.Forms.DateTimePicker()
        Me.pnlHeading = New System.Windows.Forms.Panel
        Me.frHeading = New System.Windows.Forms.GroupBox
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.lblHeading = New System.Windows.Forms.Label
        Me.pnlTree = New System.Windows.Forms.Panel
        Me.spltVert = New System.Windows.Forms.Splitter
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlParams = New System.Windows.Forms.Panel
        Me.pnlAdvanceOptions = New System.Windows.Forms.Panel
        Me.chkChangeModTime = New System.Windows.Forms.CheckBox
        Me.chkCacheExpire = New System.Windows.Forms.CheckBox
        Me.lblCacheExpireDays = New System.Windows.Forms.Label
        Me.txtCacheExpire = New System.Windows.Forms.TextBox
        Me.chkActiveMode = New System.Windows.Forms.CheckBox
        Me.chkDirCache = New System.Windows.Forms.CheckBox
        Me.chkResDownload = New System.Windows.Forms.CheckBox
        Me.chkResUpload = New System.Windows.Forms.CheckBox
        Me.chkSafeTransfer = New System.Windows.Forms.CheckBox
        Me.pnlAction = New System.Windows.Forms.Panel
        Me.optsize = New System.Windows.Forms.RadioButton
        Me.opttime = New System.Windows.Forms.RadioButton
        Me.Cmbremotesize = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Cmblocalsize = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbRfNewer = New System.Windows.Forms.ComboBox
        Me.cmbLfNewer = New System.Windows.Forms.ComboBox
        Me._lblActions_7 = New System.Windows.Forms.Label
        Me._lblActions_6 = New System.Windows.Forms.Label
        Me.cmbRfrnp = New System.Windows.Forms.ComboBox
        Me._lblActions_5 = New System.Windows.Forms.Label
        Me.cmbLfrnp = New System.Windows.Forms.ComboBox
        Me.cmbLfnp = New System.Windows.Forms.ComboBox
        Me.cmbRfnp = New System.Windows.Forms.ComboBox
        Me._lblActions_4 = New System.Windows.Forms.Label
        Me._lblActions_1 = New System.Windows.Forms.Label
        Me._lblActions_0 = New System.Windows.Forms.Label
        Me.pnlTimeout = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._lblOptions_3 = New System.Windows.Forms.Label
        Me._lblOptions_2 = New System.Windows.Forms.Label
        Me._lblOptions_1 = New System.Windows.Forms.Label
        Me.pnlFTPServer = New System.Windows.Forms.Panel
        Me.lblProfileDescNew = New System.Windows.Forms.Label
        Me.txtProfileDesc = New System.Windows.Forms.TextBox
        Me.gbLogin = New System.Windows.Forms.GroupBox
        Me._lblFTPServer_1 = New System.Windows.Forms.Label
        Me._lblFTPServer_2 = New System.Windows.Forms.Label
        Me._lblOptions_0 = New System.Windows.Forms.Label
        Me._lblFTPServer_0 = New System.Windows.Forms.Label
        Me.btntestftp = New System.Windows.Forms.Button
        Me.pnlFolders = New System.Windows.Forms.Panel
        Me.btnIncludeList = New System.Windows.Forms.Button
        Me.txtIncludeList = New System.Windows.Forms.TextBox
        Me.cmdIgnoringList = New System.Windows.Forms.Button
        Me.cmdRemoteBrowse = New System.Windows.Forms.Button
        Me.cmdLocalBrowse = New System.Windows.Forms.Button
        Me.rbIgnore = New System.Windows.Forms.RadioButton
        Me.rbInclude = New System.Windows.Forms.RadioButton
        Me._lblFTPServer_9 = New System.Windows.Forms.Label
        Me._lblFTPServer_8 = New System.Windows.Forms.Label
        Me.pnlCommand = New System.Windows.Forms.Panel
        Me.pnlCommandContainers = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFinish = New System.Windows.Forms.Button
        Me.chkShowAll = New System.Windows.Forms.CheckBox
        Me.pnlHeading.SuspendLayout()
        Me.frHeading.SuspendLayout()
        Me.pnlTree.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlParams.SuspendLayout()
        Me.pnlAdvanceOptions.SuspendLayout()
        Me.pnlAction.SuspendLayout()
        Me.pnlTimeout.SuspendLayout()
        Me.pnlFTPServer.SuspendLayout()
        Me.gbLogin.SuspendLayout()
        Me.pnlFolders.SuspendLayout()
        Me.pnlCommand.SuspendLayout()
        Me.pnlCommandContainers.SuspendLayout()
        Me.SuspendLayout()

        Me.trvProfile.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.trvProfile.HotTracking = True
        Me.trvProfile.ImageList = Me.imlProfile
        Me.trvProfile.Indent = 19
        Me.trvProfile.Location = New System.Drawing.Point(0, 0)
        Me.trvProfile.Name = "trvProfile"
        Me.trvProfile.Nodes.AddRange(New System.Windows.Forms.TreeNode() { _
        New System.Windows.Forms.TreeNode("Host specifications", 0, 0, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("FTP Server", 3, 2), New System.Windows.Forms.TreeNode("Timeout/Login retries", 3, 2)}), _
        New System.Windows.Forms.TreeNode("Folder specifications", 1, 1, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Synchronize Folders", 3, 2), New System.Windows.Forms.TreeNode("Action rules", 3, 2), New System.Windows.Forms.TreeNode("Advance options", 3, 2)})})
        Me.trvProfile.ShowPlusMinus = False
        Me.trvProfile.ShowRootLines = False
        Me.trvProfile.Size = New System.Drawing.Size(150, 634)
        Me.trvProfile.TabIndex = 0
        Me.ToolTipCtrl.SetToolTip(Me.trvProfile, "Parameters for profile")

        Me.imlProfile.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlProfile.ImageStream = CType(resources.GetObject("imlProfile.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlProfile.TransparentColor = System.Drawing.Color.Transparent

        Me.txtLoginRetries.AcceptsReturn = True
        Me.txtLoginRetries.AutoSize = False
        Me.txtLoginRetries.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoginRetries.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoginRetries.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginRetries.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoginRetries.Location = New System.Drawing.Point(136, 80)
        Me.txtLoginRetries.MaxLength = 2
        Me.txtLoginRetries.Name = "txtLoginRetries"
        Me.txtLoginRetries.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoginRetries.Size = New System.Drawing.Size(41, 22)
        Me.txtLoginRetries.TabIndex = 2
        Me.txtLoginRetries.Text = "5"
        Me.ToolTipCtrl.SetToolTip(Me.txtLoginRetries, "Specify number of login retries in case of connection failure")

        Me.txtDataTimeout.AcceptsReturn = True
        Me.txtDataTimeout.AutoSize = False
        Me.txtDataTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDataTimeout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataTimeout.Location = New System.Drawing.Point(136, 48)
        Me.txtDataTimeout.MaxLength = 2
        Me.txtDataTimeout.Name = "txtDataTimeout"
        Me.txtDataTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDataTimeout.Size = New System.Drawing.Size(41, 22)
        Me.txtDataTimeout.TabIndex = 1
        Me.txtDataTimeout.Text = "50"
        Me.ToolTipCtrl.SetToolTip(Me.txtDataTimeout, "Specify data transfer timeout")

        Me.txtSerTimeout.AcceptsReturn = True
        Me.txtSerTimeout.AutoSize = False
        Me.txtSerTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtSerTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSerTimeout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSerTimeout.Location = New System.Drawing.Point(272, 56)
        Me.txtSerTimeout.MaxLength = 2
        Me.txtSerTimeout.Name = "txtSerTimeout"
        Me.txtSerTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSerTimeout.Size = New System.Drawing.Size(41, 22)
        Me.txtSerTimeout.TabIndex = 0
        Me.txtSerTimeout.Text = "50"
        Me.ToolTipCtrl.SetToolTip(Me.txtSerTimeout, "Specify time to wait for reply from FTP server")
        Me.txtSerTimeout.Visible = False

        Me.txtUserName.AcceptsReturn = True
        Me.txtUserName.AutoSize = False
        Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserName.Location = New System.Drawing.Point(135, 24)
        Me.txtUserName.MaxLength = 0
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserName.Size = New System.Drawing.Size(176, 22)
        Me.txtUserName.TabIndex = 2
        Me.txtUserName.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtUserName, "Specify FTP user name")

        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.AutoSize = False
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.Location = New System.Drawing.Point(135, 52)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(176, 22)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtPassword, "Specify password")

        Me.txtServerPort.AcceptsReturn = True
        Me.txtServerPort.AutoSize = False
        Me.txtServerPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtServerPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServerPort.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtServerPort.Location = New System.Drawing.Point(287, 168)
        Me.txtServerPort.MaxLength = 5
        Me.txtServerPort.Name = "txtServerPort"
        Me.txtServerPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServerPort.Size = New System.Drawing.Size(48, 22)
        Me.txtServerPort.TabIndex = 3
        Me.txtServerPort.Text = "21"
        Me.ToolTipCtrl.SetToolTip(Me.txtServerPort, "Specify server port number (Default : 21)")

        Me.txtHostName.AcceptsReturn = True
        Me.txtHostName.AutoSize = False
        Me.txtHostName.BackColor = System.Drawing.SystemColors.Window
        Me.txtHostName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHostName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHostName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHostName.Location = New System.Drawing.Point(144, 50)
        Me.txtHostName.MaxLength = 0
        Me.txtHostName.Name = "txtHostName"
        Me.txtHostName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHostName.Size = New System.Drawing.Size(192, 22)
        Me.txtHostName.TabIndex = 1
        Me.txtHostName.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtHostName, "Specify FTP server name or IP address e.g. ftp.myserver.com")

        Me.txtIgnoringList.AcceptsReturn = True
        Me.txtIgnoringList.AutoSize = False
        Me.txtIgnoringList.BackColor = System.Drawing.SystemColors.Window
        Me.txtIgnoringList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIgnoringList.Enabled = False
        Me.txtIgnoringList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIgnoringList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIgnoringList.Location = New System.Drawing.Point(92, 112)
        Me.txtIgnoringList.MaxLength = 0
        Me.txtIgnoringList.Name = "txtIgnoringList"
        Me.txtIgnoringList.ReadOnly = True
        Me.txtIgnoringList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIgnoringList.Size = New System.Drawing.Size(180, 22)
        Me.txtIgnoringList.TabIndex = 7
        Me.txtIgnoringList.Text = "0 items ignored"
        Me.ToolTipCtrl.SetToolTip(Me.txtIgnoringList, "Specify files and extentions to be ignored during data transfer")

        Me.chkSubFolder.BackColor = System.Drawing.SystemColors.Control
        Me.chkSubFolder.Checked = True
        Me.chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSubFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubFolder.Location = New System.Drawing.Point(92, 79)
        Me.chkSubFolder.Name = "chkSubFolder"
        Me.chkSubFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSubFolder.Size = New System.Drawing.Size(152, 17)
        Me.chkSubFolder.TabIndex = 4
        Me.chkSubFolder.Text = "Include SubFolder(s)"
        Me.ToolTipCtrl.SetToolTip(Me.chkSubFolder, "Examine subfolders during data transfer")

        Me.txtRemoteFolder.AcceptsReturn = True
        Me.txtRemoteFolder.AutoSize = False
        Me.txtRemoteFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtRemoteFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRemoteFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemoteFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRemoteFolder.Location = New System.Drawing.Point(92, 48)
        Me.txtRemoteFolder.MaxLength = 0
        Me.txtRemoteFolder.Name = "txtRemoteFolder"
        Me.txtRemoteFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRemoteFolder.Size = New System.Drawing.Size(180, 22)
        Me.txtRemoteFolder.TabIndex = 2
        Me.txtRemoteFolder.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtRemoteFolder, "Choose remote folder on your FTP server to Synchronize")

        Me.txtLocalFolder.AcceptsReturn = True
        Me.txtLocalFolder.AutoSize = False
        Me.txtLocalFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtLocalFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLocalFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocalFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLocalFolder.Location = New System.Drawing.Point(92, 16)
        Me.txtLocalFolder.MaxLength = 0
        Me.txtLocalFolder.Name = "txtLocalFolder"
        Me.txtLocalFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLocalFolder.Size = New System.Drawing.Size(180, 22)
        Me.txtLocalFolder.TabIndex = 0
        Me.txtLocalFolder.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtLocalFolder, "Choose local folder on your machine to Synchronize")

        Me.dtsertimeout.CustomFormat = "mm : ss "
        Me.dtsertimeout.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtsertimeout.Location = New System.Drawing.Point(136, 16)
        Me.dtsertimeout.Name = "dtsertimeout"
        Me.dtsertimeout.ShowUpDown = True
        Me.dtsertimeout.Size = New System.Drawing.Size(64, 20)
        Me.dtsertimeout.TabIndex = 0
        Me.ToolTipCtrl.SetToolTip(Me.dtsertimeout, "Specify time to wait for reply from FTP server")

        Me.pnlHeading.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHeading.Controls.Add(Me.frHeading)
        Me.pnlHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeading.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeading.Name = "pnlHeading"
        Me.pnlHeading.Size = New System.Drawing.Size(546, 48)
        Me.pnlHeading.TabIndex = 71

        Me.frHeading.BackColor = System.Drawing.SystemColors.Control
        Me.frHeading.Controls.Add(Me.picIcon)
        Me.frHeading.Controls.Add(Me.lblNote)
        Me.frHeading.Controls.Add(Me.lblHeading)
        Me.frHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.frHeading.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frHeading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frHeading.Location = New System.Drawing.Point(0, 0)
        Me.frHeading.Name = "frHeading"
        Me.frHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frHeading.Size = New System.Drawing.Size(546, 48)
        Me.frHeading.TabIndex = 57
        Me.frHeading.TabStop = False

        Me.picIcon.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picIcon.Image = CType(resources.GetObject("picIcon.Image"), System.Drawing.Image)
        Me.picIcon.Location = New System.Drawing.Point(8, 16)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(16, 16)
        Me.picIcon.TabIndex = 75
        Me.picIcon.TabStop = False

        Me.lblNote.Location = New System.Drawing.Point(61, 27)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(259, 15)
        Me.lblNote.TabIndex = 74
        Me.lblNote.Text = "Note : "
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.lblHeading.BackColor = System.Drawing.SystemColors.Control
        Me.lblHeading.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblHeading.Location = New System.Drawing.Point(28, 11)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeading.Size = New System.Drawing.Size(114, 19)
        Me.lblHeading.TabIndex = 57
        Me.lblHeading.Text = "Profile properties"

        Me.pnlTree.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTree.Controls.Add(Me.trvProfile)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTree.Location = New System.Drawing.Point(0, 48)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(150, 296)
        Me.pnlTree.TabIndex = 72

        Me.spltVert.Enabled = False
        Me.spltVert.Location = New System.Drawing.Point(150, 48)
        Me.spltVert.Name = "spltVert"
        Me.spltVert.Size = New System.Drawing.Size(3, 296)
        Me.spltVert.TabIndex = 73
        Me.spltVert.TabStop = False

        Me.pnlRight.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRight.Controls.Add(Me.pnlParams)
        Me.pnlRight.Controls.Add(Me.pnlCommand)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(153, 48)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(393, 296)
        Me.pnlRight.TabIndex = 74

        Me.pnlParams.BackColor = System.Drawing.SystemColors.Control
        Me.pnlParams.Controls.Add(Me.pnlFolders)
        Me.pnlParams.Controls.Add(Me.pnlAdvanceOptions)
        Me.pnlParams.Controls.Add(Me.pnlAction)
        Me.pnlParams.Controls.Add(Me.pnlTimeout)
        Me.pnlParams.Controls.Add(Me.pnlFTPServer)
        Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParams.Location = New System.Drawing.Point(0, 0)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(393, 256)
        Me.pnlParams.TabIndex = 0

        Me.pnlAdvanceOptions.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAdvanceOptions.Controls.Add(Me.chkChangeModTime)
        Me.pnlAdvanceOptions.Controls.Add(Me.chkCacheExpire)
        Me.pnlAdvanceOptions.Controls.Add(Me.lblCacheExpireDays)
        Me.pnlAdvanceOptions.Controls.Add(Me.txtCacheExpire)
        Me.pnlAdvanceOptions.Controls.Add(Me.chkActiveMode)
        Me.pnlAdvanceOptions.Controls.Add(Me.chkDirCache)
        Me.pnlAdvanceOptions.Controls.Add(Me.chkResDownload)
        Me.pnlAdvanceOptions.Controls.Add(Me.chkResUpload)
        Me.pnlAdvanceOptions.Controls.Add(Me.chkSafeTransfer)
        Me.pnlAdvanceOptions.Location = New System.Drawing.Point(8, 291)
        Me.pnlAdvanceOptions.Name = "pnlAdvanceOptions"
        Me.pnlAdvanceOptions.Size = New System.Drawing.Size(344, 190)
        Me.pnlAdvanceOptions.TabIndex = 5
        Me.pnlAdvanceOptions.TabStop = True

        Me.chkChangeModTime.Checked = True
        Me.chkChangeModTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkChangeModTime.Location = New System.Drawing.Point(16, 112)
        Me.chkChangeModTime.Name = "chkChangeModTime"
        Me.chkChangeModTime.Size = New System.Drawing.Size(176, 18)
        Me.chkChangeModTime.TabIndex = 4
        Me.chkChangeModTime.Text = "Use Time Zone Difference"

        Me.chkCacheExpire.BackColor = System.Drawing.SystemColors.Control
        Me.chkCacheExpire.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCacheExpire.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCacheExpire.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCacheExpire.Location = New System.Drawing.Point(81, 160)
        Me.chkCacheExpire.Name = "chkCacheExpire"
        Me.chkCacheExpire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCacheExpire.Size = New System.Drawing.Size(112, 17)
        Me.chkCacheExpire.TabIndex = 84
        Me.chkCacheExpire.Text = "Expire cache after"
        Me.chkCacheExpire.Visible = False

        Me.lblCacheExpireDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblCacheExpireDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCacheExpireDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCacheExpireDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCacheExpireDays.Location = New System.Drawing.Point(233, 160)
        Me.lblCacheExpireDays.Name = "lblCacheExpireDays"
        Me.lblCacheExpireDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCacheExpireDays.Size = New System.Drawing.Size(37, 15)
        Me.lblCacheExpireDays.TabIndex = 83
        Me.lblCacheExpireDays.Text = "Day(s)"
        Me.lblCacheExpireDays.Visible = False

        Me.txtCacheExpire.AcceptsReturn = True
        Me.txtCacheExpire.AutoSize = False
        Me.txtCacheExpire.BackColor = System.Drawing.SystemColors.Window
        Me.txtCacheExpire.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCacheExpire.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCacheExpire.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCacheExpire.Location = New System.Drawing.Point(193, 152)
        Me.txtCacheExpire.MaxLength = 2
        Me.txtCacheExpire.Name = "txtCacheExpire"
        Me.txtCacheExpire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCacheExpire.Size = New System.Drawing.Size(26, 22)
        Me.txtCacheExpire.TabIndex = 81
        Me.txtCacheExpire.Text = "5"
        Me.txtCacheExpire.Visible = False

        Me.chkActiveMode.BackColor = System.Drawing.SystemColors.Control
        Me.chkActiveMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkActiveMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActiveMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkActiveMode.Location = New System.Drawing.Point(16, 8)
        Me.chkActiveMode.Name = "chkActiveMode"
        Me.chkActiveMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkActiveMode.Size = New System.Drawing.Size(208, 17)
        Me.chkActiveMode.TabIndex = 0
        Me.chkActiveMode.Text = "Active Mode"

        Me.chkDirCache.BackColor = System.Drawing.SystemColors.Control
        Me.chkDirCache.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDirCache.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDirCache.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDirCache.Location = New System.Drawing.Point(65, 136)
        Me.chkDirCache.Name = "chkDirCache"
        Me.chkDirCache.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDirCache.Size = New System.Drawing.Size(208, 17)
        Me.chkDirCache.TabIndex = 4
        Me.chkDirCache.Text = "Use Remote Folder Cache"
        Me.chkDirCache.Visible = False

        Me.chkResDownload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResDownload.Checked = True
        Me.chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResDownload.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResDownload.Location = New System.Drawing.Point(16, 35)
        Me.chkResDownload.Name = "chkResDownload"
        Me.chkResDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResDownload.Size = New System.Drawing.Size(208, 17)
        Me.chkResDownload.TabIndex = 1
        Me.chkResDownload.Text = "Resume Download(s)"

        Me.chkResUpload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResUpload.Checked = True
        Me.chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResUpload.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResUpload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResUpload.Location = New System.Drawing.Point(16, 62)
        Me.chkResUpload.Name = "chkResUpload"
        Me.chkResUpload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResUpload.Size = New System.Drawing.Size(208, 17)
        Me.chkResUpload.TabIndex = 2
        Me.chkResUpload.Text = "Resume Upload(s)"

        Me.chkSafeTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.chkSafeTransfer.Checked = True
        Me.chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSafeTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSafeTransfer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSafeTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSafeTransfer.Location = New System.Drawing.Point(16, 89)
        Me.chkSafeTransfer.Name = "chkSafeTransfer"
        Me.chkSafeTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSafeTransfer.Size = New System.Drawing.Size(208, 17)
        Me.chkSafeTransfer.TabIndex = 3
        Me.chkSafeTransfer.Text = "Use Safe Upload Technology"

        Me.pnlAction.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAction.Controls.Add(Me.optsize)
        Me.pnlAction.Controls.Add(Me.opttime)
        Me.pnlAction.Controls.Add(Me.Cmbremotesize)
        Me.pnlAction.Controls.Add(Me.Label4)
        Me.pnlAction.Controls.Add(Me.Cmblocalsize)
        Me.pnlAction.Controls.Add(Me.Label3)
        Me.pnlAction.Controls.Add(Me.cmbRfNewer)
        Me.pnlAction.Controls.Add(Me.cmbLfNewer)
        Me.pnlAction.Controls.Add(Me._lblActions_7)
        Me.pnlAction.Controls.Add(Me._lblActions_6)
        Me.pnlAction.Controls.Add(Me.cmbRfrnp)
        Me.pnlAction.Controls.Add(Me._lblActions_5)
        Me.pnlAction.Controls.Add(Me.cmbLfrnp)
        Me.pnlAction.Controls.Add(Me.cmbLfnp)
        Me.pnlAction.Controls.Add(Me.cmbRfnp)
        Me.pnlAction.Controls.Add(Me._lblActions_4)
        Me.pnlAction.Controls.Add(Me._lblActions_1)
        Me.pnlAction.Controls.Add(Me._lblActions_0)
        Me.pnlAction.Location = New System.Drawing.Point(8, 8)
        Me.pnlAction.Name = "pnlAction"
        Me.pnlAction.Size = New System.Drawing.Size(376, 256)
        Me.pnlAction.TabIndex = 4
        Me.pnlAction.TabStop = True

        Me.optsize.Location = New System.Drawing.Point(5, 132)
        Me.optsize.Name = "optsize"
        Me.optsize.Size = New System.Drawing.Size(16, 16)
        Me.optsize.TabIndex = 4
        Me.optsize.Text = "RadioButton2"

        Me.opttime.Location = New System.Drawing.Point(5, 196)
        Me.opttime.Name = "opttime"
        Me.opttime.Size = New System.Drawing.Size(16, 16)
        Me.opttime.TabIndex = 7
        Me.opttime.Text = "RadioButton1"

        Me.Cmbremotesize.BackColor = System.Drawing.SystemColors.Window
        Me.Cmbremotesize.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmbremotesize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmbremotesize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmbremotesize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmbremotesize.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Delete remote file with confirmation", "Download remote file", "Download remote file with confirmation", "Download remote file and Delete"})
        Me.Cmbremotesize.Location = New System.Drawing.Point(153, 164)
        Me.Cmbremotesize.Name = "Cmbremotesize"
        Me.Cmbremotesize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmbremotesize.Size = New System.Drawing.Size(221, 22)
        Me.Cmbremotesize.TabIndex = 6

        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(20, 161)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(128, 23)
        Me.Label4.TabIndex = 102
        Me.Label4.Text = "If remote file size  greater than local file size"

        Me.Cmblocalsize.BackColor = System.Drawing.SystemColors.Window
        Me.Cmblocalsize.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmblocalsize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmblocalsize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmblocalsize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmblocalsize.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Delete local file with confirmation", "Upload local file", "Upload local file with confirmation", "Upload local file and Delete"})
        Me.Cmblocalsize.Location = New System.Drawing.Point(153, 133)
        Me.Cmblocalsize.Name = "Cmblocalsize"
        Me.Cmblocalsize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmblocalsize.Size = New System.Drawing.Size(221, 22)
        Me.Cmblocalsize.TabIndex = 5

        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(20, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(120, 24)
        Me.Label3.TabIndex = 100
        Me.Label3.Text = "If local file size greater than remote file size"

        Me.cmbRfNewer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfNewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfNewer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfNewer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfNewer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfNewer.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Delete remote file with confirmation", "Download remote file", "Download remote file with confirmation", "Download remote file and Delete"})
        Me.cmbRfNewer.Location = New System.Drawing.Point(153, 226)
        Me.cmbRfNewer.Name = "cmbRfNewer"
        Me.cmbRfNewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfNewer.Size = New System.Drawing.Size(221, 22)
        Me.cmbRfNewer.TabIndex = 9

        Me.cmbLfNewer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfNewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfNewer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfNewer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfNewer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfNewer.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Delete local file with confirmation", "Upload local file", "Upload local file with confirmation", "Upload local file and Delete"})
        Me.cmbLfNewer.Location = New System.Drawing.Point(153, 195)
        Me.cmbLfNewer.Name = "cmbLfNewer"
        Me.cmbLfNewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfNewer.Size = New System.Drawing.Size(221, 22)
        Me.cmbLfNewer.TabIndex = 8

        Me._lblActions_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_7.Location = New System.Drawing.Point(20, 224)
        Me._lblActions_7.Name = "_lblActions_7"
        Me._lblActions_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_7.Size = New System.Drawing.Size(115, 24)
        Me._lblActions_7.TabIndex = 94
        Me._lblActions_7.Text = "If remote file is newer than local file"

        Me._lblActions_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_6.Location = New System.Drawing.Point(20, 194)
        Me._lblActions_6.Name = "_lblActions_6"
        Me._lblActions_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_6.Size = New System.Drawing.Size(115, 24)
        Me._lblActions_6.TabIndex = 93
        Me._lblActions_6.Text = "If local file is newer than remote file"

        Me.cmbRfrnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfrnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfrnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfrnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfrnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfrnp.Items.AddRange(New Object() {"Do Nothing", "Delete local folder", "Delete local folder with confirmation", "Upload local folder", "Upload local folder with confirmation"})
        Me.cmbRfrnp.Location = New System.Drawing.Point(153, 104)
        Me.cmbRfrnp.Name = "cmbRfrnp"
        Me.cmbRfrnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfrnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbRfrnp.TabIndex = 3

        Me._lblActions_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_5.Location = New System.Drawing.Point(20, 101)
        Me._lblActions_5.Name = "_lblActions_5"
        Me._lblActions_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_5.Size = New System.Drawing.Size(110, 24)
        Me._lblActions_5.TabIndex = 72
        Me._lblActions_5.Text = "If remote folder is not present"

        Me.cmbLfrnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfrnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfrnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfrnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfrnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfrnp.Items.AddRange(New Object() {"Do Nothing", "Delete remote folder", "Delete remote folder with confirmation", "Download remote folder", "Download remote folder with confirmation"})
        Me.cmbLfrnp.Location = New System.Drawing.Point(153, 72)
        Me.cmbLfrnp.Name = "cmbLfrnp"
        Me.cmbLfrnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfrnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbLfrnp.TabIndex = 2

        Me.cmbLfnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfnp.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Delete remote file with confirmation", "Download remote file", "Download remote file with confirmation", "Download remote file and Delete"})
        Me.cmbLfnp.Location = New System.Drawing.Point(153, 40)
        Me.cmbLfnp.Name = "cmbLfnp"
        Me.cmbLfnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbLfnp.TabIndex = 1

        Me.cmbRfnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfnp.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Delete local file with confirmation", "Upload local file", "Upload local file with confirmation", "Upload local file and Delete"})
        Me.cmbRfnp.Location = New System.Drawing.Point(153, 9)
        Me.cmbRfnp.Name = "cmbRfnp"
        Me.cmbRfnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbRfnp.TabIndex = 0

        Me._lblActions_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_4.Location = New System.Drawing.Point(20, 68)
        Me._lblActions_4.Name = "_lblActions_4"
        Me._lblActions_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_4.Size = New System.Drawing.Size(110, 24)
        Me._lblActions_4.TabIndex = 70
        Me._lblActions_4.Text = "If local folder is not present"

        Me._lblActions_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_1.Location = New System.Drawing.Point(20, 38)
        Me._lblActions_1.Name = "_lblActions_1"
        Me._lblActions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_1.Size = New System.Drawing.Size(120, 27)
        Me._lblActions_1.TabIndex = 68
        Me._lblActions_1.Text = "If local file is not present"

        Me._lblActions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_0.Location = New System.Drawing.Point(20, 6)
        Me._lblActions_0.Name = "_lblActions_0"
        Me._lblActions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_0.Size = New System.Drawing.Size(118, 26)
        Me._lblActions_0.TabIndex = 67
        Me._lblActions_0.Text = "If remote file is not present"

        Me.pnlTimeout.Controls.Add(Me.dtsertimeout)
        Me.pnlTimeout.Controls.Add(Me.Label2)
        Me.pnlTimeout.Controls.Add(Me.Label1)
        Me.pnlTimeout.Controls.Add(Me.txtLoginRetries)
        Me.pnlTimeout.Controls.Add(Me.txtDataTimeout)
        Me.pnlTimeout.Controls.Add(Me.txtSerTimeout)
        Me.pnlTimeout.Controls.Add(Me._lblOptions_3)
        Me.pnlTimeout.Controls.Add(Me._lblOptions_2)
        Me.pnlTimeout.Controls.Add(Me._lblOptions_1)
        Me.pnlTimeout.Location = New System.Drawing.Point(419, 480)
        Me.pnlTimeout.Name = "pnlTimeout"
        Me.pnlTimeout.Size = New System.Drawing.Size(344, 128)
        Me.pnlTimeout.TabIndex = 2
        Me.pnlTimeout.TabStop = True

        Me.Label2.Location = New System.Drawing.Point(184, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "(Seconds)"

        Me.Label1.Location = New System.Drawing.Point(202, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "(mm:ss)"

        Me._lblOptions_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_3.Location = New System.Drawing.Point(16, 83)
        Me._lblOptions_3.Name = "_lblOptions_3"
        Me._lblOptions_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_3.Size = New System.Drawing.Size(120, 15)
        Me._lblOptions_3.TabIndex = 44
        Me._lblOptions_3.Text = "Login Retries:"

        Me._lblOptions_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_2.Location = New System.Drawing.Point(16, 52)
        Me._lblOptions_2.Name = "_lblOptions_2"
        Me._lblOptions_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_2.Size = New System.Drawing.Size(120, 15)
        Me._lblOptions_2.TabIndex = 43
        Me._lblOptions_2.Text = "Data Transfer Timeout:"

        Me._lblOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_1.Location = New System.Drawing.Point(16, 19)
        Me._lblOptions_1.Name = "_lblOptions_1"
        Me._lblOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_1.Size = New System.Drawing.Size(120, 15)
        Me._lblOptions_1.TabIndex = 42
        Me._lblOptions_1.Text = "Server Timeout:"

        Me.pnlFTPServer.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFTPServer.Controls.Add(Me.lblProfileDescNew)
        Me.pnlFTPServer.Controls.Add(Me.txtProfileDesc)
        Me.pnlFTPServer.Controls.Add(Me.gbLogin)
        Me.pnlFTPServer.Controls.Add(Me.txtServerPort)
        Me.pnlFTPServer.Controls.Add(Me._lblOptions_0)
        Me.pnlFTPServer.Controls.Add(Me._lblFTPServer_0)
        Me.pnlFTPServer.Controls.Add(Me.txtHostName)
        Me.pnlFTPServer.Controls.Add(Me.btntestftp)
        Me.pnlFTPServer.Location = New System.Drawing.Point(404, 248)
        Me.pnlFTPServer.Name = "pnlFTPServer"
        Me.pnlFTPServer.Size = New System.Drawing.Size(352, 204)
        Me.pnlFTPServer.TabIndex = 0
        Me.pnlFTPServer.TabStop = True

        Me.lblProfileDescNew.BackColor = System.Drawing.SystemColors.Control
        Me.lblProfileDescNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProfileDescNew.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfileDescNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProfileDescNew.Location = New System.Drawing.Point(16, 18)
        Me.lblProfileDescNew.Name = "lblProfileDescNew"
        Me.lblProfileDescNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProfileDescNew.Size = New System.Drawing.Size(81, 17)
        Me.lblProfileDescNew.TabIndex = 62
        Me.lblProfileDescNew.Text = "Profile Name"

        Me.txtProfileDesc.AcceptsReturn = True
        Me.txtProfileDesc.AutoSize = False
        Me.txtProfileDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtProfileDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProfileDesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProfileDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProfileDesc.Location = New System.Drawing.Point(144, 16)
        Me.txtProfileDesc.MaxLength = 0
        Me.txtProfileDesc.Name = "txtProfileDesc"
        Me.txtProfileDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProfileDesc.Size = New System.Drawing.Size(192, 22)
        Me.txtProfileDesc.TabIndex = 0
        Me.txtProfileDesc.Text = ""

        Me.gbLogin.Controls.Add(Me.txtUserName)
        Me.gbLogin.Controls.Add(Me.txtPassword)
        Me.gbLogin.Controls.Add(Me._lblFTPServer_1)
        Me.gbLogin.Controls.Add(Me._lblFTPServer_2)
        Me.gbLogin.Location = New System.Drawing.Point(8, 76)
        Me.gbLogin.Name = "gbLogin"
        Me.gbLogin.Size = New System.Drawing.Size(328, 88)
        Me.gbLogin.TabIndex = 2
        Me.gbLogin.TabStop = False
        Me.gbLogin.Text = "Login"

        Me._lblFTPServer_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_1.Location = New System.Drawing.Point(40, 24)
        Me._lblFTPServer_1.Name = "_lblFTPServer_1"
        Me._lblFTPServer_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_1.Size = New System.Drawing.Size(64, 15)
        Me._lblFTPServer_1.TabIndex = 49
        Me._lblFTPServer_1.Text = "User Name:"

        Me._lblFTPServer_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_2.Location = New System.Drawing.Point(40, 52)
        Me._lblFTPServer_2.Name = "_lblFTPServer_2"
        Me._lblFTPServer_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_2.Size = New System.Drawing.Size(64, 15)
        Me._lblFTPServer_2.TabIndex = 48
        Me._lblFTPServer_2.Text = "Password:"

        Me._lblOptions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_0.Location = New System.Drawing.Point(224, 172)
        Me._lblOptions_0.Name = "_lblOptions_0"
        Me._lblOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_0.Size = New System.Drawing.Size(64, 15)
        Me._lblOptions_0.TabIndex = 48
        Me._lblOptions_0.Text = "Server Port:"

        Me._lblFTPServer_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_0.Location = New System.Drawing.Point(16, 50)
        Me._lblFTPServer_0.Name = "_lblFTPServer_0"
        Me._lblFTPServer_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_0.Size = New System.Drawing.Size(126, 17)
        Me._lblFTPServer_0.TabIndex = 46
        Me._lblFTPServer_0.Text = "Host name or IP address"

        Me.btntestftp.Location = New System.Drawing.Point(213, 195)
        Me.btntestftp.Name = "btntestftp"
        Me.btntestftp.Size = New System.Drawing.Size(125, 24)
        Me.btntestftp.TabIndex = 63
        Me.btntestftp.Text = "&Test FTP Connection"

        Me.pnlFolders.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFolders.Controls.Add(Me.btnIncludeList)
        Me.pnlFolders.Controls.Add(Me.txtIncludeList)
        Me.pnlFolders.Controls.Add(Me.cmdIgnoringList)
        Me.pnlFolders.Controls.Add(Me.txtIgnoringList)
        Me.pnlFolders.Controls.Add(Me.cmdRemoteBrowse)
        Me.pnlFolders.Controls.Add(Me.cmdLocalBrowse)
        Me.pnlFolders.Controls.Add(Me.chkSubFolder)
        Me.pnlFolders.Controls.Add(Me.txtRemoteFolder)
        Me.pnlFolders.Controls.Add(Me.txtLocalFolder)
        Me.pnlFolders.Controls.Add(Me.rbIgnore)
        Me.pnlFolders.Controls.Add(Me.rbInclude)
        Me.pnlFolders.Controls.Add(Me._lblFTPServer_9)
        Me.pnlFolders.Controls.Add(Me._lblFTPServer_8)
        Me.pnlFolders.Location = New System.Drawing.Point(8, 384)
        Me.pnlFolders.Name = "pnlFolders"
        Me.pnlFolders.Size = New System.Drawing.Size(344, 176)
        Me.pnlFolders.TabIndex = 3
        Me.pnlFolders.TabStop = True

        Me.btnIncludeList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncludeList.Location = New System.Drawing.Point(276, 142)
        Me.btnIncludeList.Name = "btnIncludeList"
        Me.btnIncludeList.Size = New System.Drawing.Size(63, 23)
        Me.btnIncludeList.TabIndex = 9
        Me.btnIncludeList.Text = "Sel&ect..."

        Me.txtIncludeList.AcceptsReturn = True
        Me.txtIncludeList.AutoSize = False
        Me.txtIncludeList.BackColor = System.Drawing.SystemColors.Window
        Me.txtIncludeList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIncludeList.Enabled = False
        Me.txtIncludeList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncludeList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIncludeList.Location = New System.Drawing.Point(92, 142)
        Me.txtIncludeList.MaxLength = 0
        Me.txtIncludeList.Name = "txtIncludeList"
        Me.txtIncludeList.ReadOnly = True
        Me.txtIncludeList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIncludeList.Size = New System.Drawing.Size(180, 22)
        Me.txtIncludeList.TabIndex = 10
        Me.txtIncludeList.Text = "0 items included"

        Me.cmdIgnoringList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIgnoringList.Location = New System.Drawing.Point(276, 112)
        Me.cmdIgnoringList.Name = "cmdIgnoringList"
        Me.cmdIgnoringList.Size = New System.Drawing.Size(63, 23)
        Me.cmdIgnoringList.TabIndex = 6
        Me.cmdIgnoringList.Text = "Se&lect..."

        Me.cmdRemoteBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoteBrowse.Location = New System.Drawing.Point(276, 48)
        Me.cmdRemoteBrowse.Name = "cmdRemoteBrowse"
        Me.cmdRemoteBrowse.Size = New System.Drawing.Size(63, 23)
        Me.cmdRemoteBrowse.TabIndex = 3
        Me.cmdRemoteBrowse.Text = "Brow&se..."

        Me.cmdLocalBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLocalBrowse.Location = New System.Drawing.Point(276, 16)
        Me.cmdLocalBrowse.Name = "cmdLocalBrowse"
        Me.cmdLocalBrowse.Size = New System.Drawing.Size(63, 23)
        Me.cmdLocalBrowse.TabIndex = 1
        Me.cmdLocalBrowse.Text = "Bro&wse..."

        Me.rbIgnore.Location = New System.Drawing.Point(10, 112)
        Me.rbIgnore.Name = "rbIgnore"
        Me.rbIgnore.Size = New System.Drawing.Size(76, 24)
        Me.rbIgnore.TabIndex = 5
        Me.rbIgnore.Text = "Ignore List:"

        Me.rbInclude.Location = New System.Drawing.Point(10, 140)
        Me.rbInclude.Name = "rbInclude"
        Me.rbInclude.Size = New System.Drawing.Size(88, 24)
        Me.rbInclude.TabIndex = 8
        Me.rbInclude.Text = "Include List:"

        Me._lblFTPServer_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_9.Location = New System.Drawing.Point(10, 48)
        Me._lblFTPServer_9.Name = "_lblFTPServer_9"
        Me._lblFTPServer_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_9.Size = New System.Drawing.Size(80, 15)
        Me._lblFTPServer_9.TabIndex = 54
        Me._lblFTPServer_9.Text = "Remote Folder:"

        Me._lblFTPServer_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_8.Location = New System.Drawing.Point(10, 16)
        Me._lblFTPServer_8.Name = "_lblFTPServer_8"
        Me._lblFTPServer_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_8.Size = New System.Drawing.Size(80, 15)
        Me._lblFTPServer_8.TabIndex = 53
        Me._lblFTPServer_8.Text = "Local Folder:"

        Me.pnlCommand.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommand.Controls.Add(Me.pnlCommandContainers)
        Me.pnlCommand.Controls.Add(Me.chkShowAll)
        Me.pnlCommand.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommand.Location = New System.Drawing.Point(0, 256)
        Me.pnlCommand.Name = "pnlCommand"
        Me.pnlCommand.Size = New System.Drawing.Size(393, 40)
        Me.pnlCommand.TabIndex = 75

        Me.pnlCommandContainers.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommandContainers.Controls.Add(Me.cmdCancel)
        Me.pnlCommandContainers.Controls.Add(Me.cmdFinish)
        Me.pnlCommandContainers.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlCommandContainers.Location = New System.Drawing.Point(225, 0)
        Me.pnlCommandContainers.Name = "pnlCommandContainers"
        Me.pnlCommandContainers.Size = New System.Drawing.Size(168, 40)
        Me.pnlCommandContainers.TabIndex = 1

        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(89, 14)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"

        Me.cmdFinish.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFinish.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFinish.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFinish.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFinish.Location = New System.Drawing.Point(9, 14)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFinish.Size = New System.Drawing.Size(73, 23)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "&OK"

        Me.chkShowAll.Checked = True
        Me.chkShowAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowAll.Location = New System.Drawing.Point(12, 16)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(159, 16)
        Me.chkShowAll.TabIndex = 0
        Me.chkShowAll.Text = "&Show all parameters"
        Me.AcceptButton = Me.cmdFinish
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(546, 344)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.spltVert)
        Me.Controls.Add(Me.pnlTree)
        Me.Controls.Add(Me.pnlHeading)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(198, 177)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(552, 376)
        Me.MinimizeBox = False
        Me.Name = "frmProfileWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Profile Wizard"
        Me.pnlHeading.ResumeLayout(False)
        Me.frHeading.ResumeLayout(False)
        Me.pnlTree.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlParams.ResumeLayout(False)
        Me.pnlAdvanceOptions.ResumeLayout(False)
        Me.pnlAction.ResumeLayout(False)
        Me.pnlTimeout.ResumeLayout(False)
        Me.pnlFTPServer.ResumeLayout(False)
        Me.gbLogin.ResumeLayout(False)
        Me.pnlFolders.ResumeLayout(False)
        Me.pnlCommand.ResumeLayout(False)
        Me.pnlCommandContainers.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
