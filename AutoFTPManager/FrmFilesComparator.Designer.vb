Namespace AutoFTPManager
Partial Class FrmFilesComparator
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader26 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLSize As System.Windows.Forms.Label
    Friend WithEvents lblRSize As System.Windows.Forms.Label
    Friend WithEvents lblLDate As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblRDate As System.Windows.Forms.Label
    Friend WithEvents lbllocsize As System.Windows.Forms.Label
    Friend WithEvents lblLName As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader25 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblRName As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader27 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader28 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanRSize As System.Windows.Forms.Panel
    Friend WithEvents lblremotedate As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LnkLblAbort As System.Windows.Forms.LinkLabel
    Friend WithEvents Tpagedate As System.Windows.Forms.TabControl
    Friend WithEvents lvRname As System.Windows.Forms.ListView
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents panlower As System.Windows.Forms.Panel
    Friend WithEvents LvLName As System.Windows.Forms.ListView
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents TpageName As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Friend WithEvents splitName As System.Windows.Forms.Splitter
    Friend WithEvents lblremotesize As System.Windows.Forms.Label
    Friend WithEvents PanRname As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents panLname As System.Windows.Forms.Panel
    Friend WithEvents panLSize As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TpDate As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents splitdate As System.Windows.Forms.Splitter
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanRDate As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader22 As System.Windows.Forms.ColumnHeader
    Friend WithEvents panok As System.Windows.Forms.Panel
    Friend WithEvents panLdate As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader24 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Tpagesize As System.Windows.Forms.TabPage
    Friend WithEvents splitsize As System.Windows.Forms.Splitter
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvRdate As System.Windows.Forms.ListView
    Friend WithEvents lvLdate As System.Windows.Forms.ListView
    Friend WithEvents lvRsize As System.Windows.Forms.ListView
    Friend WithEvents lvLsize As System.Windows.Forms.ListView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmFilesComparator))
        Me.panlower = New System.Windows.Forms.Panel
        Me.panok = New System.Windows.Forms.Panel
        Me.btnok = New System.Windows.Forms.Button
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.lblremotesize = New System.Windows.Forms.Label
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.lbllocsize = New System.Windows.Forms.Label
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.lblremotedate = New System.Windows.Forms.Label
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.Label8 = New System.Windows.Forms.Label
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader
        Me.TpageName = New System.Windows.Forms.TabPage
        Me.PanRname = New System.Windows.Forms.Panel
        Me.lvRname = New System.Windows.Forms.ListView
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.lblRName = New System.Windows.Forms.Label
        Me.splitName = New System.Windows.Forms.Splitter
        Me.panLname = New System.Windows.Forms.Panel
        Me.LvLName = New System.Windows.Forms.ListView
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lblLName = New System.Windows.Forms.Label
        Me.TpDate = New System.Windows.Forms.TabPage
        Me.PanRDate = New System.Windows.Forms.Panel
        Me.lvRdate = New System.Windows.Forms.ListView
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader22 = New System.Windows.Forms.ColumnHeader
        Me.lblRDate = New System.Windows.Forms.Label
        Me.splitdate = New System.Windows.Forms.Splitter
        Me.panLdate = New System.Windows.Forms.Panel
        Me.lvLdate = New System.Windows.Forms.ListView
        Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader24 = New System.Windows.Forms.ColumnHeader
        Me.lblLDate = New System.Windows.Forms.Label
        Me.Tpagesize = New System.Windows.Forms.TabPage
        Me.PanRSize = New System.Windows.Forms.Panel
        Me.lvRsize = New System.Windows.Forms.ListView
        Me.ColumnHeader25 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader26 = New System.Windows.Forms.ColumnHeader
        Me.lblRSize = New System.Windows.Forms.Label
        Me.splitsize = New System.Windows.Forms.Splitter
        Me.panLSize = New System.Windows.Forms.Panel
        Me.lvLsize = New System.Windows.Forms.ListView
        Me.ColumnHeader27 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader28 = New System.Windows.Forms.ColumnHeader
        Me.lblLSize = New System.Windows.Forms.Label
        Me.Tpagedate = New System.Windows.Forms.TabControl
        Me.LnkLblAbort = New System.Windows.Forms.LinkLabel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New clsSynchThreading.cProgressLabel
        Me.panlower.SuspendLayout()
        Me.panok.SuspendLayout()
        Me.TpageName.SuspendLayout()
        Me.PanRname.SuspendLayout()
        Me.panLname.SuspendLayout()
        Me.TpDate.SuspendLayout()
        Me.PanRDate.SuspendLayout()
        Me.panLdate.SuspendLayout()
        Me.Tpagesize.SuspendLayout()
        Me.PanRSize.SuspendLayout()
        Me.panLSize.SuspendLayout()
        Me.Tpagedate.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panlower
        '
        Me.panlower.Controls.AddRange(New System.Windows.Forms.Control() {Me.panok})
        Me.panlower.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panlower.Location = New System.Drawing.Point(0, 462)
        Me.panlower.Name = "panlower"
        Me.panlower.Size = New System.Drawing.Size(752, 31)
        Me.panlower.TabIndex = 1
        '
        'panok
        '
        Me.panok.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnok})
        Me.panok.Dock = System.Windows.Forms.DockStyle.Right
        Me.panok.Location = New System.Drawing.Point(424, 0)
        Me.panok.Name = "panok"
        Me.panok.Size = New System.Drawing.Size(328, 31)
        Me.panok.TabIndex = 2
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(242, 0)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(80, 24)
        Me.btnok.TabIndex = 1
        Me.btnok.Text = "&Close"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Size"
        Me.ColumnHeader8.Width = 100
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "File Name"
        Me.ColumnHeader7.Width = 100
        '
        'lblremotesize
        '
        Me.lblremotesize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblremotesize.Name = "lblremotesize"
        Me.lblremotesize.Size = New System.Drawing.Size(192, 24)
        Me.lblremotesize.TabIndex = 0
        Me.lblremotesize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Size"
        Me.ColumnHeader6.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "File Name"
        Me.ColumnHeader5.Width = 100
        '
        'lbllocsize
        '
        Me.lbllocsize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllocsize.Name = "lbllocsize"
        Me.lbllocsize.Size = New System.Drawing.Size(200, 24)
        Me.lbllocsize.TabIndex = 0
        Me.lbllocsize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Date/Time"
        Me.ColumnHeader12.Width = 100
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "File Name"
        Me.ColumnHeader11.Width = 100
        '
        'lblremotedate
        '
        Me.lblremotedate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblremotedate.Name = "lblremotedate"
        Me.lblremotedate.Size = New System.Drawing.Size(192, 24)
        Me.lblremotedate.TabIndex = 0
        Me.lblremotedate.Text = "Remote Folder:"
        Me.lblremotedate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Date/Time"
        Me.ColumnHeader10.Width = 100
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "File Name"
        Me.ColumnHeader9.Width = 100
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(200, 24)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Local Folder:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "File Name"
        Me.ColumnHeader17.Width = 66
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "File Size"
        Me.ColumnHeader18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "File Name"
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "File Size"
        Me.ColumnHeader20.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TpageName
        '
        Me.TpageName.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanRname, Me.splitName, Me.panLname})
        Me.TpageName.DockPadding.All = 2
        Me.TpageName.Location = New System.Drawing.Point(4, 22)
        Me.TpageName.Name = "TpageName"
        Me.TpageName.Size = New System.Drawing.Size(730, 422)
        Me.TpageName.TabIndex = 0
        Me.TpageName.Text = "Compare by Name"
        '
        'PanRname
        '
        Me.PanRname.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvRname, Me.lblRName})
        Me.PanRname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanRname.Location = New System.Drawing.Point(151, 2)
        Me.PanRname.Name = "PanRname"
        Me.PanRname.Size = New System.Drawing.Size(577, 418)
        Me.PanRname.TabIndex = 4
        '
        'lvRname
        '
        Me.lvRname.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15, Me.ColumnHeader16})
        Me.lvRname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRname.GridLines = True
        Me.lvRname.Location = New System.Drawing.Point(0, 15)
        Me.lvRname.Name = "lvRname"
        Me.lvRname.Size = New System.Drawing.Size(577, 403)
        Me.lvRname.SmallImageList = Me.imlIcons
        Me.lvRname.TabIndex = 3
        Me.lvRname.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "File Name"
        Me.ColumnHeader15.Width = 200
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "Location"
        Me.ColumnHeader16.Width = 150
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblRName
        '
        Me.lblRName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRName.Name = "lblRName"
        Me.lblRName.Size = New System.Drawing.Size(577, 15)
        Me.lblRName.TabIndex = 1
        Me.lblRName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'splitName
        '
        Me.splitName.Location = New System.Drawing.Point(146, 2)
        Me.splitName.MinSize = 5
        Me.splitName.Name = "splitName"
        Me.splitName.Size = New System.Drawing.Size(5, 418)
        Me.splitName.TabIndex = 6
        Me.splitName.TabStop = False
        '
        'panLname
        '
        Me.panLname.Controls.AddRange(New System.Windows.Forms.Control() {Me.LvLName, Me.lblLName})
        Me.panLname.Dock = System.Windows.Forms.DockStyle.Left
        Me.panLname.Location = New System.Drawing.Point(2, 2)
        Me.panLname.Name = "panLname"
        Me.panLname.Size = New System.Drawing.Size(144, 418)
        Me.panLname.TabIndex = 3
        '
        'LvLName
        '
        Me.LvLName.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader1})
        Me.LvLName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvLName.GridLines = True
        Me.LvLName.Location = New System.Drawing.Point(0, 15)
        Me.LvLName.Name = "LvLName"
        Me.LvLName.Size = New System.Drawing.Size(144, 403)
        Me.LvLName.SmallImageList = Me.imlIcons
        Me.LvLName.TabIndex = 1
        Me.LvLName.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "File Name"
        Me.ColumnHeader13.Width = 200
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Location"
        Me.ColumnHeader14.Width = 150
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Type"
        Me.ColumnHeader1.Width = 0
        '
        'lblLName
        '
        Me.lblLName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLName.Name = "lblLName"
        Me.lblLName.Size = New System.Drawing.Size(144, 15)
        Me.lblLName.TabIndex = 0
        Me.lblLName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TpDate
        '
        Me.TpDate.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanRDate, Me.splitdate, Me.panLdate})
        Me.TpDate.DockPadding.All = 2
        Me.TpDate.Location = New System.Drawing.Point(4, 22)
        Me.TpDate.Name = "TpDate"
        Me.TpDate.Size = New System.Drawing.Size(730, 422)
        Me.TpDate.TabIndex = 1
        Me.TpDate.Text = "Compare by Date"
        '
        'PanRDate
        '
        Me.PanRDate.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvRdate, Me.lblRDate})
        Me.PanRDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanRDate.Location = New System.Drawing.Point(143, 2)
        Me.PanRDate.Name = "PanRDate"
        Me.PanRDate.Size = New System.Drawing.Size(585, 418)
        Me.PanRDate.TabIndex = 6
        '
        'lvRdate
        '
        Me.lvRdate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader21, Me.ColumnHeader22})
        Me.lvRdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRdate.GridLines = True
        Me.lvRdate.Location = New System.Drawing.Point(0, 15)
        Me.lvRdate.Name = "lvRdate"
        Me.lvRdate.Size = New System.Drawing.Size(585, 403)
        Me.lvRdate.SmallImageList = Me.imlIcons
        Me.lvRdate.TabIndex = 3
        Me.lvRdate.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "File Name"
        Me.ColumnHeader21.Width = 200
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "Date"
        Me.ColumnHeader22.Width = 150
        '
        'lblRDate
        '
        Me.lblRDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRDate.Name = "lblRDate"
        Me.lblRDate.Size = New System.Drawing.Size(585, 15)
        Me.lblRDate.TabIndex = 1
        Me.lblRDate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'splitdate
        '
        Me.splitdate.Location = New System.Drawing.Point(138, 2)
        Me.splitdate.MinSize = 5
        Me.splitdate.Name = "splitdate"
        Me.splitdate.Size = New System.Drawing.Size(5, 418)
        Me.splitdate.TabIndex = 7
        Me.splitdate.TabStop = False
        '
        'panLdate
        '
        Me.panLdate.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvLdate, Me.lblLDate})
        Me.panLdate.Dock = System.Windows.Forms.DockStyle.Left
        Me.panLdate.Location = New System.Drawing.Point(2, 2)
        Me.panLdate.Name = "panLdate"
        Me.panLdate.Size = New System.Drawing.Size(136, 418)
        Me.panLdate.TabIndex = 5
        '
        'lvLdate
        '
        Me.lvLdate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader23, Me.ColumnHeader24})
        Me.lvLdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvLdate.GridLines = True
        Me.lvLdate.Location = New System.Drawing.Point(0, 15)
        Me.lvLdate.Name = "lvLdate"
        Me.lvLdate.Size = New System.Drawing.Size(136, 403)
        Me.lvLdate.SmallImageList = Me.imlIcons
        Me.lvLdate.TabIndex = 1
        Me.lvLdate.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "File Name"
        Me.ColumnHeader23.Width = 200
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = "Date"
        Me.ColumnHeader24.Width = 150
        '
        'lblLDate
        '
        Me.lblLDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLDate.Name = "lblLDate"
        Me.lblLDate.Size = New System.Drawing.Size(136, 15)
        Me.lblLDate.TabIndex = 0
        Me.lblLDate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tpagesize
        '
        Me.Tpagesize.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanRSize, Me.splitsize, Me.panLSize})
        Me.Tpagesize.DockPadding.All = 2
        Me.Tpagesize.Location = New System.Drawing.Point(4, 22)
        Me.Tpagesize.Name = "Tpagesize"
        Me.Tpagesize.Size = New System.Drawing.Size(730, 422)
        Me.Tpagesize.TabIndex = 2
        Me.Tpagesize.Text = "Compare by Size"
        '
        'PanRSize
        '
        Me.PanRSize.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvRsize, Me.lblRSize})
        Me.PanRSize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanRSize.Location = New System.Drawing.Point(143, 2)
        Me.PanRSize.Name = "PanRSize"
        Me.PanRSize.Size = New System.Drawing.Size(585, 418)
        Me.PanRSize.TabIndex = 9
        '
        'lvRsize
        '
        Me.lvRsize.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader25, Me.ColumnHeader26})
        Me.lvRsize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRsize.GridLines = True
        Me.lvRsize.Location = New System.Drawing.Point(0, 15)
        Me.lvRsize.Name = "lvRsize"
        Me.lvRsize.Size = New System.Drawing.Size(585, 403)
        Me.lvRsize.SmallImageList = Me.imlIcons
        Me.lvRsize.TabIndex = 3
        Me.lvRsize.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader25
        '
        Me.ColumnHeader25.Text = "File Name"
        Me.ColumnHeader25.Width = 200
        '
        'ColumnHeader26
        '
        Me.ColumnHeader26.Text = "Size"
        Me.ColumnHeader26.Width = 100
        '
        'lblRSize
        '
        Me.lblRSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRSize.Name = "lblRSize"
        Me.lblRSize.Size = New System.Drawing.Size(585, 15)
        Me.lblRSize.TabIndex = 1
        Me.lblRSize.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'splitsize
        '
        Me.splitsize.Location = New System.Drawing.Point(138, 2)
        Me.splitsize.MinSize = 5
        Me.splitsize.Name = "splitsize"
        Me.splitsize.Size = New System.Drawing.Size(5, 418)
        Me.splitsize.TabIndex = 10
        Me.splitsize.TabStop = False
        '
        'panLSize
        '
        Me.panLSize.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvLsize, Me.lblLSize})
        Me.panLSize.Dock = System.Windows.Forms.DockStyle.Left
        Me.panLSize.Location = New System.Drawing.Point(2, 2)
        Me.panLSize.Name = "panLSize"
        Me.panLSize.Size = New System.Drawing.Size(136, 418)
        Me.panLSize.TabIndex = 8
        '
        'lvLsize
        '
        Me.lvLsize.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader27, Me.ColumnHeader28})
        Me.lvLsize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvLsize.GridLines = True
        Me.lvLsize.Location = New System.Drawing.Point(0, 15)
        Me.lvLsize.Name = "lvLsize"
        Me.lvLsize.Size = New System.Drawing.Size(136, 403)
        Me.lvLsize.SmallImageList = Me.imlIcons
        Me.lvLsize.TabIndex = 1
        Me.lvLsize.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader27
        '
        Me.ColumnHeader27.Text = "File Name"
        Me.ColumnHeader27.Width = 200
        '
        'ColumnHeader28
        '
        Me.ColumnHeader28.Text = "Size"
        Me.ColumnHeader28.Width = 100
        '
        'lblLSize
        '
        Me.lblLSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLSize.Name = "lblLSize"
        Me.lblLSize.Size = New System.Drawing.Size(136, 15)
        Me.lblLSize.TabIndex = 0
        Me.lblLSize.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tpagedate
        '
        Me.Tpagedate.Controls.AddRange(New System.Windows.Forms.Control() {Me.TpageName, Me.TpDate, Me.Tpagesize})
        Me.Tpagedate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tpagedate.ItemSize = New System.Drawing.Size(99, 18)
        Me.Tpagedate.Location = New System.Drawing.Point(7, 7)
        Me.Tpagedate.Name = "Tpagedate"
        Me.Tpagedate.SelectedIndex = 0
        Me.Tpagedate.Size = New System.Drawing.Size(738, 448)
        Me.Tpagedate.TabIndex = 2
        '
        'LnkLblAbort
        '
        Me.LnkLblAbort.LinkColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
        Me.LnkLblAbort.Location = New System.Drawing.Point(288, 160)
        Me.LnkLblAbort.Name = "LnkLblAbort"
        Me.LnkLblAbort.Size = New System.Drawing.Size(48, 56)
        Me.LnkLblAbort.TabIndex = 12
        Me.LnkLblAbort.TabStop = True
        Me.LnkLblAbort.Text = "Examining remote contents, Please wait... or click here to Abort"
        Me.LnkLblAbort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LnkLblAbort.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Tpagedate})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.DockPadding.All = 7
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(752, 462)
        Me.Panel1.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(332, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(214, 136)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmFilesComparator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(752, 493)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.LnkLblAbort, Me.Panel1, Me.panlower})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "FrmFilesComparator"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compare Files"
        Me.panlower.ResumeLayout(False)
        Me.panok.ResumeLayout(False)
        Me.TpageName.ResumeLayout(False)
        Me.PanRname.ResumeLayout(False)
        Me.panLname.ResumeLayout(False)
        Me.TpDate.ResumeLayout(False)
        Me.PanRDate.ResumeLayout(False)
        Me.panLdate.ResumeLayout(False)
        Me.Tpagesize.ResumeLayout(False)
        Me.PanRSize.ResumeLayout(False)
        Me.panLSize.ResumeLayout(False)
        Me.Tpagedate.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
