Namespace AutoFTPManager
Partial Class frmIgnore
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmIgnore))
        Me.imlMain = New System.Windows.Forms.ImageList(Me.components)
        Me.cmnIgnoreMain = New System.Windows.Forms.ContextMenu
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuAdd = New System.Windows.Forms.MenuItem
        Me.mnuAddSel = New System.Windows.Forms.MenuItem
        Me.mnuAddSelAll = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuExtAdd = New System.Windows.Forms.MenuItem
        Me.mnuExtAddSel = New System.Windows.Forms.MenuItem
        Me.mnuExtAddSelAll = New System.Windows.Forms.MenuItem
        Me.mnuDelExt = New System.Windows.Forms.MenuItem
        Me.mnuDelExtSel = New System.Windows.Forms.MenuItem
        Me.mnuDelExtAll = New System.Windows.Forms.MenuItem
        Me.mnuDelFile = New System.Windows.Forms.MenuItem
        Me.mnuDelFileSel = New System.Windows.Forms.MenuItem
        Me.mnuDelFileAll = New System.Windows.Forms.MenuItem
        Me.mnuDelFileExtAll = New System.Windows.Forms.MenuItem
        Me.mnuProps = New System.Windows.Forms.MenuItem
        Me.mnuPropsProps = New System.Windows.Forms.MenuItem
        Me.mnuPropsOpen = New System.Windows.Forms.MenuItem
        Me.mnuSelectAll = New System.Windows.Forms.MenuItem
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlExtension = New System.Windows.Forms.Panel
        Me.lstExtIgnore = New System.Windows.Forms.ListView
        Me.chdExtIgnoreName = New System.Windows.Forms.ColumnHeader
        Me.chdExtIgnoreDesc = New System.Windows.Forms.ColumnHeader
        Me.lblExtIgnoreHead = New System.Windows.Forms.Label
        Me.sptHorz = New System.Windows.Forms.Splitter
        Me.pnlFileFolder = New System.Windows.Forms.Panel
        Me.pnlFileIgnoreBottom = New System.Windows.Forms.Panel
        Me.lstFileIgnore = New System.Windows.Forms.ListView
        Me.chdFFName = New System.Windows.Forms.ColumnHeader
        Me.chdFFLocation = New System.Windows.Forms.ColumnHeader
        Me.chdFFFullPath = New System.Windows.Forms.ColumnHeader
        Me.lblFileIgnoreHead = New System.Windows.Forms.Label
        Me.tlbOperation = New System.Windows.Forms.ToolBar
        Me.tbbOperAdd = New System.Windows.Forms.ToolBarButton
        Me.tbbOperDel = New System.Windows.Forms.ToolBarButton
        Me.sptVert = New System.Windows.Forms.Splitter
        Me.pnlList = New System.Windows.Forms.Panel
        Me.trvLocalList = New System.Windows.Forms.TreeView
        Me.llblWait = New System.Windows.Forms.LinkLabel
        Me.lstExtension = New System.Windows.Forms.ListView
        Me.chdExtName = New System.Windows.Forms.ColumnHeader
        Me.chdExtDesc = New System.Windows.Forms.ColumnHeader
        Me.trvList = New System.Windows.Forms.TreeView
        Me.tlbIgnoreType = New System.Windows.Forms.ToolBar
        Me.tbbRemote = New System.Windows.Forms.ToolBarButton
        Me.tbbLocal = New System.Windows.Forms.ToolBarButton
        Me.tbbExt = New System.Windows.Forms.ToolBarButton
        Me.tbbRefresh = New System.Windows.Forms.ToolBarButton
        Me.pnlButtons.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlExtension.SuspendLayout()
        Me.pnlFileFolder.SuspendLayout()
        Me.pnlFileIgnoreBottom.SuspendLayout()
        Me.pnlList.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlMain
        '
        Me.imlMain.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlMain.ImageStream = CType(resources.GetObject("imlMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlMain.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAdd, Me.mnuExtAdd, Me.mnuDelExt, Me.mnuDelFile, Me.mnuProps, Me.mnuSelectAll})
        '
        'mnuAdd
        '
        Me.mnuAdd.Index = 0
        Me.mnuAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddSel, Me.mnuAddSelAll, Me.MenuItem1})
        Me.mnuAdd.Text = "Add"
        Me.mnuAdd.Visible = False
        '
        'mnuAddSel
        '
        Me.mnuAddSel.Index = 0
        Me.mnuAddSel.Text = "Add Selected Item"
        '
        'mnuAddSelAll
        '
        Me.mnuAddSelAll.Index = 1
        Me.mnuAddSelAll.Text = "Add All Checked Items "
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "Expand All"
        '
        'mnuExtAdd
        '
        Me.mnuExtAdd.Index = 1
        Me.mnuExtAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExtAddSel, Me.mnuExtAddSelAll})
        Me.mnuExtAdd.Text = "AddExt"
        Me.mnuExtAdd.Visible = False
        '
        'mnuExtAddSel
        '
        Me.mnuExtAddSel.Index = 0
        Me.mnuExtAddSel.Text = "Add Selected Item"
        '
        'mnuExtAddSelAll
        '
        Me.mnuExtAddSelAll.Index = 1
        Me.mnuExtAddSelAll.Text = "Add All Checked Items"
        '
        'mnuDelExt
        '
        Me.mnuDelExt.Index = 2
        Me.mnuDelExt.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDelExtSel, Me.mnuDelExtAll})
        Me.mnuDelExt.Text = "DelExt"
        Me.mnuDelExt.Visible = False
        '
        'mnuDelExtSel
        '
        Me.mnuDelExtSel.Index = 0
        Me.mnuDelExtSel.Text = "Remove Selected Extension From Ignore List"
        '
        'mnuDelExtAll
        '
        Me.mnuDelExtAll.Index = 1
        Me.mnuDelExtAll.Text = "Remove All Checked Extensions From Ignore List"
        '
        'mnuDelFile
        '
        Me.mnuDelFile.Index = 3
        Me.mnuDelFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDelFileSel, Me.mnuDelFileAll, Me.mnuDelFileExtAll})
        Me.mnuDelFile.Text = "DelFile"
        Me.mnuDelFile.Visible = False
        '
        'mnuDelFileSel
        '
        Me.mnuDelFileSel.Index = 0
        Me.mnuDelFileSel.Text = "Remove Selected File From Ignore List"
        '
        'mnuDelFileAll
        '
        Me.mnuDelFileAll.Index = 1
        Me.mnuDelFileAll.Text = "Remove All Checked Files From Ignore List"
        '
        'mnuDelFileExtAll
        '
        Me.mnuDelFileExtAll.Index = 2
        Me.mnuDelFileExtAll.Text = "Remove Checked Files And Extensions From Ignore List "
        '
        'mnuProps
        '
        Me.mnuProps.Index = 4
        Me.mnuProps.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPropsProps, Me.mnuPropsOpen})
        Me.mnuProps.Text = "Prop"
        Me.mnuProps.Visible = False
        '
        'mnuPropsProps
        '
        Me.mnuPropsProps.Index = 0
        Me.mnuPropsProps.Text = "Properties"
        '
        'mnuPropsOpen
        '
        Me.mnuPropsOpen.Index = 1
        Me.mnuPropsOpen.Text = "Open"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Index = 5
        Me.mnuSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuSelectAll.Text = "Select All"
        Me.mnuSelectAll.Visible = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 391)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(610, 31)
        Me.pnlButtons.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(529, 2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(447, 2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlExtension)
        Me.pnlMain.Controls.Add(Me.sptHorz)
        Me.pnlMain.Controls.Add(Me.pnlFileFolder)
        Me.pnlMain.Controls.Add(Me.sptVert)
        Me.pnlMain.Controls.Add(Me.pnlList)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.DockPadding.All = 5
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(610, 391)
        Me.pnlMain.TabIndex = 3
        '
        'pnlExtension
        '
        Me.pnlExtension.Controls.Add(Me.lstExtIgnore)
        Me.pnlExtension.Controls.Add(Me.lblExtIgnoreHead)
        Me.pnlExtension.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExtension.Location = New System.Drawing.Point(229, 210)
        Me.pnlExtension.Name = "pnlExtension"
        Me.pnlExtension.Size = New System.Drawing.Size(377, 176)
        Me.pnlExtension.TabIndex = 19
        '
        'lstExtIgnore
        '
        Me.lstExtIgnore.AllowDrop = True
        Me.lstExtIgnore.CheckBoxes = True
        Me.lstExtIgnore.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdExtIgnoreName, Me.chdExtIgnoreDesc})
        Me.lstExtIgnore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstExtIgnore.FullRowSelect = True
        Me.lstExtIgnore.HideSelection = False
        Me.lstExtIgnore.Location = New System.Drawing.Point(0, 17)
        Me.lstExtIgnore.Name = "lstExtIgnore"
        Me.lstExtIgnore.Size = New System.Drawing.Size(377, 159)
        Me.lstExtIgnore.SmallImageList = Me.imlMain
        Me.lstExtIgnore.TabIndex = 14
        Me.lstExtIgnore.View = System.Windows.Forms.View.Details
        '
        'chdExtIgnoreName
        '
        Me.chdExtIgnoreName.Text = "Extension"
        Me.chdExtIgnoreName.Width = 70
        '
        'chdExtIgnoreDesc
        '
        Me.chdExtIgnoreDesc.Text = "Description"
        Me.chdExtIgnoreDesc.Width = 150
        '
        'lblExtIgnoreHead
        '
        Me.lblExtIgnoreHead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblExtIgnoreHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblExtIgnoreHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtIgnoreHead.Location = New System.Drawing.Point(0, 0)
        Me.lblExtIgnoreHead.Name = "lblExtIgnoreHead"
        Me.lblExtIgnoreHead.Size = New System.Drawing.Size(377, 17)
        Me.lblExtIgnoreHead.TabIndex = 0
        Me.lblExtIgnoreHead.Text = "Extensions' ignore list"
        '
        'sptHorz
        '
        Me.sptHorz.Dock = System.Windows.Forms.DockStyle.Top
        Me.sptHorz.Location = New System.Drawing.Point(229, 205)
        Me.sptHorz.Name = "sptHorz"
        Me.sptHorz.Size = New System.Drawing.Size(377, 5)
        Me.sptHorz.TabIndex = 18
        Me.sptHorz.TabStop = False
        '
        'pnlFileFolder
        '
        Me.pnlFileFolder.Controls.Add(Me.pnlFileIgnoreBottom)
        Me.pnlFileFolder.Controls.Add(Me.tlbOperation)
        Me.pnlFileFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFileFolder.Location = New System.Drawing.Point(229, 5)
        Me.pnlFileFolder.Name = "pnlFileFolder"
        Me.pnlFileFolder.Size = New System.Drawing.Size(377, 200)
        Me.pnlFileFolder.TabIndex = 17
        '
        'pnlFileIgnoreBottom
        '
        Me.pnlFileIgnoreBottom.Controls.Add(Me.lstFileIgnore)
        Me.pnlFileIgnoreBottom.Controls.Add(Me.lblFileIgnoreHead)
        Me.pnlFileIgnoreBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFileIgnoreBottom.Location = New System.Drawing.Point(0, 40)
        Me.pnlFileIgnoreBottom.Name = "pnlFileIgnoreBottom"
        Me.pnlFileIgnoreBottom.Size = New System.Drawing.Size(377, 160)
        Me.pnlFileIgnoreBottom.TabIndex = 15
        '
        'lstFileIgnore
        '
        Me.lstFileIgnore.AllowDrop = True
        Me.lstFileIgnore.CheckBoxes = True
        Me.lstFileIgnore.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdFFName, Me.chdFFLocation, Me.chdFFFullPath})
        Me.lstFileIgnore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFileIgnore.FullRowSelect = True
        Me.lstFileIgnore.HideSelection = False
        Me.lstFileIgnore.Location = New System.Drawing.Point(0, 17)
        Me.lstFileIgnore.Name = "lstFileIgnore"
        Me.lstFileIgnore.Size = New System.Drawing.Size(377, 143)
        Me.lstFileIgnore.SmallImageList = Me.imlMain
        Me.lstFileIgnore.TabIndex = 16
        Me.lstFileIgnore.View = System.Windows.Forms.View.Details
        '
        'chdFFName
        '
        Me.chdFFName.Text = "Name"
        Me.chdFFName.Width = 70
        '
        'chdFFLocation
        '
        Me.chdFFLocation.Text = "Location"
        Me.chdFFLocation.Width = 150
        '
        'chdFFFullPath
        '
        Me.chdFFFullPath.Text = "Full Path"
        Me.chdFFFullPath.Width = 160
        '
        'lblFileIgnoreHead
        '
        Me.lblFileIgnoreHead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFileIgnoreHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFileIgnoreHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileIgnoreHead.Location = New System.Drawing.Point(0, 0)
        Me.lblFileIgnoreHead.Name = "lblFileIgnoreHead"
        Me.lblFileIgnoreHead.Size = New System.Drawing.Size(377, 17)
        Me.lblFileIgnoreHead.TabIndex = 0
        Me.lblFileIgnoreHead.Text = "Files' ignore list"
        '
        'tlbOperation
        '
        Me.tlbOperation.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbOperation.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbOperAdd, Me.tbbOperDel})
        Me.tlbOperation.ButtonSize = New System.Drawing.Size(70, 22)
        Me.tlbOperation.Divider = False
        Me.tlbOperation.DropDownArrows = True
        Me.tlbOperation.ImageList = Me.imlMain
        Me.tlbOperation.Location = New System.Drawing.Point(0, 0)
        Me.tlbOperation.Name = "tlbOperation"
        Me.tlbOperation.ShowToolTips = True
        Me.tlbOperation.Size = New System.Drawing.Size(377, 40)
        Me.tlbOperation.TabIndex = 14
        Me.tlbOperation.Wrappable = False
        '
        'tbbOperAdd
        '
        Me.tbbOperAdd.DropDownMenu = Me.cmnIgnoreMain
        Me.tbbOperAdd.ImageIndex = 7
        Me.tbbOperAdd.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbOperAdd.Text = "Add"
        Me.tbbOperAdd.ToolTipText = "Add item(s)"
        '
        'tbbOperDel
        '
        Me.tbbOperDel.DropDownMenu = Me.cmnIgnoreMain
        Me.tbbOperDel.ImageIndex = 6
        Me.tbbOperDel.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbOperDel.Text = "Remove"
        Me.tbbOperDel.ToolTipText = "Remove item(s)"
        '
        'sptVert
        '
        Me.sptVert.Location = New System.Drawing.Point(224, 5)
        Me.sptVert.Name = "sptVert"
        Me.sptVert.Size = New System.Drawing.Size(5, 381)
        Me.sptVert.TabIndex = 16
        Me.sptVert.TabStop = False
        '
        'pnlList
        '
        Me.pnlList.Controls.Add(Me.trvLocalList)
        Me.pnlList.Controls.Add(Me.llblWait)
        Me.pnlList.Controls.Add(Me.lstExtension)
        Me.pnlList.Controls.Add(Me.trvList)
        Me.pnlList.Controls.Add(Me.tlbIgnoreType)
        Me.pnlList.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlList.Location = New System.Drawing.Point(4, 5)
        Me.pnlList.Name = "pnlList"
        Me.pnlList.Size = New System.Drawing.Size(220, 381)
        Me.pnlList.TabIndex = 15
        '
        'trvLocalList
        '
        Me.trvLocalList.AllowDrop = True
        Me.trvLocalList.CheckBoxes = True
        Me.trvLocalList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvLocalList.ImageList = Me.imlMain
        Me.trvLocalList.Location = New System.Drawing.Point(0, 40)
        Me.trvLocalList.Name = "trvLocalList"
        Me.trvLocalList.Size = New System.Drawing.Size(220, 341)
        Me.trvLocalList.TabIndex = 74
        '
        'llblWait
        '
        Me.llblWait.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.llblWait.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.llblWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.llblWait.Location = New System.Drawing.Point(0, 40)
        Me.llblWait.Name = "llblWait"
        Me.llblWait.Size = New System.Drawing.Size(220, 341)
        Me.llblWait.TabIndex = 73
        Me.llblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.llblWait.Visible = False
        '
        'lstExtension
        '
        Me.lstExtension.CheckBoxes = True
        Me.lstExtension.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdExtName, Me.chdExtDesc})
        Me.lstExtension.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstExtension.FullRowSelect = True
        Me.lstExtension.HideSelection = False
        Me.lstExtension.Location = New System.Drawing.Point(0, 40)
        Me.lstExtension.MultiSelect = False
        Me.lstExtension.Name = "lstExtension"
        Me.lstExtension.Size = New System.Drawing.Size(220, 341)
        Me.lstExtension.SmallImageList = Me.imlMain
        Me.lstExtension.TabIndex = 72
        Me.lstExtension.View = System.Windows.Forms.View.Details
        '
        'chdExtName
        '
        Me.chdExtName.Text = "Extension"
        Me.chdExtName.Width = 70
        '
        'chdExtDesc
        '
        Me.chdExtDesc.Text = "Description"
        Me.chdExtDesc.Width = 150
        '
        'trvList
        '
        Me.trvList.CheckBoxes = True
        Me.trvList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvList.ImageList = Me.imlMain
        Me.trvList.Location = New System.Drawing.Point(0, 40)
        Me.trvList.Name = "trvList"
        Me.trvList.Size = New System.Drawing.Size(220, 341)
        Me.trvList.TabIndex = 14
        '
        'tlbIgnoreType
        '
        Me.tlbIgnoreType.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbIgnoreType.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbRemote, Me.tbbLocal, Me.tbbExt, Me.tbbRefresh})
        Me.tlbIgnoreType.ButtonSize = New System.Drawing.Size(30, 22)
        Me.tlbIgnoreType.Divider = False
        Me.tlbIgnoreType.DropDownArrows = True
        Me.tlbIgnoreType.ImageList = Me.imlMain
        Me.tlbIgnoreType.Location = New System.Drawing.Point(0, 0)
        Me.tlbIgnoreType.Name = "tlbIgnoreType"
        Me.tlbIgnoreType.ShowToolTips = True
        Me.tlbIgnoreType.Size = New System.Drawing.Size(220, 40)
        Me.tlbIgnoreType.TabIndex = 9
        Me.tlbIgnoreType.Wrappable = False
        '
        'tbbRemote
        '
        Me.tbbRemote.ImageIndex = 1
        Me.tbbRemote.Text = "Remote"
        Me.tbbRemote.ToolTipText = "Directory listing of remote host"
        '
        'tbbLocal
        '
        Me.tbbLocal.ImageIndex = 0
        Me.tbbLocal.Text = "Local"
        Me.tbbLocal.ToolTipText = "Directory listing of local host"
        '
        'tbbExt
        '
        Me.tbbExt.ImageIndex = 8
        Me.tbbExt.Text = "Extension"
        Me.tbbExt.ToolTipText = "List extensions"
        '
        'tbbRefresh
        '
        Me.tbbRefresh.ImageIndex = 9
        Me.tbbRefresh.Text = "Refresh"
        Me.tbbRefresh.ToolTipText = "Refresh the current listing"
        '
        'frmIgnore
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(610, 443)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlButtons)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Name = "frmIgnore"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ignore List"
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlExtension.ResumeLayout(False)
        Me.pnlFileFolder.ResumeLayout(False)
        Me.pnlFileIgnoreBottom.ResumeLayout(False)
        Me.pnlList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents imlMain As System.Windows.Forms.ImageList
    Friend WithEvents cmnIgnoreMain As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddSel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddSelAll As System.Windows.Forms.MenuItem
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlExtension As System.Windows.Forms.Panel
    Friend WithEvents sptHorz As System.Windows.Forms.Splitter
    Friend WithEvents pnlFileFolder As System.Windows.Forms.Panel
    Friend WithEvents tlbOperation As System.Windows.Forms.ToolBar
    Friend WithEvents sptVert As System.Windows.Forms.Splitter
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents llblWait As System.Windows.Forms.LinkLabel
    Friend WithEvents lstExtension As System.Windows.Forms.ListView
    Friend WithEvents trvList As System.Windows.Forms.TreeView
    Friend WithEvents tbbOperAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbOperDel As System.Windows.Forms.ToolBarButton
    Friend WithEvents chdExtName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdExtDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuExtAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExtAddSel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExtAddSelAll As System.Windows.Forms.MenuItem
    Friend WithEvents tlbIgnoreType As System.Windows.Forms.ToolBar
    Friend WithEvents tbbRemote As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLocal As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbExt As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuDelExt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelExtSel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelExtAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelFileSel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelFileAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelFileExtAll As System.Windows.Forms.MenuItem
    Friend WithEvents trvLocalList As System.Windows.Forms.TreeView
    Friend WithEvents tbbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuProps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPropsProps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPropsOpen As System.Windows.Forms.MenuItem
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents lblExtIgnoreHead As System.Windows.Forms.Label
    Friend WithEvents lstExtIgnore As System.Windows.Forms.ListView
    Friend WithEvents chdExtIgnoreName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdExtIgnoreDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlFileIgnoreBottom As System.Windows.Forms.Panel
    Friend WithEvents lblFileIgnoreHead As System.Windows.Forms.Label
    Friend WithEvents lstFileIgnore As System.Windows.Forms.ListView
    Friend WithEvents chdFFName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdFFLocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdFFFullPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuSelectAll As System.Windows.Forms.MenuItem
End Class
End Namespace
