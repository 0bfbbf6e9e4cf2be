Namespace AutoFTPManager
Partial Class frmFileAssoc
    Inherits System.Windows.Forms.Form
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents txtAssocName As System.Windows.Forms.TextBox
    Friend WithEvents txtFileExt As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents gbxPermissions As System.Windows.Forms.GroupBox
    Friend WithEvents gbxOwner As System.Windows.Forms.GroupBox
    Friend WithEvents chkGrR As System.Windows.Forms.CheckBox
    Friend WithEvents chkOtR As System.Windows.Forms.CheckBox
    Friend WithEvents gbxGroup As System.Windows.Forms.GroupBox
    Friend WithEvents gbxOther As System.Windows.Forms.GroupBox
    Friend WithEvents chkOrW As System.Windows.Forms.CheckBox
    Friend WithEvents chkOrX As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrX As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrW As System.Windows.Forms.CheckBox
    Friend WithEvents chkOtX As System.Windows.Forms.CheckBox
    Friend WithEvents chkOtW As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPriority As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTransferType As System.Windows.Forms.ComboBox
    Friend WithEvents lblFileExtensions As System.Windows.Forms.Label
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents lblTransferType As System.Windows.Forms.Label
    Friend WithEvents chkUseUnixPermissions As System.Windows.Forms.CheckBox
    Friend WithEvents chkOrR As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTipCtrl As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtunixpermission As System.Windows.Forms.TextBox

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFileAssoc))
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.txtAssocName = New System.Windows.Forms.TextBox()
        Me.lblTransferType = New System.Windows.Forms.Label()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.lblFileExtensions = New System.Windows.Forms.Label()
        Me.cmbPriority = New System.Windows.Forms.ComboBox()
        Me.cmbTransferType = New System.Windows.Forms.ComboBox()
        Me.txtFileExt = New System.Windows.Forms.TextBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.gbxPermissions = New System.Windows.Forms.GroupBox()
        Me.txtunixpermission = New System.Windows.Forms.TextBox()
        Me.gbxOther = New System.Windows.Forms.GroupBox()
        Me.chkOtX = New System.Windows.Forms.CheckBox()
        Me.chkOtW = New System.Windows.Forms.CheckBox()
        Me.chkOtR = New System.Windows.Forms.CheckBox()
        Me.gbxGroup = New System.Windows.Forms.GroupBox()
        Me.chkGrX = New System.Windows.Forms.CheckBox()
        Me.chkGrW = New System.Windows.Forms.CheckBox()
        Me.chkGrR = New System.Windows.Forms.CheckBox()
        Me.gbxOwner = New System.Windows.Forms.GroupBox()
        Me.chkOrX = New System.Windows.Forms.CheckBox()
        Me.chkOrW = New System.Windows.Forms.CheckBox()
        Me.chkOrR = New System.Windows.Forms.CheckBox()
        Me.chkUseUnixPermissions = New System.Windows.Forms.CheckBox()
        Me.ToolTipCtrl = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbxPermissions.SuspendLayout()
        Me.gbxOther.SuspendLayout()
        Me.gbxGroup.SuspendLayout()
        Me.gbxOwner.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkEnabled
        '
        Me.chkEnabled.Location = New System.Drawing.Point(124, 34)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(172, 17)
        Me.chkEnabled.TabIndex = 1
        Me.chkEnabled.Text = "Disable File Transfer Type"
        Me.ToolTipCtrl.SetToolTip(Me.chkEnabled, "Enable or disable File Type")
        '
        'txtAssocName
        '
        Me.txtAssocName.Location = New System.Drawing.Point(124, 10)
        Me.txtAssocName.Name = "txtAssocName"
        Me.txtAssocName.Size = New System.Drawing.Size(202, 20)
        Me.txtAssocName.TabIndex = 0
        Me.txtAssocName.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtAssocName, "Enter description to describe File Type e.g. Image Files")
        '
        'lblTransferType
        '
        Me.lblTransferType.Location = New System.Drawing.Point(12, 90)
        Me.lblTransferType.Name = "lblTransferType"
        Me.lblTransferType.Size = New System.Drawing.Size(88, 17)
        Me.lblTransferType.TabIndex = 9
        Me.lblTransferType.Text = "Transfer Type"
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(12, 118)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(88, 16)
        Me.lblPriority.TabIndex = 8
        Me.lblPriority.Text = "Priority"
        '
        'lblFileExtensions
        '
        Me.lblFileExtensions.Location = New System.Drawing.Point(12, 64)
        Me.lblFileExtensions.Name = "lblFileExtensions"
        Me.lblFileExtensions.Size = New System.Drawing.Size(88, 17)
        Me.lblFileExtensions.TabIndex = 7
        Me.lblFileExtensions.Text = "File Extensions"
        '
        'cmbPriority
        '
        Me.cmbPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPriority.Items.AddRange(New Object() {"Low", "Normal", "High"})
        Me.cmbPriority.Location = New System.Drawing.Point(124, 114)
        Me.cmbPriority.Name = "cmbPriority"
        Me.cmbPriority.Size = New System.Drawing.Size(128, 21)
        Me.cmbPriority.TabIndex = 4
        Me.ToolTipCtrl.SetToolTip(Me.cmbPriority, "Select file transfer priority")
        '
        'cmbTransferType
        '
        Me.cmbTransferType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransferType.Items.AddRange(New Object() {"BINARY", "ASCII"})
        Me.cmbTransferType.Location = New System.Drawing.Point(124, 86)
        Me.cmbTransferType.Name = "cmbTransferType"
        Me.cmbTransferType.Size = New System.Drawing.Size(128, 21)
        Me.cmbTransferType.TabIndex = 3
        Me.ToolTipCtrl.SetToolTip(Me.cmbTransferType, "Select file transfer type")
        '
        'txtFileExt
        '
        Me.txtFileExt.Location = New System.Drawing.Point(124, 60)
        Me.txtFileExt.Name = "txtFileExt"
        Me.txtFileExt.Size = New System.Drawing.Size(248, 20)
        Me.txtFileExt.TabIndex = 2
        Me.txtFileExt.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtFileExt, "Specify file extention(s) separated by comma e.g. *.bmp,*.jpg")
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(214, 294)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.TabIndex = 6
        Me.cmdOk.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(297, 294)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'gbxPermissions
        '
        Me.gbxPermissions.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtunixpermission, Me.gbxOther, Me.gbxGroup, Me.gbxOwner, Me.chkUseUnixPermissions})
        Me.gbxPermissions.Enabled = False
        Me.gbxPermissions.Location = New System.Drawing.Point(14, 144)
        Me.gbxPermissions.Name = "gbxPermissions"
        Me.gbxPermissions.Size = New System.Drawing.Size(358, 141)
        Me.gbxPermissions.TabIndex = 5
        Me.gbxPermissions.TabStop = False
        Me.gbxPermissions.Text = "Permissions"
        '
        'txtunixpermission
        '
        Me.txtunixpermission.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtunixpermission.Location = New System.Drawing.Point(165, 20)
        Me.txtunixpermission.MaxLength = 3
        Me.txtunixpermission.Name = "txtunixpermission"
        Me.txtunixpermission.Size = New System.Drawing.Size(40, 20)
        Me.txtunixpermission.TabIndex = 4
        Me.txtunixpermission.Text = ""
        Me.txtunixpermission.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gbxOther
        '
        Me.gbxOther.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkOtX, Me.chkOtW, Me.chkOtR})
        Me.gbxOther.Location = New System.Drawing.Point(240, 42)
        Me.gbxOther.Name = "gbxOther"
        Me.gbxOther.Size = New System.Drawing.Size(105, 87)
        Me.gbxOther.TabIndex = 3
        Me.gbxOther.TabStop = False
        Me.gbxOther.Text = "Other"
        '
        'chkOtX
        '
        Me.chkOtX.Location = New System.Drawing.Point(12, 62)
        Me.chkOtX.Name = "chkOtX"
        Me.chkOtX.Size = New System.Drawing.Size(72, 16)
        Me.chkOtX.TabIndex = 2
        Me.chkOtX.Text = "Execute"
        '
        'chkOtW
        '
        Me.chkOtW.Location = New System.Drawing.Point(12, 40)
        Me.chkOtW.Name = "chkOtW"
        Me.chkOtW.Size = New System.Drawing.Size(72, 17)
        Me.chkOtW.TabIndex = 1
        Me.chkOtW.Text = "Write"
        '
        'chkOtR
        '
        Me.chkOtR.Location = New System.Drawing.Point(12, 18)
        Me.chkOtR.Name = "chkOtR"
        Me.chkOtR.Size = New System.Drawing.Size(72, 17)
        Me.chkOtR.TabIndex = 0
        Me.chkOtR.Text = "Read"
        '
        'gbxGroup
        '
        Me.gbxGroup.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkGrX, Me.chkGrW, Me.chkGrR})
        Me.gbxGroup.Location = New System.Drawing.Point(126, 42)
        Me.gbxGroup.Name = "gbxGroup"
        Me.gbxGroup.Size = New System.Drawing.Size(105, 87)
        Me.gbxGroup.TabIndex = 2
        Me.gbxGroup.TabStop = False
        Me.gbxGroup.Text = "Group"
        '
        'chkGrX
        '
        Me.chkGrX.Location = New System.Drawing.Point(12, 62)
        Me.chkGrX.Name = "chkGrX"
        Me.chkGrX.Size = New System.Drawing.Size(72, 15)
        Me.chkGrX.TabIndex = 2
        Me.chkGrX.Text = "Execute"
        '
        'chkGrW
        '
        Me.chkGrW.Location = New System.Drawing.Point(12, 40)
        Me.chkGrW.Name = "chkGrW"
        Me.chkGrW.Size = New System.Drawing.Size(72, 17)
        Me.chkGrW.TabIndex = 1
        Me.chkGrW.Text = "Write"
        '
        'chkGrR
        '
        Me.chkGrR.Location = New System.Drawing.Point(12, 18)
        Me.chkGrR.Name = "chkGrR"
        Me.chkGrR.Size = New System.Drawing.Size(72, 17)
        Me.chkGrR.TabIndex = 0
        Me.chkGrR.Text = "Read"
        '
        'gbxOwner
        '
        Me.gbxOwner.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkOrX, Me.chkOrW, Me.chkOrR})
        Me.gbxOwner.Location = New System.Drawing.Point(12, 42)
        Me.gbxOwner.Name = "gbxOwner"
        Me.gbxOwner.Size = New System.Drawing.Size(105, 87)
        Me.gbxOwner.TabIndex = 1
        Me.gbxOwner.TabStop = False
        Me.gbxOwner.Text = "Owner"
        '
        'chkOrX
        '
        Me.chkOrX.Location = New System.Drawing.Point(12, 62)
        Me.chkOrX.Name = "chkOrX"
        Me.chkOrX.Size = New System.Drawing.Size(78, 17)
        Me.chkOrX.TabIndex = 2
        Me.chkOrX.Text = "Execute"
        '
        'chkOrW
        '
        Me.chkOrW.Location = New System.Drawing.Point(12, 40)
        Me.chkOrW.Name = "chkOrW"
        Me.chkOrW.Size = New System.Drawing.Size(78, 17)
        Me.chkOrW.TabIndex = 1
        Me.chkOrW.Text = "Write"
        '
        'chkOrR
        '
        Me.chkOrR.Location = New System.Drawing.Point(12, 18)
        Me.chkOrR.Name = "chkOrR"
        Me.chkOrR.Size = New System.Drawing.Size(78, 17)
        Me.chkOrR.TabIndex = 0
        Me.chkOrR.Text = "Read"
        '
        'chkUseUnixPermissions
        '
        Me.chkUseUnixPermissions.Location = New System.Drawing.Point(12, 20)
        Me.chkUseUnixPermissions.Name = "chkUseUnixPermissions"
        Me.chkUseUnixPermissions.Size = New System.Drawing.Size(144, 18)
        Me.chkUseUnixPermissions.TabIndex = 0
        Me.chkUseUnixPermissions.Text = "Use Unix Permissions"
        Me.ToolTipCtrl.SetToolTip(Me.chkUseUnixPermissions, "Set Unix permissons for files")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Description"
        '
        'frmFileAssoc
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(383, 328)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.gbxPermissions, Me.cmdCancel, Me.cmdOk, Me.txtAssocName, Me.chkEnabled, Me.lblTransferType, Me.cmbPriority, Me.lblPriority, Me.cmbTransferType, Me.txtFileExt, Me.lblFileExtensions})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileAssoc"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Transfer Type "
        Me.gbxPermissions.ResumeLayout(False)
        Me.gbxOther.ResumeLayout(False)
        Me.gbxGroup.ResumeLayout(False)
        Me.gbxOwner.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
