Namespace AutoFTPManager
Partial Class frmRestorationWizard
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
    Friend WithEvents PanelRestoreWizard As System.Windows.Forms.Panel
    Friend WithEvents panelRestoreStart As System.Windows.Forms.Panel
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents btnRestoreCancel As System.Windows.Forms.Button
    Friend WithEvents btnRestoreNext As System.Windows.Forms.Button
    Friend WithEvents btnRestoreBack As System.Windows.Forms.Button
    Friend WithEvents panelSelectBackup As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents panelSelectDestination As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblRestoreContinue As System.Windows.Forms.Label
    Friend WithEvents lblRestoreDescription As System.Windows.Forms.Label
    Friend WithEvents lblRestoreWelcome As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents optRestoreRemotely As System.Windows.Forms.RadioButton
    Friend WithEvents optRestoreLocally As System.Windows.Forms.RadioButton
    Friend WithEvents btnBrowseDest As System.Windows.Forms.Button
    Friend WithEvents txtRestoreDest As System.Windows.Forms.TextBox
    Friend WithEvents comboSelectBackup As System.Windows.Forms.ComboBox
    Friend WithEvents txtBackupType As System.Windows.Forms.TextBox
    Friend WithEvents txtBackupDate As System.Windows.Forms.TextBox
    Friend WithEvents txtBackupDescr As System.Windows.Forms.TextBox
    Friend WithEvents lblCompletion As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRestoreProfile As System.Windows.Forms.TextBox
    Friend WithEvents bForScheduler As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTipCtrl As System.Windows.Forms.ToolTip
    Friend WithEvents lblnobackup As System.Windows.Forms.Label
    Friend WithEvents pnlCmd As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents PnlSelectBackup As System.Windows.Forms.Panel
    Friend WithEvents pnlDestination As System.Windows.Forms.Panel
    Friend WithEvents folderBrowser As AutoFTPManager.CP.Windows.Forms.ShellFolderBrowser

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRestorationWizard))
        Me.folderBrowser = New AutoFTPManager.CP.Windows.Forms.ShellFolderBrowser
        Me.PanelRestoreWizard = New System.Windows.Forms.Panel
        Me.pnlCmd = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.btnRestoreBack = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnRestoreNext = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnRestoreCancel = New System.Windows.Forms.Button
        Me.panelRestoreStart = New System.Windows.Forms.Panel
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.lblRestoreContinue = New System.Windows.Forms.Label
        Me.lblRestoreDescription = New System.Windows.Forms.Label
        Me.lblRestoreWelcome = New System.Windows.Forms.Label
        Me.lblCompletion = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.panelSelectBackup = New System.Windows.Forms.Panel
        Me.PnlSelectBackup = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtBackupDescr = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.comboSelectBackup = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRestoreProfile = New System.Windows.Forms.TextBox
        Me.txtBackupType = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtBackupDate = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblnobackup = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.panelSelectDestination = New System.Windows.Forms.Panel
        Me.pnlDestination = New System.Windows.Forms.Panel
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtRestoreDest = New System.Windows.Forms.TextBox
        Me.btnBrowseDest = New System.Windows.Forms.Button
        Me.optRestoreLocally = New System.Windows.Forms.RadioButton
        Me.optRestoreRemotely = New System.Windows.Forms.RadioButton
        Me.bForScheduler = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.ToolTipCtrl = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelRestoreWizard.SuspendLayout()
        Me.pnlCmd.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.panelRestoreStart.SuspendLayout()
        Me.panelSelectBackup.SuspendLayout()
        Me.PnlSelectBackup.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.panelSelectDestination.SuspendLayout()
        Me.pnlDestination.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'folderBrowser
        '
        Me.folderBrowser.BrowseFlags = CType(((AutoFTPManager.CP.Windows.Forms.BrowseFlags.ReturnOnlyFSDirs Or AutoFTPManager.CP.Windows.Forms.BrowseFlags.ShowStatusText) _
                    Or AutoFTPManager.CP.Windows.Forms.BrowseFlags.Validate), AutoFTPManager.CP.Windows.Forms.BrowseFlags)
        Me.folderBrowser.Title = "Select folder:"
        '
        'PanelRestoreWizard
        '
        Me.PanelRestoreWizard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRestoreWizard.Controls.Add(Me.pnlCmd)
        Me.PanelRestoreWizard.Controls.Add(Me.panelRestoreStart)
        Me.PanelRestoreWizard.Location = New System.Drawing.Point(0, 0)
        Me.PanelRestoreWizard.Name = "PanelRestoreWizard"
        Me.PanelRestoreWizard.Size = New System.Drawing.Size(440, 336)
        Me.PanelRestoreWizard.TabIndex = 0
        Me.PanelRestoreWizard.Visible = False
        '
        'pnlCmd
        '
        Me.pnlCmd.Controls.Add(Me.Panel5)
        Me.pnlCmd.Controls.Add(Me.Panel4)
        Me.pnlCmd.Controls.Add(Me.Panel3)
        Me.pnlCmd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCmd.Location = New System.Drawing.Point(0, 288)
        Me.pnlCmd.Name = "pnlCmd"
        Me.pnlCmd.Size = New System.Drawing.Size(438, 46)
        Me.pnlCmd.TabIndex = 9
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnRestoreBack)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(150, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(104, 46)
        Me.Panel5.TabIndex = 2
        '
        'btnRestoreBack
        '
        Me.btnRestoreBack.Enabled = False
        Me.btnRestoreBack.Location = New System.Drawing.Point(25, 11)
        Me.btnRestoreBack.Name = "btnRestoreBack"
        Me.btnRestoreBack.Size = New System.Drawing.Size(80, 24)
        Me.btnRestoreBack.TabIndex = 0
        Me.btnRestoreBack.Text = "< &Back"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnRestoreNext)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(254, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(80, 46)
        Me.Panel4.TabIndex = 1
        '
        'btnRestoreNext
        '
        Me.btnRestoreNext.Location = New System.Drawing.Point(1, 11)
        Me.btnRestoreNext.Name = "btnRestoreNext"
        Me.btnRestoreNext.Size = New System.Drawing.Size(80, 24)
        Me.btnRestoreNext.TabIndex = 1
        Me.btnRestoreNext.Text = "&Next >"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnRestoreCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(334, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(104, 46)
        Me.Panel3.TabIndex = 0
        '
        'btnRestoreCancel
        '
        Me.btnRestoreCancel.Location = New System.Drawing.Point(8, 11)
        Me.btnRestoreCancel.Name = "btnRestoreCancel"
        Me.btnRestoreCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnRestoreCancel.TabIndex = 2
        Me.btnRestoreCancel.Text = "&Cancel"
        '
        'panelRestoreStart
        '
        Me.panelRestoreStart.Controls.Add(Me.PictureBox5)
        Me.panelRestoreStart.Controls.Add(Me.lblRestoreContinue)
        Me.panelRestoreStart.Controls.Add(Me.lblRestoreDescription)
        Me.panelRestoreStart.Controls.Add(Me.lblRestoreWelcome)
        Me.panelRestoreStart.Controls.Add(Me.lblCompletion)
        Me.panelRestoreStart.Controls.Add(Me.Label21)
        Me.panelRestoreStart.Location = New System.Drawing.Point(0, 0)
        Me.panelRestoreStart.Name = "panelRestoreStart"
        Me.panelRestoreStart.Size = New System.Drawing.Size(438, 288)
        Me.panelRestoreStart.TabIndex = 8
        '
        'PictureBox5
        '
        Me.PictureBox5.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(136, 288)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox5.TabIndex = 9
        Me.PictureBox5.TabStop = False
        '
        'lblRestoreContinue
        '
        Me.lblRestoreContinue.AutoSize = True
        Me.lblRestoreContinue.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRestoreContinue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestoreContinue.Location = New System.Drawing.Point(143, 266)
        Me.lblRestoreContinue.Name = "lblRestoreContinue"
        Me.lblRestoreContinue.Size = New System.Drawing.Size(119, 16)
        Me.lblRestoreContinue.TabIndex = 8
        Me.lblRestoreContinue.Text = "To continue , click next"
        '
        'lblRestoreDescription
        '
        Me.lblRestoreDescription.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRestoreDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestoreDescription.Location = New System.Drawing.Point(143, 112)
        Me.lblRestoreDescription.Name = "lblRestoreDescription"
        Me.lblRestoreDescription.Size = New System.Drawing.Size(289, 96)
        Me.lblRestoreDescription.TabIndex = 7
        Me.lblRestoreDescription.Text = "This wizard helps you to restore backup copy of data. The previous state of site " & _
            "can be retained. "
        '
        'lblRestoreWelcome
        '
        Me.lblRestoreWelcome.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRestoreWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestoreWelcome.Location = New System.Drawing.Point(143, 16)
        Me.lblRestoreWelcome.Name = "lblRestoreWelcome"
        Me.lblRestoreWelcome.Size = New System.Drawing.Size(289, 48)
        Me.lblRestoreWelcome.TabIndex = 6
        Me.lblRestoreWelcome.Text = "Welcome to Restore Wizard"
        '
        'lblCompletion
        '
        Me.lblCompletion.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblCompletion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompletion.Location = New System.Drawing.Point(144, 64)
        Me.lblCompletion.Name = "lblCompletion"
        Me.lblCompletion.Size = New System.Drawing.Size(291, 40)
        Me.lblCompletion.TabIndex = 11
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label21.Location = New System.Drawing.Point(0, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(438, 288)
        Me.Label21.TabIndex = 5
        '
        'panelSelectBackup
        '
        Me.panelSelectBackup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelSelectBackup.Controls.Add(Me.PnlSelectBackup)
        Me.panelSelectBackup.Controls.Add(Me.Panel1)
        Me.panelSelectBackup.Location = New System.Drawing.Point(456, 8)
        Me.panelSelectBackup.Name = "panelSelectBackup"
        Me.panelSelectBackup.Size = New System.Drawing.Size(440, 288)
        Me.panelSelectBackup.TabIndex = 6
        Me.panelSelectBackup.Visible = False
        '
        'PnlSelectBackup
        '
        Me.PnlSelectBackup.Controls.Add(Me.Label9)
        Me.PnlSelectBackup.Controls.Add(Me.txtBackupDescr)
        Me.PnlSelectBackup.Controls.Add(Me.Label2)
        Me.PnlSelectBackup.Controls.Add(Me.comboSelectBackup)
        Me.PnlSelectBackup.Controls.Add(Me.Label1)
        Me.PnlSelectBackup.Controls.Add(Me.txtRestoreProfile)
        Me.PnlSelectBackup.Controls.Add(Me.txtBackupType)
        Me.PnlSelectBackup.Controls.Add(Me.Label4)
        Me.PnlSelectBackup.Controls.Add(Me.txtBackupDate)
        Me.PnlSelectBackup.Controls.Add(Me.Label3)
        Me.PnlSelectBackup.Controls.Add(Me.lblnobackup)
        Me.PnlSelectBackup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlSelectBackup.Location = New System.Drawing.Point(0, 64)
        Me.PnlSelectBackup.Name = "PnlSelectBackup"
        Me.PnlSelectBackup.Size = New System.Drawing.Size(438, 222)
        Me.PnlSelectBackup.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(40, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 16)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Profile:"
        '
        'txtBackupDescr
        '
        Me.txtBackupDescr.AutoSize = False
        Me.txtBackupDescr.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtBackupDescr.Enabled = False
        Me.txtBackupDescr.Location = New System.Drawing.Point(184, 112)
        Me.txtBackupDescr.Name = "txtBackupDescr"
        Me.txtBackupDescr.ReadOnly = True
        Me.txtBackupDescr.Size = New System.Drawing.Size(213, 21)
        Me.txtBackupDescr.TabIndex = 3
        Me.txtBackupDescr.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(40, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Backup Description:"
        '
        'comboSelectBackup
        '
        Me.comboSelectBackup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboSelectBackup.Items.AddRange(New Object() {"Backup Created at 10/3/03 12.30 PM", "Backup For Video Desk", "Backup Created at 20/3/03 4.00 PM", "Backup Created at 21/3/03 4.30 PM", "Backup For Email Verifier"})
        Me.comboSelectBackup.Location = New System.Drawing.Point(184, 28)
        Me.comboSelectBackup.Name = "comboSelectBackup"
        Me.comboSelectBackup.Size = New System.Drawing.Size(213, 21)
        Me.comboSelectBackup.TabIndex = 0
        Me.ToolTipCtrl.SetToolTip(Me.comboSelectBackup, "Choose Backup name to be restored")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(40, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Backup:"
        '
        'txtRestoreProfile
        '
        Me.txtRestoreProfile.AutoSize = False
        Me.txtRestoreProfile.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtRestoreProfile.Enabled = False
        Me.txtRestoreProfile.Location = New System.Drawing.Point(184, 72)
        Me.txtRestoreProfile.Name = "txtRestoreProfile"
        Me.txtRestoreProfile.ReadOnly = True
        Me.txtRestoreProfile.Size = New System.Drawing.Size(213, 21)
        Me.txtRestoreProfile.TabIndex = 9
        Me.txtRestoreProfile.Text = ""
        '
        'txtBackupType
        '
        Me.txtBackupType.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtBackupType.Enabled = False
        Me.txtBackupType.Location = New System.Drawing.Point(112, 192)
        Me.txtBackupType.Name = "txtBackupType"
        Me.txtBackupType.ReadOnly = True
        Me.txtBackupType.Size = New System.Drawing.Size(40, 20)
        Me.txtBackupType.TabIndex = 7
        Me.txtBackupType.Text = ""
        Me.txtBackupType.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 192)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 64)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Backup Type:(Not used currently)"
        Me.Label4.Visible = False
        '
        'txtBackupDate
        '
        Me.txtBackupDate.AutoSize = False
        Me.txtBackupDate.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtBackupDate.Enabled = False
        Me.txtBackupDate.Location = New System.Drawing.Point(184, 152)
        Me.txtBackupDate.Name = "txtBackupDate"
        Me.txtBackupDate.ReadOnly = True
        Me.txtBackupDate.Size = New System.Drawing.Size(213, 21)
        Me.txtBackupDate.TabIndex = 5
        Me.txtBackupDate.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(40, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Date of Backup:"
        '
        'lblnobackup
        '
        Me.lblnobackup.Location = New System.Drawing.Point(192, 54)
        Me.lblnobackup.Name = "lblnobackup"
        Me.lblnobackup.Size = New System.Drawing.Size(200, 16)
        Me.lblnobackup.TabIndex = 10
        Me.lblnobackup.Text = "No backup File present."
        Me.lblnobackup.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(438, 64)
        Me.Panel1.TabIndex = 9
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(379, 16)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(56, 40)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(446, 22)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Select Backup"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(35, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(328, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "You can specify backup file to be restored."
        '
        'panelSelectDestination
        '
        Me.panelSelectDestination.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelSelectDestination.Controls.Add(Me.pnlDestination)
        Me.panelSelectDestination.Controls.Add(Me.Panel2)
        Me.panelSelectDestination.Location = New System.Drawing.Point(456, 297)
        Me.panelSelectDestination.Name = "panelSelectDestination"
        Me.panelSelectDestination.Size = New System.Drawing.Size(440, 288)
        Me.panelSelectDestination.TabIndex = 0
        Me.panelSelectDestination.Visible = False
        '
        'pnlDestination
        '
        Me.pnlDestination.Controls.Add(Me.Label15)
        Me.pnlDestination.Controls.Add(Me.txtRestoreDest)
        Me.pnlDestination.Controls.Add(Me.btnBrowseDest)
        Me.pnlDestination.Controls.Add(Me.optRestoreLocally)
        Me.pnlDestination.Controls.Add(Me.optRestoreRemotely)
        Me.pnlDestination.Controls.Add(Me.bForScheduler)
        Me.pnlDestination.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDestination.Location = New System.Drawing.Point(0, 64)
        Me.pnlDestination.Name = "pnlDestination"
        Me.pnlDestination.Size = New System.Drawing.Size(438, 222)
        Me.pnlDestination.TabIndex = 32
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(24, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(64, 16)
        Me.Label15.TabIndex = 30
        Me.Label15.Text = "Destination:"
        '
        'txtRestoreDest
        '
        Me.txtRestoreDest.AutoSize = False
        Me.txtRestoreDest.Location = New System.Drawing.Point(112, 16)
        Me.txtRestoreDest.Name = "txtRestoreDest"
        Me.txtRestoreDest.Size = New System.Drawing.Size(184, 22)
        Me.txtRestoreDest.TabIndex = 0
        Me.txtRestoreDest.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtRestoreDest, "Select destination folder for backup to be restored")
        '
        'btnBrowseDest
        '
        Me.btnBrowseDest.Location = New System.Drawing.Point(304, 16)
        Me.btnBrowseDest.Name = "btnBrowseDest"
        Me.btnBrowseDest.Size = New System.Drawing.Size(80, 22)
        Me.btnBrowseDest.TabIndex = 1
        Me.btnBrowseDest.Text = "Browse..."
        '
        'optRestoreLocally
        '
        Me.optRestoreLocally.Checked = True
        Me.optRestoreLocally.Location = New System.Drawing.Point(112, 56)
        Me.optRestoreLocally.Name = "optRestoreLocally"
        Me.optRestoreLocally.Size = New System.Drawing.Size(72, 24)
        Me.optRestoreLocally.TabIndex = 2
        Me.optRestoreLocally.TabStop = True
        Me.optRestoreLocally.Text = "Local"
        '
        'optRestoreRemotely
        '
        Me.optRestoreRemotely.Location = New System.Drawing.Point(192, 56)
        Me.optRestoreRemotely.Name = "optRestoreRemotely"
        Me.optRestoreRemotely.Size = New System.Drawing.Size(109, 24)
        Me.optRestoreRemotely.TabIndex = 3
        Me.optRestoreRemotely.Text = "Remote"
        '
        'bForScheduler
        '
        Me.bForScheduler.Checked = True
        Me.bForScheduler.CheckState = System.Windows.Forms.CheckState.Checked
        Me.bForScheduler.Location = New System.Drawing.Point(104, 96)
        Me.bForScheduler.Name = "bForScheduler"
        Me.bForScheduler.Size = New System.Drawing.Size(240, 24)
        Me.bForScheduler.TabIndex = 4
        Me.bForScheduler.Text = "Allow Backup Entry for Schedule"
        Me.bForScheduler.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel2.Controls.Add(Me.PictureBox4)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(438, 64)
        Me.Panel2.TabIndex = 31
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(382, 16)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(56, 40)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 35
        Me.PictureBox4.TabStop = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(446, 22)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "Select Destination for Restoration"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(26, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(360, 31)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Selected backup can be restored at original or at different location."
        '
        'frmRestorationWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(438, 328)
        Me.Controls.Add(Me.panelSelectDestination)
        Me.Controls.Add(Me.panelSelectBackup)
        Me.Controls.Add(Me.PanelRestoreWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRestorationWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager- Restore Wizard"
        Me.PanelRestoreWizard.ResumeLayout(False)
        Me.pnlCmd.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.panelRestoreStart.ResumeLayout(False)
        Me.panelSelectBackup.ResumeLayout(False)
        Me.PnlSelectBackup.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.panelSelectDestination.ResumeLayout(False)
        Me.pnlDestination.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
