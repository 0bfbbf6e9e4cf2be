Namespace AutoFTPManager
Partial Class frmFileProps
#Region "Windows Form Designer generated code "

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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.chkRemoteGW = New System.Windows.Forms.CheckBox
        Me.lblRemoteLocation = New System.Windows.Forms.Label
        Me.chkRemoteOR = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkRemoteOtX = New System.Windows.Forms.CheckBox
        Me.chkRemoteGX = New System.Windows.Forms.CheckBox
        Me.chkRemoteGR = New System.Windows.Forms.CheckBox
        Me.lblRemoteSize = New System.Windows.Forms.Label
        Me.chkRemoteOtW = New System.Windows.Forms.CheckBox
        Me.chkRemoteOW = New System.Windows.Forms.CheckBox
        Me.picRemoteIcon = New System.Windows.Forms.PictureBox
        Me.chkRemoteOtR = New System.Windows.Forms.CheckBox
        Me.chkRemoteOX = New System.Windows.Forms.CheckBox
        Me.lblRemotePName = New System.Windows.Forms.Label
        Me.lblRemoteCreateTime = New System.Windows.Forms.Label
        Me.lblRemoteType = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lblRemotePLocation = New System.Windows.Forms.Label
        Me.lblRemotePSize = New System.Windows.Forms.Label
        Me.lblRemotePCreateTime = New System.Windows.Forms.Label
        Me.lblRemotePType = New System.Windows.Forms.Label
        Me.imlPropMain = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkRemoteGW
        '
        Me.chkRemoteGW.AutoCheck = False
        Me.chkRemoteGW.Location = New System.Drawing.Point(12, 42)
        Me.chkRemoteGW.Name = "chkRemoteGW"
        Me.chkRemoteGW.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteGW.TabIndex = 22
        Me.chkRemoteGW.Text = "Write"
        '
        'lblRemoteLocation
        '
        Me.lblRemoteLocation.Location = New System.Drawing.Point(12, 94)
        Me.lblRemoteLocation.Name = "lblRemoteLocation"
        Me.lblRemoteLocation.Size = New System.Drawing.Size(66, 14)
        Me.lblRemoteLocation.TabIndex = 26
        Me.lblRemoteLocation.Text = "Location"
        '
        'chkRemoteOR
        '
        Me.chkRemoteOR.AutoCheck = False
        Me.chkRemoteOR.Location = New System.Drawing.Point(12, 18)
        Me.chkRemoteOR.Name = "chkRemoteOR"
        Me.chkRemoteOR.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteOR.TabIndex = 14
        Me.chkRemoteOR.Text = "Read"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(276, 326)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "&OK"
        '
        'chkRemoteOtX
        '
        Me.chkRemoteOtX.AutoCheck = False
        Me.chkRemoteOtX.Location = New System.Drawing.Point(12, 66)
        Me.chkRemoteOtX.Name = "chkRemoteOtX"
        Me.chkRemoteOtX.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteOtX.TabIndex = 23
        Me.chkRemoteOtX.Text = "Execute"
        '
        'chkRemoteGX
        '
        Me.chkRemoteGX.AutoCheck = False
        Me.chkRemoteGX.Location = New System.Drawing.Point(12, 66)
        Me.chkRemoteGX.Name = "chkRemoteGX"
        Me.chkRemoteGX.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteGX.TabIndex = 25
        Me.chkRemoteGX.Text = "Execute"
        '
        'chkRemoteGR
        '
        Me.chkRemoteGR.AutoCheck = False
        Me.chkRemoteGR.Location = New System.Drawing.Point(12, 18)
        Me.chkRemoteGR.Name = "chkRemoteGR"
        Me.chkRemoteGR.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteGR.TabIndex = 20
        Me.chkRemoteGR.Text = "Read"
        '
        'lblRemoteSize
        '
        Me.lblRemoteSize.Location = New System.Drawing.Point(12, 118)
        Me.lblRemoteSize.Name = "lblRemoteSize"
        Me.lblRemoteSize.Size = New System.Drawing.Size(66, 14)
        Me.lblRemoteSize.TabIndex = 19
        Me.lblRemoteSize.Text = "Size"
        '
        'chkRemoteOtW
        '
        Me.chkRemoteOtW.AutoCheck = False
        Me.chkRemoteOtW.Location = New System.Drawing.Point(12, 42)
        Me.chkRemoteOtW.Name = "chkRemoteOtW"
        Me.chkRemoteOtW.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteOtW.TabIndex = 21
        Me.chkRemoteOtW.Text = "Write"
        '
        'chkRemoteOW
        '
        Me.chkRemoteOW.AutoCheck = False
        Me.chkRemoteOW.Location = New System.Drawing.Point(12, 42)
        Me.chkRemoteOW.Name = "chkRemoteOW"
        Me.chkRemoteOW.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteOW.TabIndex = 15
        Me.chkRemoteOW.Text = "Write"
        '
        'picRemoteIcon
        '
        Me.picRemoteIcon.BackColor = System.Drawing.SystemColors.Control
        Me.picRemoteIcon.Location = New System.Drawing.Point(12, 12)
        Me.picRemoteIcon.Name = "picRemoteIcon"
        Me.picRemoteIcon.Size = New System.Drawing.Size(32, 32)
        Me.picRemoteIcon.TabIndex = 24
        Me.picRemoteIcon.TabStop = False
        '
        'chkRemoteOtR
        '
        Me.chkRemoteOtR.AutoCheck = False
        Me.chkRemoteOtR.Location = New System.Drawing.Point(12, 18)
        Me.chkRemoteOtR.Name = "chkRemoteOtR"
        Me.chkRemoteOtR.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteOtR.TabIndex = 18
        Me.chkRemoteOtR.Text = "Read"
        '
        'chkRemoteOX
        '
        Me.chkRemoteOX.AutoCheck = False
        Me.chkRemoteOX.Location = New System.Drawing.Point(12, 66)
        Me.chkRemoteOX.Name = "chkRemoteOX"
        Me.chkRemoteOX.Size = New System.Drawing.Size(74, 24)
        Me.chkRemoteOX.TabIndex = 17
        Me.chkRemoteOX.Text = "Execute"
        '
        'lblRemotePName
        '
        Me.lblRemotePName.Location = New System.Drawing.Point(62, 12)
        Me.lblRemotePName.Name = "lblRemotePName"
        Me.lblRemotePName.Size = New System.Drawing.Size(256, 14)
        Me.lblRemotePName.TabIndex = 16
        Me.lblRemotePName.Text = "<name>"
        '
        'lblRemoteCreateTime
        '
        Me.lblRemoteCreateTime.Location = New System.Drawing.Point(12, 140)
        Me.lblRemoteCreateTime.Name = "lblRemoteCreateTime"
        Me.lblRemoteCreateTime.Size = New System.Drawing.Size(66, 14)
        Me.lblRemoteCreateTime.TabIndex = 10
        Me.lblRemoteCreateTime.Text = "Created"
        '
        'lblRemoteType
        '
        Me.lblRemoteType.Location = New System.Drawing.Point(12, 72)
        Me.lblRemoteType.Name = "lblRemoteType"
        Me.lblRemoteType.Size = New System.Drawing.Size(66, 14)
        Me.lblRemoteType.TabIndex = 11
        Me.lblRemoteType.Text = "Type"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(12, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(339, 7)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(11, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(339, 7)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkRemoteOW)
        Me.GroupBox3.Controls.Add(Me.chkRemoteOX)
        Me.GroupBox3.Controls.Add(Me.chkRemoteOR)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 200)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(105, 97)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Owner"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkRemoteGR)
        Me.GroupBox4.Controls.Add(Me.chkRemoteGX)
        Me.GroupBox4.Controls.Add(Me.chkRemoteGW)
        Me.GroupBox4.Location = New System.Drawing.Point(128, 200)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(105, 97)
        Me.GroupBox4.TabIndex = 30
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Group"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkRemoteOtW)
        Me.GroupBox5.Controls.Add(Me.chkRemoteOtX)
        Me.GroupBox5.Controls.Add(Me.chkRemoteOtR)
        Me.GroupBox5.Location = New System.Drawing.Point(244, 200)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(105, 97)
        Me.GroupBox5.TabIndex = 31
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Other"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 14)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Permissions"
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(12, 308)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(339, 7)
        Me.GroupBox6.TabIndex = 33
        Me.GroupBox6.TabStop = False
        '
        'lblRemotePLocation
        '
        Me.lblRemotePLocation.Location = New System.Drawing.Point(80, 94)
        Me.lblRemotePLocation.Name = "lblRemotePLocation"
        Me.lblRemotePLocation.Size = New System.Drawing.Size(266, 14)
        Me.lblRemotePLocation.TabIndex = 37
        Me.lblRemotePLocation.Text = "-"
        '
        'lblRemotePSize
        '
        Me.lblRemotePSize.Location = New System.Drawing.Point(80, 118)
        Me.lblRemotePSize.Name = "lblRemotePSize"
        Me.lblRemotePSize.Size = New System.Drawing.Size(266, 14)
        Me.lblRemotePSize.TabIndex = 36
        Me.lblRemotePSize.Text = "-"
        '
        'lblRemotePCreateTime
        '
        Me.lblRemotePCreateTime.Location = New System.Drawing.Point(80, 140)
        Me.lblRemotePCreateTime.Name = "lblRemotePCreateTime"
        Me.lblRemotePCreateTime.Size = New System.Drawing.Size(266, 14)
        Me.lblRemotePCreateTime.TabIndex = 34
        Me.lblRemotePCreateTime.Text = "-"
        '
        'lblRemotePType
        '
        Me.lblRemotePType.Location = New System.Drawing.Point(80, 72)
        Me.lblRemotePType.Name = "lblRemotePType"
        Me.lblRemotePType.Size = New System.Drawing.Size(266, 14)
        Me.lblRemotePType.TabIndex = 35
        Me.lblRemotePType.Text = "-"
        '
        'imlPropMain
        '
        Me.imlPropMain.ImageSize = New System.Drawing.Size(32, 32)
        Me.imlPropMain.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmFileProps
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(360, 359)
        Me.Controls.Add(Me.lblRemotePLocation)
        Me.Controls.Add(Me.lblRemotePSize)
        Me.Controls.Add(Me.lblRemotePCreateTime)
        Me.Controls.Add(Me.lblRemotePType)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblRemoteLocation)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblRemoteSize)
        Me.Controls.Add(Me.picRemoteIcon)
        Me.Controls.Add(Me.lblRemotePName)
        Me.Controls.Add(Me.lblRemoteCreateTime)
        Me.Controls.Add(Me.lblRemoteType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileProps"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Properties"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents chkRemoteGW As System.Windows.Forms.CheckBox
	Friend WithEvents lblRemoteLocation As System.Windows.Forms.Label
	Friend WithEvents chkRemoteOR As System.Windows.Forms.CheckBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents chkRemoteOtX As System.Windows.Forms.CheckBox
	Friend WithEvents chkRemoteGX As System.Windows.Forms.CheckBox
	Friend WithEvents chkRemoteGR As System.Windows.Forms.CheckBox
	Friend WithEvents lblRemoteSize As System.Windows.Forms.Label
	Friend WithEvents chkRemoteOtW As System.Windows.Forms.CheckBox
	Friend WithEvents chkRemoteOW As System.Windows.Forms.CheckBox
	Friend WithEvents picRemoteIcon As System.Windows.Forms.PictureBox
	Friend WithEvents chkRemoteOtR As System.Windows.Forms.CheckBox
	Friend WithEvents chkRemoteOX As System.Windows.Forms.CheckBox
	Friend WithEvents lblRemotePName As System.Windows.Forms.Label
	Friend WithEvents lblRemoteCreateTime As System.Windows.Forms.Label
	Friend WithEvents lblRemoteType As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRemotePLocation As System.Windows.Forms.Label
    Friend WithEvents lblRemotePSize As System.Windows.Forms.Label
    Friend WithEvents lblRemotePCreateTime As System.Windows.Forms.Label
    Friend WithEvents lblRemotePType As System.Windows.Forms.Label
    Friend WithEvents imlPropMain As System.Windows.Forms.ImageList
#End Region
End Class
End Namespace
