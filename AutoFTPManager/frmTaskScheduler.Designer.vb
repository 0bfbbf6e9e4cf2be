Namespace AutoFTPManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTaskScheduler
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTaskScheduler))
        Me.PicIcon = New System.Windows.Forms.PictureBox
        Me.lblStart = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.dtpOnce1 = New System.Windows.Forms.DateTimePicker
        Me.lblOnce = New System.Windows.Forms.Label
        Me.frmOnce = New System.Windows.Forms.GroupBox
        Me.cmbWeekly = New System.Windows.Forms.ComboBox
        Me.lblWeekly = New System.Windows.Forms.Label
        Me.ttpInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbMonthly = New System.Windows.Forms.ComboBox
        Me.txtCustom = New System.Windows.Forms.TextBox
        Me.cmbCustom = New System.Windows.Forms.ComboBox
        Me.cmbYearlyDay = New System.Windows.Forms.ComboBox
        Me.cmbYearlyMonth = New System.Windows.Forms.ComboBox
        Me.cmbProfiles = New System.Windows.Forms.ComboBox
        Me.cmbWhen = New System.Windows.Forms.ComboBox
        Me.DtpTime = New System.Windows.Forms.DateTimePicker
        Me.cmbOperation = New System.Windows.Forms.ComboBox
        Me.frmSchedulemain = New System.Windows.Forms.GroupBox
        Me.frWeekly = New System.Windows.Forms.GroupBox
        Me.OptFri = New System.Windows.Forms.RadioButton
        Me.OptThu = New System.Windows.Forms.RadioButton
        Me.OptSat = New System.Windows.Forms.RadioButton
        Me.OptWed = New System.Windows.Forms.RadioButton
        Me.OptSun = New System.Windows.Forms.RadioButton
        Me.OptTue = New System.Windows.Forms.RadioButton
        Me.OptMon = New System.Windows.Forms.RadioButton
        Me.lblWeekly1 = New System.Windows.Forms.Label
        Me.cmbBackupLabels = New System.Windows.Forms.ComboBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.lblWhen = New System.Windows.Forms.Label
        Me.chkEnabled = New System.Windows.Forms.CheckBox
        Me.lblProfile = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.lblRun = New System.Windows.Forms.Label
        Me.frDaily = New System.Windows.Forms.GroupBox
        Me.LblDays = New System.Windows.Forms.Label
        Me.vsbDaily = New System.Windows.Forms.VScrollBar
        Me.lblDaily = New System.Windows.Forms.Label
        Me.txtdaily = New System.Windows.Forms.TextBox
        Me.frCustom = New System.Windows.Forms.GroupBox
        Me.vsbFrequency = New System.Windows.Forms.VScrollBar
        Me.frYearly = New System.Windows.Forms.GroupBox
        Me.lblYearly = New System.Windows.Forms.Label
        Me.frMonthly = New System.Windows.Forms.GroupBox
        Me.lblMonthly = New System.Windows.Forms.Label
        Me.fronce = New System.Windows.Forms.GroupBox
        Me.dtpOnce = New System.Windows.Forms.DateTimePicker
        Me.LblOnce1 = New System.Windows.Forms.Label
        Me.frmSchedulemain.SuspendLayout()
        Me.frWeekly.SuspendLayout()
        Me.frDaily.SuspendLayout()
        Me.frCustom.SuspendLayout()
        Me.frYearly.SuspendLayout()
        Me.frMonthly.SuspendLayout()
        Me.fronce.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicIcon
        '
        Me.PicIcon.Image = CType(resources.GetObject("PicIcon.Image"), System.Drawing.Image)
        Me.PicIcon.Location = New System.Drawing.Point(8, 5)
        Me.PicIcon.Name = "PicIcon"
        Me.PicIcon.Size = New System.Drawing.Size(32, 35)
        Me.PicIcon.TabIndex = 0
        Me.PicIcon.TabStop = False
        '
        'lblStart
        '
        Me.lblStart.Location = New System.Drawing.Point(48, 16)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(336, 16)
        Me.lblStart.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(224, 397)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 24)
        Me.cmdOK.TabIndex = 72
        Me.cmdOK.Text = "&OK"
        Me.ttpInfo.SetToolTip(Me.cmdOK, "Complete The Specified Operation")
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(312, 397)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 73
        Me.cmdCancel.Text = "&Cancel"
        Me.ttpInfo.SetToolTip(Me.cmdCancel, "Cancel The Specified Operation")
        '
        'dtpOnce1
        '
        Me.dtpOnce1.Location = New System.Drawing.Point(96, 24)
        Me.dtpOnce1.Name = "dtpOnce1"
        Me.dtpOnce1.Size = New System.Drawing.Size(208, 20)
        Me.dtpOnce1.TabIndex = 24
        Me.dtpOnce1.Value = New Date(2005, 1, 28, 16, 56, 3, 687)
        '
        'lblOnce
        '
        Me.lblOnce.BackColor = System.Drawing.SystemColors.Control
        Me.lblOnce.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOnce.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOnce.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOnce.Location = New System.Drawing.Point(16, 23)
        Me.lblOnce.Name = "lblOnce"
        Me.lblOnce.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOnce.Size = New System.Drawing.Size(80, 24)
        Me.lblOnce.TabIndex = 22
        '
        'frmOnce
        '
        Me.frmOnce.BackColor = System.Drawing.SystemColors.Control
        Me.frmOnce.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmOnce.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.frmOnce.Location = New System.Drawing.Point(-28, 2)
        Me.frmOnce.Name = "frmOnce"
        Me.frmOnce.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmOnce.Size = New System.Drawing.Size(328, 56)
        Me.frmOnce.TabIndex = 69
        Me.frmOnce.TabStop = False
        Me.frmOnce.Visible = False
        '
        'cmbWeekly
        '
        Me.cmbWeekly.BackColor = System.Drawing.SystemColors.Window
        Me.cmbWeekly.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbWeekly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbWeekly.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbWeekly.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        Me.cmbWeekly.Location = New System.Drawing.Point(144, 24)
        Me.cmbWeekly.Name = "cmbWeekly"
        Me.cmbWeekly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbWeekly.Size = New System.Drawing.Size(105, 22)
        Me.cmbWeekly.TabIndex = 30
        '
        'lblWeekly
        '
        Me.lblWeekly.BackColor = System.Drawing.SystemColors.Control
        Me.lblWeekly.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWeekly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeekly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWeekly.Location = New System.Drawing.Point(8, 27)
        Me.lblWeekly.Name = "lblWeekly"
        Me.lblWeekly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWeekly.Size = New System.Drawing.Size(136, 13)
        Me.lblWeekly.TabIndex = 31
        '
        'cmbMonthly
        '
        Me.cmbMonthly.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMonthly.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMonthly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonthly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonthly.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMonthly.Location = New System.Drawing.Point(146, 24)
        Me.cmbMonthly.Name = "cmbMonthly"
        Me.cmbMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMonthly.Size = New System.Drawing.Size(113, 21)
        Me.cmbMonthly.TabIndex = 45
        Me.ttpInfo.SetToolTip(Me.cmbMonthly, "Select day of month for launch of task")
        '
        'txtCustom
        '
        Me.txtCustom.AcceptsReturn = True
        Me.txtCustom.AutoSize = False
        Me.txtCustom.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustom.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustom.Location = New System.Drawing.Point(24, 24)
        Me.txtCustom.MaxLength = 0
        Me.txtCustom.Name = "txtCustom"
        Me.txtCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustom.Size = New System.Drawing.Size(90, 21)
        Me.txtCustom.TabIndex = 28
        Me.txtCustom.Text = "2"
        Me.ttpInfo.SetToolTip(Me.txtCustom, "Select the frequency for the selected time intervals")
        '
        'cmbCustom
        '
        Me.cmbCustom.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCustom.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCustom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCustom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCustom.Items.AddRange(New Object() {"Minute(s)", "Hour(s)", "Day(s)"})
        Me.cmbCustom.Location = New System.Drawing.Point(144, 24)
        Me.cmbCustom.Name = "cmbCustom"
        Me.cmbCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCustom.Size = New System.Drawing.Size(120, 21)
        Me.cmbCustom.TabIndex = 27
        Me.ttpInfo.SetToolTip(Me.cmbCustom, "Select desired time interval")
        '
        'cmbYearlyDay
        '
        Me.cmbYearlyDay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbYearlyDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbYearlyDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYearlyDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbYearlyDay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbYearlyDay.Location = New System.Drawing.Point(144, 24)
        Me.cmbYearlyDay.Name = "cmbYearlyDay"
        Me.cmbYearlyDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbYearlyDay.Size = New System.Drawing.Size(104, 21)
        Me.cmbYearlyDay.TabIndex = 51
        Me.ttpInfo.SetToolTip(Me.cmbYearlyDay, "Select day of month for launch of task")
        '
        'cmbYearlyMonth
        '
        Me.cmbYearlyMonth.BackColor = System.Drawing.SystemColors.Window
        Me.cmbYearlyMonth.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbYearlyMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYearlyMonth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbYearlyMonth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbYearlyMonth.Items.AddRange(New Object() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"})
        Me.cmbYearlyMonth.Location = New System.Drawing.Point(256, 24)
        Me.cmbYearlyMonth.Name = "cmbYearlyMonth"
        Me.cmbYearlyMonth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbYearlyMonth.Size = New System.Drawing.Size(88, 21)
        Me.cmbYearlyMonth.TabIndex = 50
        Me.ttpInfo.SetToolTip(Me.cmbYearlyMonth, "Select month of year for launch of task")
        '
        'cmbProfiles
        '
        Me.cmbProfiles.BackColor = System.Drawing.SystemColors.Window
        Me.cmbProfiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProfiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbProfiles.Location = New System.Drawing.Point(160, 36)
        Me.cmbProfiles.Name = "cmbProfiles"
        Me.cmbProfiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbProfiles.Size = New System.Drawing.Size(128, 21)
        Me.cmbProfiles.TabIndex = 1
        Me.ttpInfo.SetToolTip(Me.cmbProfiles, "Please Select  Profiles To Be Scheduled")
        '
        'cmbWhen
        '
        Me.cmbWhen.BackColor = System.Drawing.SystemColors.Window
        Me.cmbWhen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbWhen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWhen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbWhen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbWhen.Items.AddRange(New Object() {"Once at", "Hourly", "Daily", "Weekly", "Monthly", "Yearly", "Custom"})
        Me.cmbWhen.Location = New System.Drawing.Point(16, 108)
        Me.cmbWhen.Name = "cmbWhen"
        Me.cmbWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbWhen.Size = New System.Drawing.Size(136, 21)
        Me.cmbWhen.TabIndex = 3
        Me.ttpInfo.SetToolTip(Me.cmbWhen, "Type Of Scheduling")
        '
        'DtpTime
        '
        Me.DtpTime.CustomFormat = "HH : mm"
        Me.DtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpTime.Location = New System.Drawing.Point(161, 109)
        Me.DtpTime.Name = "DtpTime"
        Me.DtpTime.ShowUpDown = True
        Me.DtpTime.Size = New System.Drawing.Size(127, 20)
        Me.DtpTime.TabIndex = 4
        Me.ttpInfo.SetToolTip(Me.DtpTime, "Select Time To Schedule Task")
        Me.DtpTime.Value = New Date(2005, 2, 4, 13, 37, 0, 0)
        '
        'cmbOperation
        '
        Me.cmbOperation.BackColor = System.Drawing.SystemColors.Window
        Me.cmbOperation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOperation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbOperation.Items.AddRange(New Object() {"Start Automated Transfer", "Backup"})
        Me.cmbOperation.Location = New System.Drawing.Point(16, 37)
        Me.cmbOperation.Name = "cmbOperation"
        Me.cmbOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbOperation.Size = New System.Drawing.Size(136, 21)
        Me.cmbOperation.TabIndex = 0
        Me.ttpInfo.SetToolTip(Me.cmbOperation, "Type Of Tasks To Be Scheduled")
        '
        'frmSchedulemain
        '
        Me.frmSchedulemain.BackColor = System.Drawing.SystemColors.Control
        Me.frmSchedulemain.Controls.Add(Me.frWeekly)
        Me.frmSchedulemain.Controls.Add(Me.cmbBackupLabels)
        Me.frmSchedulemain.Controls.Add(Me.lblNote)
        Me.frmSchedulemain.Controls.Add(Me.cmbWhen)
        Me.frmSchedulemain.Controls.Add(Me.DtpTime)
        Me.frmSchedulemain.Controls.Add(Me.lblStartTime)
        Me.frmSchedulemain.Controls.Add(Me.lblWhen)
        Me.frmSchedulemain.Controls.Add(Me.chkEnabled)
        Me.frmSchedulemain.Controls.Add(Me.lblProfile)
        Me.frmSchedulemain.Controls.Add(Me.cmbOperation)
        Me.frmSchedulemain.Controls.Add(Me.Line1)
        Me.frmSchedulemain.Controls.Add(Me.lblRun)
        Me.frmSchedulemain.Controls.Add(Me.cmbProfiles)
        Me.frmSchedulemain.Controls.Add(Me.frDaily)
        Me.frmSchedulemain.Controls.Add(Me.frCustom)
        Me.frmSchedulemain.Controls.Add(Me.frYearly)
        Me.frmSchedulemain.Controls.Add(Me.frMonthly)
        Me.frmSchedulemain.Controls.Add(Me.fronce)
        Me.frmSchedulemain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.frmSchedulemain.Location = New System.Drawing.Point(8, 48)
        Me.frmSchedulemain.Name = "frmSchedulemain"
        Me.frmSchedulemain.Size = New System.Drawing.Size(384, 344)
        Me.frmSchedulemain.TabIndex = 106
        Me.frmSchedulemain.TabStop = False
        Me.frmSchedulemain.Text = "Schedule"
        '
        'frWeekly
        '
        Me.frWeekly.Controls.Add(Me.OptFri)
        Me.frWeekly.Controls.Add(Me.OptThu)
        Me.frWeekly.Controls.Add(Me.OptSat)
        Me.frWeekly.Controls.Add(Me.OptWed)
        Me.frWeekly.Controls.Add(Me.OptSun)
        Me.frWeekly.Controls.Add(Me.OptTue)
        Me.frWeekly.Controls.Add(Me.OptMon)
        Me.frWeekly.Controls.Add(Me.lblWeekly1)
        Me.frWeekly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frWeekly.Location = New System.Drawing.Point(16, 144)
        Me.frWeekly.Name = "frWeekly"
        Me.frWeekly.Size = New System.Drawing.Size(352, 128)
        Me.frWeekly.TabIndex = 118
        Me.frWeekly.TabStop = False
        Me.frWeekly.Text = "Schedule Task Weekly"
        Me.frWeekly.Visible = False
        '
        'OptFri
        '
        Me.OptFri.Location = New System.Drawing.Point(144, 104)
        Me.OptFri.Name = "OptFri"
        Me.OptFri.Size = New System.Drawing.Size(56, 15)
        Me.OptFri.TabIndex = 5
        Me.OptFri.Text = "Fri"
        '
        'OptThu
        '
        Me.OptThu.Location = New System.Drawing.Point(144, 78)
        Me.OptThu.Name = "OptThu"
        Me.OptThu.Size = New System.Drawing.Size(56, 24)
        Me.OptThu.TabIndex = 4
        Me.OptThu.Text = "Thu"
        '
        'OptSat
        '
        Me.OptSat.Location = New System.Drawing.Point(207, 13)
        Me.OptSat.Name = "OptSat"
        Me.OptSat.Size = New System.Drawing.Size(56, 24)
        Me.OptSat.TabIndex = 6
        Me.OptSat.Text = "Sat"
        '
        'OptWed
        '
        Me.OptWed.Location = New System.Drawing.Point(144, 58)
        Me.OptWed.Name = "OptWed"
        Me.OptWed.Size = New System.Drawing.Size(56, 17)
        Me.OptWed.TabIndex = 3
        Me.OptWed.Text = "Wed"
        '
        'OptSun
        '
        Me.OptSun.Location = New System.Drawing.Point(206, 34)
        Me.OptSun.Name = "OptSun"
        Me.OptSun.Size = New System.Drawing.Size(56, 24)
        Me.OptSun.TabIndex = 7
        Me.OptSun.Text = "Sun"
        '
        'OptTue
        '
        Me.OptTue.Location = New System.Drawing.Point(144, 32)
        Me.OptTue.Name = "OptTue"
        Me.OptTue.Size = New System.Drawing.Size(56, 27)
        Me.OptTue.TabIndex = 2
        Me.OptTue.Text = "Tue"
        '
        'OptMon
        '
        Me.OptMon.Checked = True
        Me.OptMon.Location = New System.Drawing.Point(144, 13)
        Me.OptMon.Name = "OptMon"
        Me.OptMon.Size = New System.Drawing.Size(56, 24)
        Me.OptMon.TabIndex = 1
        Me.OptMon.TabStop = True
        Me.OptMon.Text = "Mon"
        '
        'lblWeekly1
        '
        Me.lblWeekly1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWeekly1.Location = New System.Drawing.Point(32, 32)
        Me.lblWeekly1.Name = "lblWeekly1"
        Me.lblWeekly1.Size = New System.Drawing.Size(96, 16)
        Me.lblWeekly1.TabIndex = 0
        Me.lblWeekly1.Text = "&Every Week On : "
        '
        'cmbBackupLabels
        '
        Me.cmbBackupLabels.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBackupLabels.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbBackupLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBackupLabels.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBackupLabels.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbBackupLabels.Location = New System.Drawing.Point(160, 36)
        Me.cmbBackupLabels.Name = "cmbBackupLabels"
        Me.cmbBackupLabels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbBackupLabels.Size = New System.Drawing.Size(128, 21)
        Me.cmbBackupLabels.TabIndex = 117
        '
        'lblNote
        '
        Me.lblNote.BackColor = System.Drawing.SystemColors.Control
        Me.lblNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNote.Location = New System.Drawing.Point(32, 282)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNote.Size = New System.Drawing.Size(328, 58)
        Me.lblNote.TabIndex = 103
        Me.lblNote.Text = "Note  : To make the scheduled tasks run on specified time, keep Auto FTP Manager " & _
            "running by minimizing it to the system tray."
        '
        'lblStartTime
        '
        Me.lblStartTime.Location = New System.Drawing.Point(161, 90)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(119, 16)
        Me.lblStartTime.TabIndex = 57
        Me.lblStartTime.Text = "S&tart Time (24 hours) :"
        '
        'lblWhen
        '
        Me.lblWhen.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWhen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWhen.Location = New System.Drawing.Point(16, 89)
        Me.lblWhen.Name = "lblWhen"
        Me.lblWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWhen.Size = New System.Drawing.Size(102, 16)
        Me.lblWhen.TabIndex = 54
        Me.lblWhen.Text = "&Schedule Task : "
        '
        'chkEnabled
        '
        Me.chkEnabled.BackColor = System.Drawing.SystemColors.Control
        Me.chkEnabled.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEnabled.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnabled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEnabled.Location = New System.Drawing.Point(300, 40)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEnabled.Size = New System.Drawing.Size(76, 16)
        Me.chkEnabled.TabIndex = 2
        Me.chkEnabled.Text = "Enabled"
        '
        'lblProfile
        '
        Me.lblProfile.BackColor = System.Drawing.SystemColors.Control
        Me.lblProfile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProfile.Location = New System.Drawing.Point(160, 19)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProfile.Size = New System.Drawing.Size(184, 16)
        Me.lblProfile.TabIndex = 52
        Me.lblProfile.Text = "&Profile(s) to schedule"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Line1.Location = New System.Drawing.Point(13, 80)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(360, 1)
        Me.Line1.TabIndex = 48
        '
        'lblRun
        '
        Me.lblRun.Location = New System.Drawing.Point(16, 18)
        Me.lblRun.Name = "lblRun"
        Me.lblRun.Size = New System.Drawing.Size(64, 16)
        Me.lblRun.TabIndex = 49
        Me.lblRun.Text = "&Run Task :"
        '
        'frDaily
        '
        Me.frDaily.BackColor = System.Drawing.SystemColors.Control
        Me.frDaily.Controls.Add(Me.LblDays)
        Me.frDaily.Controls.Add(Me.vsbDaily)
        Me.frDaily.Controls.Add(Me.lblDaily)
        Me.frDaily.Controls.Add(Me.txtdaily)
        Me.frDaily.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frDaily.Location = New System.Drawing.Point(20, 144)
        Me.frDaily.Name = "frDaily"
        Me.frDaily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frDaily.Size = New System.Drawing.Size(348, 64)
        Me.frDaily.TabIndex = 91
        Me.frDaily.TabStop = False
        Me.frDaily.Text = "Schedule Task Daily "
        Me.frDaily.Visible = False
        '
        'LblDays
        '
        Me.LblDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblDays.Location = New System.Drawing.Point(168, 24)
        Me.LblDays.Name = "LblDays"
        Me.LblDays.Size = New System.Drawing.Size(40, 16)
        Me.LblDays.TabIndex = 44
        Me.LblDays.Text = "Day(s)"
        '
        'vsbDaily
        '
        Me.vsbDaily.Cursor = System.Windows.Forms.Cursors.Default
        Me.vsbDaily.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vsbDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.vsbDaily.LargeChange = 1
        Me.vsbDaily.Location = New System.Drawing.Point(128, 24)
        Me.vsbDaily.Maximum = 12
        Me.vsbDaily.Name = "vsbDaily"
        Me.vsbDaily.Size = New System.Drawing.Size(15, 16)
        Me.vsbDaily.TabIndex = 42
        Me.vsbDaily.TabStop = True
        '
        'lblDaily
        '
        Me.lblDaily.BackColor = System.Drawing.SystemColors.Control
        Me.lblDaily.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDaily.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDaily.Location = New System.Drawing.Point(32, 24)
        Me.lblDaily.Name = "lblDaily"
        Me.lblDaily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDaily.Size = New System.Drawing.Size(40, 17)
        Me.lblDaily.TabIndex = 33
        Me.lblDaily.Text = "&Every"
        '
        'txtdaily
        '
        Me.txtdaily.AcceptsReturn = True
        Me.txtdaily.AutoSize = False
        Me.txtdaily.BackColor = System.Drawing.SystemColors.Window
        Me.txtdaily.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtdaily.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdaily.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdaily.Location = New System.Drawing.Point(80, 24)
        Me.txtdaily.MaxLength = 2
        Me.txtdaily.Name = "txtdaily"
        Me.txtdaily.ReadOnly = True
        Me.txtdaily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdaily.Size = New System.Drawing.Size(48, 16)
        Me.txtdaily.TabIndex = 43
        Me.txtdaily.Text = ""
        '
        'frCustom
        '
        Me.frCustom.Controls.Add(Me.vsbFrequency)
        Me.frCustom.Controls.Add(Me.txtCustom)
        Me.frCustom.Controls.Add(Me.cmbCustom)
        Me.frCustom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frCustom.Location = New System.Drawing.Point(17, 144)
        Me.frCustom.Name = "frCustom"
        Me.frCustom.Size = New System.Drawing.Size(349, 64)
        Me.frCustom.TabIndex = 113
        Me.frCustom.TabStop = False
        Me.frCustom.Text = "Schedule Task At Interval(s)"
        Me.frCustom.Visible = False
        '
        'vsbFrequency
        '
        Me.vsbFrequency.Cursor = System.Windows.Forms.Cursors.Default
        Me.vsbFrequency.LargeChange = 1
        Me.vsbFrequency.Location = New System.Drawing.Point(112, 24)
        Me.vsbFrequency.Maximum = 59
        Me.vsbFrequency.Minimum = 2
        Me.vsbFrequency.Name = "vsbFrequency"
        Me.vsbFrequency.Size = New System.Drawing.Size(16, 21)
        Me.vsbFrequency.TabIndex = 29
        Me.vsbFrequency.TabStop = True
        Me.vsbFrequency.Value = 59
        '
        'frYearly
        '
        Me.frYearly.Controls.Add(Me.cmbYearlyDay)
        Me.frYearly.Controls.Add(Me.cmbYearlyMonth)
        Me.frYearly.Controls.Add(Me.lblYearly)
        Me.frYearly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frYearly.Location = New System.Drawing.Point(18, 144)
        Me.frYearly.Name = "frYearly"
        Me.frYearly.Size = New System.Drawing.Size(349, 64)
        Me.frYearly.TabIndex = 114
        Me.frYearly.TabStop = False
        Me.frYearly.Text = "Schedule Task Yearly"
        Me.frYearly.Visible = False
        '
        'lblYearly
        '
        Me.lblYearly.BackColor = System.Drawing.SystemColors.Control
        Me.lblYearly.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYearly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYearly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYearly.Location = New System.Drawing.Point(24, 27)
        Me.lblYearly.Name = "lblYearly"
        Me.lblYearly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblYearly.Size = New System.Drawing.Size(97, 16)
        Me.lblYearly.TabIndex = 52
        Me.lblYearly.Text = "Run On Date :"
        '
        'frMonthly
        '
        Me.frMonthly.Controls.Add(Me.lblMonthly)
        Me.frMonthly.Controls.Add(Me.cmbMonthly)
        Me.frMonthly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frMonthly.Location = New System.Drawing.Point(16, 144)
        Me.frMonthly.Name = "frMonthly"
        Me.frMonthly.Size = New System.Drawing.Size(352, 64)
        Me.frMonthly.TabIndex = 107
        Me.frMonthly.TabStop = False
        Me.frMonthly.Text = "Schedule Task Monthly"
        Me.frMonthly.Visible = False
        '
        'lblMonthly
        '
        Me.lblMonthly.BackColor = System.Drawing.SystemColors.Control
        Me.lblMonthly.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMonthly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonthly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMonthly.Location = New System.Drawing.Point(24, 25)
        Me.lblMonthly.Name = "lblMonthly"
        Me.lblMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMonthly.Size = New System.Drawing.Size(105, 16)
        Me.lblMonthly.TabIndex = 47
        Me.lblMonthly.Text = "Run On Date : "
        '
        'fronce
        '
        Me.fronce.Controls.Add(Me.dtpOnce)
        Me.fronce.Controls.Add(Me.LblOnce1)
        Me.fronce.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fronce.Location = New System.Drawing.Point(16, 144)
        Me.fronce.Name = "fronce"
        Me.fronce.Size = New System.Drawing.Size(352, 64)
        Me.fronce.TabIndex = 112
        Me.fronce.TabStop = False
        Me.fronce.Text = "Schedule Task Once"
        Me.fronce.Visible = False
        '
        'dtpOnce
        '
        Me.dtpOnce.Location = New System.Drawing.Point(146, 24)
        Me.dtpOnce.Name = "dtpOnce"
        Me.dtpOnce.Size = New System.Drawing.Size(198, 20)
        Me.dtpOnce.TabIndex = 25
        '
        'LblOnce1
        '
        Me.LblOnce1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblOnce1.Location = New System.Drawing.Point(25, 27)
        Me.LblOnce1.Name = "LblOnce1"
        Me.LblOnce1.Size = New System.Drawing.Size(80, 16)
        Me.LblOnce1.TabIndex = 0
        Me.LblOnce1.Text = "Run On   :"
        '
        'frmTaskScheduler
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(400, 432)
        Me.Controls.Add(Me.frmSchedulemain)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.PicIcon)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTaskScheduler"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Scheduled Task"
        Me.frmSchedulemain.ResumeLayout(False)
        Me.frWeekly.ResumeLayout(False)
        Me.frDaily.ResumeLayout(False)
        Me.frCustom.ResumeLayout(False)
        Me.frYearly.ResumeLayout(False)
        Me.frMonthly.ResumeLayout(False)
        Me.fronce.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Friend WithEvents PicIcon As System.Windows.Forms.PictureBox
	Friend WithEvents lblStart As System.Windows.Forms.Label
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lblOnce As System.Windows.Forms.Label
	Public WithEvents cmbWeekly As System.Windows.Forms.ComboBox
	Public WithEvents lblWeekly As System.Windows.Forms.Label
    Public WithEvents frmOnce As System.Windows.Forms.GroupBox
	Public WithEvents ttpInfo As System.Windows.Forms.ToolTip
	Friend WithEvents dtpOnce1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents frmSchedulemain As System.Windows.Forms.GroupBox
    Friend WithEvents fronce As System.Windows.Forms.GroupBox
	Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
	Friend WithEvents LblOnce1 As System.Windows.Forms.Label
	Friend WithEvents frMonthly As System.Windows.Forms.GroupBox
	Public WithEvents lblMonthly As System.Windows.Forms.Label
	Public WithEvents cmbMonthly As System.Windows.Forms.ComboBox
	Friend WithEvents frCustom As System.Windows.Forms.GroupBox
	Public WithEvents txtCustom As System.Windows.Forms.TextBox
	Public WithEvents cmbCustom As System.Windows.Forms.ComboBox
	Friend WithEvents frYearly As System.Windows.Forms.GroupBox
	Public WithEvents cmbYearlyDay As System.Windows.Forms.ComboBox
	Public WithEvents cmbYearlyMonth As System.Windows.Forms.ComboBox
	Public WithEvents lblYearly As System.Windows.Forms.Label
    Public WithEvents frDaily As System.Windows.Forms.GroupBox
	Friend WithEvents LblDays As System.Windows.Forms.Label
	Public WithEvents vsbDaily As System.Windows.Forms.VScrollBar
	Public WithEvents lblDaily As System.Windows.Forms.Label
	Public WithEvents txtdaily As System.Windows.Forms.TextBox
	Public WithEvents cmbProfiles As System.Windows.Forms.ComboBox
	Public WithEvents cmbBackupLabels As System.Windows.Forms.ComboBox
	Public WithEvents lblNote As System.Windows.Forms.Label
	Public WithEvents cmbWhen As System.Windows.Forms.ComboBox
	Friend WithEvents DtpTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents lblStartTime As System.Windows.Forms.Label
	Public WithEvents lblWhen As System.Windows.Forms.Label
	Public WithEvents chkEnabled As System.Windows.Forms.CheckBox
	Public WithEvents lblProfile As System.Windows.Forms.Label
	Public WithEvents cmbOperation As System.Windows.Forms.ComboBox
	Public WithEvents Line1 As System.Windows.Forms.Label
	Friend WithEvents lblRun As System.Windows.Forms.Label
	Friend WithEvents frWeekly As System.Windows.Forms.GroupBox
	Friend WithEvents OptFri As System.Windows.Forms.RadioButton
	Friend WithEvents OptThu As System.Windows.Forms.RadioButton
	Friend WithEvents OptSat As System.Windows.Forms.RadioButton
	Friend WithEvents OptWed As System.Windows.Forms.RadioButton
	Friend WithEvents OptSun As System.Windows.Forms.RadioButton
	Friend WithEvents OptTue As System.Windows.Forms.RadioButton
	Friend WithEvents OptMon As System.Windows.Forms.RadioButton
	Friend WithEvents lblWeekly1 As System.Windows.Forms.Label
	Public WithEvents vsbFrequency As System.Windows.Forms.VScrollBar
#End Region
End Class
End Namespace
