Namespace AutoFTPManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackupWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBackupWizard))
        Me.folderBrowser = New AutoFTPManager.CP.Windows.Forms.ShellFolderBrowser
        Me.panelStart = New System.Windows.Forms.Panel
        Me.pnlCmd = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.btnBack = New System.Windows.Forms.Button
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnNext = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.panelBackupStart = New System.Windows.Forms.Panel
        Me.lblCompletion = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblToContinue = New System.Windows.Forms.Label
        Me.lblDetails = New System.Windows.Forms.Label
        Me.lblWelcomeTitle = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.panelBackupWhat = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblBackupHeaderDesc = New System.Windows.Forms.Label
        Me.lblBackupWhatHeader = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.optSpecific = New System.Windows.Forms.RadioButton
        Me.optWholeSite = New System.Windows.Forms.RadioButton
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.optUnCompressed = New System.Windows.Forms.RadioButton
        Me.optCompressed = New System.Windows.Forms.RadioButton
        Me.panelSelectDestination = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Label24 = New System.Windows.Forms.Label
        Me.optRemotely = New System.Windows.Forms.RadioButton
        Me.optLocally = New System.Windows.Forms.RadioButton
        Me.btnBrowseDest = New System.Windows.Forms.Button
        Me.txtDestination = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblbkpdestcontent = New System.Windows.Forms.Label
        Me.Chkoverwrite = New System.Windows.Forms.CheckBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtIdentifier = New System.Windows.Forms.TextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblDestnationDesc = New System.Windows.Forms.Label
        Me.lblDestinationHeader = New System.Windows.Forms.Label
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.panelSelectSource = New System.Windows.Forms.Panel
        Me.pnlSelectSource = New System.Windows.Forms.Panel
        Me.btnDeselectAll = New System.Windows.Forms.Button
        Me.lblWait = New System.Windows.Forms.Label
        Me.lstRemote = New System.Windows.Forms.ListView
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader
        Me.btnUpRemote = New System.Windows.Forms.Button
        Me.comboRemote = New System.Windows.Forms.ComboBox
        Me.btnSelectSource = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lblSourceDesc = New System.Windows.Forms.Label
        Me.lblSourceheader = New System.Windows.Forms.Label
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.imlCheckFlags = New System.Windows.Forms.ImageList(Me.components)
        Me.toolTipCtrl = New System.Windows.Forms.ToolTip(Me.components)
        Me.panelStart.SuspendLayout()
        Me.pnlCmd.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.panelBackupStart.SuspendLayout()
        Me.panelBackupWhat.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.panelSelectDestination.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.panelSelectSource.SuspendLayout()
        Me.pnlSelectSource.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'folderBrowser
        '
        Me.folderBrowser.BrowseFlags = CType(((AutoFTPManager.CP.Windows.Forms.BrowseFlags.ReturnOnlyFSDirs Or AutoFTPManager.CP.Windows.Forms.BrowseFlags.ShowStatusText) _
                    Or AutoFTPManager.CP.Windows.Forms.BrowseFlags.Validate), AutoFTPManager.CP.Windows.Forms.BrowseFlags)
        Me.folderBrowser.Title = "Select folder:"
        '
        'panelStart
        '
        Me.panelStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelStart.Controls.Add(Me.pnlCmd)
        Me.panelStart.Controls.Add(Me.panelBackupStart)
        Me.panelStart.Location = New System.Drawing.Point(0, 0)
        Me.panelStart.Name = "panelStart"
        Me.panelStart.Size = New System.Drawing.Size(440, 336)
        Me.panelStart.TabIndex = 0
        '
        'pnlCmd
        '
        Me.pnlCmd.Controls.Add(Me.Panel7)
        Me.pnlCmd.Controls.Add(Me.Panel6)
        Me.pnlCmd.Controls.Add(Me.Panel4)
        Me.pnlCmd.Controls.Add(Me.Panel1)
        Me.pnlCmd.Location = New System.Drawing.Point(0, 288)
        Me.pnlCmd.Name = "pnlCmd"
        Me.pnlCmd.Size = New System.Drawing.Size(438, 46)
        Me.pnlCmd.TabIndex = 9
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.btnBack)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel7.Location = New System.Drawing.Point(182, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(88, 46)
        Me.Panel7.TabIndex = 3
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.Location = New System.Drawing.Point(8, 11)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(80, 24)
        Me.btnBack.TabIndex = 0
        Me.btnBack.Text = "< &Back"
        '
        'Panel6
        '
        Me.Panel6.Location = New System.Drawing.Point(176, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(0, 0)
        Me.Panel6.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnNext)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(270, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(80, 46)
        Me.Panel4.TabIndex = 1
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(0, 11)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "&Next >"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(350, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(88, 46)
        Me.Panel1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(5, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'panelBackupStart
        '
        Me.panelBackupStart.Controls.Add(Me.lblCompletion)
        Me.panelBackupStart.Controls.Add(Me.PictureBox1)
        Me.panelBackupStart.Controls.Add(Me.lblToContinue)
        Me.panelBackupStart.Controls.Add(Me.lblDetails)
        Me.panelBackupStart.Controls.Add(Me.lblWelcomeTitle)
        Me.panelBackupStart.Controls.Add(Me.Label1)
        Me.panelBackupStart.Location = New System.Drawing.Point(0, 0)
        Me.panelBackupStart.Name = "panelBackupStart"
        Me.panelBackupStart.Size = New System.Drawing.Size(438, 288)
        Me.panelBackupStart.TabIndex = 8
        '
        'lblCompletion
        '
        Me.lblCompletion.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblCompletion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompletion.Location = New System.Drawing.Point(143, 64)
        Me.lblCompletion.Name = "lblCompletion"
        Me.lblCompletion.Size = New System.Drawing.Size(291, 40)
        Me.lblCompletion.TabIndex = 10
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(136, 288)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'lblToContinue
        '
        Me.lblToContinue.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblToContinue.Location = New System.Drawing.Point(143, 259)
        Me.lblToContinue.Name = "lblToContinue"
        Me.lblToContinue.Size = New System.Drawing.Size(204, 20)
        Me.lblToContinue.TabIndex = 8
        Me.lblToContinue.Text = "To continue , click next"
        '
        'lblDetails
        '
        Me.lblDetails.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetails.Location = New System.Drawing.Point(143, 112)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(291, 120)
        Me.lblDetails.TabIndex = 7
        Me.lblDetails.Text = "This wizard helps you to create a Backup copy of data. In the event of site failur" & _
            "e or loss of data, you can use Backup copy to restore your data."
        '
        'lblWelcomeTitle
        '
        Me.lblWelcomeTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblWelcomeTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcomeTitle.Location = New System.Drawing.Point(143, 16)
        Me.lblWelcomeTitle.Name = "lblWelcomeTitle"
        Me.lblWelcomeTitle.Size = New System.Drawing.Size(260, 24)
        Me.lblWelcomeTitle.TabIndex = 6
        Me.lblWelcomeTitle.Text = "Welcome to Backup Wizard"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(438, 288)
        Me.Label1.TabIndex = 5
        '
        'panelBackupWhat
        '
        Me.panelBackupWhat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelBackupWhat.Controls.Add(Me.Panel2)
        Me.panelBackupWhat.Controls.Add(Me.Label2)
        Me.panelBackupWhat.Controls.Add(Me.optSpecific)
        Me.panelBackupWhat.Controls.Add(Me.optWholeSite)
        Me.panelBackupWhat.Controls.Add(Me.GroupBox5)
        Me.panelBackupWhat.Location = New System.Drawing.Point(0, 344)
        Me.panelBackupWhat.Name = "panelBackupWhat"
        Me.panelBackupWhat.Size = New System.Drawing.Size(440, 288)
        Me.panelBackupWhat.TabIndex = 1
        Me.panelBackupWhat.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel2.Controls.Add(Me.lblBackupHeaderDesc)
        Me.Panel2.Controls.Add(Me.lblBackupWhatHeader)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(438, 64)
        Me.Panel2.TabIndex = 9
        '
        'lblBackupHeaderDesc
        '
        Me.lblBackupHeaderDesc.Location = New System.Drawing.Point(32, 27)
        Me.lblBackupHeaderDesc.Name = "lblBackupHeaderDesc"
        Me.lblBackupHeaderDesc.Size = New System.Drawing.Size(336, 29)
        Me.lblBackupHeaderDesc.TabIndex = 3
        Me.lblBackupHeaderDesc.Text = "You can specify items to backup.Backup type allows to backup data without compres" & _
            "sion."
        '
        'lblBackupWhatHeader
        '
        Me.lblBackupWhatHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackupWhatHeader.Location = New System.Drawing.Point(8, 9)
        Me.lblBackupWhatHeader.Name = "lblBackupWhatHeader"
        Me.lblBackupWhatHeader.Size = New System.Drawing.Size(176, 16)
        Me.lblBackupWhatHeader.TabIndex = 2
        Me.lblBackupWhatHeader.Text = "What To Backup"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(384, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 13
        Me.PictureBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Specify type of backup:"
        '
        'optSpecific
        '
        Me.optSpecific.Location = New System.Drawing.Point(48, 120)
        Me.optSpecific.Name = "optSpecific"
        Me.optSpecific.Size = New System.Drawing.Size(225, 16)
        Me.optSpecific.TabIndex = 16
        Me.optSpecific.Text = "Backup specific File(s) and Folder(s)"
        '
        'optWholeSite
        '
        Me.optWholeSite.Checked = True
        Me.optWholeSite.Location = New System.Drawing.Point(48, 96)
        Me.optWholeSite.Name = "optWholeSite"
        Me.optWholeSite.Size = New System.Drawing.Size(225, 16)
        Me.optWholeSite.TabIndex = 15
        Me.optWholeSite.TabStop = True
        Me.optWholeSite.Text = "Backup whole website"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.optUnCompressed)
        Me.GroupBox5.Controls.Add(Me.optCompressed)
        Me.GroupBox5.Location = New System.Drawing.Point(32, 192)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(373, 16)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Backup Type(Currently not used)"
        Me.GroupBox5.Visible = False
        '
        'optUnCompressed
        '
        Me.optUnCompressed.Checked = True
        Me.optUnCompressed.Location = New System.Drawing.Point(18, 56)
        Me.optUnCompressed.Name = "optUnCompressed"
        Me.optUnCompressed.Size = New System.Drawing.Size(227, 24)
        Me.optUnCompressed.TabIndex = 1
        Me.optUnCompressed.TabStop = True
        Me.optUnCompressed.Text = "Backup with no Compression(Not Used)"
        Me.optUnCompressed.Visible = False
        '
        'optCompressed
        '
        Me.optCompressed.Location = New System.Drawing.Point(8, 24)
        Me.optCompressed.Name = "optCompressed"
        Me.optCompressed.Size = New System.Drawing.Size(227, 23)
        Me.optCompressed.TabIndex = 0
        Me.optCompressed.Text = "Backup with Compressed Data(Not Used)"
        Me.optCompressed.Visible = False
        '
        'panelSelectDestination
        '
        Me.panelSelectDestination.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelSelectDestination.Controls.Add(Me.Panel8)
        Me.panelSelectDestination.Controls.Add(Me.Panel3)
        Me.panelSelectDestination.Location = New System.Drawing.Point(448, 296)
        Me.panelSelectDestination.Name = "panelSelectDestination"
        Me.panelSelectDestination.Size = New System.Drawing.Size(440, 288)
        Me.panelSelectDestination.TabIndex = 3
        Me.panelSelectDestination.Visible = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label24)
        Me.Panel8.Controls.Add(Me.optRemotely)
        Me.Panel8.Controls.Add(Me.optLocally)
        Me.Panel8.Controls.Add(Me.btnBrowseDest)
        Me.Panel8.Controls.Add(Me.txtDestination)
        Me.Panel8.Controls.Add(Me.Label15)
        Me.Panel8.Controls.Add(Me.lblbkpdestcontent)
        Me.Panel8.Controls.Add(Me.Chkoverwrite)
        Me.Panel8.Controls.Add(Me.Label27)
        Me.Panel8.Controls.Add(Me.txtDescription)
        Me.Panel8.Controls.Add(Me.Label26)
        Me.Panel8.Controls.Add(Me.txtIdentifier)
        Me.Panel8.Location = New System.Drawing.Point(0, 64)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(456, 232)
        Me.Panel8.TabIndex = 57
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(39, 80)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(78, 16)
        Me.Label24.TabIndex = 35
        Me.Label24.Text = "Backup Name:"
        '
        'optRemotely
        '
        Me.optRemotely.Location = New System.Drawing.Point(352, 160)
        Me.optRemotely.Name = "optRemotely"
        Me.optRemotely.Size = New System.Drawing.Size(88, 32)
        Me.optRemotely.TabIndex = 3
        Me.optRemotely.Text = "Remote(not used)"
        Me.optRemotely.Visible = False
        '
        'optLocally
        '
        Me.optLocally.Checked = True
        Me.optLocally.Location = New System.Drawing.Point(344, 112)
        Me.optLocally.Name = "optLocally"
        Me.optLocally.Size = New System.Drawing.Size(72, 40)
        Me.optLocally.TabIndex = 2
        Me.optLocally.TabStop = True
        Me.optLocally.Text = "Local(not used)"
        Me.optLocally.Visible = False
        '
        'btnBrowseDest
        '
        Me.btnBrowseDest.Location = New System.Drawing.Point(344, 48)
        Me.btnBrowseDest.Name = "btnBrowseDest"
        Me.btnBrowseDest.Size = New System.Drawing.Size(65, 22)
        Me.btnBrowseDest.TabIndex = 1
        Me.btnBrowseDest.Text = "Browse..."
        '
        'txtDestination
        '
        Me.txtDestination.AutoSize = False
        Me.txtDestination.Location = New System.Drawing.Point(144, 48)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(193, 22)
        Me.txtDestination.TabIndex = 0
        Me.txtDestination.Text = ""
        Me.toolTipCtrl.SetToolTip(Me.txtDestination, "Select destination folder to store Backup")
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(39, 48)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(99, 16)
        Me.Label15.TabIndex = 30
        Me.Label15.Text = "Destination Folder:"
        '
        'lblbkpdestcontent
        '
        Me.lblbkpdestcontent.Location = New System.Drawing.Point(25, 8)
        Me.lblbkpdestcontent.Name = "lblbkpdestcontent"
        Me.lblbkpdestcontent.Size = New System.Drawing.Size(400, 32)
        Me.lblbkpdestcontent.TabIndex = 56
        Me.lblbkpdestcontent.Text = "Here you can specify the location to store the backup along with its name and desc" & _
            "ription."
        '
        'Chkoverwrite
        '
        Me.Chkoverwrite.Location = New System.Drawing.Point(39, 144)
        Me.Chkoverwrite.Name = "Chkoverwrite"
        Me.Chkoverwrite.Size = New System.Drawing.Size(243, 18)
        Me.Chkoverwrite.TabIndex = 42
        Me.Chkoverwrite.Text = "Create new file or folder for every backup"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(352, 80)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(61, 32)
        Me.Label27.TabIndex = 39
        Me.Label27.Text = "Store at(not used)"
        Me.Label27.Visible = False
        '
        'txtDescription
        '
        Me.txtDescription.AutoSize = False
        Me.txtDescription.Location = New System.Drawing.Point(144, 112)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(193, 22)
        Me.txtDescription.TabIndex = 5
        Me.txtDescription.Text = ""
        Me.toolTipCtrl.SetToolTip(Me.txtDescription, "You can associate some description about the backup")
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(39, 112)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(105, 16)
        Me.Label26.TabIndex = 37
        Me.Label26.Text = "Backup Description:"
        '
        'txtIdentifier
        '
        Me.txtIdentifier.AutoSize = False
        Me.txtIdentifier.Location = New System.Drawing.Point(144, 80)
        Me.txtIdentifier.Name = "txtIdentifier"
        Me.txtIdentifier.Size = New System.Drawing.Size(193, 22)
        Me.txtIdentifier.TabIndex = 4
        Me.txtIdentifier.Text = ""
        Me.toolTipCtrl.SetToolTip(Me.txtIdentifier, "Backup name helps you to identify the backup during restoration process")
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel3.Controls.Add(Me.lblDestnationDesc)
        Me.Panel3.Controls.Add(Me.lblDestinationHeader)
        Me.Panel3.Controls.Add(Me.PictureBox4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(438, 64)
        Me.Panel3.TabIndex = 31
        '
        'lblDestnationDesc
        '
        Me.lblDestnationDesc.Location = New System.Drawing.Point(24, 32)
        Me.lblDestnationDesc.Name = "lblDestnationDesc"
        Me.lblDestnationDesc.Size = New System.Drawing.Size(349, 19)
        Me.lblDestnationDesc.TabIndex = 37
        Me.lblDestnationDesc.Text = "Your file(s) or folder(s) are stored in the destination you specify."
        '
        'lblDestinationHeader
        '
        Me.lblDestinationHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestinationHeader.Location = New System.Drawing.Point(8, 13)
        Me.lblDestinationHeader.Name = "lblDestinationHeader"
        Me.lblDestinationHeader.Size = New System.Drawing.Size(224, 16)
        Me.lblDestinationHeader.TabIndex = 36
        Me.lblDestinationHeader.Text = "Select Destination for Backup"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(387, 8)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 35
        Me.PictureBox4.TabStop = False
        '
        'panelSelectSource
        '
        Me.panelSelectSource.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelSelectSource.Controls.Add(Me.pnlSelectSource)
        Me.panelSelectSource.Controls.Add(Me.Panel5)
        Me.panelSelectSource.Location = New System.Drawing.Point(448, 0)
        Me.panelSelectSource.Name = "panelSelectSource"
        Me.panelSelectSource.Size = New System.Drawing.Size(440, 288)
        Me.panelSelectSource.TabIndex = 5
        Me.panelSelectSource.Visible = False
        '
        'pnlSelectSource
        '
        Me.pnlSelectSource.Controls.Add(Me.btnDeselectAll)
        Me.pnlSelectSource.Controls.Add(Me.lblWait)
        Me.pnlSelectSource.Controls.Add(Me.lstRemote)
        Me.pnlSelectSource.Controls.Add(Me.btnUpRemote)
        Me.pnlSelectSource.Controls.Add(Me.comboRemote)
        Me.pnlSelectSource.Controls.Add(Me.btnSelectSource)
        Me.pnlSelectSource.Controls.Add(Me.btnSelectAll)
        Me.pnlSelectSource.Location = New System.Drawing.Point(0, 64)
        Me.pnlSelectSource.Name = "pnlSelectSource"
        Me.pnlSelectSource.Size = New System.Drawing.Size(438, 224)
        Me.pnlSelectSource.TabIndex = 19
        '
        'btnDeselectAll
        '
        Me.btnDeselectAll.Location = New System.Drawing.Point(336, 104)
        Me.btnDeselectAll.Name = "btnDeselectAll"
        Me.btnDeselectAll.Size = New System.Drawing.Size(80, 24)
        Me.btnDeselectAll.TabIndex = 5
        Me.btnDeselectAll.Text = "Dese&lect All"
        '
        'lblWait
        '
        Me.lblWait.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblWait.Location = New System.Drawing.Point(48, 104)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWait.Size = New System.Drawing.Size(264, 32)
        Me.lblWait.TabIndex = 1
        Me.lblWait.Text = "Examining Remote Contents, Please Wait..."
        '
        'lstRemote
        '
        Me.lstRemote.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader18, Me.ColumnHeader19, Me.ColumnHeader1, Me.ColumnHeader20, Me.ColumnHeader21})
        Me.lstRemote.Location = New System.Drawing.Point(23, 40)
        Me.lstRemote.MultiSelect = False
        Me.lstRemote.Name = "lstRemote"
        Me.lstRemote.Size = New System.Drawing.Size(300, 178)
        Me.lstRemote.TabIndex = 2
        Me.lstRemote.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "File Name"
        Me.ColumnHeader18.Width = 124
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "Size"
        Me.ColumnHeader19.Width = 70
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Type"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "Date/Time"
        Me.ColumnHeader20.Width = 100
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "Attributes"
        Me.ColumnHeader21.Width = 100
        '
        'btnUpRemote
        '
        Me.btnUpRemote.Image = CType(resources.GetObject("btnUpRemote.Image"), System.Drawing.Image)
        Me.btnUpRemote.Location = New System.Drawing.Point(296, 8)
        Me.btnUpRemote.Name = "btnUpRemote"
        Me.btnUpRemote.Size = New System.Drawing.Size(32, 21)
        Me.btnUpRemote.TabIndex = 1
        '
        'comboRemote
        '
        Me.comboRemote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboRemote.Location = New System.Drawing.Point(24, 8)
        Me.comboRemote.Name = "comboRemote"
        Me.comboRemote.Size = New System.Drawing.Size(265, 21)
        Me.comboRemote.TabIndex = 0
        Me.toolTipCtrl.SetToolTip(Me.comboRemote, "Choose remote folder for selecting backup items ")
        '
        'btnSelectSource
        '
        Me.btnSelectSource.Enabled = False
        Me.btnSelectSource.Location = New System.Drawing.Point(336, 40)
        Me.btnSelectSource.Name = "btnSelectSource"
        Me.btnSelectSource.Size = New System.Drawing.Size(80, 24)
        Me.btnSelectSource.TabIndex = 3
        Me.btnSelectSource.Text = "&Select"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(336, 72)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(80, 24)
        Me.btnSelectAll.TabIndex = 4
        Me.btnSelectAll.Text = "Select &All"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel5.Controls.Add(Me.lblSourceDesc)
        Me.Panel5.Controls.Add(Me.lblSourceheader)
        Me.Panel5.Controls.Add(Me.PictureBox6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(438, 64)
        Me.Panel5.TabIndex = 18
        '
        'lblSourceDesc
        '
        Me.lblSourceDesc.Location = New System.Drawing.Point(24, 33)
        Me.lblSourceDesc.Name = "lblSourceDesc"
        Me.lblSourceDesc.Size = New System.Drawing.Size(296, 16)
        Me.lblSourceDesc.TabIndex = 27
        Me.lblSourceDesc.Text = "Select source file(s) or folder for backup from remote site."
        '
        'lblSourceheader
        '
        Me.lblSourceheader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceheader.Location = New System.Drawing.Point(7, 14)
        Me.lblSourceheader.Name = "lblSourceheader"
        Me.lblSourceheader.Size = New System.Drawing.Size(192, 16)
        Me.lblSourceheader.TabIndex = 26
        Me.lblSourceheader.Text = "Select Source For Backup"
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(384, 9)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 23
        Me.PictureBox6.TabStop = False
        '
        'imlCheckFlags
        '
        Me.imlCheckFlags.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlCheckFlags.ImageStream = CType(resources.GetObject("imlCheckFlags.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlCheckFlags.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmBackupWizard
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(438, 329)
        Me.Controls.Add(Me.panelSelectDestination)
        Me.Controls.Add(Me.panelSelectSource)
        Me.Controls.Add(Me.panelBackupWhat)
        Me.Controls.Add(Me.panelStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBackupWizard"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager- Backup Wizard"
        Me.panelStart.ResumeLayout(False)
        Me.pnlCmd.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.panelBackupStart.ResumeLayout(False)
        Me.panelBackupWhat.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.panelSelectDestination.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.panelSelectSource.ResumeLayout(False)
        Me.pnlSelectSource.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents folderBrowser As AutoFTPManager.CP.Windows.Forms.ShellFolderBrowser
    Friend WithEvents panelStart As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents optRemotely As System.Windows.Forms.RadioButton
    Friend WithEvents optLocally As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseDest As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents toolTipCtrl As System.Windows.Forms.ToolTip
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents panelSelectDestination As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblToContinue As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents lblWelcomeTitle As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents panelBackupStart As System.Windows.Forms.Panel
    Friend WithEvents panelBackupWhat As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSelectSource As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents imlCheckFlags As System.Windows.Forms.ImageList
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnUpRemote As System.Windows.Forms.Button
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents pnlSelectSource As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblCompletion As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents panelSelectSource As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents optUnCompressed As System.Windows.Forms.RadioButton
    Friend WithEvents optCompressed As System.Windows.Forms.RadioButton
    Friend WithEvents comboRemote As System.Windows.Forms.ComboBox
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents lstRemote As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlCmd As System.Windows.Forms.Panel
    Friend WithEvents optWholeSite As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDeselectAll As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtIdentifier As System.Windows.Forms.TextBox
    Friend WithEvents optSpecific As System.Windows.Forms.RadioButton
    Friend WithEvents lblSourceheader As System.Windows.Forms.Label
    Friend WithEvents lblSourceDesc As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents lblbkpdestcontent As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblDestinationHeader As System.Windows.Forms.Label
    Friend WithEvents lblDestnationDesc As System.Windows.Forms.Label
    Friend WithEvents lblBackupWhatHeader As System.Windows.Forms.Label
    Friend WithEvents lblBackupHeaderDesc As System.Windows.Forms.Label
    Friend WithEvents Chkoverwrite As System.Windows.Forms.CheckBox

End Class
End Namespace
