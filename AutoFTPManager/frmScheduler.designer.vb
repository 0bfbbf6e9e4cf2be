Namespace AutoFTPManager
Partial Friend Class frmScheduler
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmScheduler))
		Me.ttpInfo = New System.Windows.Forms.ToolTip(components)
		Me.frTime = New System.Windows.Forms.GroupBox
		Me._txtTime_0 = New System.Windows.Forms.TextBox
		Me._txtTime_1 = New System.Windows.Forms.TextBox
		Me._txtTime_2 = New System.Windows.Forms.TextBox
		Me._txtTime_3 = New System.Windows.Forms.TextBox
		Me._lblSeparator_2 = New System.Windows.Forms.Label
		Me._lblSeparator_1 = New System.Windows.Forms.Label
		Me._lblSeparator_0 = New System.Windows.Forms.Label
		Me.txtCustom = New System.Windows.Forms.TextBox
		Me.cmbCustom = New System.Windows.Forms.ComboBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmbOperation = New System.Windows.Forms.ComboBox
		Me.chkEnabled = New System.Windows.Forms.CheckBox
		Me.cmbProfiles = New System.Windows.Forms.ComboBox
		Me.cmbWhen = New System.Windows.Forms.ComboBox
		Me._txtTime_7 = New System.Windows.Forms.TextBox
		Me._txtTime_6 = New System.Windows.Forms.TextBox
		Me._txtTime_5 = New System.Windows.Forms.TextBox
		Me._txtTime_4 = New System.Windows.Forms.TextBox
		Me.cmbYearlyDay = New System.Windows.Forms.ComboBox
		Me.cmbYearlyMonth = New System.Windows.Forms.ComboBox
		Me.cmbMonthly = New System.Windows.Forms.ComboBox
		Me.frWeekly = New System.Windows.Forms.GroupBox
		Me.cmbWeekly = New System.Windows.Forms.ComboBox
		Me.lblWeekly = New System.Windows.Forms.Label
		Me.cmbBackupLabels = New System.Windows.Forms.ComboBox
		Me.frMain = New System.Windows.Forms.GroupBox
		Me.lblbackupNotPresent = New System.Windows.Forms.Label
		Me.frOnce = New System.Windows.Forms.GroupBox
		Me.dtpOnce = New System.Windows.Forms.DateTimePicker
		Me.vsbChangeTime = New System.Windows.Forms.VScrollBar
		Me.lblOnce = New System.Windows.Forms.Label
		Me.lblProfile = New System.Windows.Forms.Label
		Me.lblWhen = New System.Windows.Forms.Label
		Me.Line1 = New System.Windows.Forms.Label
		Me.Line2 = New System.Windows.Forms.Label
		Me.lblNote = New System.Windows.Forms.Label
		Me.frDaily = New System.Windows.Forms.GroupBox
		Me.vsbDaily = New System.Windows.Forms.VScrollBar
		Me.frDailyTime = New System.Windows.Forms.GroupBox
		Me._lblSeparator_5 = New System.Windows.Forms.Label
		Me._lblSeparator_4 = New System.Windows.Forms.Label
		Me._lblSeparator_3 = New System.Windows.Forms.Label
		Me.lblDaily = New System.Windows.Forms.Label
		Me.frYearly = New System.Windows.Forms.GroupBox
		Me.lblYearly = New System.Windows.Forms.Label
		Me.frMonthly = New System.Windows.Forms.GroupBox
		Me.lblMonthly = New System.Windows.Forms.Label
		Me.frCustom = New System.Windows.Forms.GroupBox
		Me.vsbFrequency = New System.Windows.Forms.VScrollBar
		Me.lblCustom = New System.Windows.Forms.Label
		Me.tmrDaily = New System.Windows.Forms.Timer(components)
		Me.tmrTime = New System.Windows.Forms.Timer(components)
		Me.frTime.SuspendLayout()
		Me.frWeekly.SuspendLayout()
		Me.frMain.SuspendLayout()
		Me.frOnce.SuspendLayout()
		Me.frDaily.SuspendLayout()
		Me.frDailyTime.SuspendLayout()
		Me.frYearly.SuspendLayout()
		Me.frMonthly.SuspendLayout()
		Me.frCustom.SuspendLayout()
		Me.SuspendLayout()
		'
		'frTime
		'
		Me.frTime.BackColor = System.Drawing.SystemColors.Control
		Me.frTime.Controls.Add(Me._txtTime_0)
		Me.frTime.Controls.Add(Me._txtTime_1)
		Me.frTime.Controls.Add(Me._txtTime_2)
		Me.frTime.Controls.Add(Me._txtTime_3)
		Me.frTime.Controls.Add(Me._lblSeparator_2)
		Me.frTime.Controls.Add(Me._lblSeparator_1)
		Me.frTime.Controls.Add(Me._lblSeparator_0)
		Me.frTime.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frTime.Location = New System.Drawing.Point(217, 30)
		Me.frTime.Name = "frTime"
		Me.frTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frTime.Size = New System.Drawing.Size(86, 26)
		Me.frTime.TabIndex = 10
		Me.frTime.TabStop = False
		Me.ttpInfo.SetToolTip(Me.frTime, "Select the time for scheduled task")
		'
		'_txtTime_0
		'
		Me._txtTime_0.AcceptsReturn = True
		Me._txtTime_0.AutoSize = False
		Me._txtTime_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtTime_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtTime_0.Cursor = System.Windows.Forms.Cursors.Arrow
		Me._txtTime_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_0.Location = New System.Drawing.Point(1, 6)
		Me._txtTime_0.MaxLength = 0
		Me._txtTime_0.Name = "_txtTime_0"
		Me._txtTime_0.ReadOnly = True
		Me._txtTime_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_0.Size = New System.Drawing.Size(19, 18)
		Me._txtTime_0.TabIndex = 14
		Me._txtTime_0.Text = ""
		Me._txtTime_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ttpInfo.SetToolTip(Me._txtTime_0, "Select the time for scheduled task")
		'
		'_txtTime_1
		'
		Me._txtTime_1.AcceptsReturn = True
		Me._txtTime_1.AutoSize = False
		Me._txtTime_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtTime_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtTime_1.Cursor = System.Windows.Forms.Cursors.Arrow
		Me._txtTime_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_1.Location = New System.Drawing.Point(25, 6)
		Me._txtTime_1.MaxLength = 2
		Me._txtTime_1.Name = "_txtTime_1"
		Me._txtTime_1.ReadOnly = True
		Me._txtTime_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_1.Size = New System.Drawing.Size(19, 18)
		Me._txtTime_1.TabIndex = 13
		Me._txtTime_1.Text = ""
		Me._txtTime_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ttpInfo.SetToolTip(Me._txtTime_1, "Select the time for scheduled task")
		'
		'_txtTime_2
		'
		Me._txtTime_2.AcceptsReturn = True
		Me._txtTime_2.AutoSize = False
		Me._txtTime_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtTime_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtTime_2.Cursor = System.Windows.Forms.Cursors.Arrow
		Me._txtTime_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_2.Location = New System.Drawing.Point(63, 8)
		Me._txtTime_2.MaxLength = 2
		Me._txtTime_2.Name = "_txtTime_2"
		Me._txtTime_2.ReadOnly = True
		Me._txtTime_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_2.Size = New System.Drawing.Size(16, 14)
		Me._txtTime_2.TabIndex = 12
		Me._txtTime_2.Text = ""
		Me.ttpInfo.SetToolTip(Me._txtTime_2, "Select the time for scheduled task")
		Me._txtTime_2.Visible = False
		'
		'_txtTime_3
		'
		Me._txtTime_3.AcceptsReturn = True
		Me._txtTime_3.AutoSize = False
		Me._txtTime_3.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._txtTime_3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtTime_3.Cursor = System.Windows.Forms.Cursors.Arrow
		Me._txtTime_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_3.Location = New System.Drawing.Point(46, 6)
		Me._txtTime_3.MaxLength = 2
		Me._txtTime_3.Name = "_txtTime_3"
		Me._txtTime_3.ReadOnly = True
		Me._txtTime_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_3.Size = New System.Drawing.Size(38, 18)
		Me._txtTime_3.TabIndex = 11
		Me._txtTime_3.Text = ""
		Me.ttpInfo.SetToolTip(Me._txtTime_3, "Select the time for scheduled task")
		'
		'_lblSeparator_2
		'
		Me._lblSeparator_2.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._lblSeparator_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSeparator_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSeparator_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSeparator_2.Location = New System.Drawing.Point(55, 8)
		Me._lblSeparator_2.Name = "_lblSeparator_2"
		Me._lblSeparator_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSeparator_2.Size = New System.Drawing.Size(9, 14)
		Me._lblSeparator_2.TabIndex = 17
		Me._lblSeparator_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'_lblSeparator_1
		'
		Me._lblSeparator_1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._lblSeparator_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSeparator_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSeparator_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSeparator_1.Location = New System.Drawing.Point(41, 8)
		Me._lblSeparator_1.Name = "_lblSeparator_1"
		Me._lblSeparator_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSeparator_1.Size = New System.Drawing.Size(8, 14)
		Me._lblSeparator_1.TabIndex = 16
		Me._lblSeparator_1.Text = ":"
		Me._lblSeparator_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'_lblSeparator_0
		'
		Me._lblSeparator_0.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._lblSeparator_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSeparator_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSeparator_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSeparator_0.Location = New System.Drawing.Point(19, 6)
		Me._lblSeparator_0.Name = "_lblSeparator_0"
		Me._lblSeparator_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSeparator_0.Size = New System.Drawing.Size(9, 18)
		Me._lblSeparator_0.TabIndex = 15
		Me._lblSeparator_0.Text = ":"
		Me._lblSeparator_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'txtCustom
		'
		Me.txtCustom.AcceptsReturn = True
		Me.txtCustom.AutoSize = False
		Me.txtCustom.BackColor = System.Drawing.SystemColors.Window
		Me.txtCustom.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtCustom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCustom.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCustom.Location = New System.Drawing.Point(8, 40)
		Me.txtCustom.MaxLength = 0
		Me.txtCustom.Name = "txtCustom"
		Me.txtCustom.ReadOnly = True
		Me.txtCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCustom.Size = New System.Drawing.Size(89, 21)
		Me.txtCustom.TabIndex = 7
		Me.txtCustom.Text = "2"
		Me.ttpInfo.SetToolTip(Me.txtCustom, "Select the frequency for the selected time intervals")
		'
		'cmbCustom
		'
		Me.cmbCustom.BackColor = System.Drawing.SystemColors.Window
		Me.cmbCustom.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbCustom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbCustom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbCustom.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbCustom.Items.AddRange(New Object() {"Minute(s)", "Hour(s)", "Day(s)"})
		Me.cmbCustom.Location = New System.Drawing.Point(120, 40)
		Me.cmbCustom.Name = "cmbCustom"
		Me.cmbCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbCustom.Size = New System.Drawing.Size(113, 22)
		Me.cmbCustom.TabIndex = 6
		Me.ttpInfo.SetToolTip(Me.cmbCustom, "Select desired time interval")
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(249, 299)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.TabIndex = 28
		Me.cmdCancel.Text = "&Cancel"
		Me.ttpInfo.SetToolTip(Me.cmdCancel, "Cancel the specified operation")
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(168, 299)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(57, 25)
		Me.cmdOK.TabIndex = 27
		Me.cmdOK.Text = "&OK"
		Me.ttpInfo.SetToolTip(Me.cmdOK, "Complete the specified operation")
		'
		'cmbOperation
		'
		Me.cmbOperation.BackColor = System.Drawing.SystemColors.Window
		Me.cmbOperation.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbOperation.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbOperation.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmbOperation.Items.AddRange(New Object() {"Start Synchronization", "Backup", "Cleanup"})
		Me.cmbOperation.Location = New System.Drawing.Point(64, 24)
		Me.cmbOperation.Name = "cmbOperation"
		Me.cmbOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbOperation.Size = New System.Drawing.Size(161, 22)
		Me.cmbOperation.TabIndex = 4
		Me.ttpInfo.SetToolTip(Me.cmbOperation, "Select the operation to be performed")
		'
		'chkEnabled
		'
		Me.chkEnabled.BackColor = System.Drawing.SystemColors.Control
		Me.chkEnabled.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEnabled.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEnabled.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEnabled.Location = New System.Drawing.Point(264, 27)
		Me.chkEnabled.Name = "chkEnabled"
		Me.chkEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEnabled.Size = New System.Drawing.Size(86, 21)
		Me.chkEnabled.TabIndex = 3
		Me.chkEnabled.Text = "Enabled"
		Me.ttpInfo.SetToolTip(Me.chkEnabled, "Enable or disable the scheduled task")
		'
		'cmbProfiles
		'
		Me.cmbProfiles.BackColor = System.Drawing.SystemColors.Window
		Me.cmbProfiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbProfiles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbProfiles.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbProfiles.Items.AddRange(New Object() {"<ALL>"})
		Me.cmbProfiles.Location = New System.Drawing.Point(64, 108)
		Me.cmbProfiles.Name = "cmbProfiles"
		Me.cmbProfiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbProfiles.Size = New System.Drawing.Size(161, 22)
		Me.cmbProfiles.TabIndex = 2
		Me.ttpInfo.SetToolTip(Me.cmbProfiles, "Choose the profile that will be affected by the scheduled task")
		'
		'cmbWhen
		'
		Me.cmbWhen.BackColor = System.Drawing.SystemColors.Window
		Me.cmbWhen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbWhen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbWhen.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbWhen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbWhen.Items.AddRange(New Object() {"Once at....", "Hourly", "Daily", "Weekly", "Monthly", "Yearly", "Custom...."})
		Me.cmbWhen.Location = New System.Drawing.Point(264, 108)
		Me.cmbWhen.Name = "cmbWhen"
		Me.cmbWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbWhen.Size = New System.Drawing.Size(161, 22)
		Me.cmbWhen.TabIndex = 1
		Me.ttpInfo.SetToolTip(Me.cmbWhen, "Choose the schedule type ")
		'
		'_txtTime_7
		'
		Me._txtTime_7.AcceptsReturn = True
		Me._txtTime_7.AutoSize = False
		Me._txtTime_7.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._txtTime_7.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtTime_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._txtTime_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_7.Location = New System.Drawing.Point(43, 6)
		Me._txtTime_7.MaxLength = 2
		Me._txtTime_7.Name = "_txtTime_7"
		Me._txtTime_7.ReadOnly = True
		Me._txtTime_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_7.Size = New System.Drawing.Size(40, 18)
		Me._txtTime_7.TabIndex = 38
		Me._txtTime_7.Text = ""
		Me.ttpInfo.SetToolTip(Me._txtTime_7, "Choose time for daily launch")
		'
		'_txtTime_6
		'
		Me._txtTime_6.AcceptsReturn = True
		Me._txtTime_6.AutoSize = False
		Me._txtTime_6.BackColor = System.Drawing.SystemColors.Window
		Me._txtTime_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtTime_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._txtTime_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_6.Location = New System.Drawing.Point(64, 6)
		Me._txtTime_6.MaxLength = 2
		Me._txtTime_6.Name = "_txtTime_6"
		Me._txtTime_6.ReadOnly = True
		Me._txtTime_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_6.Size = New System.Drawing.Size(16, 14)
		Me._txtTime_6.TabIndex = 37
		Me._txtTime_6.Text = ""
		Me.ttpInfo.SetToolTip(Me._txtTime_6, "Choose time for daily launch")
		'
		'_txtTime_5
		'
		Me._txtTime_5.AcceptsReturn = True
		Me._txtTime_5.AutoSize = False
		Me._txtTime_5.BackColor = System.Drawing.SystemColors.Window
		Me._txtTime_5.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtTime_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._txtTime_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_5.Location = New System.Drawing.Point(23, 6)
		Me._txtTime_5.MaxLength = 2
		Me._txtTime_5.Name = "_txtTime_5"
		Me._txtTime_5.ReadOnly = True
		Me._txtTime_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_5.Size = New System.Drawing.Size(19, 18)
		Me._txtTime_5.TabIndex = 36
		Me._txtTime_5.Text = ""
		Me.ttpInfo.SetToolTip(Me._txtTime_5, "Choose time for daily launch")
		'
		'_txtTime_4
		'
		Me._txtTime_4.AcceptsReturn = True
		Me._txtTime_4.AutoSize = False
		Me._txtTime_4.BackColor = System.Drawing.SystemColors.Window
		Me._txtTime_4.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtTime_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._txtTime_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtTime_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtTime_4.Location = New System.Drawing.Point(1, 6)
		Me._txtTime_4.MaxLength = 0
		Me._txtTime_4.Name = "_txtTime_4"
		Me._txtTime_4.ReadOnly = True
		Me._txtTime_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtTime_4.Size = New System.Drawing.Size(16, 18)
		Me._txtTime_4.TabIndex = 35
		Me._txtTime_4.Text = ""
		Me._txtTime_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ttpInfo.SetToolTip(Me._txtTime_4, "Choose time for daily launch")
		'
		'cmbYearlyDay
		'
		Me.cmbYearlyDay.BackColor = System.Drawing.SystemColors.Window
		Me.cmbYearlyDay.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbYearlyDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbYearlyDay.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbYearlyDay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbYearlyDay.Location = New System.Drawing.Point(120, 24)
		Me.cmbYearlyDay.Name = "cmbYearlyDay"
		Me.cmbYearlyDay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbYearlyDay.Size = New System.Drawing.Size(57, 22)
		Me.cmbYearlyDay.TabIndex = 48
		Me.ttpInfo.SetToolTip(Me.cmbYearlyDay, "Select day of month for launch of task")
		'
		'cmbYearlyMonth
		'
		Me.cmbYearlyMonth.BackColor = System.Drawing.SystemColors.Window
		Me.cmbYearlyMonth.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbYearlyMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbYearlyMonth.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbYearlyMonth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbYearlyMonth.Items.AddRange(New Object() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"})
		Me.cmbYearlyMonth.Location = New System.Drawing.Point(176, 24)
		Me.cmbYearlyMonth.Name = "cmbYearlyMonth"
		Me.cmbYearlyMonth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbYearlyMonth.Size = New System.Drawing.Size(65, 22)
		Me.cmbYearlyMonth.TabIndex = 47
		Me.ttpInfo.SetToolTip(Me.cmbYearlyMonth, "Select month of year for launch of task")
		'
		'cmbMonthly
		'
		Me.cmbMonthly.BackColor = System.Drawing.SystemColors.Window
		Me.cmbMonthly.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbMonthly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbMonthly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbMonthly.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbMonthly.Location = New System.Drawing.Point(120, 32)
		Me.cmbMonthly.Name = "cmbMonthly"
		Me.cmbMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbMonthly.Size = New System.Drawing.Size(113, 22)
		Me.cmbMonthly.TabIndex = 44
		Me.ttpInfo.SetToolTip(Me.cmbMonthly, "Select day of month for launch of task")
		'
		'frWeekly
		'
		Me.frWeekly.BackColor = System.Drawing.SystemColors.Control
		Me.frWeekly.Controls.Add(Me.cmbWeekly)
		Me.frWeekly.Controls.Add(Me.lblWeekly)
		Me.frWeekly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frWeekly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frWeekly.Location = New System.Drawing.Point(96, 160)
		Me.frWeekly.Name = "frWeekly"
		Me.frWeekly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frWeekly.Size = New System.Drawing.Size(273, 65)
		Me.frWeekly.TabIndex = 29
		Me.frWeekly.TabStop = False
		Me.ttpInfo.SetToolTip(Me.frWeekly, "Select day of week for launch of task")
		Me.frWeekly.Visible = False
		'
		'cmbWeekly
		'
		Me.cmbWeekly.BackColor = System.Drawing.SystemColors.Window
		Me.cmbWeekly.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbWeekly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbWeekly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbWeekly.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbWeekly.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
		Me.cmbWeekly.Location = New System.Drawing.Point(144, 24)
		Me.cmbWeekly.Name = "cmbWeekly"
		Me.cmbWeekly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbWeekly.Size = New System.Drawing.Size(105, 22)
		Me.cmbWeekly.TabIndex = 30
		Me.ttpInfo.SetToolTip(Me.cmbWeekly, "Select day of week for launch of task")
		'
		'lblWeekly
		'
		Me.lblWeekly.BackColor = System.Drawing.SystemColors.Control
		Me.lblWeekly.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblWeekly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblWeekly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblWeekly.Location = New System.Drawing.Point(8, 27)
		Me.lblWeekly.Name = "lblWeekly"
		Me.lblWeekly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblWeekly.Size = New System.Drawing.Size(136, 29)
		Me.lblWeekly.TabIndex = 31
		Me.lblWeekly.Text = "Launch every week on "
		'
		'cmbBackupLabels
		'
		Me.cmbBackupLabels.BackColor = System.Drawing.SystemColors.Window
		Me.cmbBackupLabels.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbBackupLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbBackupLabels.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbBackupLabels.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbBackupLabels.Location = New System.Drawing.Point(64, 107)
		Me.cmbBackupLabels.Name = "cmbBackupLabels"
		Me.cmbBackupLabels.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbBackupLabels.Size = New System.Drawing.Size(177, 22)
		Me.cmbBackupLabels.TabIndex = 49
		Me.ttpInfo.SetToolTip(Me.cmbBackupLabels, "Choose the profile that will be affected by the scheduled task")
		'
		'frMain
		'
		Me.frMain.BackColor = System.Drawing.SystemColors.Control
		Me.frMain.Controls.Add(Me.lblbackupNotPresent)
		Me.frMain.Controls.Add(Me.frOnce)
		Me.frMain.Controls.Add(Me.cmbBackupLabels)
		Me.frMain.Controls.Add(Me.cmdCancel)
		Me.frMain.Controls.Add(Me.cmdOK)
		Me.frMain.Controls.Add(Me.cmbOperation)
		Me.frMain.Controls.Add(Me.chkEnabled)
		Me.frMain.Controls.Add(Me.cmbProfiles)
		Me.frMain.Controls.Add(Me.cmbWhen)
		Me.frMain.Controls.Add(Me.lblProfile)
		Me.frMain.Controls.Add(Me.lblWhen)
		Me.frMain.Controls.Add(Me.Line1)
		Me.frMain.Controls.Add(Me.Line2)
		Me.frMain.Controls.Add(Me.lblNote)
		Me.frMain.Controls.Add(Me.frDaily)
		Me.frMain.Controls.Add(Me.frWeekly)
		Me.frMain.Controls.Add(Me.frYearly)
		Me.frMain.Controls.Add(Me.frMonthly)
		Me.frMain.Controls.Add(Me.frCustom)
		Me.frMain.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frMain.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frMain.Location = New System.Drawing.Point(9, 1)
		Me.frMain.Name = "frMain"
		Me.frMain.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frMain.Size = New System.Drawing.Size(457, 329)
		Me.frMain.TabIndex = 0
		Me.frMain.TabStop = False
		'
		'lblbackupNotPresent
		'
		Me.lblbackupNotPresent.AutoSize = True
		Me.lblbackupNotPresent.Location = New System.Drawing.Point(64, 136)
		Me.lblbackupNotPresent.Name = "lblbackupNotPresent"
		Me.lblbackupNotPresent.Size = New System.Drawing.Size(228, 16)
		Me.lblbackupNotPresent.TabIndex = 50
		Me.lblbackupNotPresent.Text = "Please create backup by using Backup wizard"
		Me.lblbackupNotPresent.Visible = False
		'
		'frOnce
		'
		Me.frOnce.BackColor = System.Drawing.SystemColors.Control
		Me.frOnce.Controls.Add(Me.dtpOnce)
		Me.frOnce.Controls.Add(Me.vsbChangeTime)
		Me.frOnce.Controls.Add(Me.frTime)
		Me.frOnce.Controls.Add(Me.lblOnce)
		Me.frOnce.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frOnce.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frOnce.Location = New System.Drawing.Point(79, 152)
		Me.frOnce.Name = "frOnce"
		Me.frOnce.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frOnce.Size = New System.Drawing.Size(328, 81)
		Me.frOnce.TabIndex = 9
		Me.frOnce.TabStop = False
		Me.frOnce.Visible = False
		'
		'dtpOnce
		'
		Me.dtpOnce.Location = New System.Drawing.Point(8, 35)
		Me.dtpOnce.Name = "dtpOnce"
		Me.dtpOnce.Size = New System.Drawing.Size(191, 20)
		Me.dtpOnce.TabIndex = 24
		'
		'vsbChangeTime
		'
		Me.vsbChangeTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.vsbChangeTime.LargeChange = 1
		Me.vsbChangeTime.Location = New System.Drawing.Point(302, 36)
		Me.vsbChangeTime.Maximum = 32767
		Me.vsbChangeTime.Name = "vsbChangeTime"
		Me.vsbChangeTime.Size = New System.Drawing.Size(17, 17)
		Me.vsbChangeTime.TabIndex = 18
		Me.vsbChangeTime.TabStop = True
		'
		'lblOnce
		'
		Me.lblOnce.BackColor = System.Drawing.SystemColors.Control
		Me.lblOnce.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOnce.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOnce.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOnce.Location = New System.Drawing.Point(8, 8)
		Me.lblOnce.Name = "lblOnce"
		Me.lblOnce.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOnce.Size = New System.Drawing.Size(152, 24)
		Me.lblOnce.TabIndex = 22
		Me.lblOnce.Text = "Launch once at   "
		'
		'lblProfile
		'
		Me.lblProfile.BackColor = System.Drawing.SystemColors.Control
		Me.lblProfile.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProfile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProfile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProfile.Location = New System.Drawing.Point(64, 76)
		Me.lblProfile.Name = "lblProfile"
		Me.lblProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProfile.Size = New System.Drawing.Size(156, 17)
		Me.lblProfile.TabIndex = 25
		Me.lblProfile.Text = "Profile/Profiles to be scheduled"
		'
		'lblWhen
		'
		Me.lblWhen.BackColor = System.Drawing.SystemColors.Control
		Me.lblWhen.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblWhen.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblWhen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblWhen.Location = New System.Drawing.Point(264, 76)
		Me.lblWhen.Name = "lblWhen"
		Me.lblWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblWhen.Size = New System.Drawing.Size(81, 17)
		Me.lblWhen.TabIndex = 24
		Me.lblWhen.Text = "When?"
		'
		'Line1
		'
		Me.Line1.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Line1.Location = New System.Drawing.Point(64, 60)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(360, 1)
		Me.Line1.TabIndex = 47
		'
		'Line2
		'
		Me.Line2.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Line2.Location = New System.Drawing.Point(64, 239)
		Me.Line2.Name = "Line2"
		Me.Line2.Size = New System.Drawing.Size(360, 1)
		Me.Line2.TabIndex = 48
		'
		'lblNote
		'
		Me.lblNote.BackColor = System.Drawing.SystemColors.Control
		Me.lblNote.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNote.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNote.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNote.Location = New System.Drawing.Point(72, 246)
		Me.lblNote.Name = "lblNote"
		Me.lblNote.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNote.Size = New System.Drawing.Size(360, 58)
		Me.lblNote.TabIndex = 23
		Me.lblNote.Text = "Note: To let scheduled tasks to run properly at their scheduled times, keep Auto " & _
			"FTP Manager running on your PC by minimizing to the system tray."
		'
		'frDaily
		'
		Me.frDaily.BackColor = System.Drawing.SystemColors.Control
		Me.frDaily.Controls.Add(Me.vsbDaily)
		Me.frDaily.Controls.Add(Me.frDailyTime)
		Me.frDaily.Controls.Add(Me.lblDaily)
		Me.frDaily.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frDaily.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frDaily.Location = New System.Drawing.Point(96, 152)
		Me.frDaily.Name = "frDaily"
		Me.frDaily.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frDaily.Size = New System.Drawing.Size(273, 65)
		Me.frDaily.TabIndex = 32
		Me.frDaily.TabStop = False
		Me.frDaily.Visible = False
		'
		'vsbDaily
		'
		Me.vsbDaily.Cursor = System.Windows.Forms.Cursors.Default
		Me.vsbDaily.LargeChange = 1
		Me.vsbDaily.Location = New System.Drawing.Point(238, 25)
		Me.vsbDaily.Maximum = 12
		Me.vsbDaily.Name = "vsbDaily"
		Me.vsbDaily.Size = New System.Drawing.Size(15, 19)
		Me.vsbDaily.TabIndex = 42
		Me.vsbDaily.TabStop = True
		'
		'frDailyTime
		'
		Me.frDailyTime.BackColor = System.Drawing.SystemColors.Control
		Me.frDailyTime.Controls.Add(Me._txtTime_7)
		Me.frDailyTime.Controls.Add(Me._txtTime_6)
		Me.frDailyTime.Controls.Add(Me._txtTime_5)
		Me.frDailyTime.Controls.Add(Me._txtTime_4)
		Me.frDailyTime.Controls.Add(Me._lblSeparator_5)
		Me.frDailyTime.Controls.Add(Me._lblSeparator_4)
		Me.frDailyTime.Controls.Add(Me._lblSeparator_3)
		Me.frDailyTime.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frDailyTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frDailyTime.Location = New System.Drawing.Point(152, 20)
		Me.frDailyTime.Name = "frDailyTime"
		Me.frDailyTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frDailyTime.Size = New System.Drawing.Size(86, 26)
		Me.frDailyTime.TabIndex = 34
		Me.frDailyTime.TabStop = False
		'
		'_lblSeparator_5
		'
		Me._lblSeparator_5.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._lblSeparator_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSeparator_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSeparator_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSeparator_5.Location = New System.Drawing.Point(16, 6)
		Me._lblSeparator_5.Name = "_lblSeparator_5"
		Me._lblSeparator_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSeparator_5.Size = New System.Drawing.Size(9, 17)
		Me._lblSeparator_5.TabIndex = 41
		Me._lblSeparator_5.Text = ":"
		Me._lblSeparator_5.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'_lblSeparator_4
		'
		Me._lblSeparator_4.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._lblSeparator_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSeparator_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSeparator_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSeparator_4.Location = New System.Drawing.Point(37, 8)
		Me._lblSeparator_4.Name = "_lblSeparator_4"
		Me._lblSeparator_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSeparator_4.Size = New System.Drawing.Size(9, 14)
		Me._lblSeparator_4.TabIndex = 40
		Me._lblSeparator_4.Text = ":"
		Me._lblSeparator_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'_lblSeparator_3
		'
		Me._lblSeparator_3.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me._lblSeparator_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSeparator_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSeparator_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSeparator_3.Location = New System.Drawing.Point(55, 8)
		Me._lblSeparator_3.Name = "_lblSeparator_3"
		Me._lblSeparator_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSeparator_3.Size = New System.Drawing.Size(9, 14)
		Me._lblSeparator_3.TabIndex = 39
		Me._lblSeparator_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblDaily
		'
		Me.lblDaily.BackColor = System.Drawing.SystemColors.Control
		Me.lblDaily.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDaily.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDaily.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDaily.Location = New System.Drawing.Point(8, 27)
		Me.lblDaily.Name = "lblDaily"
		Me.lblDaily.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDaily.Size = New System.Drawing.Size(121, 17)
		Me.lblDaily.TabIndex = 33
		Me.lblDaily.Text = "Launch daily at...."
		'
		'frYearly
		'
		Me.frYearly.BackColor = System.Drawing.SystemColors.Control
		Me.frYearly.Controls.Add(Me.cmbYearlyDay)
		Me.frYearly.Controls.Add(Me.cmbYearlyMonth)
		Me.frYearly.Controls.Add(Me.lblYearly)
		Me.frYearly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frYearly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frYearly.Location = New System.Drawing.Point(112, 168)
		Me.frYearly.Name = "frYearly"
		Me.frYearly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frYearly.Size = New System.Drawing.Size(265, 65)
		Me.frYearly.TabIndex = 46
		Me.frYearly.TabStop = False
		Me.frYearly.Visible = False
		'
		'lblYearly
		'
		Me.lblYearly.BackColor = System.Drawing.SystemColors.Control
		Me.lblYearly.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblYearly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblYearly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblYearly.Location = New System.Drawing.Point(8, 16)
		Me.lblYearly.Name = "lblYearly"
		Me.lblYearly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblYearly.Size = New System.Drawing.Size(97, 33)
		Me.lblYearly.TabIndex = 49
		Me.lblYearly.Text = "Select date for yearly launch"
		'
		'frMonthly
		'
		Me.frMonthly.BackColor = System.Drawing.SystemColors.Control
		Me.frMonthly.Controls.Add(Me.cmbMonthly)
		Me.frMonthly.Controls.Add(Me.lblMonthly)
		Me.frMonthly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frMonthly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frMonthly.Location = New System.Drawing.Point(120, 152)
		Me.frMonthly.Name = "frMonthly"
		Me.frMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frMonthly.Size = New System.Drawing.Size(242, 81)
		Me.frMonthly.TabIndex = 43
		Me.frMonthly.TabStop = False
		Me.frMonthly.Visible = False
		'
		'lblMonthly
		'
		Me.lblMonthly.BackColor = System.Drawing.SystemColors.Control
		Me.lblMonthly.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMonthly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMonthly.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMonthly.Location = New System.Drawing.Point(8, 16)
		Me.lblMonthly.Name = "lblMonthly"
		Me.lblMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMonthly.Size = New System.Drawing.Size(105, 56)
		Me.lblMonthly.TabIndex = 45
		Me.lblMonthly.Text = "Launch task every month on the following date"
		'
		'frCustom
		'
		Me.frCustom.BackColor = System.Drawing.SystemColors.Control
		Me.frCustom.Controls.Add(Me.vsbFrequency)
		Me.frCustom.Controls.Add(Me.txtCustom)
		Me.frCustom.Controls.Add(Me.cmbCustom)
		Me.frCustom.Controls.Add(Me.lblCustom)
		Me.frCustom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frCustom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frCustom.Location = New System.Drawing.Point(112, 148)
		Me.frCustom.Name = "frCustom"
		Me.frCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frCustom.Size = New System.Drawing.Size(242, 81)
		Me.frCustom.TabIndex = 5
		Me.frCustom.TabStop = False
		Me.frCustom.Visible = False
		'
		'vsbFrequency
		'
		Me.vsbFrequency.Cursor = System.Windows.Forms.Cursors.Default
		Me.vsbFrequency.LargeChange = 1
		Me.vsbFrequency.Location = New System.Drawing.Point(80, 42)
		Me.vsbFrequency.Maximum = 59
		Me.vsbFrequency.Minimum = 2
		Me.vsbFrequency.Name = "vsbFrequency"
		Me.vsbFrequency.Size = New System.Drawing.Size(17, 17)
		Me.vsbFrequency.TabIndex = 26
		Me.vsbFrequency.TabStop = True
		Me.vsbFrequency.Value = 59
		'
		'lblCustom
		'
		Me.lblCustom.BackColor = System.Drawing.SystemColors.Control
		Me.lblCustom.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCustom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCustom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCustom.Location = New System.Drawing.Point(8, 16)
		Me.lblCustom.Name = "lblCustom"
		Me.lblCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCustom.Size = New System.Drawing.Size(97, 17)
		Me.lblCustom.TabIndex = 8
		Me.lblCustom.Text = "Launch task every"
		'
		'tmrDaily
		'
		Me.tmrDaily.Interval = 1000
		'
		'tmrTime
		'
		Me.tmrTime.Interval = 1000
		'
		'frmScheduler
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(474, 340)
		Me.Controls.Add(Me.frMain)
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(246, 134)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmScheduler"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "New Scheduled Task"
		Me.frTime.ResumeLayout(False)
		Me.frWeekly.ResumeLayout(False)
		Me.frMain.ResumeLayout(False)
		Me.frOnce.ResumeLayout(False)
		Me.frDaily.ResumeLayout(False)
		Me.frDailyTime.ResumeLayout(False)
		Me.frYearly.ResumeLayout(False)
		Me.frMonthly.ResumeLayout(False)
		Me.frCustom.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region

End Class
End Namespace
