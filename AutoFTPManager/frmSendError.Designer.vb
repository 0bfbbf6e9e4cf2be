Namespace AutoFTPManager
Partial Class frmSendError
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSendError))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.trmbugs = New System.Windows.Forms.Timer(Me.components)
        Me.cmddontsend = New System.Windows.Forms.Button
        Me.cmdsendreport = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.Line1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblviewerror = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'trmbugs
        '
        Me.trmbugs.Interval = 10000
        '
        'cmddontsend
        '
        Me.cmddontsend.BackColor = System.Drawing.SystemColors.Control
        Me.cmddontsend.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmddontsend.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmddontsend.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmddontsend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmddontsend.Location = New System.Drawing.Point(327, 194)
        Me.cmddontsend.Name = "cmddontsend"
        Me.cmddontsend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmddontsend.TabIndex = 3
        Me.cmddontsend.Text = "&Don't Send"
        '
        'cmdsendreport
        '
        Me.cmdsendreport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdsendreport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdsendreport.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdsendreport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdsendreport.Location = New System.Drawing.Point(207, 194)
        Me.cmdsendreport.Name = "cmdsendreport"
        Me.cmdsendreport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdsendreport.Size = New System.Drawing.Size(113, 23)
        Me.cmdsendreport.TabIndex = 2
        Me.cmdsendreport.Text = "&Send Error Report"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Window
        Me.Frame1.Controls.Add(Me.Line1)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Image2)
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(0, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(409, 56)
        Me.Frame1.TabIndex = 0
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Line1.Location = New System.Drawing.Point(0, 54)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(408, 1)
        Me.Line1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(345, 32)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Auto FTP Manager has encountered a problem and needs to be reported. We are sorry" & _
            " for the inconvenience."
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Location = New System.Drawing.Point(363, 12)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(32, 31)
        Me.Image2.TabIndex = 2
        Me.Image2.TabStop = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(16, 205)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(17, 1)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Label7"
        '
        'lblviewerror
        '
        Me.lblviewerror.AutoSize = True
        Me.lblviewerror.BackColor = System.Drawing.SystemColors.Control
        Me.lblviewerror.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblviewerror.ForeColor = System.Drawing.Color.Blue
        Me.lblviewerror.Location = New System.Drawing.Point(208, 167)
        Me.lblviewerror.Name = "lblviewerror"
        Me.lblviewerror.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblviewerror.Size = New System.Drawing.Size(49, 15)
        Me.lblviewerror.TabIndex = 8
        Me.lblviewerror.Text = "click here"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(24, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(182, 15)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "To see what data this report contains,"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(321, 40)
        Me.Label4.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(24, 110)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(297, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Please tell Talnevel about this problem"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(361, 32)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "If you are in middle of something, the process you were working on may not work c" & _
            "ompletely."
        '
        'frmSendError
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(408, 226)
        Me.Controls.Add(Me.cmddontsend)
        Me.Controls.Add(Me.cmdsendreport)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblviewerror)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSendError"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager - Error Report "
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
	Public WithEvents trmbugs As System.Windows.Forms.Timer
	Public WithEvents cmddontsend As System.Windows.Forms.Button
	Public WithEvents cmdsendreport As System.Windows.Forms.Button
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Image2 As System.Windows.Forms.PictureBox
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents lblviewerror As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
