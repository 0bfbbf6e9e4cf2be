Namespace AutoFTPManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOverWriteFile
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblSourceIcon As System.Windows.Forms.Label
    Friend WithEvents lblDestIcon As System.Windows.Forms.Label
    Friend WithEvents lblSourceSize As System.Windows.Forms.Label
    Friend WithEvents lblSourceDate As System.Windows.Forms.Label
    Friend WithEvents lblDestDate As System.Windows.Forms.Label
    Friend WithEvents lblDestSize As System.Windows.Forms.Label
    Public WithEvents btnYes As System.Windows.Forms.Button
    Public WithEvents btnNo As System.Windows.Forms.Button
    Public WithEvents btnYesToAll As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnResume As System.Windows.Forms.Button
    Public WithEvents btnResumeAll As System.Windows.Forms.Button
    Friend WithEvents lbloption As System.Windows.Forms.Label
    Friend WithEvents chkoverwrite As System.Windows.Forms.CheckBox
    Public WithEvents btnadddatetime As System.Windows.Forms.Button


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOverWriteFile))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSourceIcon = New System.Windows.Forms.Label()
        Me.lblDestIcon = New System.Windows.Forms.Label()
        Me.lblSourceSize = New System.Windows.Forms.Label()
        Me.lblSourceDate = New System.Windows.Forms.Label()
        Me.lblDestDate = New System.Windows.Forms.Label()
        Me.lblDestSize = New System.Windows.Forms.Label()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnYesToAll = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnResume = New System.Windows.Forms.Button()
        Me.btnResumeAll = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lbloption = New System.Windows.Forms.Label()
        Me.chkoverwrite = New System.Windows.Forms.CheckBox()
        Me.btnadddatetime = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(56, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "This folder already contains a file named: "
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(60, 33)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(292, 27)
        Me.lblFileName.TabIndex = 2
        Me.lblFileName.Text = "asjdasd yyyyyyyyyyy jjjjjjjjjjj gggggggggggggggggggg fdsfsdfsdfsd gggggg yyyyyyyyy" & _
            " jjjjjjjj"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(56, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Existing File"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 141)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Replace with"
        '
        'lblSourceIcon
        '
        Me.lblSourceIcon.Location = New System.Drawing.Point(64, 97)
        Me.lblSourceIcon.Name = "lblSourceIcon"
        Me.lblSourceIcon.Size = New System.Drawing.Size(32, 32)
        Me.lblSourceIcon.TabIndex = 5
        '
        'lblDestIcon
        '
        Me.lblDestIcon.Location = New System.Drawing.Point(64, 169)
        Me.lblDestIcon.Name = "lblDestIcon"
        Me.lblDestIcon.Size = New System.Drawing.Size(32, 32)
        Me.lblDestIcon.TabIndex = 6
        '
        'lblSourceSize
        '
        Me.lblSourceSize.Location = New System.Drawing.Point(128, 97)
        Me.lblSourceSize.Name = "lblSourceSize"
        Me.lblSourceSize.Size = New System.Drawing.Size(216, 16)
        Me.lblSourceSize.TabIndex = 7
        Me.lblSourceSize.Text = "This folder already contains a file named: "
        '
        'lblSourceDate
        '
        Me.lblSourceDate.Location = New System.Drawing.Point(128, 116)
        Me.lblSourceDate.Name = "lblSourceDate"
        Me.lblSourceDate.Size = New System.Drawing.Size(216, 16)
        Me.lblSourceDate.TabIndex = 8
        Me.lblSourceDate.Text = "This folder already contains a file named: "
        '
        'lblDestDate
        '
        Me.lblDestDate.Location = New System.Drawing.Point(128, 189)
        Me.lblDestDate.Name = "lblDestDate"
        Me.lblDestDate.Size = New System.Drawing.Size(216, 16)
        Me.lblDestDate.TabIndex = 10
        Me.lblDestDate.Text = "This folder already contains a file named: "
        '
        'lblDestSize
        '
        Me.lblDestSize.Location = New System.Drawing.Point(128, 169)
        Me.lblDestSize.Name = "lblDestSize"
        Me.lblDestSize.Size = New System.Drawing.Size(216, 16)
        Me.lblDestSize.TabIndex = 9
        Me.lblDestSize.Text = "This folder already contains a file named: "
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(27, 270)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(80, 23)
        Me.btnYes.TabIndex = 11
        Me.btnYes.Text = "&Overwrite"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(116, 270)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(80, 23)
        Me.btnNo.TabIndex = 12
        Me.btnNo.Text = "&Skip"
        '
        'btnYesToAll
        '
        Me.btnYesToAll.Location = New System.Drawing.Point(88, 328)
        Me.btnYesToAll.Name = "btnYesToAll"
        Me.btnYesToAll.Size = New System.Drawing.Size(80, 23)
        Me.btnYesToAll.TabIndex = 13
        Me.btnYesToAll.Text = "Yes to &All"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(176, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "N&o to All"
        '
        'btnResume
        '
        Me.btnResume.Location = New System.Drawing.Point(204, 270)
        Me.btnResume.Name = "btnResume"
        Me.btnResume.Size = New System.Drawing.Size(80, 23)
        Me.btnResume.TabIndex = 15
        Me.btnResume.Text = "&Resume"
        '
        'btnResumeAll
        '
        Me.btnResumeAll.Location = New System.Drawing.Point(264, 328)
        Me.btnResumeAll.Name = "btnResumeAll"
        Me.btnResumeAll.Size = New System.Drawing.Size(80, 23)
        Me.btnResumeAll.TabIndex = 16
        Me.btnResumeAll.Text = "R&esume All"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-40, 57)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 162)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'Label11
        '
        Me.Label11.Image = CType(resources.GetObject("Label11.Image"), System.Drawing.Image)
        Me.Label11.Location = New System.Drawing.Point(16, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(32, 32)
        Me.Label11.TabIndex = 18
        '
        'lbloption
        '
        Me.lbloption.AutoSize = True
        Me.lbloption.Location = New System.Drawing.Point(31, 224)
        Me.lbloption.Name = "lbloption"
        Me.lbloption.Size = New System.Drawing.Size(139, 16)
        Me.lbloption.TabIndex = 20
        Me.lbloption.Text = "What would you like to do?"
        '
        'chkoverwrite
        '
        Me.chkoverwrite.Location = New System.Drawing.Point(31, 244)
        Me.chkoverwrite.Name = "chkoverwrite"
        Me.chkoverwrite.Size = New System.Drawing.Size(256, 19)
        Me.chkoverwrite.TabIndex = 21
        Me.chkoverwrite.Text = "Apply answer to all filename already present "
        '
        'btnadddatetime
        '
        Me.btnadddatetime.Location = New System.Drawing.Point(293, 270)
        Me.btnadddatetime.Name = "btnadddatetime"
        Me.btnadddatetime.Size = New System.Drawing.Size(81, 23)
        Me.btnadddatetime.TabIndex = 22
        Me.btnadddatetime.Text = "&Append Date"
        '
        'frmOverWriteFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(382, 304)
        Me.Controls.Add(Me.btnadddatetime)
        Me.Controls.Add(Me.chkoverwrite)
        Me.Controls.Add(Me.lbloption)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.btnResumeAll)
        Me.Controls.Add(Me.btnResume)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnYesToAll)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.lblDestDate)
        Me.Controls.Add(Me.lblDestSize)
        Me.Controls.Add(Me.lblSourceDate)
        Me.Controls.Add(Me.lblSourceSize)
        Me.Controls.Add(Me.lblDestIcon)
        Me.Controls.Add(Me.lblSourceIcon)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOverWriteFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Confirm File Replace "
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
