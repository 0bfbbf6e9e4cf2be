Namespace AutoFTPManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmtimeZoneSetting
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnloptions As System.Windows.Forms.Panel
    Friend WithEvents pnlTZSetting As System.Windows.Forms.Panel
    Friend WithEvents opttzmore As System.Windows.Forms.RadioButton
    Friend WithEvents opttzleading As System.Windows.Forms.RadioButton
    Friend WithEvents optmanually As System.Windows.Forms.RadioButton
    Friend WithEvents optauto As System.Windows.Forms.RadioButton
    Friend WithEvents chkTimeZone As System.Windows.Forms.CheckBox
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtTimeZoneMore As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtTimeZoneLeading As System.Windows.Forms.DateTimePicker
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pnloptions = New System.Windows.Forms.Panel
        Me.pnlTZSetting = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.opttzmore = New System.Windows.Forms.RadioButton
        Me.dtTimeZoneMore = New System.Windows.Forms.DateTimePicker
        Me.opttzleading = New System.Windows.Forms.RadioButton
        Me.dtTimeZoneLeading = New System.Windows.Forms.DateTimePicker
        Me.optmanually = New System.Windows.Forms.RadioButton
        Me.optauto = New System.Windows.Forms.RadioButton
        Me.chkTimeZone = New System.Windows.Forms.CheckBox
        Me.btnok = New System.Windows.Forms.Button
        Me.btncancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.pnloptions.SuspendLayout()
        Me.pnlTZSetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pnloptions)
        Me.GroupBox1.Controls.Add(Me.chkTimeZone)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(496, 144)
        Me.GroupBox1.TabIndex = 172
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "File Modification Date and Time"
        '
        'pnloptions
        '
        Me.pnloptions.Controls.Add(Me.pnlTZSetting)
        Me.pnloptions.Controls.Add(Me.optmanually)
        Me.pnloptions.Controls.Add(Me.optauto)
        Me.pnloptions.Enabled = False
        Me.pnloptions.Location = New System.Drawing.Point(24, 32)
        Me.pnloptions.Name = "pnloptions"
        Me.pnloptions.Size = New System.Drawing.Size(464, 104)
        Me.pnloptions.TabIndex = 174
        '
        'pnlTZSetting
        '
        Me.pnlTZSetting.Controls.Add(Me.Label2)
        Me.pnlTZSetting.Controls.Add(Me.Label1)
        Me.pnlTZSetting.Controls.Add(Me.opttzmore)
        Me.pnlTZSetting.Controls.Add(Me.dtTimeZoneMore)
        Me.pnlTZSetting.Controls.Add(Me.opttzleading)
        Me.pnlTZSetting.Controls.Add(Me.dtTimeZoneLeading)
        Me.pnlTZSetting.Enabled = False
        Me.pnlTZSetting.Location = New System.Drawing.Point(28, 52)
        Me.pnlTZSetting.Name = "pnlTZSetting"
        Me.pnlTZSetting.Size = New System.Drawing.Size(436, 48)
        Me.pnlTZSetting.TabIndex = 179
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(390, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 16)
        Me.Label2.TabIndex = 185
        Me.Label2.Text = "[hh:mm]"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(389, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 16)
        Me.Label1.TabIndex = 184
        Me.Label1.Text = "[hh:mm]"
        '
        'opttzmore
        '
        Me.opttzmore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opttzmore.Location = New System.Drawing.Point(4, 28)
        Me.opttzmore.Name = "opttzmore"
        Me.opttzmore.Size = New System.Drawing.Size(300, 16)
        Me.opttzmore.TabIndex = 183
        Me.opttzmore.Text = "The remote server time is ahead of local server time by"
        '
        'dtTimeZoneMore
        '
        Me.dtTimeZoneMore.CustomFormat = "HH : mm"
        Me.dtTimeZoneMore.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtTimeZoneMore.Location = New System.Drawing.Point(326, 28)
        Me.dtTimeZoneMore.Name = "dtTimeZoneMore"
        Me.dtTimeZoneMore.ShowUpDown = True
        Me.dtTimeZoneMore.Size = New System.Drawing.Size(64, 20)
        Me.dtTimeZoneMore.TabIndex = 182
        Me.dtTimeZoneMore.Value = New Date(2005, 5, 12, 10, 32, 10, 449)
        '
        'opttzleading
        '
        Me.opttzleading.Checked = True
        Me.opttzleading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opttzleading.Location = New System.Drawing.Point(4, 2)
        Me.opttzleading.Name = "opttzleading"
        Me.opttzleading.Size = New System.Drawing.Size(316, 16)
        Me.opttzleading.TabIndex = 181
        Me.opttzleading.TabStop = True
        Me.opttzleading.Text = "The remote server time is earlier than local server time by "
        '
        'dtTimeZoneLeading
        '
        Me.dtTimeZoneLeading.CustomFormat = "HH : mm"
        Me.dtTimeZoneLeading.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtTimeZoneLeading.Location = New System.Drawing.Point(325, 0)
        Me.dtTimeZoneLeading.Name = "dtTimeZoneLeading"
        Me.dtTimeZoneLeading.ShowUpDown = True
        Me.dtTimeZoneLeading.Size = New System.Drawing.Size(64, 20)
        Me.dtTimeZoneLeading.TabIndex = 180
        Me.dtTimeZoneLeading.Value = New Date(2005, 5, 12, 10, 32, 10, 449)
        '
        'optmanually
        '
        Me.optmanually.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optmanually.Location = New System.Drawing.Point(4, 29)
        Me.optmanually.Name = "optmanually"
        Me.optmanually.Size = New System.Drawing.Size(208, 16)
        Me.optmanually.TabIndex = 178
        Me.optmanually.Text = "Manually set time-zone difference"
        '
        'optauto
        '
        Me.optauto.Checked = True
        Me.optauto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optauto.Location = New System.Drawing.Point(4, 5)
        Me.optauto.Name = "optauto"
        Me.optauto.Size = New System.Drawing.Size(252, 16)
        Me.optauto.TabIndex = 177
        Me.optauto.TabStop = True
        Me.optauto.Text = "Automatically determine time-zone difference"
        '
        'chkTimeZone
        '
        Me.chkTimeZone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTimeZone.Location = New System.Drawing.Point(11, 16)
        Me.chkTimeZone.Name = "chkTimeZone"
        Me.chkTimeZone.Size = New System.Drawing.Size(231, 16)
        Me.chkTimeZone.TabIndex = 173
        Me.chkTimeZone.Text = "Compensate for time-zone difference."
        '
        'btnok
        '
        Me.btnok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnok.Location = New System.Drawing.Point(333, 160)
        Me.btnok.Name = "btnok"
        Me.btnok.TabIndex = 173
        Me.btnok.Text = "&OK"
        '
        'btncancel
        '
        Me.btncancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btncancel.Location = New System.Drawing.Point(413, 160)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.TabIndex = 174
        Me.btncancel.Text = "&Cancel"
        '
        'frmtimeZoneSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btncancel
        Me.ClientSize = New System.Drawing.Size(514, 192)
        Me.Controls.Add(Me.btncancel)
        Me.Controls.Add(Me.btnok)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(620, 256)
        Me.MinimizeBox = False
        Me.Name = "frmtimeZoneSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Time Zone Difference Setting"
        Me.GroupBox1.ResumeLayout(False)
        Me.pnloptions.ResumeLayout(False)
        Me.pnlTZSetting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
