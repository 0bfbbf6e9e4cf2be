Namespace AutoFTPManager
Partial Class frmRemoteFolder
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblLoading As System.Windows.Forms.LinkLabel
    Friend WithEvents imlRemote As System.Windows.Forms.ImageList
    Friend WithEvents trvRemote As System.Windows.Forms.TreeView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button

    'Required by the Windows Form Designer.
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRemoteFolder))
        Me.trvRemote = New System.Windows.Forms.TreeView()
        Me.imlRemote = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblLoading = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'trvRemote
        '
        Me.trvRemote.HideSelection = False
        Me.trvRemote.ImageList = Me.imlRemote
        Me.trvRemote.Location = New System.Drawing.Point(7, 7)
        Me.trvRemote.Name = "trvRemote"
        Me.trvRemote.PathSeparator = "/"
        Me.trvRemote.SelectedImageIndex = 1
        Me.trvRemote.Size = New System.Drawing.Size(283, 347)
        Me.trvRemote.TabIndex = 0
        '
        'imlRemote
        '
        Me.imlRemote.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlRemote.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlRemote.ImageStream = CType(resources.GetObject("imlRemote.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlRemote.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(133, 362)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(215, 362)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'lblLoading
        '
        Me.lblLoading.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblLoading.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLoading.Location = New System.Drawing.Point(7, 7)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(281, 348)
        Me.lblLoading.TabIndex = 3
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmRemoteFolder
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(296, 392)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdCancel, Me.cmdOK, Me.lblLoading, Me.trvRemote})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemoteFolder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Remote Folder"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
