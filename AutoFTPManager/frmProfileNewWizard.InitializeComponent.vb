Namespace AutoFTPManager
Partial Public Class frmProfileNewWizard
    Inherits System.Windows.Forms.Form
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProfileNewWizard))
        Me.pnlWelcome = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblWelcomeCont = New System.Windows.Forms.Label
        Me.lblProfileDesc = New System.Windows.Forms.Label
        Me.lblWelcomeDesc = New System.Windows.Forms.Label
        Me.lblWelcomeHeading = New System.Windows.Forms.Label
        Me.picWizArt = New System.Windows.Forms.PictureBox
        Me.pnlCompletion = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optNone = New System.Windows.Forms.RadioButton
        Me.optCleanup = New System.Windows.Forms.RadioButton
        Me.optCompare = New System.Windows.Forms.RadioButton
        Me.optBackup = New System.Windows.Forms.RadioButton
        Me.optSynch = New System.Windows.Forms.RadioButton
        Me.optFM = New System.Windows.Forms.RadioButton
        Me.lblCompletionCont = New System.Windows.Forms.Label
        Me.lblCompletionDesc = New System.Windows.Forms.Label
        Me.lblCompletionHeading = New System.Windows.Forms.Label
        Me.picCompletion = New System.Windows.Forms.PictureBox
        Me.pnlCommand = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.pnlFolders = New System.Windows.Forms.Panel
        Me.rbInclude = New System.Windows.Forms.RadioButton
        Me.btnIncludeList = New System.Windows.Forms.Button
        Me.txtIncludeList = New System.Windows.Forms.TextBox
        Me.rbIgnore = New System.Windows.Forms.RadioButton
        Me.cmdIgnoringList = New System.Windows.Forms.Button
        Me.txtIgnoringList = New System.Windows.Forms.TextBox
        Me.cmdRemoteBrowse = New System.Windows.Forms.Button
        Me.cmdLocalBrowse = New System.Windows.Forms.Button
        Me.chkSubFolder = New System.Windows.Forms.CheckBox
        Me.txtRemoteFolder = New System.Windows.Forms.TextBox
        Me.txtLocalFolder = New System.Windows.Forms.TextBox
        Me._lblFTPServer_9 = New System.Windows.Forms.Label
        Me._lblFTPServer_8 = New System.Windows.Forms.Label
        Me.lblFolderLDesc = New System.Windows.Forms.Label
        Me.pnlFoldersHead = New System.Windows.Forms.Panel
        Me.picFolders = New System.Windows.Forms.PictureBox
        Me.lblFolderDesc = New System.Windows.Forms.Label
        Me.lblFoldersHead = New System.Windows.Forms.Label
        Me.pnlActionRules = New System.Windows.Forms.Panel
        Me.opttime = New System.Windows.Forms.RadioButton
        Me.optsize = New System.Windows.Forms.RadioButton
        Me.Cmbremotesize = New System.Windows.Forms.ComboBox
        Me.Cmblocalsize = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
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
        Me.pnlActionRulesHead = New System.Windows.Forms.Panel
        Me.picActionRules = New System.Windows.Forms.PictureBox
        Me.lblActionDesc = New System.Windows.Forms.Label
        Me.lblActionRulesHead = New System.Windows.Forms.Label
        Me.lblActionLDesc = New System.Windows.Forms.Label
        Me.pnlAdvance = New System.Windows.Forms.Panel
        Me.gbxTimeouts = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtsertimeout = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtLoginRetries = New System.Windows.Forms.TextBox
        Me.txtDataTimeout = New System.Windows.Forms.TextBox
        Me.txtSerTimeout = New System.Windows.Forms.TextBox
        Me._lblOptions_3 = New System.Windows.Forms.Label
        Me._lblOptions_2 = New System.Windows.Forms.Label
        Me._lblOptions_1 = New System.Windows.Forms.Label
        Me.gbxAdvanceOptions = New System.Windows.Forms.GroupBox
        Me.chkChangeModTime = New System.Windows.Forms.CheckBox
        Me.chkCacheExpire = New System.Windows.Forms.CheckBox
        Me.lblCacheExpireDays = New System.Windows.Forms.Label
        Me.txtCacheExpire = New System.Windows.Forms.TextBox
        Me.chkActiveMode = New System.Windows.Forms.CheckBox
        Me.chkDirCache = New System.Windows.Forms.CheckBox
        Me.chkResDownload = New System.Windows.Forms.CheckBox
        Me.chkResUpload = New System.Windows.Forms.CheckBox
        Me.chkSafeTransfer = New System.Windows.Forms.CheckBox
        Me.lblAdvanceLDesc = New System.Windows.Forms.Label
        Me.pnlAdvanceHead = New System.Windows.Forms.Panel
        Me.picAdvance = New System.Windows.Forms.PictureBox
        Me.lblAdvanceDesc = New System.Windows.Forms.Label
        Me.lblAdvanceHead = New System.Windows.Forms.Label
        Me.pnlFTPServer = New System.Windows.Forms.Panel
        Me.btntestconnection = New System.Windows.Forms.Button
        Me.lblProfileDescNew = New System.Windows.Forms.Label
        Me.txtProfileDesc = New System.Windows.Forms.TextBox
        Me.lblFTPServerLDesc = New System.Windows.Forms.Label
        Me.pnlFTPServerHead = New System.Windows.Forms.Panel
        Me.picFTPServerHead = New System.Windows.Forms.PictureBox
        Me.lblFTPServerDesc = New System.Windows.Forms.Label
        Me.lblFTPServerHead = New System.Windows.Forms.Label
        Me.gbLogin = New System.Windows.Forms.GroupBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me._lblFTPServer_1 = New System.Windows.Forms.Label
        Me._lblFTPServer_2 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.txtServerPort = New System.Windows.Forms.TextBox
        Me._lblOptions_0 = New System.Windows.Forms.Label
        Me._lblFTPServer_0 = New System.Windows.Forms.Label
        Me.txtHostName = New System.Windows.Forms.TextBox
        Me.pnlWelcome.SuspendLayout()
        Me.pnlCompletion.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlCommand.SuspendLayout()
        Me.pnlFolders.SuspendLayout()
        Me.pnlFoldersHead.SuspendLayout()
        Me.pnlActionRules.SuspendLayout()
        Me.pnlActionRulesHead.SuspendLayout()
        Me.pnlAdvance.SuspendLayout()
        Me.gbxTimeouts.SuspendLayout()
        Me.gbxAdvanceOptions.SuspendLayout()
        Me.pnlAdvanceHead.SuspendLayout()
        Me.pnlFTPServer.SuspendLayout()
        Me.pnlFTPServerHead.SuspendLayout()
        Me.gbLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWelcome
        '
        Me.pnlWelcome.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlWelcome.Controls.Add(Me.Label7)
        Me.pnlWelcome.Controls.Add(Me.Label6)
        Me.pnlWelcome.Controls.Add(Me.Label5)
        Me.pnlWelcome.Controls.Add(Me.Label4)
        Me.pnlWelcome.Controls.Add(Me.Label3)
        Me.pnlWelcome.Controls.Add(Me.lblWelcomeCont)
        Me.pnlWelcome.Controls.Add(Me.lblProfileDesc)
        Me.pnlWelcome.Controls.Add(Me.lblWelcomeDesc)
        Me.pnlWelcome.Controls.Add(Me.lblWelcomeHeading)
        Me.pnlWelcome.Controls.Add(Me.picWizArt)
        Me.pnlWelcome.Location = New System.Drawing.Point(0, -2)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(500, 305)
        Me.pnlWelcome.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(193, 207)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(171, 14)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "3. Site Backup and Restoration"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(194, 255)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(171, 14)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "5. Site Cleanup"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(193, 231)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(171, 14)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "4. Comparision of  files"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(193, 180)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(171, 14)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "2. File Transfer Action Rules"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(194, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(179, 14)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "1. FTP Connection"
        '
        'lblWelcomeCont
        '
        Me.lblWelcomeCont.Location = New System.Drawing.Point(169, 281)
        Me.lblWelcomeCont.Name = "lblWelcomeCont"
        Me.lblWelcomeCont.Size = New System.Drawing.Size(192, 17)
        Me.lblWelcomeCont.TabIndex = 4
        Me.lblWelcomeCont.Text = "Click Next to continue."
        '
        'lblProfileDesc
        '
        Me.lblProfileDesc.Location = New System.Drawing.Point(170, 95)
        Me.lblProfileDesc.Name = "lblProfileDesc"
        Me.lblProfileDesc.Size = New System.Drawing.Size(318, 52)
        Me.lblProfileDesc.TabIndex = 3
        Me.lblProfileDesc.Text = "A profile consists of information relating to the transfer process, including th" & _
            "e connection details, login details  and other advanced parameters.This informati" & _
            "on is used by the File Manager and by other features for :"
        '
        'lblWelcomeDesc
        '
        Me.lblWelcomeDesc.Location = New System.Drawing.Point(170, 58)
        Me.lblWelcomeDesc.Name = "lblWelcomeDesc"
        Me.lblWelcomeDesc.Size = New System.Drawing.Size(290, 30)
        Me.lblWelcomeDesc.TabIndex = 2
        Me.lblWelcomeDesc.Text = "This wizard will guide you through the process of creating a new profile."
        '
        'lblWelcomeHeading
        '
        Me.lblWelcomeHeading.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblWelcomeHeading.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcomeHeading.Location = New System.Drawing.Point(170, 12)
        Me.lblWelcomeHeading.Name = "lblWelcomeHeading"
        Me.lblWelcomeHeading.Size = New System.Drawing.Size(290, 43)
        Me.lblWelcomeHeading.TabIndex = 1
        Me.lblWelcomeHeading.Text = "Welcome to the New Profile Wizard"
        '
        'picWizArt
        '
        Me.picWizArt.Dock = System.Windows.Forms.DockStyle.Left
        Me.picWizArt.Image = CType(resources.GetObject("picWizArt.Image"), System.Drawing.Image)
        Me.picWizArt.Location = New System.Drawing.Point(0, 0)
        Me.picWizArt.Name = "picWizArt"
        Me.picWizArt.Size = New System.Drawing.Size(160, 305)
        Me.picWizArt.TabIndex = 0
        Me.picWizArt.TabStop = False
        '
        'pnlCompletion
        '
        Me.pnlCompletion.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlCompletion.Controls.Add(Me.GroupBox1)
        Me.pnlCompletion.Controls.Add(Me.lblCompletionCont)
        Me.pnlCompletion.Controls.Add(Me.lblCompletionDesc)
        Me.pnlCompletion.Controls.Add(Me.lblCompletionHeading)
        Me.pnlCompletion.Controls.Add(Me.picCompletion)
        Me.pnlCompletion.Location = New System.Drawing.Point(16, 384)
        Me.pnlCompletion.Name = "pnlCompletion"
        Me.pnlCompletion.Size = New System.Drawing.Size(500, 305)
        Me.pnlCompletion.TabIndex = 6
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optNone)
        Me.GroupBox1.Controls.Add(Me.optCleanup)
        Me.GroupBox1.Controls.Add(Me.optCompare)
        Me.GroupBox1.Controls.Add(Me.optBackup)
        Me.GroupBox1.Controls.Add(Me.optSynch)
        Me.GroupBox1.Controls.Add(Me.optFM)
        Me.GroupBox1.Location = New System.Drawing.Point(176, 107)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 161)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Profile Operation"
        '
        'optNone
        '
        Me.optNone.Location = New System.Drawing.Point(17, 130)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(141, 24)
        Me.optNone.TabIndex = 5
        Me.optNone.Text = "None of the above"
        '
        'optCleanup
        '
        Me.optCleanup.Location = New System.Drawing.Point(17, 108)
        Me.optCleanup.Name = "optCleanup"
        Me.optCleanup.TabIndex = 4
        Me.optCleanup.Text = "Site Cleanup"
        '
        'optCompare
        '
        Me.optCompare.Location = New System.Drawing.Point(17, 87)
        Me.optCompare.Name = "optCompare"
        Me.optCompare.TabIndex = 3
        Me.optCompare.Text = "Compare Files"
        '
        'optBackup
        '
        Me.optBackup.Location = New System.Drawing.Point(17, 66)
        Me.optBackup.Name = "optBackup"
        Me.optBackup.TabIndex = 2
        Me.optBackup.Text = "Site Backup"
        '
        'optSynch
        '
        Me.optSynch.Location = New System.Drawing.Point(17, 44)
        Me.optSynch.Name = "optSynch"
        Me.optSynch.Size = New System.Drawing.Size(159, 24)
        Me.optSynch.TabIndex = 1
        Me.optSynch.Text = "Folder Synchronization"
        '
        'optFM
        '
        Me.optFM.Checked = True
        Me.optFM.Location = New System.Drawing.Point(17, 22)
        Me.optFM.Name = "optFM"
        Me.optFM.TabIndex = 0
        Me.optFM.TabStop = True
        Me.optFM.Text = "File Manager"
        '
        'lblCompletionCont
        '
        Me.lblCompletionCont.Location = New System.Drawing.Point(172, 277)
        Me.lblCompletionCont.Name = "lblCompletionCont"
        Me.lblCompletionCont.Size = New System.Drawing.Size(290, 21)
        Me.lblCompletionCont.TabIndex = 4
        Me.lblCompletionCont.Text = "To close this wizard, Click Finish."
        '
        'lblCompletionDesc
        '
        Me.lblCompletionDesc.Location = New System.Drawing.Point(170, 60)
        Me.lblCompletionDesc.Name = "lblCompletionDesc"
        Me.lblCompletionDesc.Size = New System.Drawing.Size(290, 38)
        Me.lblCompletionDesc.TabIndex = 0
        Me.lblCompletionDesc.Text = "You have successfully completed the New Profile Wizard. Please specify the first " & _
            "operataion to perform on this profile:"
        '
        'lblCompletionHeading
        '
        Me.lblCompletionHeading.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblCompletionHeading.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompletionHeading.Location = New System.Drawing.Point(170, 13)
        Me.lblCompletionHeading.Name = "lblCompletionHeading"
        Me.lblCompletionHeading.Size = New System.Drawing.Size(290, 51)
        Me.lblCompletionHeading.TabIndex = 1
        Me.lblCompletionHeading.Text = "Completing the New Profile Wizard"
        '
        'picCompletion
        '
        Me.picCompletion.Dock = System.Windows.Forms.DockStyle.Left
        Me.picCompletion.Image = CType(resources.GetObject("picCompletion.Image"), System.Drawing.Image)
        Me.picCompletion.Location = New System.Drawing.Point(0, 0)
        Me.picCompletion.Name = "picCompletion"
        Me.picCompletion.Size = New System.Drawing.Size(160, 305)
        Me.picCompletion.TabIndex = 0
        Me.picCompletion.TabStop = False
        '
        'pnlCommand
        '
        Me.pnlCommand.Controls.Add(Me.btnCancel)
        Me.pnlCommand.Controls.Add(Me.btnFinish)
        Me.pnlCommand.Controls.Add(Me.btnNext)
        Me.pnlCommand.Controls.Add(Me.btnBack)
        Me.pnlCommand.Location = New System.Drawing.Point(0, 305)
        Me.pnlCommand.Name = "pnlCommand"
        Me.pnlCommand.Size = New System.Drawing.Size(500, 50)
        Me.pnlCommand.TabIndex = 7
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(403, 18)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'btnFinish
        '
        Me.btnFinish.Location = New System.Drawing.Point(322, 18)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.TabIndex = 2
        Me.btnFinish.Text = "&Finish"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(241, 18)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "&Next >"
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(161, 18)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.TabIndex = 0
        Me.btnBack.Text = "< &Back"
        '
        'pnlFolders
        '
        Me.pnlFolders.Controls.Add(Me.rbInclude)
        Me.pnlFolders.Controls.Add(Me.btnIncludeList)
        Me.pnlFolders.Controls.Add(Me.txtIncludeList)
        Me.pnlFolders.Controls.Add(Me.rbIgnore)
        Me.pnlFolders.Controls.Add(Me.cmdIgnoringList)
        Me.pnlFolders.Controls.Add(Me.txtIgnoringList)
        Me.pnlFolders.Controls.Add(Me.cmdRemoteBrowse)
        Me.pnlFolders.Controls.Add(Me.cmdLocalBrowse)
        Me.pnlFolders.Controls.Add(Me.chkSubFolder)
        Me.pnlFolders.Controls.Add(Me.txtRemoteFolder)
        Me.pnlFolders.Controls.Add(Me.txtLocalFolder)
        Me.pnlFolders.Controls.Add(Me._lblFTPServer_9)
        Me.pnlFolders.Controls.Add(Me._lblFTPServer_8)
        Me.pnlFolders.Controls.Add(Me.lblFolderLDesc)
        Me.pnlFolders.Controls.Add(Me.pnlFoldersHead)
        Me.pnlFolders.Location = New System.Drawing.Point(520, 664)
        Me.pnlFolders.Name = "pnlFolders"
        Me.pnlFolders.Size = New System.Drawing.Size(500, 305)
        Me.pnlFolders.TabIndex = 3
        '
        'rbInclude
        '
        Me.rbInclude.Location = New System.Drawing.Point(44, 268)
        Me.rbInclude.Name = "rbInclude"
        Me.rbInclude.Size = New System.Drawing.Size(100, 24)
        Me.rbInclude.TabIndex = 8
        Me.rbInclude.Text = "Include List:"
        '
        'btnIncludeList
        '
        Me.btnIncludeList.Location = New System.Drawing.Point(400, 268)
        Me.btnIncludeList.Name = "btnIncludeList"
        Me.btnIncludeList.Size = New System.Drawing.Size(63, 23)
        Me.btnIncludeList.TabIndex = 9
        Me.btnIncludeList.Text = "Sel&ect..."
        '
        'txtIncludeList
        '
        Me.txtIncludeList.AcceptsReturn = True
        Me.txtIncludeList.AutoSize = False
        Me.txtIncludeList.BackColor = System.Drawing.SystemColors.Window
        Me.txtIncludeList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIncludeList.Enabled = False
        Me.txtIncludeList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIncludeList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIncludeList.Location = New System.Drawing.Point(144, 270)
        Me.txtIncludeList.MaxLength = 0
        Me.txtIncludeList.Name = "txtIncludeList"
        Me.txtIncludeList.ReadOnly = True
        Me.txtIncludeList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIncludeList.Size = New System.Drawing.Size(248, 22)
        Me.txtIncludeList.TabIndex = 10
        Me.txtIncludeList.Text = "0 items included"
        '
        'rbIgnore
        '
        Me.rbIgnore.Checked = True
        Me.rbIgnore.Location = New System.Drawing.Point(44, 230)
        Me.rbIgnore.Name = "rbIgnore"
        Me.rbIgnore.Size = New System.Drawing.Size(100, 24)
        Me.rbIgnore.TabIndex = 5
        Me.rbIgnore.TabStop = True
        Me.rbIgnore.Text = "Ignore List:"
        '
        'cmdIgnoringList
        '
        Me.cmdIgnoringList.Location = New System.Drawing.Point(399, 230)
        Me.cmdIgnoringList.Name = "cmdIgnoringList"
        Me.cmdIgnoringList.Size = New System.Drawing.Size(63, 23)
        Me.cmdIgnoringList.TabIndex = 6
        Me.cmdIgnoringList.Text = "Se&lect..."
        '
        'txtIgnoringList
        '
        Me.txtIgnoringList.AcceptsReturn = True
        Me.txtIgnoringList.AutoSize = False
        Me.txtIgnoringList.BackColor = System.Drawing.SystemColors.Window
        Me.txtIgnoringList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIgnoringList.Enabled = False
        Me.txtIgnoringList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIgnoringList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIgnoringList.Location = New System.Drawing.Point(144, 232)
        Me.txtIgnoringList.MaxLength = 0
        Me.txtIgnoringList.Name = "txtIgnoringList"
        Me.txtIgnoringList.ReadOnly = True
        Me.txtIgnoringList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIgnoringList.Size = New System.Drawing.Size(248, 22)
        Me.txtIgnoringList.TabIndex = 7
        Me.txtIgnoringList.Text = "0 items ignored"
        '
        'cmdRemoteBrowse
        '
        Me.cmdRemoteBrowse.Location = New System.Drawing.Point(399, 168)
        Me.cmdRemoteBrowse.Name = "cmdRemoteBrowse"
        Me.cmdRemoteBrowse.Size = New System.Drawing.Size(63, 23)
        Me.cmdRemoteBrowse.TabIndex = 3
        Me.cmdRemoteBrowse.Text = "Brow&se..."
        '
        'cmdLocalBrowse
        '
        Me.cmdLocalBrowse.Location = New System.Drawing.Point(399, 128)
        Me.cmdLocalBrowse.Name = "cmdLocalBrowse"
        Me.cmdLocalBrowse.Size = New System.Drawing.Size(63, 23)
        Me.cmdLocalBrowse.TabIndex = 1
        Me.cmdLocalBrowse.Text = "Bro&wse..."
        '
        'chkSubFolder
        '
        Me.chkSubFolder.BackColor = System.Drawing.SystemColors.Control
        Me.chkSubFolder.Checked = True
        Me.chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSubFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubFolder.Location = New System.Drawing.Point(144, 204)
        Me.chkSubFolder.Name = "chkSubFolder"
        Me.chkSubFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSubFolder.Size = New System.Drawing.Size(152, 17)
        Me.chkSubFolder.TabIndex = 4
        Me.chkSubFolder.Text = "Include SubFolder(s)"
        '
        'txtRemoteFolder
        '
        Me.txtRemoteFolder.AcceptsReturn = True
        Me.txtRemoteFolder.AutoSize = False
        Me.txtRemoteFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtRemoteFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRemoteFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemoteFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRemoteFolder.Location = New System.Drawing.Point(144, 168)
        Me.txtRemoteFolder.MaxLength = 0
        Me.txtRemoteFolder.Name = "txtRemoteFolder"
        Me.txtRemoteFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRemoteFolder.Size = New System.Drawing.Size(248, 22)
        Me.txtRemoteFolder.TabIndex = 2
        Me.txtRemoteFolder.Text = ""
        '
        'txtLocalFolder
        '
        Me.txtLocalFolder.AcceptsReturn = True
        Me.txtLocalFolder.AutoSize = False
        Me.txtLocalFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtLocalFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLocalFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocalFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLocalFolder.Location = New System.Drawing.Point(144, 128)
        Me.txtLocalFolder.MaxLength = 0
        Me.txtLocalFolder.Name = "txtLocalFolder"
        Me.txtLocalFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLocalFolder.Size = New System.Drawing.Size(248, 22)
        Me.txtLocalFolder.TabIndex = 0
        Me.txtLocalFolder.Text = ""
        '
        '_lblFTPServer_9
        '
        Me._lblFTPServer_9.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_9.Location = New System.Drawing.Point(44, 173)
        Me._lblFTPServer_9.Name = "_lblFTPServer_9"
        Me._lblFTPServer_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_9.Size = New System.Drawing.Size(100, 19)
        Me._lblFTPServer_9.TabIndex = 83
        Me._lblFTPServer_9.Text = "Remote Folder:"
        '
        '_lblFTPServer_8
        '
        Me._lblFTPServer_8.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_8.Location = New System.Drawing.Point(44, 132)
        Me._lblFTPServer_8.Name = "_lblFTPServer_8"
        Me._lblFTPServer_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_8.Size = New System.Drawing.Size(100, 20)
        Me._lblFTPServer_8.TabIndex = 82
        Me._lblFTPServer_8.Text = "Local Folder:"
        '
        'lblFolderLDesc
        '
        Me.lblFolderLDesc.Location = New System.Drawing.Point(42, 72)
        Me.lblFolderLDesc.Name = "lblFolderLDesc"
        Me.lblFolderLDesc.Size = New System.Drawing.Size(415, 40)
        Me.lblFolderLDesc.TabIndex = 58
        Me.lblFolderLDesc.Text = "Enter the local and remote folders to be synchronized. Also specify the ignore li" & _
            "st and specify whether to include subfolders or not. "
        '
        'pnlFoldersHead
        '
        Me.pnlFoldersHead.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlFoldersHead.Controls.Add(Me.picFolders)
        Me.pnlFoldersHead.Controls.Add(Me.lblFolderDesc)
        Me.pnlFoldersHead.Controls.Add(Me.lblFoldersHead)
        Me.pnlFoldersHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlFoldersHead.Name = "pnlFoldersHead"
        Me.pnlFoldersHead.Size = New System.Drawing.Size(500, 60)
        Me.pnlFoldersHead.TabIndex = 57
        '
        'picFolders
        '
        Me.picFolders.Image = CType(resources.GetObject("picFolders.Image"), System.Drawing.Image)
        Me.picFolders.Location = New System.Drawing.Point(440, 3)
        Me.picFolders.Name = "picFolders"
        Me.picFolders.Size = New System.Drawing.Size(50, 50)
        Me.picFolders.TabIndex = 2
        Me.picFolders.TabStop = False
        '
        'lblFolderDesc
        '
        Me.lblFolderDesc.Location = New System.Drawing.Point(45, 27)
        Me.lblFolderDesc.Name = "lblFolderDesc"
        Me.lblFolderDesc.Size = New System.Drawing.Size(411, 29)
        Me.lblFolderDesc.TabIndex = 1
        Me.lblFolderDesc.Text = "These folders are required during Synchronization, Compare Files, Backup and Clea" & _
            "nup. They are also used by File Manager as defaults."
        '
        'lblFoldersHead
        '
        Me.lblFoldersHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFoldersHead.Location = New System.Drawing.Point(25, 12)
        Me.lblFoldersHead.Name = "lblFoldersHead"
        Me.lblFoldersHead.Size = New System.Drawing.Size(279, 20)
        Me.lblFoldersHead.TabIndex = 0
        Me.lblFoldersHead.Text = "Folder Details"
        '
        'pnlActionRules
        '
        Me.pnlActionRules.Controls.Add(Me.opttime)
        Me.pnlActionRules.Controls.Add(Me.optsize)
        Me.pnlActionRules.Controls.Add(Me.Cmbremotesize)
        Me.pnlActionRules.Controls.Add(Me.Cmblocalsize)
        Me.pnlActionRules.Controls.Add(Me.Label8)
        Me.pnlActionRules.Controls.Add(Me.Label9)
        Me.pnlActionRules.Controls.Add(Me.cmbRfNewer)
        Me.pnlActionRules.Controls.Add(Me.cmbLfNewer)
        Me.pnlActionRules.Controls.Add(Me._lblActions_7)
        Me.pnlActionRules.Controls.Add(Me._lblActions_6)
        Me.pnlActionRules.Controls.Add(Me.cmbRfrnp)
        Me.pnlActionRules.Controls.Add(Me._lblActions_5)
        Me.pnlActionRules.Controls.Add(Me.cmbLfrnp)
        Me.pnlActionRules.Controls.Add(Me.cmbLfnp)
        Me.pnlActionRules.Controls.Add(Me.cmbRfnp)
        Me.pnlActionRules.Controls.Add(Me._lblActions_4)
        Me.pnlActionRules.Controls.Add(Me._lblActions_1)
        Me.pnlActionRules.Controls.Add(Me._lblActions_0)
        Me.pnlActionRules.Controls.Add(Me.pnlActionRulesHead)
        Me.pnlActionRules.Controls.Add(Me.lblActionLDesc)
        Me.pnlActionRules.Location = New System.Drawing.Point(536, 320)
        Me.pnlActionRules.Name = "pnlActionRules"
        Me.pnlActionRules.Size = New System.Drawing.Size(500, 328)
        Me.pnlActionRules.TabIndex = 4
        '
        'opttime
        '
        Me.opttime.Checked = True
        Me.opttime.Location = New System.Drawing.Point(8, 267)
        Me.opttime.Name = "opttime"
        Me.opttime.Size = New System.Drawing.Size(16, 16)
        Me.opttime.TabIndex = 7
        Me.opttime.TabStop = True
        Me.opttime.Text = "RadioButton2"
        '
        'optsize
        '
        Me.optsize.Location = New System.Drawing.Point(8, 209)
        Me.optsize.Name = "optsize"
        Me.optsize.Size = New System.Drawing.Size(16, 16)
        Me.optsize.TabIndex = 4
        Me.optsize.Text = "RadioButton1"
        '
        'Cmbremotesize
        '
        Me.Cmbremotesize.BackColor = System.Drawing.SystemColors.Window
        Me.Cmbremotesize.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmbremotesize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmbremotesize.Enabled = False
        Me.Cmbremotesize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmbremotesize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmbremotesize.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Delete remote file with confirmation", "Download remote file", "Download remote file with confirmation", "Download remote file and Delete"})
        Me.Cmbremotesize.Location = New System.Drawing.Point(251, 233)
        Me.Cmbremotesize.Name = "Cmbremotesize"
        Me.Cmbremotesize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmbremotesize.Size = New System.Drawing.Size(221, 22)
        Me.Cmbremotesize.TabIndex = 6
        '
        'Cmblocalsize
        '
        Me.Cmblocalsize.BackColor = System.Drawing.SystemColors.Window
        Me.Cmblocalsize.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmblocalsize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmblocalsize.Enabled = False
        Me.Cmblocalsize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmblocalsize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmblocalsize.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Delete local file with confirmation", "Upload local file", "Upload local file with confirmation", "Upload local file and Delete"})
        Me.Cmblocalsize.Location = New System.Drawing.Point(251, 206)
        Me.Cmblocalsize.Name = "Cmblocalsize"
        Me.Cmblocalsize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmblocalsize.Size = New System.Drawing.Size(221, 22)
        Me.Cmblocalsize.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(23, 236)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(225, 16)
        Me.Label8.TabIndex = 94
        Me.Label8.Text = "If remote file size greater than  local file size"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(23, 209)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(221, 13)
        Me.Label9.TabIndex = 93
        Me.Label9.Text = "If local file size greater than remote file size"
        '
        'cmbRfNewer
        '
        Me.cmbRfNewer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfNewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfNewer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfNewer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfNewer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfNewer.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Delete remote file with confirmation", "Download remote file", "Download remote file with confirmation", "Download remote file and Delete"})
        Me.cmbRfNewer.Location = New System.Drawing.Point(251, 294)
        Me.cmbRfNewer.Name = "cmbRfNewer"
        Me.cmbRfNewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfNewer.Size = New System.Drawing.Size(221, 22)
        Me.cmbRfNewer.TabIndex = 9
        '
        'cmbLfNewer
        '
        Me.cmbLfNewer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfNewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfNewer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfNewer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfNewer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfNewer.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Delete local file with confirmation", "Upload local file", "Upload local file with confirmation", "Upload local file and Delete"})
        Me.cmbLfNewer.Location = New System.Drawing.Point(251, 264)
        Me.cmbLfNewer.Name = "cmbLfNewer"
        Me.cmbLfNewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfNewer.Size = New System.Drawing.Size(221, 22)
        Me.cmbLfNewer.TabIndex = 8
        '
        '_lblActions_7
        '
        Me._lblActions_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_7.Location = New System.Drawing.Point(23, 294)
        Me._lblActions_7.Name = "_lblActions_7"
        Me._lblActions_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_7.Size = New System.Drawing.Size(188, 16)
        Me._lblActions_7.TabIndex = 86
        Me._lblActions_7.Text = "If remote file is newer than local file"
        '
        '_lblActions_6
        '
        Me._lblActions_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_6.Location = New System.Drawing.Point(23, 266)
        Me._lblActions_6.Name = "_lblActions_6"
        Me._lblActions_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_6.Size = New System.Drawing.Size(212, 13)
        Me._lblActions_6.TabIndex = 85
        Me._lblActions_6.Text = "If local file is newer than remote file"
        '
        'cmbRfrnp
        '
        Me.cmbRfrnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfrnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfrnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfrnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfrnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfrnp.Items.AddRange(New Object() {"Do Nothing", "Delete local folder", "Delete local folder with confirmation", "Upload local folder", "Upload local folder with confirmation"})
        Me.cmbRfrnp.Location = New System.Drawing.Point(251, 178)
        Me.cmbRfrnp.Name = "cmbRfrnp"
        Me.cmbRfrnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfrnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbRfrnp.TabIndex = 3
        '
        '_lblActions_5
        '
        Me._lblActions_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_5.Location = New System.Drawing.Point(23, 179)
        Me._lblActions_5.Name = "_lblActions_5"
        Me._lblActions_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_5.Size = New System.Drawing.Size(212, 13)
        Me._lblActions_5.TabIndex = 80
        Me._lblActions_5.Text = "If remote folder is not present"
        '
        'cmbLfrnp
        '
        Me.cmbLfrnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfrnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfrnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfrnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfrnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfrnp.Items.AddRange(New Object() {"Do Nothing", "Delete remote folder", "Delete remote folder with confirmation", "Download remote folder", "Download remote folder with confirmation"})
        Me.cmbLfrnp.Location = New System.Drawing.Point(251, 147)
        Me.cmbLfrnp.Name = "cmbLfrnp"
        Me.cmbLfrnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfrnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbLfrnp.TabIndex = 2
        '
        'cmbLfnp
        '
        Me.cmbLfnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLfnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLfnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLfnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLfnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLfnp.Items.AddRange(New Object() {"Do Nothing", "Delete remote file", "Delete remote file with confirmation", "Download remote file", "Download remote file with confirmation", "Download remote file and Delete"})
        Me.cmbLfnp.Location = New System.Drawing.Point(251, 116)
        Me.cmbLfnp.Name = "cmbLfnp"
        Me.cmbLfnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLfnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbLfnp.TabIndex = 1
        '
        'cmbRfnp
        '
        Me.cmbRfnp.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRfnp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRfnp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfnp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRfnp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRfnp.Items.AddRange(New Object() {"Do Nothing", "Delete local file", "Delete local file with confirmation", "Upload local file", "Upload local file with confirmation", "Upload local file and Delete"})
        Me.cmbRfnp.Location = New System.Drawing.Point(251, 88)
        Me.cmbRfnp.Name = "cmbRfnp"
        Me.cmbRfnp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRfnp.Size = New System.Drawing.Size(221, 22)
        Me.cmbRfnp.TabIndex = 0
        '
        '_lblActions_4
        '
        Me._lblActions_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_4.Location = New System.Drawing.Point(23, 147)
        Me._lblActions_4.Name = "_lblActions_4"
        Me._lblActions_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_4.Size = New System.Drawing.Size(212, 13)
        Me._lblActions_4.TabIndex = 79
        Me._lblActions_4.Text = "If local folder is not present"
        '
        '_lblActions_1
        '
        Me._lblActions_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_1.Location = New System.Drawing.Point(23, 116)
        Me._lblActions_1.Name = "_lblActions_1"
        Me._lblActions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_1.Size = New System.Drawing.Size(212, 13)
        Me._lblActions_1.TabIndex = 78
        Me._lblActions_1.Text = "If local file is not present"
        '
        '_lblActions_0
        '
        Me._lblActions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblActions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblActions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblActions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblActions_0.Location = New System.Drawing.Point(23, 91)
        Me._lblActions_0.Name = "_lblActions_0"
        Me._lblActions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblActions_0.Size = New System.Drawing.Size(212, 15)
        Me._lblActions_0.TabIndex = 77
        Me._lblActions_0.Text = "If remote file is not present"
        '
        'pnlActionRulesHead
        '
        Me.pnlActionRulesHead.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlActionRulesHead.Controls.Add(Me.picActionRules)
        Me.pnlActionRulesHead.Controls.Add(Me.lblActionDesc)
        Me.pnlActionRulesHead.Controls.Add(Me.lblActionRulesHead)
        Me.pnlActionRulesHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlActionRulesHead.Name = "pnlActionRulesHead"
        Me.pnlActionRulesHead.Size = New System.Drawing.Size(500, 60)
        Me.pnlActionRulesHead.TabIndex = 59
        '
        'picActionRules
        '
        Me.picActionRules.Image = CType(resources.GetObject("picActionRules.Image"), System.Drawing.Image)
        Me.picActionRules.Location = New System.Drawing.Point(440, 3)
        Me.picActionRules.Name = "picActionRules"
        Me.picActionRules.Size = New System.Drawing.Size(50, 50)
        Me.picActionRules.TabIndex = 2
        Me.picActionRules.TabStop = False
        '
        'lblActionDesc
        '
        Me.lblActionDesc.Location = New System.Drawing.Point(45, 33)
        Me.lblActionDesc.Name = "lblActionDesc"
        Me.lblActionDesc.Size = New System.Drawing.Size(371, 23)
        Me.lblActionDesc.TabIndex = 1
        Me.lblActionDesc.Text = "Specify the action rules"
        '
        'lblActionRulesHead
        '
        Me.lblActionRulesHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActionRulesHead.Location = New System.Drawing.Point(25, 12)
        Me.lblActionRulesHead.Name = "lblActionRulesHead"
        Me.lblActionRulesHead.Size = New System.Drawing.Size(168, 21)
        Me.lblActionRulesHead.TabIndex = 0
        Me.lblActionRulesHead.Text = "Action Rules (Optional)"
        '
        'lblActionLDesc
        '
        Me.lblActionLDesc.Location = New System.Drawing.Point(23, 68)
        Me.lblActionLDesc.Name = "lblActionLDesc"
        Me.lblActionLDesc.Size = New System.Drawing.Size(431, 20)
        Me.lblActionLDesc.TabIndex = 60
        Me.lblActionLDesc.Text = "Specify one of the options from the available ones for each of the following sce" & _
            "nario."
        '
        'pnlAdvance
        '
        Me.pnlAdvance.Controls.Add(Me.gbxTimeouts)
        Me.pnlAdvance.Controls.Add(Me.gbxAdvanceOptions)
        Me.pnlAdvance.Controls.Add(Me.lblAdvanceLDesc)
        Me.pnlAdvance.Controls.Add(Me.pnlAdvanceHead)
        Me.pnlAdvance.Location = New System.Drawing.Point(32, 560)
        Me.pnlAdvance.Name = "pnlAdvance"
        Me.pnlAdvance.Size = New System.Drawing.Size(500, 305)
        Me.pnlAdvance.TabIndex = 5
        '
        'gbxTimeouts
        '
        Me.gbxTimeouts.Controls.Add(Me.Label1)
        Me.gbxTimeouts.Controls.Add(Me.dtsertimeout)
        Me.gbxTimeouts.Controls.Add(Me.Label2)
        Me.gbxTimeouts.Controls.Add(Me.txtLoginRetries)
        Me.gbxTimeouts.Controls.Add(Me.txtDataTimeout)
        Me.gbxTimeouts.Controls.Add(Me.txtSerTimeout)
        Me.gbxTimeouts.Controls.Add(Me._lblOptions_3)
        Me.gbxTimeouts.Controls.Add(Me._lblOptions_2)
        Me.gbxTimeouts.Controls.Add(Me._lblOptions_1)
        Me.gbxTimeouts.Location = New System.Drawing.Point(35, 213)
        Me.gbxTimeouts.Name = "gbxTimeouts"
        Me.gbxTimeouts.Size = New System.Drawing.Size(443, 79)
        Me.gbxTimeouts.TabIndex = 1
        Me.gbxTimeouts.TabStop = False
        Me.gbxTimeouts.Text = "TimeOut/Login Retries"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(169, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 80
        Me.Label1.Text = "(mm : ss)"
        '
        'dtsertimeout
        '
        Me.dtsertimeout.CustomFormat = "mm : ss "
        Me.dtsertimeout.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtsertimeout.Location = New System.Drawing.Point(105, 24)
        Me.dtsertimeout.Name = "dtsertimeout"
        Me.dtsertimeout.ShowUpDown = True
        Me.dtsertimeout.Size = New System.Drawing.Size(64, 20)
        Me.dtsertimeout.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(391, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 16)
        Me.Label2.TabIndex = 81
        Me.Label2.Text = "(Secs)"
        '
        'txtLoginRetries
        '
        Me.txtLoginRetries.AcceptsReturn = True
        Me.txtLoginRetries.AutoSize = False
        Me.txtLoginRetries.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoginRetries.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoginRetries.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginRetries.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoginRetries.Location = New System.Drawing.Point(107, 49)
        Me.txtLoginRetries.MaxLength = 2
        Me.txtLoginRetries.Name = "txtLoginRetries"
        Me.txtLoginRetries.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoginRetries.Size = New System.Drawing.Size(41, 22)
        Me.txtLoginRetries.TabIndex = 7
        Me.txtLoginRetries.Text = "5"
        '
        'txtDataTimeout
        '
        Me.txtDataTimeout.AcceptsReturn = True
        Me.txtDataTimeout.AutoSize = False
        Me.txtDataTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDataTimeout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataTimeout.Location = New System.Drawing.Point(353, 20)
        Me.txtDataTimeout.MaxLength = 2
        Me.txtDataTimeout.Name = "txtDataTimeout"
        Me.txtDataTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDataTimeout.Size = New System.Drawing.Size(36, 22)
        Me.txtDataTimeout.TabIndex = 6
        Me.txtDataTimeout.Text = "50"
        '
        'txtSerTimeout
        '
        Me.txtSerTimeout.AcceptsReturn = True
        Me.txtSerTimeout.AutoSize = False
        Me.txtSerTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtSerTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSerTimeout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSerTimeout.Location = New System.Drawing.Point(176, 48)
        Me.txtSerTimeout.MaxLength = 2
        Me.txtSerTimeout.Name = "txtSerTimeout"
        Me.txtSerTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSerTimeout.Size = New System.Drawing.Size(41, 22)
        Me.txtSerTimeout.TabIndex = 0
        Me.txtSerTimeout.Text = "50"
        Me.txtSerTimeout.Visible = False
        '
        '_lblOptions_3
        '
        Me._lblOptions_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_3.Location = New System.Drawing.Point(6, 52)
        Me._lblOptions_3.Name = "_lblOptions_3"
        Me._lblOptions_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_3.Size = New System.Drawing.Size(90, 17)
        Me._lblOptions_3.TabIndex = 79
        Me._lblOptions_3.Text = "Login Retries:"
        '
        '_lblOptions_2
        '
        Me._lblOptions_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_2.Location = New System.Drawing.Point(223, 23)
        Me._lblOptions_2.Name = "_lblOptions_2"
        Me._lblOptions_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_2.Size = New System.Drawing.Size(138, 32)
        Me._lblOptions_2.TabIndex = 78
        Me._lblOptions_2.Text = "Data Transfer Timeout:"
        '
        '_lblOptions_1
        '
        Me._lblOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_1.Location = New System.Drawing.Point(6, 24)
        Me._lblOptions_1.Name = "_lblOptions_1"
        Me._lblOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_1.Size = New System.Drawing.Size(98, 16)
        Me._lblOptions_1.TabIndex = 77
        Me._lblOptions_1.Text = "Server Timeout:"
        '
        'gbxAdvanceOptions
        '
        Me.gbxAdvanceOptions.Controls.Add(Me.chkChangeModTime)
        Me.gbxAdvanceOptions.Controls.Add(Me.chkCacheExpire)
        Me.gbxAdvanceOptions.Controls.Add(Me.lblCacheExpireDays)
        Me.gbxAdvanceOptions.Controls.Add(Me.txtCacheExpire)
        Me.gbxAdvanceOptions.Controls.Add(Me.chkActiveMode)
        Me.gbxAdvanceOptions.Controls.Add(Me.chkDirCache)
        Me.gbxAdvanceOptions.Controls.Add(Me.chkResDownload)
        Me.gbxAdvanceOptions.Controls.Add(Me.chkResUpload)
        Me.gbxAdvanceOptions.Controls.Add(Me.chkSafeTransfer)
        Me.gbxAdvanceOptions.Location = New System.Drawing.Point(35, 96)
        Me.gbxAdvanceOptions.Name = "gbxAdvanceOptions"
        Me.gbxAdvanceOptions.Size = New System.Drawing.Size(443, 114)
        Me.gbxAdvanceOptions.TabIndex = 0
        Me.gbxAdvanceOptions.TabStop = False
        Me.gbxAdvanceOptions.Text = "Advance Options"
        '
        'chkChangeModTime
        '
        Me.chkChangeModTime.Location = New System.Drawing.Point(10, 40)
        Me.chkChangeModTime.Name = "chkChangeModTime"
        Me.chkChangeModTime.Size = New System.Drawing.Size(166, 18)
        Me.chkChangeModTime.TabIndex = 2
        Me.chkChangeModTime.Text = "Use Time Zone Difference"
        '
        'chkCacheExpire
        '
        Me.chkCacheExpire.BackColor = System.Drawing.SystemColors.Control
        Me.chkCacheExpire.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCacheExpire.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCacheExpire.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCacheExpire.Location = New System.Drawing.Point(224, 76)
        Me.chkCacheExpire.Name = "chkCacheExpire"
        Me.chkCacheExpire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCacheExpire.Size = New System.Drawing.Size(112, 17)
        Me.chkCacheExpire.TabIndex = 4
        Me.chkCacheExpire.Text = "Expire cache after"
        Me.chkCacheExpire.Visible = False
        '
        'lblCacheExpireDays
        '
        Me.lblCacheExpireDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblCacheExpireDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCacheExpireDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCacheExpireDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCacheExpireDays.Location = New System.Drawing.Point(368, 76)
        Me.lblCacheExpireDays.Name = "lblCacheExpireDays"
        Me.lblCacheExpireDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCacheExpireDays.Size = New System.Drawing.Size(56, 18)
        Me.lblCacheExpireDays.TabIndex = 80
        Me.lblCacheExpireDays.Text = "Day(s)"
        Me.lblCacheExpireDays.Visible = False
        '
        'txtCacheExpire
        '
        Me.txtCacheExpire.AcceptsReturn = True
        Me.txtCacheExpire.AutoSize = False
        Me.txtCacheExpire.BackColor = System.Drawing.SystemColors.Window
        Me.txtCacheExpire.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCacheExpire.Enabled = False
        Me.txtCacheExpire.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCacheExpire.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCacheExpire.Location = New System.Drawing.Point(336, 76)
        Me.txtCacheExpire.MaxLength = 2
        Me.txtCacheExpire.Name = "txtCacheExpire"
        Me.txtCacheExpire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCacheExpire.Size = New System.Drawing.Size(24, 22)
        Me.txtCacheExpire.TabIndex = 5
        Me.txtCacheExpire.Text = ""
        Me.txtCacheExpire.Visible = False
        '
        'chkActiveMode
        '
        Me.chkActiveMode.BackColor = System.Drawing.SystemColors.Control
        Me.chkActiveMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkActiveMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActiveMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkActiveMode.Location = New System.Drawing.Point(10, 20)
        Me.chkActiveMode.Name = "chkActiveMode"
        Me.chkActiveMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkActiveMode.Size = New System.Drawing.Size(190, 17)
        Me.chkActiveMode.TabIndex = 0
        Me.chkActiveMode.Text = "Active Mode"
        '
        'chkDirCache
        '
        Me.chkDirCache.BackColor = System.Drawing.SystemColors.Control
        Me.chkDirCache.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDirCache.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDirCache.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDirCache.Location = New System.Drawing.Point(208, 60)
        Me.chkDirCache.Name = "chkDirCache"
        Me.chkDirCache.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDirCache.Size = New System.Drawing.Size(190, 17)
        Me.chkDirCache.TabIndex = 2
        Me.chkDirCache.Text = "Use Remote Folder Cache"
        Me.chkDirCache.Visible = False
        '
        'chkResDownload
        '
        Me.chkResDownload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResDownload.Checked = True
        Me.chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResDownload.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResDownload.Location = New System.Drawing.Point(232, 41)
        Me.chkResDownload.Name = "chkResDownload"
        Me.chkResDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResDownload.Size = New System.Drawing.Size(199, 17)
        Me.chkResDownload.TabIndex = 3
        Me.chkResDownload.Text = "Resume Download(s)"
        '
        'chkResUpload
        '
        Me.chkResUpload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResUpload.Checked = True
        Me.chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResUpload.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResUpload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResUpload.Location = New System.Drawing.Point(232, 20)
        Me.chkResUpload.Name = "chkResUpload"
        Me.chkResUpload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResUpload.Size = New System.Drawing.Size(199, 17)
        Me.chkResUpload.TabIndex = 1
        Me.chkResUpload.Text = "Resume Upload(s)"
        '
        'chkSafeTransfer
        '
        Me.chkSafeTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.chkSafeTransfer.Checked = True
        Me.chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSafeTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSafeTransfer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSafeTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSafeTransfer.Location = New System.Drawing.Point(10, 64)
        Me.chkSafeTransfer.Name = "chkSafeTransfer"
        Me.chkSafeTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSafeTransfer.Size = New System.Drawing.Size(203, 21)
        Me.chkSafeTransfer.TabIndex = 4
        Me.chkSafeTransfer.Text = "Use Safe Upload Technology"
        '
        'lblAdvanceLDesc
        '
        Me.lblAdvanceLDesc.Location = New System.Drawing.Point(35, 72)
        Me.lblAdvanceLDesc.Name = "lblAdvanceLDesc"
        Me.lblAdvanceLDesc.Size = New System.Drawing.Size(415, 40)
        Me.lblAdvanceLDesc.TabIndex = 60
        Me.lblAdvanceLDesc.Text = "Specify the timeouts,login retries and various other options."
        '
        'pnlAdvanceHead
        '
        Me.pnlAdvanceHead.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlAdvanceHead.Controls.Add(Me.picAdvance)
        Me.pnlAdvanceHead.Controls.Add(Me.lblAdvanceDesc)
        Me.pnlAdvanceHead.Controls.Add(Me.lblAdvanceHead)
        Me.pnlAdvanceHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlAdvanceHead.Name = "pnlAdvanceHead"
        Me.pnlAdvanceHead.Size = New System.Drawing.Size(500, 60)
        Me.pnlAdvanceHead.TabIndex = 59
        '
        'picAdvance
        '
        Me.picAdvance.Image = CType(resources.GetObject("picAdvance.Image"), System.Drawing.Image)
        Me.picAdvance.Location = New System.Drawing.Point(440, 3)
        Me.picAdvance.Name = "picAdvance"
        Me.picAdvance.Size = New System.Drawing.Size(50, 50)
        Me.picAdvance.TabIndex = 2
        Me.picAdvance.TabStop = False
        '
        'lblAdvanceDesc
        '
        Me.lblAdvanceDesc.Location = New System.Drawing.Point(40, 29)
        Me.lblAdvanceDesc.Name = "lblAdvanceDesc"
        Me.lblAdvanceDesc.Size = New System.Drawing.Size(400, 27)
        Me.lblAdvanceDesc.TabIndex = 1
        Me.lblAdvanceDesc.Text = "Fill in the advance options for File Manager, Synchronization, Compare Files, Bac" & _
            "kup and Cleanup. "
        '
        'lblAdvanceHead
        '
        Me.lblAdvanceHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvanceHead.Location = New System.Drawing.Point(25, 12)
        Me.lblAdvanceHead.Name = "lblAdvanceHead"
        Me.lblAdvanceHead.Size = New System.Drawing.Size(287, 21)
        Me.lblAdvanceHead.TabIndex = 0
        Me.lblAdvanceHead.Text = "Advance Options (Optional)"
        '
        'pnlFTPServer
        '
        Me.pnlFTPServer.Controls.Add(Me.btntestconnection)
        Me.pnlFTPServer.Controls.Add(Me.lblProfileDescNew)
        Me.pnlFTPServer.Controls.Add(Me.txtProfileDesc)
        Me.pnlFTPServer.Controls.Add(Me.lblFTPServerLDesc)
        Me.pnlFTPServer.Controls.Add(Me.pnlFTPServerHead)
        Me.pnlFTPServer.Controls.Add(Me.gbLogin)
        Me.pnlFTPServer.Controls.Add(Me.txtServerPort)
        Me.pnlFTPServer.Controls.Add(Me._lblOptions_0)
        Me.pnlFTPServer.Controls.Add(Me._lblFTPServer_0)
        Me.pnlFTPServer.Controls.Add(Me.txtHostName)
        Me.pnlFTPServer.Location = New System.Drawing.Point(480, 8)
        Me.pnlFTPServer.Name = "pnlFTPServer"
        Me.pnlFTPServer.Size = New System.Drawing.Size(500, 305)
        Me.pnlFTPServer.TabIndex = 0
        '
        'btntestconnection
        '
        Me.btntestconnection.Location = New System.Drawing.Point(355, 270)
        Me.btntestconnection.Name = "btntestconnection"
        Me.btntestconnection.Size = New System.Drawing.Size(120, 23)
        Me.btntestconnection.TabIndex = 5
        Me.btntestconnection.Text = "&Test FTP Connection"
        '
        'lblProfileDescNew
        '
        Me.lblProfileDescNew.BackColor = System.Drawing.SystemColors.Control
        Me.lblProfileDescNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProfileDescNew.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfileDescNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProfileDescNew.Location = New System.Drawing.Point(26, 113)
        Me.lblProfileDescNew.Name = "lblProfileDescNew"
        Me.lblProfileDescNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProfileDescNew.Size = New System.Drawing.Size(158, 17)
        Me.lblProfileDescNew.TabIndex = 58
        Me.lblProfileDescNew.Text = "Profile Name"
        '
        'txtProfileDesc
        '
        Me.txtProfileDesc.AcceptsReturn = True
        Me.txtProfileDesc.AutoSize = False
        Me.txtProfileDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtProfileDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProfileDesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProfileDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProfileDesc.Location = New System.Drawing.Point(192, 113)
        Me.txtProfileDesc.MaxLength = 0
        Me.txtProfileDesc.Name = "txtProfileDesc"
        Me.txtProfileDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProfileDesc.Size = New System.Drawing.Size(248, 22)
        Me.txtProfileDesc.TabIndex = 0
        Me.txtProfileDesc.Text = ""
        '
        'lblFTPServerLDesc
        '
        Me.lblFTPServerLDesc.Location = New System.Drawing.Point(26, 64)
        Me.lblFTPServerLDesc.Name = "lblFTPServerLDesc"
        Me.lblFTPServerLDesc.Size = New System.Drawing.Size(470, 40)
        Me.lblFTPServerLDesc.TabIndex = 56
        Me.lblFTPServerLDesc.Text = "Enter the FTP server host name (Enter either the host name or IP address of the F" & _
            "TP server), FTP user name, the password and port number (Default: 21). "
        '
        'pnlFTPServerHead
        '
        Me.pnlFTPServerHead.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlFTPServerHead.Controls.Add(Me.picFTPServerHead)
        Me.pnlFTPServerHead.Controls.Add(Me.lblFTPServerDesc)
        Me.pnlFTPServerHead.Controls.Add(Me.lblFTPServerHead)
        Me.pnlFTPServerHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlFTPServerHead.Name = "pnlFTPServerHead"
        Me.pnlFTPServerHead.Size = New System.Drawing.Size(500, 60)
        Me.pnlFTPServerHead.TabIndex = 54
        '
        'picFTPServerHead
        '
        Me.picFTPServerHead.Image = CType(resources.GetObject("picFTPServerHead.Image"), System.Drawing.Image)
        Me.picFTPServerHead.Location = New System.Drawing.Point(440, 3)
        Me.picFTPServerHead.Name = "picFTPServerHead"
        Me.picFTPServerHead.Size = New System.Drawing.Size(50, 50)
        Me.picFTPServerHead.TabIndex = 2
        Me.picFTPServerHead.TabStop = False
        '
        'lblFTPServerDesc
        '
        Me.lblFTPServerDesc.Location = New System.Drawing.Point(45, 27)
        Me.lblFTPServerDesc.Name = "lblFTPServerDesc"
        Me.lblFTPServerDesc.Size = New System.Drawing.Size(371, 29)
        Me.lblFTPServerDesc.TabIndex = 1
        Me.lblFTPServerDesc.Text = "Specify the FTP server details. These details are required to connect to a FTP s" & _
            "erver."
        '
        'lblFTPServerHead
        '
        Me.lblFTPServerHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFTPServerHead.Location = New System.Drawing.Point(25, 12)
        Me.lblFTPServerHead.Name = "lblFTPServerHead"
        Me.lblFTPServerHead.Size = New System.Drawing.Size(168, 20)
        Me.lblFTPServerHead.TabIndex = 0
        Me.lblFTPServerHead.Text = "FTP Server Details"
        '
        'gbLogin
        '
        Me.gbLogin.Controls.Add(Me.txtPassword)
        Me.gbLogin.Controls.Add(Me._lblFTPServer_1)
        Me.gbLogin.Controls.Add(Me._lblFTPServer_2)
        Me.gbLogin.Controls.Add(Me.txtUserName)
        Me.gbLogin.Location = New System.Drawing.Point(26, 173)
        Me.gbLogin.Name = "gbLogin"
        Me.gbLogin.Size = New System.Drawing.Size(446, 88)
        Me.gbLogin.TabIndex = 2
        Me.gbLogin.TabStop = False
        Me.gbLogin.Text = "Login"
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.AutoSize = False
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.Location = New System.Drawing.Point(167, 52)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(247, 22)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.Text = ""
        '
        '_lblFTPServer_1
        '
        Me._lblFTPServer_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_1.Location = New System.Drawing.Point(40, 22)
        Me._lblFTPServer_1.Name = "_lblFTPServer_1"
        Me._lblFTPServer_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_1.Size = New System.Drawing.Size(96, 24)
        Me._lblFTPServer_1.TabIndex = 49
        Me._lblFTPServer_1.Text = "User Name:"
        '
        '_lblFTPServer_2
        '
        Me._lblFTPServer_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_2.Location = New System.Drawing.Point(40, 52)
        Me._lblFTPServer_2.Name = "_lblFTPServer_2"
        Me._lblFTPServer_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_2.Size = New System.Drawing.Size(96, 24)
        Me._lblFTPServer_2.TabIndex = 48
        Me._lblFTPServer_2.Text = "Password:"
        '
        'txtUserName
        '
        Me.txtUserName.AcceptsReturn = True
        Me.txtUserName.AutoSize = False
        Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserName.Location = New System.Drawing.Point(167, 22)
        Me.txtUserName.MaxLength = 0
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserName.Size = New System.Drawing.Size(247, 22)
        Me.txtUserName.TabIndex = 2
        Me.txtUserName.Text = ""
        '
        'txtServerPort
        '
        Me.txtServerPort.AcceptsReturn = True
        Me.txtServerPort.AutoSize = False
        Me.txtServerPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtServerPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServerPort.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtServerPort.Location = New System.Drawing.Point(192, 270)
        Me.txtServerPort.MaxLength = 5
        Me.txtServerPort.Name = "txtServerPort"
        Me.txtServerPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServerPort.Size = New System.Drawing.Size(48, 22)
        Me.txtServerPort.TabIndex = 4
        Me.txtServerPort.Text = "21"
        '
        '_lblOptions_0
        '
        Me._lblOptions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblOptions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblOptions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblOptions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblOptions_0.Location = New System.Drawing.Point(26, 274)
        Me._lblOptions_0.Name = "_lblOptions_0"
        Me._lblOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblOptions_0.Size = New System.Drawing.Size(126, 22)
        Me._lblOptions_0.TabIndex = 53
        Me._lblOptions_0.Text = "Server Port:"
        '
        '_lblFTPServer_0
        '
        Me._lblFTPServer_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_0.Location = New System.Drawing.Point(26, 145)
        Me._lblFTPServer_0.Name = "_lblFTPServer_0"
        Me._lblFTPServer_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_0.Size = New System.Drawing.Size(166, 23)
        Me._lblFTPServer_0.TabIndex = 52
        Me._lblFTPServer_0.Text = "Host name or IP address"
        '
        'txtHostName
        '
        Me.txtHostName.AcceptsReturn = True
        Me.txtHostName.AutoSize = False
        Me.txtHostName.BackColor = System.Drawing.SystemColors.Window
        Me.txtHostName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHostName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHostName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHostName.Location = New System.Drawing.Point(192, 145)
        Me.txtHostName.MaxLength = 0
        Me.txtHostName.Name = "txtHostName"
        Me.txtHostName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHostName.Size = New System.Drawing.Size(248, 22)
        Me.txtHostName.TabIndex = 1
        Me.txtHostName.Text = ""
        '
        'frmProfileNewWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(494, 375)
        Me.Controls.Add(Me.pnlAdvance)
        Me.Controls.Add(Me.pnlWelcome)
        Me.Controls.Add(Me.pnlFTPServer)
        Me.Controls.Add(Me.pnlCommand)
        Me.Controls.Add(Me.pnlFolders)
        Me.Controls.Add(Me.pnlActionRules)
        Me.Controls.Add(Me.pnlCompletion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProfileNewWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Profile Wizard"
        Me.pnlWelcome.ResumeLayout(False)
        Me.pnlCompletion.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlCommand.ResumeLayout(False)
        Me.pnlFolders.ResumeLayout(False)
        Me.pnlFoldersHead.ResumeLayout(False)
        Me.pnlActionRules.ResumeLayout(False)
        Me.pnlActionRulesHead.ResumeLayout(False)
        Me.pnlAdvance.ResumeLayout(False)
        Me.gbxTimeouts.ResumeLayout(False)
        Me.gbxAdvanceOptions.ResumeLayout(False)
        Me.pnlAdvanceHead.ResumeLayout(False)
        Me.pnlFTPServer.ResumeLayout(False)
        Me.pnlFTPServerHead.ResumeLayout(False)
        Me.gbLogin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
