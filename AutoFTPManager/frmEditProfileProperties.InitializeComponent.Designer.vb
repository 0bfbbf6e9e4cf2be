Namespace AutoFTPManager
Partial Class frmEditProfileProperties
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEditProfileProperties))
        Me.folderBrowser = New AutoFTPManager.CP.Windows.Forms.ShellFolderBrowser
        Me.ToolTipCtrl = New System.Windows.Forms.ToolTip(Me.components)
        Me.trvProfile = New System.Windows.Forms.TreeView
        Me.imlProfile = New System.Windows.Forms.ImageList(Me.components)
        Me.dtsertimeout = New System.Windows.Forms.DateTimePicker
        Me.txtLoginRetries = New System.Windows.Forms.TextBox
        Me.txtDataTimeout = New System.Windows.Forms.TextBox
        Me.txtSerTimeout = New System.Windows.Forms.TextBox
        Me.txtIgnoringList = New System.Windows.Forms.TextBox
        Me.txtHostName = New System.Windows.Forms.TextBox
        Me.txtServerPort = New System.Windows.Forms.TextBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtRemoteFolder = New System.Windows.Forms.TextBox
        Me.txtLocalFolder = New System.Windows.Forms.TextBox
        Me.chkSubFolder = New System.Windows.Forms.CheckBox
        Me.chkMDTM = New System.Windows.Forms.CheckBox
        Me.pnlHeading = New System.Windows.Forms.Panel
        Me.frHeading = New System.Windows.Forms.GroupBox
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.lblHeading = New System.Windows.Forms.Label
        Me.pnlTree = New System.Windows.Forms.Panel
        Me.pnlParams = New System.Windows.Forms.Panel
        Me.pnlFolders = New System.Windows.Forms.Panel
        Me.pnlFTPServer = New System.Windows.Forms.Panel
        Me.gbLogin = New System.Windows.Forms.GroupBox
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
        Me.pnlTimeout = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._lblOptions_3 = New System.Windows.Forms.Label
        Me._lblOptions_2 = New System.Windows.Forms.Label
        Me._lblOptions_1 = New System.Windows.Forms.Label
        Me.pnlCommand = New System.Windows.Forms.Panel
        Me.pnlCommandContainers = New System.Windows.Forms.Panel
        Me.chkShowAll = New System.Windows.Forms.CheckBox
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.tbEditProfileProperties = New System.Windows.Forms.TabControl
        Me.tbFTPDetails = New System.Windows.Forms.TabPage
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label32 = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.cmdRemoteBrowse = New System.Windows.Forms.Button
        Me.cmdLocalBrowse = New System.Windows.Forms.Button
        Me._lblFTPServer_9 = New System.Windows.Forms.Label
        Me._lblFTPServer_8 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btntestftp = New System.Windows.Forms.Button
        Me.cmbTransferMode = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkanonymous = New System.Windows.Forms.CheckBox
        Me._lblFTPServer_1 = New System.Windows.Forms.Label
        Me._lblFTPServer_2 = New System.Windows.Forms.Label
        Me._lblOptions_0 = New System.Windows.Forms.Label
        Me._lblFTPServer_0 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.picLine = New System.Windows.Forms.PictureBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblProfileDescNew = New System.Windows.Forms.Label
        Me.txtProfileDesc = New System.Windows.Forms.TextBox
        Me.tbActionRules = New System.Windows.Forms.TabPage
        Me.Label6 = New System.Windows.Forms.Label
        Me.btntimezonesetting = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label21 = New System.Windows.Forms.Label
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.btnIncludeList = New System.Windows.Forms.Button
        Me.txtIncludeList = New System.Windows.Forms.TextBox
        Me.cmdIgnoringList = New System.Windows.Forms.Button
        Me.rbIgnore = New System.Windows.Forms.RadioButton
        Me.rbInclude = New System.Windows.Forms.RadioButton
        Me.pnlAction = New System.Windows.Forms.Panel
        Me.Label33 = New System.Windows.Forms.Label
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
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
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFinish = New System.Windows.Forms.Button
        Me.pnlHeading.SuspendLayout()
        Me.frHeading.SuspendLayout()
        Me.pnlParams.SuspendLayout()
        Me.pnlFTPServer.SuspendLayout()
        Me.pnlAdvanceOptions.SuspendLayout()
        Me.pnlTimeout.SuspendLayout()
        Me.pnlCommand.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.tbEditProfileProperties.SuspendLayout()
        Me.tbFTPDetails.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tbActionRules.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlAction.SuspendLayout()
        Me.SuspendLayout()
        '
        'folderBrowser
        '
        Me.folderBrowser.BrowseFlags = AutoFTPManager.CP.Windows.Forms.BrowseFlags.ReturnOnlyFSDirs Or AutoFTPManager.CP.Windows.Forms.BrowseFlags.ShowStatusText Or AutoFTPManager.CP.Windows.Forms.BrowseFlags.Validate
        Me.folderBrowser.Title = "Select folder:"
        '
        'trvProfile
        '
        Me.trvProfile.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.trvProfile.HotTracking = True
        Me.trvProfile.ImageList = Me.imlProfile
        Me.trvProfile.Indent = 19
        Me.trvProfile.Location = New System.Drawing.Point(848, 40)
        Me.trvProfile.Name = "trvProfile"
        Me.trvProfile.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Host specifications", 0, 0, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("FTP Server", 3, 2), New System.Windows.Forms.TreeNode("Timeout/Login retries", 3, 2)}), New System.Windows.Forms.TreeNode("Folder specifications", 1, 1, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Synchronize Folders", 3, 2), New System.Windows.Forms.TreeNode("Action rules", 3, 2), New System.Windows.Forms.TreeNode("Advance options", 3, 2)})})
        Me.trvProfile.ShowPlusMinus = False
        Me.trvProfile.ShowRootLines = False
        Me.trvProfile.Size = New System.Drawing.Size(150, 360)
        Me.trvProfile.TabIndex = 0
        Me.ToolTipCtrl.SetToolTip(Me.trvProfile, "Parameters for profile")
        '
        'imlProfile
        '
        Me.imlProfile.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlProfile.ImageStream = CType(resources.GetObject("imlProfile.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlProfile.TransparentColor = System.Drawing.Color.Transparent
        '
        'dtsertimeout
        '
        Me.dtsertimeout.CustomFormat = "mm : ss "
        Me.dtsertimeout.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtsertimeout.Location = New System.Drawing.Point(136, 16)
        Me.dtsertimeout.Name = "dtsertimeout"
        Me.dtsertimeout.ShowUpDown = True
        Me.dtsertimeout.Size = New System.Drawing.Size(64, 20)
        Me.dtsertimeout.TabIndex = 0
        Me.ToolTipCtrl.SetToolTip(Me.dtsertimeout, "Specify time to wait for reply from FTP server")
        Me.dtsertimeout.Value = New Date(2005, 5, 13, 17, 17, 34, 298)
        '
        'txtLoginRetries
        '
        Me.txtLoginRetries.AcceptsReturn = True
        Me.txtLoginRetries.AutoSize = False
        Me.txtLoginRetries.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoginRetries.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoginRetries.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginRetries.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoginRetries.Location = New System.Drawing.Point(136, 80)
        Me.txtLoginRetries.MaxLength = 2
        Me.txtLoginRetries.Name = "txtLoginRetries"
        Me.txtLoginRetries.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoginRetries.Size = New System.Drawing.Size(41, 22)
        Me.txtLoginRetries.TabIndex = 2
        Me.txtLoginRetries.Text = "1"
        Me.ToolTipCtrl.SetToolTip(Me.txtLoginRetries, "Specify number of login retries in case of connection failure")
        '
        'txtDataTimeout
        '
        Me.txtDataTimeout.AcceptsReturn = True
        Me.txtDataTimeout.AutoSize = False
        Me.txtDataTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDataTimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataTimeout.Location = New System.Drawing.Point(136, 48)
        Me.txtDataTimeout.MaxLength = 2
        Me.txtDataTimeout.Name = "txtDataTimeout"
        Me.txtDataTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDataTimeout.Size = New System.Drawing.Size(41, 22)
        Me.txtDataTimeout.TabIndex = 1
        Me.txtDataTimeout.Text = "50"
        Me.ToolTipCtrl.SetToolTip(Me.txtDataTimeout, "Specify data transfer timeout")
        '
        'txtSerTimeout
        '
        Me.txtSerTimeout.AcceptsReturn = True
        Me.txtSerTimeout.AutoSize = False
        Me.txtSerTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtSerTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSerTimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        '
        'txtIgnoringList
        '
        Me.txtIgnoringList.AcceptsReturn = True
        Me.txtIgnoringList.AutoSize = False
        Me.txtIgnoringList.BackColor = System.Drawing.SystemColors.Control
        Me.txtIgnoringList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIgnoringList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIgnoringList.Enabled = False
        Me.txtIgnoringList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIgnoringList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIgnoringList.Location = New System.Drawing.Point(112, 29)
        Me.txtIgnoringList.MaxLength = 0
        Me.txtIgnoringList.Name = "txtIgnoringList"
        Me.txtIgnoringList.ReadOnly = True
        Me.txtIgnoringList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIgnoringList.Size = New System.Drawing.Size(184, 17)
        Me.txtIgnoringList.TabIndex = 19
        Me.txtIgnoringList.TabStop = False
        Me.txtIgnoringList.Text = "0 items ignored"
        Me.ToolTipCtrl.SetToolTip(Me.txtIgnoringList, "Specify files and extentions to be ignored during data transfer")
        '
        'txtHostName
        '
        Me.txtHostName.AcceptsReturn = True
        Me.txtHostName.AutoSize = False
        Me.txtHostName.BackColor = System.Drawing.SystemColors.Window
        Me.txtHostName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHostName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHostName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHostName.Location = New System.Drawing.Point(120, 32)
        Me.txtHostName.MaxLength = 0
        Me.txtHostName.Name = "txtHostName"
        Me.txtHostName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHostName.Size = New System.Drawing.Size(256, 22)
        Me.txtHostName.TabIndex = 2
        Me.txtHostName.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtHostName, "Specify FTP server name or IP address e.g. ftp.myserver.com")
        '
        'txtServerPort
        '
        Me.txtServerPort.AcceptsReturn = True
        Me.txtServerPort.AutoSize = False
        Me.txtServerPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtServerPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServerPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtServerPort.Location = New System.Drawing.Point(120, 143)
        Me.txtServerPort.MaxLength = 5
        Me.txtServerPort.Name = "txtServerPort"
        Me.txtServerPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServerPort.Size = New System.Drawing.Size(64, 22)
        Me.txtServerPort.TabIndex = 6
        Me.txtServerPort.Text = "21"
        Me.ToolTipCtrl.SetToolTip(Me.txtServerPort, "Specify server port number (Default : 21)")
        '
        'txtUserName
        '
        Me.txtUserName.AcceptsReturn = True
        Me.txtUserName.AutoSize = False
        Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserName.Location = New System.Drawing.Point(120, 84)
        Me.txtUserName.MaxLength = 0
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserName.Size = New System.Drawing.Size(256, 22)
        Me.txtUserName.TabIndex = 4
        Me.txtUserName.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtUserName, "Specify FTP user name")
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.AutoSize = False
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.Location = New System.Drawing.Point(120, 114)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(256, 22)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtPassword, "Specify password")
        '
        'txtRemoteFolder
        '
        Me.txtRemoteFolder.AcceptsReturn = True
        Me.txtRemoteFolder.AutoSize = False
        Me.txtRemoteFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtRemoteFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRemoteFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemoteFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRemoteFolder.Location = New System.Drawing.Point(120, 51)
        Me.txtRemoteFolder.MaxLength = 0
        Me.txtRemoteFolder.Name = "txtRemoteFolder"
        Me.txtRemoteFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRemoteFolder.Size = New System.Drawing.Size(208, 22)
        Me.txtRemoteFolder.TabIndex = 11
        Me.txtRemoteFolder.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtRemoteFolder, "Choose remote folder on your FTP server to transfer")
        '
        'txtLocalFolder
        '
        Me.txtLocalFolder.AcceptsReturn = True
        Me.txtLocalFolder.AutoSize = False
        Me.txtLocalFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtLocalFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLocalFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocalFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLocalFolder.Location = New System.Drawing.Point(120, 19)
        Me.txtLocalFolder.MaxLength = 0
        Me.txtLocalFolder.Name = "txtLocalFolder"
        Me.txtLocalFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLocalFolder.Size = New System.Drawing.Size(208, 22)
        Me.txtLocalFolder.TabIndex = 9
        Me.txtLocalFolder.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtLocalFolder, "Choose local folder on your machine to transfer")
        '
        'chkSubFolder
        '
        Me.chkSubFolder.BackColor = System.Drawing.SystemColors.Control
        Me.chkSubFolder.Checked = True
        Me.chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSubFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubFolder.Location = New System.Drawing.Point(121, 81)
        Me.chkSubFolder.Name = "chkSubFolder"
        Me.chkSubFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSubFolder.Size = New System.Drawing.Size(152, 17)
        Me.chkSubFolder.TabIndex = 61
        Me.chkSubFolder.TabStop = False
        Me.chkSubFolder.Text = "Include SubFolder(s)"
        Me.ToolTipCtrl.SetToolTip(Me.chkSubFolder, "Examine subfolders during data transfer")
        Me.chkSubFolder.Visible = False
        '
        'chkMDTM
        '
        Me.chkMDTM.Checked = True
        Me.chkMDTM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMDTM.Location = New System.Drawing.Point(26, 336)
        Me.chkMDTM.Name = "chkMDTM"
        Me.chkMDTM.Size = New System.Drawing.Size(206, 22)
        Me.chkMDTM.TabIndex = 13
        Me.chkMDTM.Text = "Retain file date/time when uploading"
        Me.ToolTipCtrl.SetToolTip(Me.chkMDTM, "Retain file date/time when uploading with MDTM command. This requires support from" & _
                " FTP server(not all FTP servers support this features)")
        '
        'pnlHeading
        '
        Me.pnlHeading.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHeading.Controls.Add(Me.frHeading)
        Me.pnlHeading.Location = New System.Drawing.Point(680, 312)
        Me.pnlHeading.Name = "pnlHeading"
        Me.pnlHeading.Size = New System.Drawing.Size(72, 48)
        Me.pnlHeading.TabIndex = 71
        '
        'frHeading
        '
        Me.frHeading.BackColor = System.Drawing.SystemColors.Control
        Me.frHeading.Controls.Add(Me.picIcon)
        Me.frHeading.Controls.Add(Me.lblNote)
        Me.frHeading.Controls.Add(Me.lblHeading)
        Me.frHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frHeading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frHeading.Location = New System.Drawing.Point(0, 0)
        Me.frHeading.Name = "frHeading"
        Me.frHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frHeading.Size = New System.Drawing.Size(546, 48)
        Me.frHeading.TabIndex = 57
        Me.frHeading.TabStop = False
        '
        'picIcon
        '
        Me.picIcon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picIcon.Image = CType(resources.GetObject("picIcon.Image"), System.Drawing.Image)
        Me.picIcon.Location = New System.Drawing.Point(8, 16)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(16, 16)
        Me.picIcon.TabIndex = 75
        Me.picIcon.TabStop = False
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(61, 27)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(259, 15)
        Me.lblNote.TabIndex = 74
        Me.lblNote.Text = "Note : "
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeading
        '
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
        '
        'pnlTree
        '
        Me.pnlTree.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTree.Location = New System.Drawing.Point(864, 192)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(150, 296)
        Me.pnlTree.TabIndex = 72
        '
        'pnlParams
        '
        Me.pnlParams.BackColor = System.Drawing.SystemColors.Control
        Me.pnlParams.Controls.Add(Me.pnlFolders)
        Me.pnlParams.Controls.Add(Me.pnlFTPServer)
        Me.pnlParams.Controls.Add(Me.pnlAdvanceOptions)
        Me.pnlParams.Controls.Add(Me.pnlTimeout)
        Me.pnlParams.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlParams.Location = New System.Drawing.Point(8, 8)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(672, 432)
        Me.pnlParams.TabIndex = 0
        '
        'pnlFolders
        '
        Me.pnlFolders.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFolders.Location = New System.Drawing.Point(8, 240)
        Me.pnlFolders.Name = "pnlFolders"
        Me.pnlFolders.Size = New System.Drawing.Size(344, 176)
        Me.pnlFolders.TabIndex = 3
        Me.pnlFolders.TabStop = True
        '
        'pnlFTPServer
        '
        Me.pnlFTPServer.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFTPServer.Controls.Add(Me.gbLogin)
        Me.pnlFTPServer.Location = New System.Drawing.Point(16, 16)
        Me.pnlFTPServer.Name = "pnlFTPServer"
        Me.pnlFTPServer.Size = New System.Drawing.Size(352, 204)
        Me.pnlFTPServer.TabIndex = 0
        Me.pnlFTPServer.TabStop = True
        '
        'gbLogin
        '
        Me.gbLogin.Location = New System.Drawing.Point(8, 76)
        Me.gbLogin.Name = "gbLogin"
        Me.gbLogin.Size = New System.Drawing.Size(328, 88)
        Me.gbLogin.TabIndex = 2
        Me.gbLogin.TabStop = False
        Me.gbLogin.Text = "Login"
        '
        'pnlAdvanceOptions
        '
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
        Me.pnlAdvanceOptions.Location = New System.Drawing.Point(-8, 184)
        Me.pnlAdvanceOptions.Name = "pnlAdvanceOptions"
        Me.pnlAdvanceOptions.Size = New System.Drawing.Size(344, 190)
        Me.pnlAdvanceOptions.TabIndex = 5
        Me.pnlAdvanceOptions.TabStop = True
        '
        'chkChangeModTime
        '
        Me.chkChangeModTime.Checked = True
        Me.chkChangeModTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkChangeModTime.Location = New System.Drawing.Point(16, 112)
        Me.chkChangeModTime.Name = "chkChangeModTime"
        Me.chkChangeModTime.Size = New System.Drawing.Size(176, 18)
        Me.chkChangeModTime.TabIndex = 4
        Me.chkChangeModTime.Text = "Use Time Zone Difference"
        '
        'chkCacheExpire
        '
        Me.chkCacheExpire.BackColor = System.Drawing.SystemColors.Control
        Me.chkCacheExpire.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCacheExpire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCacheExpire.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCacheExpire.Location = New System.Drawing.Point(81, 160)
        Me.chkCacheExpire.Name = "chkCacheExpire"
        Me.chkCacheExpire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCacheExpire.Size = New System.Drawing.Size(112, 17)
        Me.chkCacheExpire.TabIndex = 84
        Me.chkCacheExpire.Text = "Expire cache after"
        Me.chkCacheExpire.Visible = False
        '
        'lblCacheExpireDays
        '
        Me.lblCacheExpireDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblCacheExpireDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCacheExpireDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCacheExpireDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCacheExpireDays.Location = New System.Drawing.Point(233, 160)
        Me.lblCacheExpireDays.Name = "lblCacheExpireDays"
        Me.lblCacheExpireDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCacheExpireDays.Size = New System.Drawing.Size(37, 15)
        Me.lblCacheExpireDays.TabIndex = 83
        Me.lblCacheExpireDays.Text = "Day(s)"
        Me.lblCacheExpireDays.Visible = False
        '
        'txtCacheExpire
        '
        Me.txtCacheExpire.AcceptsReturn = True
        Me.txtCacheExpire.AutoSize = False
        Me.txtCacheExpire.BackColor = System.Drawing.SystemColors.Window
        Me.txtCacheExpire.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCacheExpire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCacheExpire.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCacheExpire.Location = New System.Drawing.Point(193, 152)
        Me.txtCacheExpire.MaxLength = 2
        Me.txtCacheExpire.Name = "txtCacheExpire"
        Me.txtCacheExpire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCacheExpire.Size = New System.Drawing.Size(26, 22)
        Me.txtCacheExpire.TabIndex = 81
        Me.txtCacheExpire.Text = "5"
        Me.txtCacheExpire.Visible = False
        '
        'chkActiveMode
        '
        Me.chkActiveMode.BackColor = System.Drawing.SystemColors.Control
        Me.chkActiveMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkActiveMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActiveMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkActiveMode.Location = New System.Drawing.Point(16, 8)
        Me.chkActiveMode.Name = "chkActiveMode"
        Me.chkActiveMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkActiveMode.Size = New System.Drawing.Size(208, 17)
        Me.chkActiveMode.TabIndex = 0
        Me.chkActiveMode.Text = "Active Mode"
        '
        'chkDirCache
        '
        Me.chkDirCache.BackColor = System.Drawing.SystemColors.Control
        Me.chkDirCache.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDirCache.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDirCache.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDirCache.Location = New System.Drawing.Point(65, 136)
        Me.chkDirCache.Name = "chkDirCache"
        Me.chkDirCache.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDirCache.Size = New System.Drawing.Size(208, 17)
        Me.chkDirCache.TabIndex = 4
        Me.chkDirCache.Text = "Use Remote Folder Cache"
        Me.chkDirCache.Visible = False
        '
        'chkResDownload
        '
        Me.chkResDownload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResDownload.Checked = True
        Me.chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResDownload.Location = New System.Drawing.Point(16, 35)
        Me.chkResDownload.Name = "chkResDownload"
        Me.chkResDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResDownload.Size = New System.Drawing.Size(208, 17)
        Me.chkResDownload.TabIndex = 1
        Me.chkResDownload.Text = "Resume Download(s)"
        '
        'chkResUpload
        '
        Me.chkResUpload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResUpload.Checked = True
        Me.chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResUpload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResUpload.Location = New System.Drawing.Point(16, 62)
        Me.chkResUpload.Name = "chkResUpload"
        Me.chkResUpload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResUpload.Size = New System.Drawing.Size(208, 17)
        Me.chkResUpload.TabIndex = 2
        Me.chkResUpload.Text = "Resume Upload(s)"
        '
        'chkSafeTransfer
        '
        Me.chkSafeTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.chkSafeTransfer.Checked = True
        Me.chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSafeTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSafeTransfer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSafeTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSafeTransfer.Location = New System.Drawing.Point(16, 89)
        Me.chkSafeTransfer.Name = "chkSafeTransfer"
        Me.chkSafeTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSafeTransfer.Size = New System.Drawing.Size(208, 17)
        Me.chkSafeTransfer.TabIndex = 3
        Me.chkSafeTransfer.Text = "Use Safe Upload Technology"
        '
        'pnlTimeout
        '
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
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(184, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "(Seconds)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(202, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "(mm:ss)"
        '
        '_lblOptions_3
        '
        Me._lblOptions_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_3.Location = New System.Drawing.Point(16, 83)
        Me._lblOptions_3.Name = "_lblOptions_3"
        Me._lblOptions_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_3.Size = New System.Drawing.Size(120, 15)
        Me._lblOptions_3.TabIndex = 44
        Me._lblOptions_3.Text = "Login Retries:"
        '
        '_lblOptions_2
        '
        Me._lblOptions_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_2.Location = New System.Drawing.Point(16, 52)
        Me._lblOptions_2.Name = "_lblOptions_2"
        Me._lblOptions_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_2.Size = New System.Drawing.Size(120, 15)
        Me._lblOptions_2.TabIndex = 43
        Me._lblOptions_2.Text = "Data Transfer Timeout:"
        '
        '_lblOptions_1
        '
        Me._lblOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_1.Location = New System.Drawing.Point(16, 19)
        Me._lblOptions_1.Name = "_lblOptions_1"
        Me._lblOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_1.Size = New System.Drawing.Size(120, 15)
        Me._lblOptions_1.TabIndex = 42
        Me._lblOptions_1.Text = "Server Timeout:"
        '
        'pnlCommand
        '
        Me.pnlCommand.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommand.Controls.Add(Me.pnlCommandContainers)
        Me.pnlCommand.Controls.Add(Me.chkShowAll)
        Me.pnlCommand.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlCommand.Location = New System.Drawing.Point(0, 232)
        Me.pnlCommand.Name = "pnlCommand"
        Me.pnlCommand.Size = New System.Drawing.Size(200, 40)
        Me.pnlCommand.TabIndex = 75
        '
        'pnlCommandContainers
        '
        Me.pnlCommandContainers.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommandContainers.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlCommandContainers.Location = New System.Drawing.Point(32, 0)
        Me.pnlCommandContainers.Name = "pnlCommandContainers"
        Me.pnlCommandContainers.Size = New System.Drawing.Size(168, 40)
        Me.pnlCommandContainers.TabIndex = 1
        '
        'chkShowAll
        '
        Me.chkShowAll.Checked = True
        Me.chkShowAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowAll.Location = New System.Drawing.Point(12, 16)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(159, 16)
        Me.chkShowAll.TabIndex = 0
        Me.chkShowAll.Text = "&Show all parameters"
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRight.Controls.Add(Me.pnlParams)
        Me.pnlRight.Controls.Add(Me.pnlCommand)
        Me.pnlRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlRight.Location = New System.Drawing.Point(536, 40)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(200, 272)
        Me.pnlRight.TabIndex = 74
        '
        'tbEditProfileProperties
        '
        Me.tbEditProfileProperties.Controls.Add(Me.tbFTPDetails)
        Me.tbEditProfileProperties.Controls.Add(Me.tbActionRules)
        Me.tbEditProfileProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbEditProfileProperties.Location = New System.Drawing.Point(8, 7)
        Me.tbEditProfileProperties.Name = "tbEditProfileProperties"
        Me.tbEditProfileProperties.SelectedIndex = 0
        Me.tbEditProfileProperties.Size = New System.Drawing.Size(424, 392)
        Me.tbEditProfileProperties.TabIndex = 75
        '
        'tbFTPDetails
        '
        Me.tbFTPDetails.Controls.Add(Me.Panel4)
        Me.tbFTPDetails.Controls.Add(Me.Panel3)
        Me.tbFTPDetails.Controls.Add(Me.Panel2)
        Me.tbFTPDetails.Location = New System.Drawing.Point(4, 22)
        Me.tbFTPDetails.Name = "tbFTPDetails"
        Me.tbFTPDetails.Size = New System.Drawing.Size(416, 366)
        Me.tbFTPDetails.TabIndex = 0
        Me.tbFTPDetails.Text = "FTP Server and Folder Details"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label32)
        Me.Panel4.Controls.Add(Me.PictureBox5)
        Me.Panel4.Controls.Add(Me.chkSubFolder)
        Me.Panel4.Controls.Add(Me.cmdRemoteBrowse)
        Me.Panel4.Controls.Add(Me.cmdLocalBrowse)
        Me.Panel4.Controls.Add(Me.txtRemoteFolder)
        Me.Panel4.Controls.Add(Me.txtLocalFolder)
        Me.Panel4.Controls.Add(Me._lblFTPServer_9)
        Me.Panel4.Controls.Add(Me._lblFTPServer_8)
        Me.Panel4.Location = New System.Drawing.Point(8, 259)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(416, 95)
        Me.Panel4.TabIndex = 2
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(8, -1)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(80, 16)
        Me.Label32.TabIndex = 157
        Me.Label32.Text = "Folder Details "
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Gray
        Me.PictureBox5.Location = New System.Drawing.Point(56, 6)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(360, 1)
        Me.PictureBox5.TabIndex = 156
        Me.PictureBox5.TabStop = False
        '
        'cmdRemoteBrowse
        '
        Me.cmdRemoteBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoteBrowse.Location = New System.Drawing.Point(340, 51)
        Me.cmdRemoteBrowse.Name = "cmdRemoteBrowse"
        Me.cmdRemoteBrowse.Size = New System.Drawing.Size(63, 23)
        Me.cmdRemoteBrowse.TabIndex = 12
        Me.cmdRemoteBrowse.Text = "Brow&se..."
        '
        'cmdLocalBrowse
        '
        Me.cmdLocalBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLocalBrowse.Location = New System.Drawing.Point(340, 20)
        Me.cmdLocalBrowse.Name = "cmdLocalBrowse"
        Me.cmdLocalBrowse.Size = New System.Drawing.Size(63, 23)
        Me.cmdLocalBrowse.TabIndex = 10
        Me.cmdLocalBrowse.Text = "Bro&wse..."
        '
        '_lblFTPServer_9
        '
        Me._lblFTPServer_9.AutoSize = True
        Me._lblFTPServer_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_9.Location = New System.Drawing.Point(24, 52)
        Me._lblFTPServer_9.Name = "_lblFTPServer_9"
        Me._lblFTPServer_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_9.Size = New System.Drawing.Size(82, 16)
        Me._lblFTPServer_9.TabIndex = 60
        Me._lblFTPServer_9.Text = "Remote Folder:"
        '
        '_lblFTPServer_8
        '
        Me._lblFTPServer_8.AutoSize = True
        Me._lblFTPServer_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_8.Location = New System.Drawing.Point(24, 21)
        Me._lblFTPServer_8.Name = "_lblFTPServer_8"
        Me._lblFTPServer_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_8.Size = New System.Drawing.Size(70, 16)
        Me._lblFTPServer_8.TabIndex = 59
        Me._lblFTPServer_8.Text = "Local Folder:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btntestftp)
        Me.Panel3.Controls.Add(Me.cmbTransferMode)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.chkanonymous)
        Me.Panel3.Controls.Add(Me.txtUserName)
        Me.Panel3.Controls.Add(Me.txtPassword)
        Me.Panel3.Controls.Add(Me._lblFTPServer_1)
        Me.Panel3.Controls.Add(Me._lblFTPServer_2)
        Me.Panel3.Controls.Add(Me.txtServerPort)
        Me.Panel3.Controls.Add(Me._lblOptions_0)
        Me.Panel3.Controls.Add(Me._lblFTPServer_0)
        Me.Panel3.Controls.Add(Me.txtHostName)
        Me.Panel3.Controls.Add(Me.Label31)
        Me.Panel3.Controls.Add(Me.picLine)
        Me.Panel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(8, 51)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(416, 205)
        Me.Panel3.TabIndex = 1
        '
        'btntestftp
        '
        Me.btntestftp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btntestftp.Location = New System.Drawing.Point(272, 174)
        Me.btntestftp.Name = "btntestftp"
        Me.btntestftp.Size = New System.Drawing.Size(128, 24)
        Me.btntestftp.TabIndex = 8
        Me.btntestftp.Text = "&Test FTP Connection"
        '
        'cmbTransferMode
        '
        Me.cmbTransferMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransferMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTransferMode.Items.AddRange(New Object() {"Passive", "Active"})
        Me.cmbTransferMode.Location = New System.Drawing.Point(120, 174)
        Me.cmbTransferMode.Name = "cmbTransferMode"
        Me.cmbTransferMode.Size = New System.Drawing.Size(66, 21)
        Me.cmbTransferMode.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(24, 174)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(36, 16)
        Me.Label10.TabIndex = 154
        Me.Label10.Text = "Mode:"
        '
        'chkanonymous
        '
        Me.chkanonymous.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkanonymous.Location = New System.Drawing.Point(120, 59)
        Me.chkanonymous.Name = "chkanonymous"
        Me.chkanonymous.Size = New System.Drawing.Size(200, 19)
        Me.chkanonymous.TabIndex = 3
        Me.chkanonymous.Text = "Log in as &Anonymous User"
        '
        '_lblFTPServer_1
        '
        Me._lblFTPServer_1.AutoSize = True
        Me._lblFTPServer_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_1.Location = New System.Drawing.Point(24, 84)
        Me._lblFTPServer_1.Name = "_lblFTPServer_1"
        Me._lblFTPServer_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_1.Size = New System.Drawing.Size(64, 16)
        Me._lblFTPServer_1.TabIndex = 151
        Me._lblFTPServer_1.Text = "User Name:"
        '
        '_lblFTPServer_2
        '
        Me._lblFTPServer_2.AutoSize = True
        Me._lblFTPServer_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_2.Location = New System.Drawing.Point(24, 114)
        Me._lblFTPServer_2.Name = "_lblFTPServer_2"
        Me._lblFTPServer_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_2.Size = New System.Drawing.Size(57, 16)
        Me._lblFTPServer_2.TabIndex = 150
        Me._lblFTPServer_2.Text = "Password:"
        '
        '_lblOptions_0
        '
        Me._lblOptions_0.AutoSize = True
        Me._lblOptions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_0.Location = New System.Drawing.Point(24, 143)
        Me._lblOptions_0.Name = "_lblOptions_0"
        Me._lblOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_0.Size = New System.Drawing.Size(64, 16)
        Me._lblOptions_0.TabIndex = 147
        Me._lblOptions_0.Text = "Server Port:"
        '
        '_lblFTPServer_0
        '
        Me._lblFTPServer_0.AutoSize = True
        Me._lblFTPServer_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_0.Location = New System.Drawing.Point(24, 34)
        Me._lblFTPServer_0.Name = "_lblFTPServer_0"
        Me._lblFTPServer_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_0.Size = New System.Drawing.Size(85, 16)
        Me._lblFTPServer_0.TabIndex = 145
        Me._lblFTPServer_0.Text = "Server Address:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(8, 8)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(104, 16)
        Me.Label31.TabIndex = 143
        Me.Label31.Text = "FTP Server Details"
        '
        'picLine
        '
        Me.picLine.BackColor = System.Drawing.Color.Gray
        Me.picLine.Location = New System.Drawing.Point(112, 16)
        Me.picLine.Name = "picLine"
        Me.picLine.Size = New System.Drawing.Size(305, 1)
        Me.picLine.TabIndex = 142
        Me.picLine.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.lblProfileDescNew)
        Me.Panel2.Controls.Add(Me.txtProfileDesc)
        Me.Panel2.Location = New System.Drawing.Point(8, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(416, 48)
        Me.Panel2.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, -1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(327, 16)
        Me.Label5.TabIndex = 163
        Me.Label5.Text = "You can change FTP server details as well as folders to transfer."
        '
        'lblProfileDescNew
        '
        Me.lblProfileDescNew.AutoSize = True
        Me.lblProfileDescNew.BackColor = System.Drawing.SystemColors.Control
        Me.lblProfileDescNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProfileDescNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfileDescNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProfileDescNew.Location = New System.Drawing.Point(24, 24)
        Me.lblProfileDescNew.Name = "lblProfileDescNew"
        Me.lblProfileDescNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProfileDescNew.Size = New System.Drawing.Size(73, 16)
        Me.lblProfileDescNew.TabIndex = 64
        Me.lblProfileDescNew.Text = "Profile Name:"
        '
        'txtProfileDesc
        '
        Me.txtProfileDesc.AcceptsReturn = True
        Me.txtProfileDesc.AutoSize = False
        Me.txtProfileDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtProfileDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProfileDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProfileDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProfileDesc.Location = New System.Drawing.Point(120, 24)
        Me.txtProfileDesc.MaxLength = 256
        Me.txtProfileDesc.Name = "txtProfileDesc"
        Me.txtProfileDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProfileDesc.Size = New System.Drawing.Size(256, 22)
        Me.txtProfileDesc.TabIndex = 1
        Me.txtProfileDesc.Text = ""
        '
        'tbActionRules
        '
        Me.tbActionRules.Controls.Add(Me.Label6)
        Me.tbActionRules.Controls.Add(Me.chkMDTM)
        Me.tbActionRules.Controls.Add(Me.btntimezonesetting)
        Me.tbActionRules.Controls.Add(Me.Panel1)
        Me.tbActionRules.Controls.Add(Me.pnlAction)
        Me.tbActionRules.Location = New System.Drawing.Point(4, 22)
        Me.tbActionRules.Name = "tbActionRules"
        Me.tbActionRules.Size = New System.Drawing.Size(416, 366)
        Me.tbActionRules.TabIndex = 1
        Me.tbActionRules.Text = "Action Rules"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(11, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(389, 32)
        Me.Label6.TabIndex = 174
        Me.Label6.Text = "You can specify various actions to be taken during automated transfer by using ac" & _
            "tion rules. "
        '
        'btntimezonesetting
        '
        Me.btntimezonesetting.Location = New System.Drawing.Point(252, 334)
        Me.btntimezonesetting.Name = "btntimezonesetting"
        Me.btntimezonesetting.Size = New System.Drawing.Size(152, 24)
        Me.btntimezonesetting.TabIndex = 14
        Me.btntimezonesetting.Text = "Set Time Zone Difference..."
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.PictureBox6)
        Me.Panel1.Controls.Add(Me.btnIncludeList)
        Me.Panel1.Controls.Add(Me.txtIncludeList)
        Me.Panel1.Controls.Add(Me.cmdIgnoringList)
        Me.Panel1.Controls.Add(Me.txtIgnoringList)
        Me.Panel1.Controls.Add(Me.rbIgnore)
        Me.Panel1.Controls.Add(Me.rbInclude)
        Me.Panel1.Location = New System.Drawing.Point(8, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(400, 80)
        Me.Panel1.TabIndex = 1
        Me.Panel1.TabStop = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(4, 7)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(101, 16)
        Me.Label21.TabIndex = 145
        Me.Label21.Text = "Include/Ignore List"
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.Gray
        Me.PictureBox6.Location = New System.Drawing.Point(60, 15)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(360, 1)
        Me.PictureBox6.TabIndex = 144
        Me.PictureBox6.TabStop = False
        '
        'btnIncludeList
        '
        Me.btnIncludeList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncludeList.Location = New System.Drawing.Point(331, 56)
        Me.btnIncludeList.Name = "btnIncludeList"
        Me.btnIncludeList.Size = New System.Drawing.Size(63, 23)
        Me.btnIncludeList.TabIndex = 4
        Me.btnIncludeList.Text = "Sel&ect..."
        '
        'txtIncludeList
        '
        Me.txtIncludeList.AcceptsReturn = True
        Me.txtIncludeList.AutoSize = False
        Me.txtIncludeList.BackColor = System.Drawing.SystemColors.Control
        Me.txtIncludeList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIncludeList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIncludeList.Enabled = False
        Me.txtIncludeList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncludeList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIncludeList.Location = New System.Drawing.Point(112, 57)
        Me.txtIncludeList.MaxLength = 0
        Me.txtIncludeList.Name = "txtIncludeList"
        Me.txtIncludeList.ReadOnly = True
        Me.txtIncludeList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIncludeList.Size = New System.Drawing.Size(184, 13)
        Me.txtIncludeList.TabIndex = 5
        Me.txtIncludeList.Text = "0 items included"
        '
        'cmdIgnoringList
        '
        Me.cmdIgnoringList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIgnoringList.Location = New System.Drawing.Point(331, 26)
        Me.cmdIgnoringList.Name = "cmdIgnoringList"
        Me.cmdIgnoringList.Size = New System.Drawing.Size(63, 23)
        Me.cmdIgnoringList.TabIndex = 2
        Me.cmdIgnoringList.Text = "Se&lect..."
        '
        'rbIgnore
        '
        Me.rbIgnore.Location = New System.Drawing.Point(8, 26)
        Me.rbIgnore.Name = "rbIgnore"
        Me.rbIgnore.Size = New System.Drawing.Size(76, 18)
        Me.rbIgnore.TabIndex = 1
        Me.rbIgnore.TabStop = True
        Me.rbIgnore.Text = "Ignore List:"
        '
        'rbInclude
        '
        Me.rbInclude.Location = New System.Drawing.Point(8, 52)
        Me.rbInclude.Name = "rbInclude"
        Me.rbInclude.Size = New System.Drawing.Size(88, 24)
        Me.rbInclude.TabIndex = 3
        Me.rbInclude.Text = "Include List:"
        '
        'pnlAction
        '
        Me.pnlAction.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAction.Controls.Add(Me.Label33)
        Me.pnlAction.Controls.Add(Me.PictureBox7)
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
        Me.pnlAction.Location = New System.Drawing.Point(6, 112)
        Me.pnlAction.Name = "pnlAction"
        Me.pnlAction.Size = New System.Drawing.Size(402, 216)
        Me.pnlAction.TabIndex = 5
        Me.pnlAction.TabStop = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(8, 3)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(66, 16)
        Me.Label33.TabIndex = 165
        Me.Label33.Text = "Action rules"
        '
        'PictureBox7
        '
        Me.PictureBox7.BackColor = System.Drawing.Color.Gray
        Me.PictureBox7.Location = New System.Drawing.Point(64, 11)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(360, 1)
        Me.PictureBox7.TabIndex = 164
        Me.PictureBox7.TabStop = False
        '
        'optsize
        '
        Me.optsize.Location = New System.Drawing.Point(5, 152)
        Me.optsize.Name = "optsize"
        Me.optsize.Size = New System.Drawing.Size(16, 16)
        Me.optsize.TabIndex = 10
        Me.optsize.Text = "RadioButton2"
        '
        'opttime
        '
        Me.opttime.Location = New System.Drawing.Point(5, 88)
        Me.opttime.Name = "opttime"
        Me.opttime.Size = New System.Drawing.Size(16, 16)
        Me.opttime.TabIndex = 7
        Me.opttime.Text = "RadioButton1"
        '
        'Cmbremotesize
        '
        Me.Cmbremotesize.BackColor = System.Drawing.SystemColors.Window
        Me.Cmbremotesize.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmbremotesize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmbremotesize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmbremotesize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmbremotesize.ItemHeight = 17
        Me.Cmbremotesize.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Download remote file", "Download remote file and Delete"})
        Me.Cmbremotesize.Location = New System.Drawing.Point(216, 184)
        Me.Cmbremotesize.Name = "Cmbremotesize"
        Me.Cmbremotesize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmbremotesize.Size = New System.Drawing.Size(184, 20)
        Me.Cmbremotesize.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(20, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(172, 27)
        Me.Label4.TabIndex = 102
        Me.Label4.Text = "If remote file is newer than local file"
        '
        'Cmblocalsize
        '
        Me.Cmblocalsize.BackColor = System.Drawing.SystemColors.Window
        Me.Cmblocalsize.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmblocalsize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmblocalsize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmblocalsize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmblocalsize.ItemHeight = 17
        Me.Cmblocalsize.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Upload local file", "Upload local file and Delete"})
        Me.Cmblocalsize.Location = New System.Drawing.Point(216, 152)
        Me.Cmblocalsize.Name = "Cmblocalsize"
        Me.Cmblocalsize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmblocalsize.Size = New System.Drawing.Size(184, 20)
        Me.Cmblocalsize.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(20, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(172, 27)
        Me.Label3.TabIndex = 100
        Me.Label3.Text = "If local file is newer than remote file"
        '
        'cmbRfNewer
        '
        Me.cmbRfNewer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfNewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfNewer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfNewer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfNewer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfNewer.ItemHeight = 17
        Me.cmbRfNewer.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Download remote file", "Download remote file and Delete"})
        Me.cmbRfNewer.Location = New System.Drawing.Point(216, 120)
        Me.cmbRfNewer.Name = "cmbRfNewer"
        Me.cmbRfNewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfNewer.Size = New System.Drawing.Size(184, 20)
        Me.cmbRfNewer.TabIndex = 9
        '
        'cmbLfNewer
        '
        Me.cmbLfNewer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfNewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfNewer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfNewer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfNewer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfNewer.ItemHeight = 17
        Me.cmbLfNewer.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Upload local file", "Upload local file and Delete"})
        Me.cmbLfNewer.Location = New System.Drawing.Point(216, 88)
        Me.cmbLfNewer.Name = "cmbLfNewer"
        Me.cmbLfNewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfNewer.Size = New System.Drawing.Size(184, 20)
        Me.cmbLfNewer.TabIndex = 8
        '
        '_lblActions_7
        '
        Me._lblActions_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_7.Location = New System.Drawing.Point(20, 183)
        Me._lblActions_7.Name = "_lblActions_7"
        Me._lblActions_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_7.Size = New System.Drawing.Size(172, 27)
        Me._lblActions_7.TabIndex = 94
        Me._lblActions_7.Text = "If remote file size greater than local file size"
        '
        '_lblActions_6
        '
        Me._lblActions_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_6.Location = New System.Drawing.Point(20, 152)
        Me._lblActions_6.Name = "_lblActions_6"
        Me._lblActions_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_6.Size = New System.Drawing.Size(172, 27)
        Me._lblActions_6.TabIndex = 93
        Me._lblActions_6.Text = "If local file size greater than remote file size"
        '
        'cmbRfrnp
        '
        Me.cmbRfrnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfrnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfrnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfrnp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfrnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfrnp.ItemHeight = 17
        Me.cmbRfrnp.Items.AddRange(New Object() {"Do Nothing", "Delete local folder", "Delete local folder with confirmation", "Upload local folder", "Upload local folder with confirmation"})
        Me.cmbRfrnp.Location = New System.Drawing.Point(152, 264)
        Me.cmbRfrnp.Name = "cmbRfrnp"
        Me.cmbRfrnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfrnp.Size = New System.Drawing.Size(221, 20)
        Me.cmbRfrnp.TabIndex = 3
        '
        '_lblActions_5
        '
        Me._lblActions_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_5.Location = New System.Drawing.Point(16, 264)
        Me._lblActions_5.Name = "_lblActions_5"
        Me._lblActions_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_5.Size = New System.Drawing.Size(110, 24)
        Me._lblActions_5.TabIndex = 72
        Me._lblActions_5.Text = "If remote folder is not present"
        '
        'cmbLfrnp
        '
        Me.cmbLfrnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfrnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfrnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfrnp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfrnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfrnp.ItemHeight = 17
        Me.cmbLfrnp.Items.AddRange(New Object() {"Do Nothing", "Delete remote folder", "Delete remote folder with confirmation", "Download remote folder", "Download remote folder with confirmation"})
        Me.cmbLfrnp.Location = New System.Drawing.Point(152, 232)
        Me.cmbLfrnp.Name = "cmbLfrnp"
        Me.cmbLfrnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfrnp.Size = New System.Drawing.Size(221, 20)
        Me.cmbLfrnp.TabIndex = 2
        '
        'cmbLfnp
        '
        Me.cmbLfnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfnp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfnp.ItemHeight = 17
        Me.cmbLfnp.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Download remote file", "Download remote file and Delete"})
        Me.cmbLfnp.Location = New System.Drawing.Point(216, 54)
        Me.cmbLfnp.Name = "cmbLfnp"
        Me.cmbLfnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfnp.Size = New System.Drawing.Size(184, 20)
        Me.cmbLfnp.TabIndex = 6
        '
        'cmbRfnp
        '
        Me.cmbRfnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfnp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfnp.ItemHeight = 17
        Me.cmbRfnp.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Upload local file", "Upload local file and Delete"})
        Me.cmbRfnp.Location = New System.Drawing.Point(216, 22)
        Me.cmbRfnp.Name = "cmbRfnp"
        Me.cmbRfnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfnp.Size = New System.Drawing.Size(184, 20)
        Me.cmbRfnp.TabIndex = 5
        '
        '_lblActions_4
        '
        Me._lblActions_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_4.Location = New System.Drawing.Point(16, 232)
        Me._lblActions_4.Name = "_lblActions_4"
        Me._lblActions_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_4.Size = New System.Drawing.Size(110, 24)
        Me._lblActions_4.TabIndex = 70
        Me._lblActions_4.Text = "If local folder is not present"
        '
        '_lblActions_1
        '
        Me._lblActions_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_1.Location = New System.Drawing.Point(20, 56)
        Me._lblActions_1.Name = "_lblActions_1"
        Me._lblActions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_1.Size = New System.Drawing.Size(172, 27)
        Me._lblActions_1.TabIndex = 68
        Me._lblActions_1.Text = "If file present in remote but not in local"
        '
        '_lblActions_0
        '
        Me._lblActions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_0.Location = New System.Drawing.Point(20, 23)
        Me._lblActions_0.Name = "_lblActions_0"
        Me._lblActions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_0.Size = New System.Drawing.Size(172, 27)
        Me._lblActions_0.TabIndex = 67
        Me._lblActions_0.Text = "If file present in local  but not in remote"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(359, 406)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 23)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdFinish
        '
        Me.cmdFinish.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFinish.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFinish.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFinish.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFinish.Location = New System.Drawing.Point(279, 406)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFinish.Size = New System.Drawing.Size(73, 23)
        Me.cmdFinish.TabIndex = 13
        Me.cmdFinish.Text = "&OK"
        '
        'frmEditProfileProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(442, 440)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tbEditProfileProperties)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlTree)
        Me.Controls.Add(Me.pnlHeading)
        Me.Controls.Add(Me.trvProfile)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(198, 177)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditProfileProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Profile Wizard"
        Me.pnlHeading.ResumeLayout(False)
        Me.frHeading.ResumeLayout(False)
        Me.pnlParams.ResumeLayout(False)
        Me.pnlFTPServer.ResumeLayout(False)
        Me.pnlAdvanceOptions.ResumeLayout(False)
        Me.pnlTimeout.ResumeLayout(False)
        Me.pnlCommand.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.tbEditProfileProperties.ResumeLayout(False)
        Me.tbFTPDetails.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.tbActionRules.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlAction.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
