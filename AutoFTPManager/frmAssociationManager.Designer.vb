Namespace AutoFTPManager
Partial Public Class frmAssociationManager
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents imlAssoc As System.Windows.Forms.ImageList
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents cmnCMFileAssoc As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnCMFileAssocNew As System.Windows.Forms.MenuItem
    Friend WithEvents cmnCMFileAssocMod As System.Windows.Forms.MenuItem
    Friend WithEvents cmnCMFileAssocDel As System.Windows.Forms.MenuItem
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lstAssociation As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAssociationManager))
        Me.imlAssoc = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.cmnCMFileAssoc = New System.Windows.Forms.ContextMenu
        Me.cmnCMFileAssocNew = New System.Windows.Forms.MenuItem
        Me.cmnCMFileAssocMod = New System.Windows.Forms.MenuItem
        Me.cmnCMFileAssocDel = New System.Windows.Forms.MenuItem
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lstAssociation = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlAssoc
        '
        Me.imlAssoc.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlAssoc.ImageStream = CType(resources.GetObject("imlAssoc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlAssoc.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnAdd)
        Me.pnlBottom.Controls.Add(Me.btnDelete)
        Me.pnlBottom.Controls.Add(Me.btnEdit)
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.DockPadding.All = 5
        Me.pnlBottom.Location = New System.Drawing.Point(0, 383)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(616, 38)
        Me.pnlBottom.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(291, 7)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "&Add..."
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(453, 7)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(372, 7)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "&Edit..."
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(535, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        '
        'cmnCMFileAssoc
        '
        Me.cmnCMFileAssoc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnCMFileAssocNew, Me.cmnCMFileAssocMod, Me.cmnCMFileAssocDel})
        '
        'cmnCMFileAssocNew
        '
        Me.cmnCMFileAssocNew.Index = 0
        Me.cmnCMFileAssocNew.Text = "&Add..."
        '
        'cmnCMFileAssocMod
        '
        Me.cmnCMFileAssocMod.Index = 1
        Me.cmnCMFileAssocMod.Text = "&Edit..."
        '
        'cmnCMFileAssocDel
        '
        Me.cmnCMFileAssocDel.Index = 2
        Me.cmnCMFileAssocDel.Text = "&Delete"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lstAssociation)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.DockPadding.Bottom = 1
        Me.pnlTop.DockPadding.Left = 5
        Me.pnlTop.DockPadding.Right = 5
        Me.pnlTop.DockPadding.Top = 5
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(616, 383)
        Me.pnlTop.TabIndex = 0
        '
        'lstAssociation
        '
        Me.lstAssociation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader9})
        Me.lstAssociation.ContextMenu = Me.cmnCMFileAssoc
        Me.lstAssociation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAssociation.FullRowSelect = True
        Me.lstAssociation.HideSelection = False
        Me.lstAssociation.LargeImageList = Me.imlAssoc
        Me.lstAssociation.Location = New System.Drawing.Point(5, 5)
        Me.lstAssociation.MultiSelect = False
        Me.lstAssociation.Name = "lstAssociation"
        Me.lstAssociation.Size = New System.Drawing.Size(606, 377)
        Me.lstAssociation.SmallImageList = Me.imlAssoc
        Me.lstAssociation.TabIndex = 0
        Me.lstAssociation.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Description"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "File Types"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Transfer Mode"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Priority"
        '
        'frmAssociationManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 421)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmAssociationManager"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Transfer Types"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
