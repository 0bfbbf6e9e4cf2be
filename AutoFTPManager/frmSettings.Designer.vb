Option Strict Off
Option Explicit On

Namespace AutoFTPManager
Partial Public Class frmSettings
#Region "Designer Generated Code"

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

	Friend WithEvents pnlTab As System.Windows.Forms.Panel
	Friend WithEvents tabSettings As System.Windows.Forms.TabControl
	Friend WithEvents tbpProxySettings As System.Windows.Forms.TabPage
	Friend WithEvents pnlConnection As System.Windows.Forms.Panel
	Friend WithEvents pnlConnectionType As System.Windows.Forms.Panel
	Friend WithEvents gbAuthentication As System.Windows.Forms.GroupBox
	Public WithEvents txtLoginPassword As System.Windows.Forms.TextBox
	Public WithEvents txtLoginName As System.Windows.Forms.TextBox
	Public WithEvents chkAuthenticate As System.Windows.Forms.CheckBox
	Public WithEvents _lblFTPServer_7 As System.Windows.Forms.Label
	Public WithEvents _lblFTPServer_6 As System.Windows.Forms.Label
	Public WithEvents txtProxyPort As System.Windows.Forms.TextBox
	Public WithEvents _lblFTPServer_10 As System.Windows.Forms.Label
	Public WithEvents txtProxyName As System.Windows.Forms.TextBox
	Public WithEvents _lblFTPServer_4 As System.Windows.Forms.Label
	Public WithEvents _lblFTPServer_3 As System.Windows.Forms.Label
	Public WithEvents cmbServerType As System.Windows.Forms.ComboBox
	Friend WithEvents lblConnectionLDesc As System.Windows.Forms.Label
	Friend WithEvents pnlDialUp As System.Windows.Forms.Panel
	Friend WithEvents chkAutoDial As System.Windows.Forms.CheckBox
	Public WithEvents _lblDialUp1 As System.Windows.Forms.Label
	Friend WithEvents cmbDialUpEnum As System.Windows.Forms.ComboBox
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOk As System.Windows.Forms.Button
	Friend WithEvents tbpGeneral As System.Windows.Forms.TabPage
	Friend WithEvents gbxKeepAlive As System.Windows.Forms.GroupBox
	Friend WithEvents chkKeepAlive As System.Windows.Forms.CheckBox
	Friend WithEvents lblKAInterval As System.Windows.Forms.Label
	Friend WithEvents txtKAInterval As System.Windows.Forms.TextBox
	Friend WithEvents lblKAIntervalSecs As System.Windows.Forms.Label
	Friend WithEvents lblKAIntervalDesc As System.Windows.Forms.Label
	Friend WithEvents rbNOOP As System.Windows.Forms.RadioButton
	Friend WithEvents rbPWD As System.Windows.Forms.RadioButton
	Friend WithEvents chkContinueTransfer As System.Windows.Forms.CheckBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents lblSynchTimeDiff As System.Windows.Forms.Label
	Friend WithEvents txtSynchTimeDiff As System.Windows.Forms.TextBox
	Friend WithEvents lblDialupNote As System.Windows.Forms.Label
	Friend WithEvents tbAdvanceSetting As System.Windows.Forms.TabPage
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents chkResumeDownload As System.Windows.Forms.CheckBox
	Public WithEvents chkResumeUpload As System.Windows.Forms.CheckBox
	Friend WithEvents Label39 As System.Windows.Forms.Label
	Friend WithEvents dtsertimeout As System.Windows.Forms.DateTimePicker
	Friend WithEvents Label40 As System.Windows.Forms.Label
	Public WithEvents txtLoginretries As System.Windows.Forms.TextBox
	Public WithEvents txtdatatransfertimeout As System.Windows.Forms.TextBox
	Public WithEvents Label41 As System.Windows.Forms.Label
	Public WithEvents Label42 As System.Windows.Forms.Label
	Public WithEvents Label43 As System.Windows.Forms.Label
	Public WithEvents chkSafeUpload As System.Windows.Forms.CheckBox
	Friend WithEvents pnlAdvanceSetting As System.Windows.Forms.Panel
	Friend WithEvents grpActionBroken As System.Windows.Forms.GroupBox
	Friend WithEvents grpConnection As System.Windows.Forms.GroupBox
	Friend WithEvents chkRunInBackground As System.Windows.Forms.CheckBox
	Friend WithEvents chkRunAtStart As System.Windows.Forms.CheckBox
	Friend WithEvents chkAutoNavigation As System.Windows.Forms.CheckBox
	Friend WithEvents btnGeneralDefault As System.Windows.Forms.Button
	Friend WithEvents btnAdvanceDefault As System.Windows.Forms.Button
	Friend WithEvents btnProxyDefault As System.Windows.Forms.Button
	Friend WithEvents dtpSynchTimeDiff As System.Windows.Forms.DateTimePicker

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSettings))
        Me.pnlTab = New System.Windows.Forms.Panel
        Me.tabSettings = New System.Windows.Forms.TabControl
        Me.tbpGeneral = New System.Windows.Forms.TabPage
        Me.dtpSynchTimeDiff = New System.Windows.Forms.DateTimePicker
        Me.btnGeneralDefault = New System.Windows.Forms.Button
        Me.chkRunInBackground = New System.Windows.Forms.CheckBox
        Me.chkRunAtStart = New System.Windows.Forms.CheckBox
        Me.chkAutoNavigation = New System.Windows.Forms.CheckBox
        Me.lblSynchTimeDiff = New System.Windows.Forms.Label
        Me.txtSynchTimeDiff = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkContinueTransfer = New System.Windows.Forms.CheckBox
        Me.gbxKeepAlive = New System.Windows.Forms.GroupBox
        Me.rbPWD = New System.Windows.Forms.RadioButton
        Me.rbNOOP = New System.Windows.Forms.RadioButton
        Me.lblKAIntervalDesc = New System.Windows.Forms.Label
        Me.lblKAIntervalSecs = New System.Windows.Forms.Label
        Me.txtKAInterval = New System.Windows.Forms.TextBox
        Me.lblKAInterval = New System.Windows.Forms.Label
        Me.chkKeepAlive = New System.Windows.Forms.CheckBox
        Me.tbAdvanceSetting = New System.Windows.Forms.TabPage
        Me.btnAdvanceDefault = New System.Windows.Forms.Button
        Me.pnlAdvanceSetting = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpActionBroken = New System.Windows.Forms.GroupBox
        Me.chkResumeDownload = New System.Windows.Forms.CheckBox
        Me.chkResumeUpload = New System.Windows.Forms.CheckBox
        Me.grpConnection = New System.Windows.Forms.GroupBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.dtsertimeout = New System.Windows.Forms.DateTimePicker
        Me.Label40 = New System.Windows.Forms.Label
        Me.txtLoginretries = New System.Windows.Forms.TextBox
        Me.txtdatatransfertimeout = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.chkSafeUpload = New System.Windows.Forms.CheckBox
        Me.tbpProxySettings = New System.Windows.Forms.TabPage
        Me.pnlConnection = New System.Windows.Forms.Panel
        Me._lblFTPServer_3 = New System.Windows.Forms.Label
        Me.cmbServerType = New System.Windows.Forms.ComboBox
        Me.lblConnectionLDesc = New System.Windows.Forms.Label
        Me.pnlDialUp = New System.Windows.Forms.Panel
        Me.lblDialupNote = New System.Windows.Forms.Label
        Me.chkAutoDial = New System.Windows.Forms.CheckBox
        Me._lblDialUp1 = New System.Windows.Forms.Label
        Me.cmbDialUpEnum = New System.Windows.Forms.ComboBox
        Me.pnlConnectionType = New System.Windows.Forms.Panel
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me._lblFTPServer_10 = New System.Windows.Forms.Label
        Me.txtProxyName = New System.Windows.Forms.TextBox
        Me._lblFTPServer_4 = New System.Windows.Forms.Label
        Me.gbAuthentication = New System.Windows.Forms.GroupBox
        Me.txtLoginPassword = New System.Windows.Forms.TextBox
        Me.txtLoginName = New System.Windows.Forms.TextBox
        Me.chkAuthenticate = New System.Windows.Forms.CheckBox
        Me._lblFTPServer_7 = New System.Windows.Forms.Label
        Me._lblFTPServer_6 = New System.Windows.Forms.Label
        Me.btnProxyDefault = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.pnlTab.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.tbpGeneral.SuspendLayout()
        Me.gbxKeepAlive.SuspendLayout()
        Me.tbAdvanceSetting.SuspendLayout()
        Me.pnlAdvanceSetting.SuspendLayout()
        Me.grpActionBroken.SuspendLayout()
        Me.grpConnection.SuspendLayout()
        Me.tbpProxySettings.SuspendLayout()
        Me.pnlConnection.SuspendLayout()
        Me.pnlDialUp.SuspendLayout()
        Me.pnlConnectionType.SuspendLayout()
        Me.gbAuthentication.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTab
        '
        Me.pnlTab.Controls.Add(Me.tabSettings)
        Me.pnlTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTab.DockPadding.All = 5
        Me.pnlTab.Location = New System.Drawing.Point(0, 0)
        Me.pnlTab.Name = "pnlTab"
        Me.pnlTab.Size = New System.Drawing.Size(434, 368)
        Me.pnlTab.TabIndex = 0
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.tbpGeneral)
        Me.tabSettings.Controls.Add(Me.tbAdvanceSetting)
        Me.tabSettings.Controls.Add(Me.tbpProxySettings)
        Me.tabSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSettings.Location = New System.Drawing.Point(5, 5)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(424, 358)
        Me.tabSettings.TabIndex = 0
        '
        'tbpGeneral
        '
        Me.tbpGeneral.Controls.Add(Me.dtpSynchTimeDiff)
        Me.tbpGeneral.Controls.Add(Me.btnGeneralDefault)
        Me.tbpGeneral.Controls.Add(Me.chkRunInBackground)
        Me.tbpGeneral.Controls.Add(Me.chkRunAtStart)
        Me.tbpGeneral.Controls.Add(Me.chkAutoNavigation)
        Me.tbpGeneral.Controls.Add(Me.lblSynchTimeDiff)
        Me.tbpGeneral.Controls.Add(Me.txtSynchTimeDiff)
        Me.tbpGeneral.Controls.Add(Me.Label2)
        Me.tbpGeneral.Controls.Add(Me.chkContinueTransfer)
        Me.tbpGeneral.Controls.Add(Me.gbxKeepAlive)
        Me.tbpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tbpGeneral.Name = "tbpGeneral"
        Me.tbpGeneral.Size = New System.Drawing.Size(416, 332)
        Me.tbpGeneral.TabIndex = 1
        Me.tbpGeneral.Text = "General"
        '
        'dtpSynchTimeDiff
        '
        Me.dtpSynchTimeDiff.CustomFormat = "mm"
        Me.dtpSynchTimeDiff.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSynchTimeDiff.Location = New System.Drawing.Point(325, 262)
        Me.dtpSynchTimeDiff.Name = "dtpSynchTimeDiff"
        Me.dtpSynchTimeDiff.ShowUpDown = True
        Me.dtpSynchTimeDiff.Size = New System.Drawing.Size(40, 20)
        Me.dtpSynchTimeDiff.TabIndex = 13
        '
        'btnGeneralDefault
        '
        Me.btnGeneralDefault.Location = New System.Drawing.Point(329, 298)
        Me.btnGeneralDefault.Name = "btnGeneralDefault"
        Me.btnGeneralDefault.TabIndex = 12
        Me.btnGeneralDefault.Text = "&Default"
        '
        'chkRunInBackground
        '
        Me.chkRunInBackground.Location = New System.Drawing.Point(8, 213)
        Me.chkRunInBackground.Name = "chkRunInBackground"
        Me.chkRunInBackground.Size = New System.Drawing.Size(264, 16)
        Me.chkRunInBackground.TabIndex = 11
        Me.chkRunInBackground.Text = "Run Auto FTP Manager In &Background"
        '
        'chkRunAtStart
        '
        Me.chkRunAtStart.Location = New System.Drawing.Point(8, 188)
        Me.chkRunAtStart.Name = "chkRunAtStart"
        Me.chkRunAtStart.Size = New System.Drawing.Size(264, 16)
        Me.chkRunAtStart.TabIndex = 10
        Me.chkRunAtStart.Text = "Run Auto FTP Manager When Windows &Starts"
        '
        'chkAutoNavigation
        '
        Me.chkAutoNavigation.Location = New System.Drawing.Point(8, 162)
        Me.chkAutoNavigation.Name = "chkAutoNavigation"
        Me.chkAutoNavigation.Size = New System.Drawing.Size(264, 22)
        Me.chkAutoNavigation.TabIndex = 9
        Me.chkAutoNavigation.Text = "&Automatic Navigation In File Manager"
        '
        'lblSynchTimeDiff
        '
        Me.lblSynchTimeDiff.Location = New System.Drawing.Point(367, 266)
        Me.lblSynchTimeDiff.Name = "lblSynchTimeDiff"
        Me.lblSynchTimeDiff.Size = New System.Drawing.Size(48, 16)
        Me.lblSynchTimeDiff.TabIndex = 7
        Me.lblSynchTimeDiff.Text = "Minutes"
        '
        'txtSynchTimeDiff
        '
        Me.txtSynchTimeDiff.Location = New System.Drawing.Point(330, 262)
        Me.txtSynchTimeDiff.MaxLength = 2
        Me.txtSynchTimeDiff.Name = "txtSynchTimeDiff"
        Me.txtSynchTimeDiff.Size = New System.Drawing.Size(35, 20)
        Me.txtSynchTimeDiff.TabIndex = 5
        Me.txtSynchTimeDiff.Text = "25"
        Me.txtSynchTimeDiff.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 266)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(328, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Ignore time difference during automated transfer if it is less than"
        '
        'chkContinueTransfer
        '
        Me.chkContinueTransfer.Checked = True
        Me.chkContinueTransfer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkContinueTransfer.Location = New System.Drawing.Point(8, 238)
        Me.chkContinueTransfer.Name = "chkContinueTransfer"
        Me.chkContinueTransfer.Size = New System.Drawing.Size(280, 16)
        Me.chkContinueTransfer.TabIndex = 4
        Me.chkContinueTransfer.Text = "&Continue Transfer on Error"
        '
        'gbxKeepAlive
        '
        Me.gbxKeepAlive.Controls.Add(Me.rbPWD)
        Me.gbxKeepAlive.Controls.Add(Me.rbNOOP)
        Me.gbxKeepAlive.Controls.Add(Me.lblKAIntervalDesc)
        Me.gbxKeepAlive.Controls.Add(Me.lblKAIntervalSecs)
        Me.gbxKeepAlive.Controls.Add(Me.txtKAInterval)
        Me.gbxKeepAlive.Controls.Add(Me.lblKAInterval)
        Me.gbxKeepAlive.Controls.Add(Me.chkKeepAlive)
        Me.gbxKeepAlive.Location = New System.Drawing.Point(4, 0)
        Me.gbxKeepAlive.Name = "gbxKeepAlive"
        Me.gbxKeepAlive.Size = New System.Drawing.Size(404, 152)
        Me.gbxKeepAlive.TabIndex = 0
        Me.gbxKeepAlive.TabStop = False
        Me.gbxKeepAlive.Text = "Keep Alive"
        '
        'rbPWD
        '
        Me.rbPWD.Location = New System.Drawing.Point(18, 127)
        Me.rbPWD.Name = "rbPWD"
        Me.rbPWD.Size = New System.Drawing.Size(198, 19)
        Me.rbPWD.TabIndex = 3
        Me.rbPWD.Text = "PWD (Present Working Directory)"
        '
        'rbNOOP
        '
        Me.rbNOOP.Checked = True
        Me.rbNOOP.Location = New System.Drawing.Point(18, 105)
        Me.rbNOOP.Name = "rbNOOP"
        Me.rbNOOP.Size = New System.Drawing.Size(142, 16)
        Me.rbNOOP.TabIndex = 2
        Me.rbNOOP.TabStop = True
        Me.rbNOOP.Text = "NOOP (No Operation)"
        '
        'lblKAIntervalDesc
        '
        Me.lblKAIntervalDesc.Location = New System.Drawing.Point(8, 76)
        Me.lblKAIntervalDesc.Name = "lblKAIntervalDesc"
        Me.lblKAIntervalDesc.Size = New System.Drawing.Size(394, 20)
        Me.lblKAIntervalDesc.TabIndex = 4
        Me.lblKAIntervalDesc.Text = "Select the command that should be sent on every Keep Alive attempt."
        '
        'lblKAIntervalSecs
        '
        Me.lblKAIntervalSecs.Location = New System.Drawing.Point(106, 50)
        Me.lblKAIntervalSecs.Name = "lblKAIntervalSecs"
        Me.lblKAIntervalSecs.Size = New System.Drawing.Size(53, 18)
        Me.lblKAIntervalSecs.TabIndex = 30
        Me.lblKAIntervalSecs.Text = "Seconds"
        '
        'txtKAInterval
        '
        Me.txtKAInterval.Location = New System.Drawing.Point(66, 48)
        Me.txtKAInterval.MaxLength = 3
        Me.txtKAInterval.Name = "txtKAInterval"
        Me.txtKAInterval.Size = New System.Drawing.Size(33, 20)
        Me.txtKAInterval.TabIndex = 1
        Me.txtKAInterval.Text = "25"
        '
        'lblKAInterval
        '
        Me.lblKAInterval.Location = New System.Drawing.Point(8, 50)
        Me.lblKAInterval.Name = "lblKAInterval"
        Me.lblKAInterval.Size = New System.Drawing.Size(51, 23)
        Me.lblKAInterval.TabIndex = 10
        Me.lblKAInterval.Text = "Interval"
        '
        'chkKeepAlive
        '
        Me.chkKeepAlive.Checked = True
        Me.chkKeepAlive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKeepAlive.Location = New System.Drawing.Point(8, 20)
        Me.chkKeepAlive.Name = "chkKeepAlive"
        Me.chkKeepAlive.Size = New System.Drawing.Size(190, 24)
        Me.chkKeepAlive.TabIndex = 0
        Me.chkKeepAlive.Text = "Enable Keep Alive"
        '
        'tbAdvanceSetting
        '
        Me.tbAdvanceSetting.Controls.Add(Me.btnAdvanceDefault)
        Me.tbAdvanceSetting.Controls.Add(Me.pnlAdvanceSetting)
        Me.tbAdvanceSetting.Location = New System.Drawing.Point(4, 22)
        Me.tbAdvanceSetting.Name = "tbAdvanceSetting"
        Me.tbAdvanceSetting.Size = New System.Drawing.Size(418, 332)
        Me.tbAdvanceSetting.TabIndex = 2
        Me.tbAdvanceSetting.Text = "Advance Settings"
        '
        'btnAdvanceDefault
        '
        Me.btnAdvanceDefault.Location = New System.Drawing.Point(329, 298)
        Me.btnAdvanceDefault.Name = "btnAdvanceDefault"
        Me.btnAdvanceDefault.TabIndex = 1
        Me.btnAdvanceDefault.Text = "&Default"
        '
        'pnlAdvanceSetting
        '
        Me.pnlAdvanceSetting.Controls.Add(Me.Label1)
        Me.pnlAdvanceSetting.Controls.Add(Me.grpActionBroken)
        Me.pnlAdvanceSetting.Controls.Add(Me.grpConnection)
        Me.pnlAdvanceSetting.Controls.Add(Me.chkSafeUpload)
        Me.pnlAdvanceSetting.Location = New System.Drawing.Point(8, 8)
        Me.pnlAdvanceSetting.Name = "pnlAdvanceSetting"
        Me.pnlAdvanceSetting.Size = New System.Drawing.Size(400, 264)
        Me.pnlAdvanceSetting.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(384, 26)
        Me.Label1.TabIndex = 180
        Me.Label1.Text = "You can change default connection setting. These settings will be applied to all " & _
            "profiles. "
        '
        'grpActionBroken
        '
        Me.grpActionBroken.Controls.Add(Me.chkResumeDownload)
        Me.grpActionBroken.Controls.Add(Me.chkResumeUpload)
        Me.grpActionBroken.Location = New System.Drawing.Point(4, 160)
        Me.grpActionBroken.Name = "grpActionBroken"
        Me.grpActionBroken.Size = New System.Drawing.Size(392, 72)
        Me.grpActionBroken.TabIndex = 179
        Me.grpActionBroken.TabStop = False
        Me.grpActionBroken.Text = "Action if broken transfer"
        '
        'chkResumeDownload
        '
        Me.chkResumeDownload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResumeDownload.Checked = True
        Me.chkResumeDownload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResumeDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResumeDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResumeDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResumeDownload.Location = New System.Drawing.Point(8, 43)
        Me.chkResumeDownload.Name = "chkResumeDownload"
        Me.chkResumeDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResumeDownload.Size = New System.Drawing.Size(160, 17)
        Me.chkResumeDownload.TabIndex = 160
        Me.chkResumeDownload.Text = "Resume Download(s)"
        '
        'chkResumeUpload
        '
        Me.chkResumeUpload.BackColor = System.Drawing.SystemColors.Control
        Me.chkResumeUpload.Checked = True
        Me.chkResumeUpload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResumeUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkResumeUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResumeUpload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkResumeUpload.Location = New System.Drawing.Point(8, 19)
        Me.chkResumeUpload.Name = "chkResumeUpload"
        Me.chkResumeUpload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkResumeUpload.Size = New System.Drawing.Size(160, 21)
        Me.chkResumeUpload.TabIndex = 159
        Me.chkResumeUpload.Text = "Resume Upload(s)"
        '
        'grpConnection
        '
        Me.grpConnection.Controls.Add(Me.Label39)
        Me.grpConnection.Controls.Add(Me.dtsertimeout)
        Me.grpConnection.Controls.Add(Me.Label40)
        Me.grpConnection.Controls.Add(Me.txtLoginretries)
        Me.grpConnection.Controls.Add(Me.txtdatatransfertimeout)
        Me.grpConnection.Controls.Add(Me.Label41)
        Me.grpConnection.Controls.Add(Me.Label42)
        Me.grpConnection.Controls.Add(Me.Label43)
        Me.grpConnection.Location = New System.Drawing.Point(4, 41)
        Me.grpConnection.Name = "grpConnection"
        Me.grpConnection.Size = New System.Drawing.Size(392, 112)
        Me.grpConnection.TabIndex = 178
        Me.grpConnection.TabStop = False
        Me.grpConnection.Text = "Connection Settings"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(226, 19)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(51, 16)
        Me.Label39.TabIndex = 175
        Me.Label39.Text = "(mm : ss)"
        '
        'dtsertimeout
        '
        Me.dtsertimeout.CustomFormat = "mm : ss "
        Me.dtsertimeout.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtsertimeout.Location = New System.Drawing.Point(154, 19)
        Me.dtsertimeout.Name = "dtsertimeout"
        Me.dtsertimeout.ShowUpDown = True
        Me.dtsertimeout.Size = New System.Drawing.Size(64, 20)
        Me.dtsertimeout.TabIndex = 169
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(194, 46)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(37, 16)
        Me.Label40.TabIndex = 176
        Me.Label40.Text = "(Secs)"
        '
        'txtLoginretries
        '
        Me.txtLoginretries.AcceptsReturn = True
        Me.txtLoginretries.AutoSize = False
        Me.txtLoginretries.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoginretries.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoginretries.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginretries.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoginretries.Location = New System.Drawing.Point(154, 76)
        Me.txtLoginretries.MaxLength = 2
        Me.txtLoginretries.Name = "txtLoginretries"
        Me.txtLoginretries.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoginretries.Size = New System.Drawing.Size(41, 19)
        Me.txtLoginretries.TabIndex = 171
        Me.txtLoginretries.Text = "5"
        '
        'txtdatatransfertimeout
        '
        Me.txtdatatransfertimeout.AcceptsReturn = True
        Me.txtdatatransfertimeout.AutoSize = False
        Me.txtdatatransfertimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtdatatransfertimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdatatransfertimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdatatransfertimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdatatransfertimeout.Location = New System.Drawing.Point(154, 47)
        Me.txtdatatransfertimeout.MaxLength = 2
        Me.txtdatatransfertimeout.Name = "txtdatatransfertimeout"
        Me.txtdatatransfertimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdatatransfertimeout.Size = New System.Drawing.Size(36, 19)
        Me.txtdatatransfertimeout.TabIndex = 170
        Me.txtdatatransfertimeout.Text = "50"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(8, 75)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(74, 16)
        Me.Label41.TabIndex = 174
        Me.Label41.Text = "Login Retries:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label42.Location = New System.Drawing.Point(8, 46)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(120, 16)
        Me.Label42.TabIndex = 173
        Me.Label42.Text = "Data Transfer Timeout:"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(8, 19)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(85, 16)
        Me.Label43.TabIndex = 172
        Me.Label43.Text = "Server Timeout:"
        '
        'chkSafeUpload
        '
        Me.chkSafeUpload.BackColor = System.Drawing.SystemColors.Control
        Me.chkSafeUpload.Checked = True
        Me.chkSafeUpload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSafeUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSafeUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSafeUpload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSafeUpload.Location = New System.Drawing.Point(11, 235)
        Me.chkSafeUpload.Name = "chkSafeUpload"
        Me.chkSafeUpload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSafeUpload.Size = New System.Drawing.Size(229, 22)
        Me.chkSafeUpload.TabIndex = 177
        Me.chkSafeUpload.Text = "Use Safe Upload Technology"
        '
        'tbpProxySettings
        '
        Me.tbpProxySettings.Controls.Add(Me.pnlConnection)
        Me.tbpProxySettings.Location = New System.Drawing.Point(4, 22)
        Me.tbpProxySettings.Name = "tbpProxySettings"
        Me.tbpProxySettings.Size = New System.Drawing.Size(418, 332)
        Me.tbpProxySettings.TabIndex = 0
        Me.tbpProxySettings.Text = "Proxy Settings"
        '
        'pnlConnection
        '
        Me.pnlConnection.Controls.Add(Me._lblFTPServer_3)
        Me.pnlConnection.Controls.Add(Me.cmbServerType)
        Me.pnlConnection.Controls.Add(Me.lblConnectionLDesc)
        Me.pnlConnection.Controls.Add(Me.pnlDialUp)
        Me.pnlConnection.Controls.Add(Me.pnlConnectionType)
        Me.pnlConnection.Controls.Add(Me.btnProxyDefault)
        Me.pnlConnection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlConnection.Location = New System.Drawing.Point(0, 0)
        Me.pnlConnection.Name = "pnlConnection"
        Me.pnlConnection.Size = New System.Drawing.Size(418, 332)
        Me.pnlConnection.TabIndex = 3
        '
        '_lblFTPServer_3
        '
        Me._lblFTPServer_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_3.Location = New System.Drawing.Point(14, 56)
        Me._lblFTPServer_3.Name = "_lblFTPServer_3"
        Me._lblFTPServer_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_3.Size = New System.Drawing.Size(154, 24)
        Me._lblFTPServer_3.TabIndex = 1
        Me._lblFTPServer_3.Text = "Connection Type:"
        '
        'cmbServerType
        '
        Me.cmbServerType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbServerType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbServerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbServerType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbServerType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbServerType.Items.AddRange(New Object() {"Direct Connection", "Dial-Up Connection", "Proxy-SOCKS v4", "Proxy-SOCKS v4A", "Proxy-SOCKS v5"})
        Me.cmbServerType.Location = New System.Drawing.Point(215, 52)
        Me.cmbServerType.Name = "cmbServerType"
        Me.cmbServerType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbServerType.Size = New System.Drawing.Size(182, 20)
        Me.cmbServerType.TabIndex = 0
        '
        'lblConnectionLDesc
        '
        Me.lblConnectionLDesc.Location = New System.Drawing.Point(14, 17)
        Me.lblConnectionLDesc.Name = "lblConnectionLDesc"
        Me.lblConnectionLDesc.Size = New System.Drawing.Size(415, 24)
        Me.lblConnectionLDesc.TabIndex = 0
        Me.lblConnectionLDesc.Text = "Select the appropriate connection and fill in the relevant details."
        '
        'pnlDialUp
        '
        Me.pnlDialUp.Controls.Add(Me.lblDialupNote)
        Me.pnlDialUp.Controls.Add(Me.chkAutoDial)
        Me.pnlDialUp.Controls.Add(Me._lblDialUp1)
        Me.pnlDialUp.Controls.Add(Me.cmbDialUpEnum)
        Me.pnlDialUp.Location = New System.Drawing.Point(0, 150)
        Me.pnlDialUp.Name = "pnlDialUp"
        Me.pnlDialUp.Size = New System.Drawing.Size(412, 130)
        Me.pnlDialUp.TabIndex = 64
        '
        'lblDialupNote
        '
        Me.lblDialupNote.Location = New System.Drawing.Point(16, 12)
        Me.lblDialupNote.Name = "lblDialupNote"
        Me.lblDialupNote.Size = New System.Drawing.Size(376, 31)
        Me.lblDialupNote.TabIndex = 3
        Me.lblDialupNote.Text = "Note: Make sure that you have connected to the Internet through your dialup conne" & _
            "ction before you start transfer of files by Auto FTP Manager."
        '
        'chkAutoDial
        '
        Me.chkAutoDial.Location = New System.Drawing.Point(215, 88)
        Me.chkAutoDial.Name = "chkAutoDial"
        Me.chkAutoDial.Size = New System.Drawing.Size(184, 28)
        Me.chkAutoDial.TabIndex = 2
        Me.chkAutoDial.Text = "Dial Automatically"
        Me.chkAutoDial.Visible = False
        '
        '_lblDialUp1
        '
        Me._lblDialUp1.BackColor = System.Drawing.SystemColors.Control
        Me._lblDialUp1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDialUp1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDialUp1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDialUp1.Location = New System.Drawing.Point(14, 52)
        Me._lblDialUp1.Name = "_lblDialUp1"
        Me._lblDialUp1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDialUp1.Size = New System.Drawing.Size(186, 28)
        Me._lblDialUp1.TabIndex = 4
        Me._lblDialUp1.Text = "Dial-up Connection Name:"
        Me._lblDialUp1.Visible = False
        '
        'cmbDialUpEnum
        '
        Me.cmbDialUpEnum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDialUpEnum.Location = New System.Drawing.Point(215, 52)
        Me.cmbDialUpEnum.Name = "cmbDialUpEnum"
        Me.cmbDialUpEnum.Size = New System.Drawing.Size(182, 20)
        Me.cmbDialUpEnum.TabIndex = 1
        Me.cmbDialUpEnum.Visible = False
        '
        'pnlConnectionType
        '
        Me.pnlConnectionType.Controls.Add(Me.txtProxyPort)
        Me.pnlConnectionType.Controls.Add(Me._lblFTPServer_10)
        Me.pnlConnectionType.Controls.Add(Me.txtProxyName)
        Me.pnlConnectionType.Controls.Add(Me._lblFTPServer_4)
        Me.pnlConnectionType.Controls.Add(Me.gbAuthentication)
        Me.pnlConnectionType.Location = New System.Drawing.Point(0, 80)
        Me.pnlConnectionType.Name = "pnlConnectionType"
        Me.pnlConnectionType.Size = New System.Drawing.Size(499, 160)
        Me.pnlConnectionType.TabIndex = 1
        '
        'txtProxyPort
        '
        Me.txtProxyPort.AcceptsReturn = True
        Me.txtProxyPort.AutoSize = False
        Me.txtProxyPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtProxyPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProxyPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProxyPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProxyPort.Location = New System.Drawing.Point(215, 41)
        Me.txtProxyPort.MaxLength = 5
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProxyPort.Size = New System.Drawing.Size(56, 22)
        Me.txtProxyPort.TabIndex = 1
        Me.txtProxyPort.Text = "1080"
        '
        '_lblFTPServer_10
        '
        Me._lblFTPServer_10.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_10.Location = New System.Drawing.Point(16, 40)
        Me._lblFTPServer_10.Name = "_lblFTPServer_10"
        Me._lblFTPServer_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_10.Size = New System.Drawing.Size(176, 21)
        Me._lblFTPServer_10.TabIndex = 64
        Me._lblFTPServer_10.Text = "Proxy port (Default 1080)"
        '
        'txtProxyName
        '
        Me.txtProxyName.AcceptsReturn = True
        Me.txtProxyName.AutoSize = False
        Me.txtProxyName.BackColor = System.Drawing.SystemColors.Window
        Me.txtProxyName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProxyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProxyName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProxyName.Location = New System.Drawing.Point(215, 8)
        Me.txtProxyName.MaxLength = 0
        Me.txtProxyName.Name = "txtProxyName"
        Me.txtProxyName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProxyName.Size = New System.Drawing.Size(183, 22)
        Me.txtProxyName.TabIndex = 0
        Me.txtProxyName.Text = ""
        '
        '_lblFTPServer_4
        '
        Me._lblFTPServer_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_4.Location = New System.Drawing.Point(16, 8)
        Me._lblFTPServer_4.Name = "_lblFTPServer_4"
        Me._lblFTPServer_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_4.Size = New System.Drawing.Size(200, 32)
        Me._lblFTPServer_4.TabIndex = 63
        Me._lblFTPServer_4.Text = "Proxy Host Name or IP address:"
        '
        'gbAuthentication
        '
        Me.gbAuthentication.Controls.Add(Me.txtLoginPassword)
        Me.gbAuthentication.Controls.Add(Me.txtLoginName)
        Me.gbAuthentication.Controls.Add(Me.chkAuthenticate)
        Me.gbAuthentication.Controls.Add(Me._lblFTPServer_7)
        Me.gbAuthentication.Controls.Add(Me._lblFTPServer_6)
        Me.gbAuthentication.Location = New System.Drawing.Point(16, 68)
        Me.gbAuthentication.Name = "gbAuthentication"
        Me.gbAuthentication.Size = New System.Drawing.Size(393, 84)
        Me.gbAuthentication.TabIndex = 2
        Me.gbAuthentication.TabStop = False
        '
        'txtLoginPassword
        '
        Me.txtLoginPassword.AcceptsReturn = True
        Me.txtLoginPassword.AutoSize = False
        Me.txtLoginPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoginPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoginPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoginPassword.Location = New System.Drawing.Point(198, 52)
        Me.txtLoginPassword.MaxLength = 0
        Me.txtLoginPassword.Name = "txtLoginPassword"
        Me.txtLoginPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLoginPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoginPassword.Size = New System.Drawing.Size(184, 22)
        Me.txtLoginPassword.TabIndex = 2
        Me.txtLoginPassword.Text = ""
        '
        'txtLoginName
        '
        Me.txtLoginName.AcceptsReturn = True
        Me.txtLoginName.AutoSize = False
        Me.txtLoginName.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoginName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoginName.Location = New System.Drawing.Point(198, 22)
        Me.txtLoginName.MaxLength = 0
        Me.txtLoginName.Name = "txtLoginName"
        Me.txtLoginName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoginName.Size = New System.Drawing.Size(184, 22)
        Me.txtLoginName.TabIndex = 1
        Me.txtLoginName.Text = ""
        '
        'chkAuthenticate
        '
        Me.chkAuthenticate.BackColor = System.Drawing.SystemColors.Control
        Me.chkAuthenticate.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAuthenticate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAuthenticate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAuthenticate.Location = New System.Drawing.Point(12, 0)
        Me.chkAuthenticate.Name = "chkAuthenticate"
        Me.chkAuthenticate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAuthenticate.Size = New System.Drawing.Size(140, 16)
        Me.chkAuthenticate.TabIndex = 0
        Me.chkAuthenticate.Text = "Use Authentication"
        '
        '_lblFTPServer_7
        '
        Me._lblFTPServer_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_7.Location = New System.Drawing.Point(40, 55)
        Me._lblFTPServer_7.Name = "_lblFTPServer_7"
        Me._lblFTPServer_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_7.Size = New System.Drawing.Size(96, 25)
        Me._lblFTPServer_7.TabIndex = 59
        Me._lblFTPServer_7.Text = "Password:"
        '
        '_lblFTPServer_6
        '
        Me._lblFTPServer_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblFTPServer_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFTPServer_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblFTPServer_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblFTPServer_6.Location = New System.Drawing.Point(40, 26)
        Me._lblFTPServer_6.Name = "_lblFTPServer_6"
        Me._lblFTPServer_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFTPServer_6.Size = New System.Drawing.Size(96, 22)
        Me._lblFTPServer_6.TabIndex = 58
        Me._lblFTPServer_6.Text = "User Name:"
        '
        'btnProxyDefault
        '
        Me.btnProxyDefault.Location = New System.Drawing.Point(329, 298)
        Me.btnProxyDefault.Name = "btnProxyDefault"
        Me.btnProxyDefault.TabIndex = 3
        Me.btnProxyDefault.Text = "&Default"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(354, 372)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(274, 373)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&OK"
        '
        'frmSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(434, 400)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlTab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.pnlTab.ResumeLayout(False)
        Me.tabSettings.ResumeLayout(False)
        Me.tbpGeneral.ResumeLayout(False)
        Me.gbxKeepAlive.ResumeLayout(False)
        Me.tbAdvanceSetting.ResumeLayout(False)
        Me.pnlAdvanceSetting.ResumeLayout(False)
        Me.grpActionBroken.ResumeLayout(False)
        Me.grpConnection.ResumeLayout(False)
        Me.tbpProxySettings.ResumeLayout(False)
        Me.pnlConnection.ResumeLayout(False)
        Me.pnlDialUp.ResumeLayout(False)
        Me.pnlConnectionType.ResumeLayout(False)
        Me.gbAuthentication.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
