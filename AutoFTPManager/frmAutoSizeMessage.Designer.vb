Namespace AutoFTPManager
Partial Class frmAutoSizeMessage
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
    Friend WithEvents lblResizeTest As System.Windows.Forms.Label
    Friend WithEvents chkShowAgain As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents picHidden As System.Windows.Forms.PictureBox
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAutoSizeMessage))
        Me.lblResizeTest = New System.Windows.Forms.Label()
        Me.chkShowAgain = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.picHidden = New System.Windows.Forms.PictureBox()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'lblResizeTest
        '
        Me.lblResizeTest.Location = New System.Drawing.Point(8, 7)
        Me.lblResizeTest.Name = "lblResizeTest"
        Me.lblResizeTest.Size = New System.Drawing.Size(307, 23)
        Me.lblResizeTest.TabIndex = 1
        '
        'chkShowAgain
        '
        Me.chkShowAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowAgain.Checked = True
        Me.chkShowAgain.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAgain.Location = New System.Drawing.Point(8, 54)
        Me.chkShowAgain.Name = "chkShowAgain"
        Me.chkShowAgain.Size = New System.Drawing.Size(216, 24)
        Me.chkShowAgain.TabIndex = 2
        Me.chkShowAgain.Text = "Show this message next time"
        Me.chkShowAgain.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(172, 54)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "&OK"
        '
        'picHidden
        '
        Me.picHidden.Image = CType(resources.GetObject("picHidden.Image"), System.Drawing.Image)
        Me.picHidden.Location = New System.Drawing.Point(0, 0)
        Me.picHidden.Name = "picHidden"
        Me.picHidden.Size = New System.Drawing.Size(29, 20)
        Me.picHidden.TabIndex = 4
        Me.picHidden.TabStop = False
        Me.picHidden.Visible = False
        '
        'btnYes
        '
        Me.btnYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnYes.Location = New System.Drawing.Point(91, 54)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.TabIndex = 5
        Me.btnYes.Text = "&Yes"
        Me.btnYes.Visible = False
        '
        'btnNo
        '
        Me.btnNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnNo.Location = New System.Drawing.Point(172, 54)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.TabIndex = 6
        Me.btnNo.Text = "&No"
        Me.btnNo.Visible = False
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(8, 7)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(32, 32)
        Me.picIcon.TabIndex = 7
        Me.picIcon.TabStop = False
        Me.picIcon.Visible = False
        '
        'frmAutoSizeMessage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(257, 86)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.picHidden)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkShowAgain)
        Me.Controls.Add(Me.lblResizeTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAutoSizeMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
