Namespace AutoFTPManager
Partial Class frmScheduleManager

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents cmnCMScheduler As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnCMSchedulerNew As System.Windows.Forms.MenuItem
    Friend WithEvents cmnCMSchedulerMod As System.Windows.Forms.MenuItem
    Friend WithEvents cmnCMSchedulerDel As System.Windows.Forms.MenuItem
    Friend WithEvents cmnCMSchedulerDelAll As System.Windows.Forms.MenuItem
    Friend WithEvents cmnCMSchedulerEnable As System.Windows.Forms.MenuItem
    Friend WithEvents imlScheduler As System.Windows.Forms.ImageList
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lstScheduler As System.Windows.Forms.ListView
    Friend WithEvents chTask As System.Windows.Forms.ColumnHeader
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chState As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPrevLaunch As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFollowLaunch As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmnCMDisableTask As System.Windows.Forms.MenuItem
    Friend WithEvents btnDeleteAll As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmScheduleManager))
        Me.cmnCMScheduler = New System.Windows.Forms.ContextMenu
        Me.cmnCMSchedulerNew = New System.Windows.Forms.MenuItem
        Me.cmnCMSchedulerMod = New System.Windows.Forms.MenuItem
        Me.cmnCMSchedulerDel = New System.Windows.Forms.MenuItem
        Me.cmnCMSchedulerDelAll = New System.Windows.Forms.MenuItem
        Me.cmnCMSchedulerEnable = New System.Windows.Forms.MenuItem
        Me.cmnCMDisableTask = New System.Windows.Forms.MenuItem
        Me.imlScheduler = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnDeleteAll = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lstScheduler = New System.Windows.Forms.ListView
        Me.chTask = New System.Windows.Forms.ColumnHeader
        Me.chType = New System.Windows.Forms.ColumnHeader
        Me.chState = New System.Windows.Forms.ColumnHeader
        Me.chPrevLaunch = New System.Windows.Forms.ColumnHeader
        Me.chFollowLaunch = New System.Windows.Forms.ColumnHeader
        Me.chStatus = New System.Windows.Forms.ColumnHeader
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmnCMScheduler
        '
        Me.cmnCMScheduler.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnCMSchedulerNew, Me.cmnCMSchedulerMod, Me.cmnCMSchedulerDel, Me.cmnCMSchedulerDelAll, Me.cmnCMSchedulerEnable, Me.cmnCMDisableTask})
        '
        'cmnCMSchedulerNew
        '
        Me.cmnCMSchedulerNew.Index = 0
        Me.cmnCMSchedulerNew.Text = "&Add Task"
        '
        'cmnCMSchedulerMod
        '
        Me.cmnCMSchedulerMod.Index = 1
        Me.cmnCMSchedulerMod.Text = "&Edit Task"
        '
        'cmnCMSchedulerDel
        '
        Me.cmnCMSchedulerDel.Index = 2
        Me.cmnCMSchedulerDel.Text = "&Delete Task"
        '
        'cmnCMSchedulerDelAll
        '
        Me.cmnCMSchedulerDelAll.Index = 3
        Me.cmnCMSchedulerDelAll.Text = "Delete al&l tasks"
        '
        'cmnCMSchedulerEnable
        '
        Me.cmnCMSchedulerEnable.Index = 4
        Me.cmnCMSchedulerEnable.Text = "Enable Scheduler"
        '
        'cmnCMDisableTask
        '
        Me.cmnCMDisableTask.Index = 5
        Me.cmnCMDisableTask.Text = "Disable Task"
        '
        'imlScheduler
        '
        Me.imlScheduler.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlScheduler.ImageStream = CType(resources.GetObject("imlScheduler.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlScheduler.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnDeleteAll)
        Me.pnlBottom.Controls.Add(Me.btnAdd)
        Me.pnlBottom.Controls.Add(Me.btnDelete)
        Me.pnlBottom.Controls.Add(Me.btnEdit)
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.DockPadding.All = 7
        Me.pnlBottom.Location = New System.Drawing.Point(0, 391)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(648, 37)
        Me.pnlBottom.TabIndex = 1
        '
        'btnDeleteAll
        '
        Me.btnDeleteAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAll.Location = New System.Drawing.Point(464, 9)
        Me.btnDeleteAll.Name = "btnDeleteAll"
        Me.btnDeleteAll.Size = New System.Drawing.Size(96, 23)
        Me.btnDeleteAll.TabIndex = 3
        Me.btnDeleteAll.Text = "D&elete All Tasks"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(221, 9)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "&Add Task"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(382, 9)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete Task"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(302, 9)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "&Edit Task"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(567, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "&Close"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lstScheduler)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.DockPadding.Bottom = 1
        Me.pnlTop.DockPadding.Left = 7
        Me.pnlTop.DockPadding.Right = 7
        Me.pnlTop.DockPadding.Top = 7
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(648, 391)
        Me.pnlTop.TabIndex = 0
        '
        'lstScheduler
        '
        Me.lstScheduler.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTask, Me.chType, Me.chState, Me.chPrevLaunch, Me.chFollowLaunch, Me.chStatus})
        Me.lstScheduler.ContextMenu = Me.cmnCMScheduler
        Me.lstScheduler.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstScheduler.FullRowSelect = True
        Me.lstScheduler.HideSelection = False
        Me.lstScheduler.Location = New System.Drawing.Point(7, 7)
        Me.lstScheduler.MultiSelect = False
        Me.lstScheduler.Name = "lstScheduler"
        Me.lstScheduler.Size = New System.Drawing.Size(634, 383)
        Me.lstScheduler.SmallImageList = Me.imlScheduler
        Me.lstScheduler.TabIndex = 0
        Me.lstScheduler.View = System.Windows.Forms.View.Details
        '
        'chTask
        '
        Me.chTask.Text = "Task"
        Me.chTask.Width = 90
        '
        'chType
        '
        Me.chType.Text = "Type"
        Me.chType.Width = 90
        '
        'chState
        '
        Me.chState.Text = "Last State"
        Me.chState.Width = 90
        '
        'chPrevLaunch
        '
        Me.chPrevLaunch.Text = "Previous Launch"
        Me.chPrevLaunch.Width = 135
        '
        'chFollowLaunch
        '
        Me.chFollowLaunch.Text = "Next Launch"
        Me.chFollowLaunch.Width = 129
        '
        'chStatus
        '
        Me.chStatus.Text = "Status"
        Me.chStatus.Width = 88
        '
        'frmScheduleManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 428)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmScheduleManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Task Scheduler"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
