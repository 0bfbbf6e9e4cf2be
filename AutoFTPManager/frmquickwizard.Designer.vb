Namespace AutoFTPManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmquickwizard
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Optnewprofile As System.Windows.Forms.RadioButton
    Friend WithEvents Optnewquickconnect As System.Windows.Forms.RadioButton
    Friend WithEvents Optviewtutorial As System.Windows.Forms.RadioButton
    Friend WithEvents OptViewuserguide As System.Windows.Forms.RadioButton
    Friend WithEvents Chkstartup As System.Windows.Forms.CheckBox
    Friend WithEvents CmdOk As System.Windows.Forms.Button

    Friend WithEvents CmdCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmquickwizard))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OptViewuserguide = New System.Windows.Forms.RadioButton
        Me.Optviewtutorial = New System.Windows.Forms.RadioButton
        Me.Optnewquickconnect = New System.Windows.Forms.RadioButton
        Me.Optnewprofile = New System.Windows.Forms.RadioButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Chkstartup = New System.Windows.Forms.CheckBox
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OptViewuserguide)
        Me.GroupBox1.Controls.Add(Me.Optviewtutorial)
        Me.GroupBox1.Controls.Add(Me.Optnewquickconnect)
        Me.GroupBox1.Controls.Add(Me.Optnewprofile)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 154)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "What would you like to do?"
        '
        'OptViewuserguide
        '
        Me.OptViewuserguide.Location = New System.Drawing.Point(115, 87)
        Me.OptViewuserguide.Name = "OptViewuserguide"
        Me.OptViewuserguide.Size = New System.Drawing.Size(221, 16)
        Me.OptViewuserguide.TabIndex = 3
        Me.OptViewuserguide.Text = "View User &Guide"
        '
        'Optviewtutorial
        '
        Me.Optviewtutorial.Location = New System.Drawing.Point(115, 117)
        Me.Optviewtutorial.Name = "Optviewtutorial"
        Me.Optviewtutorial.Size = New System.Drawing.Size(221, 16)
        Me.Optviewtutorial.TabIndex = 4
        Me.Optviewtutorial.Text = "View Interactive &Tutorial"
        '
        'Optnewquickconnect
        '
        Me.Optnewquickconnect.Location = New System.Drawing.Point(115, 57)
        Me.Optnewquickconnect.Name = "Optnewquickconnect"
        Me.Optnewquickconnect.Size = New System.Drawing.Size(221, 16)
        Me.Optnewquickconnect.TabIndex = 2
        Me.Optnewquickconnect.Text = "Create New &Quick Connect Profile"
        '
        'Optnewprofile
        '
        Me.Optnewprofile.Checked = True
        Me.Optnewprofile.Location = New System.Drawing.Point(115, 26)
        Me.Optnewprofile.Name = "Optnewprofile"
        Me.Optnewprofile.Size = New System.Drawing.Size(221, 17)
        Me.Optnewprofile.TabIndex = 1
        Me.Optnewprofile.TabStop = True
        Me.Optnewprofile.Text = "Create New &Automated Transfer Profile"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(15, 23)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(92, 117)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Chkstartup
        '
        Me.Chkstartup.Checked = True
        Me.Chkstartup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chkstartup.Location = New System.Drawing.Point(8, 165)
        Me.Chkstartup.Name = "Chkstartup"
        Me.Chkstartup.Size = New System.Drawing.Size(120, 21)
        Me.Chkstartup.TabIndex = 1
        Me.Chkstartup.Text = "Show at Startu&p"
        '
        'CmdOk
        '
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.Location = New System.Drawing.Point(203, 165)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(72, 23)
        Me.CmdOk.TabIndex = 2
        Me.CmdOk.Text = "&OK"
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Location = New System.Drawing.Point(280, 165)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(72, 23)
        Me.CmdCancel.TabIndex = 3
        Me.CmdCancel.Text = "&Cancel"
        '
        'frmquickwizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 192)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Chkstartup)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmquickwizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Quick Start"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
