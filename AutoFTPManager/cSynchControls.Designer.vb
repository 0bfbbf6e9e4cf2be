Namespace AutoFTPManager
Partial Class cSynchControls
    Inherits System.Windows.Forms.Control

    Private WithEvents pnlSynchMain As System.Windows.Forms.Panel
    Private WithEvents pnlSynchTop As System.Windows.Forms.Panel
    Private WithEvents pnlSynchBottom As System.Windows.Forms.Panel
    Private WithEvents pnlSynchStatus As System.Windows.Forms.Panel
    Private WithEvents sbPanel1 As System.Windows.Forms.StatusBarPanel
    Private WithEvents sbPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents chSynchQ2 As System.Windows.Forms.ColumnHeader
    Private WithEvents sbPanel3 As System.Windows.Forms.StatusBarPanel
    Private WithEvents sbPanel4 As System.Windows.Forms.StatusBarPanel
    Private WithEvents stbSynch As System.Windows.Forms.StatusBar
    Private WithEvents lstSynchQueue As System.Windows.Forms.ListView
    Private WithEvents lstSynchLog As System.Windows.Forms.ListView
    Private WithEvents spltSynchHorizontal As System.Windows.Forms.Splitter
    Private WithEvents lblsynchhelp As System.Windows.Forms.Label
    Friend WithEvents chSynchLog1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSynchLog2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSynchQ3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSynchQ1 As System.Windows.Forms.ColumnHeader
    Private WithEvents lblQueueHeading As System.Windows.Forms.Label
    Private WithEvents lblLogHeading As System.Windows.Forms.Label
    Private WithEvents pnlButton As System.Windows.Forms.Panel
    Private WithEvents btnsynch As System.Windows.Forms.Button
    Private WithEvents btnStopSynch As System.Windows.Forms.Button
    Friend WithEvents chSynchQ4 As System.Windows.Forms.ColumnHeader

    Public Overloads Sub Dispose()
        MyBase.Dispose(True)
        DisposeObjects()
        DisposeControls()
    End Sub

    Private Sub InitializeComponent()
        Me.pnlSynchTop = New System.Windows.Forms.Panel
        Me.pnlSynchBottom = New System.Windows.Forms.Panel
        Me.pnlSynchStatus = New System.Windows.Forms.Panel
        Me.spltSynchHorizontal = New System.Windows.Forms.Splitter
        Me.lblLogHeading = New System.Windows.Forms.Label
        Me.lstSynchLog = New System.Windows.Forms.ListView
        Me.lstSynchQueue = New System.Windows.Forms.ListView
        Me.lblQueueHeading = New System.Windows.Forms.Label
        Me.stbSynch = New System.Windows.Forms.StatusBar
        Me.sbPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.sbPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.sbPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.chSynchQ1 = New System.Windows.Forms.ColumnHeader
        Me.chSynchQ2 = New System.Windows.Forms.ColumnHeader
        Me.chSynchLog1 = New System.Windows.Forms.ColumnHeader
        Me.chSynchLog2 = New System.Windows.Forms.ColumnHeader
        Me.chSynchQ3 = New System.Windows.Forms.ColumnHeader
        Me.chSynchQ4 = New System.Windows.Forms.ColumnHeader
        Me.lblsynchhelp = New System.Windows.Forms.Label
        Me.pnlButton = New System.Windows.Forms.Panel
        Me.btnsynch = New System.Windows.Forms.Button
        Me.btnStopSynch = New System.Windows.Forms.Button
        Me.pnlButton.SuspendLayout()
        Me.pnlSynchTop.SuspendLayout()
        Me.pnlSynchBottom.SuspendLayout()
        Me.pnlSynchStatus.SuspendLayout()
        CType(Me.sbPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'pnlButton
        '
        Me.pnlButton.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnStopSynch, Me.btnsynch, Me.lblsynchhelp})
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButton.Location = New System.Drawing.Point(0, 200)
        Me.pnlButton.Size = New System.Drawing.Size(700, 40)
        Me.pnlButton.Name = "pnlbutton"
        Me.pnlButton.TabIndex = 3
        '
        'btnsynch
        '
        Me.btnsynch.Enabled = False
        Me.btnsynch.Location = New System.Drawing.Point(500, 10)
        Me.btnsynch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsynch.Name = "btnsynch"
        Me.btnsynch.Size = New System.Drawing.Size(150, 25)
        Me.btnsynch.Width = Me.btnsynch.Width / (TwipsPerPixelX / 15)
        Me.btnsynch.TabIndex = 11
        Me.btnsynch.Text = "&Continue File Transfer"
        '
        'btnStopSynch
        '
        Me.btnStopSynch.Location = New System.Drawing.Point(495, 10)
        Me.btnStopSynch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStopSynch.Name = "btnStopSynch"
        Me.btnStopSynch.Size = New System.Drawing.Size(75, 25)
        Me.btnStopSynch.Width = Me.btnStopSynch.Width / (TwipsPerPixelX / 15)
        Me.btnStopSynch.TabIndex = 11
        Me.btnStopSynch.Text = "&Stop"
        '
        'lblsynchhelp
        '
        Me.lblsynchhelp.BorderStyle = BorderStyle.None
        Me.lblsynchhelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblsynchhelp.Name = "lblsynchhelp"
        Me.lblsynchhelp.Size = New System.Drawing.Size(648, 16)
        Me.lblsynchhelp.Location = New System.Drawing.Point(0, 20)
        Me.lblsynchhelp.TabIndex = 2
        Me.lblsynchhelp.Text = SYNCH_HELP_TEXT
        '
        'pnlSynchTop
        '
        Me.pnlSynchTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.lstSynchLog, Me.lblLogHeading})
        Me.pnlSynchTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSynchTop.Name = "pnlSynchTop"
        Me.pnlSynchTop.Size = New System.Drawing.Size(648, 136)
        Me.pnlSynchTop.TabIndex = 0
        '
        'pnlSynchBottom
        '
        Me.pnlSynchBottom.Controls.AddRange(New System.Windows.Forms.Control() {Me.lstSynchQueue, Me.lblQueueHeading})
        Me.pnlSynchBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSynchBottom.Location = New System.Drawing.Point(0, 136)
        Me.pnlSynchBottom.Name = "pnlSynchBottom"
        Me.pnlSynchBottom.Size = New System.Drawing.Size(648, 365)
        Me.pnlSynchBottom.TabIndex = 1
        '
        'pnlSynchStatus
        '
        Me.pnlSynchStatus.Controls.AddRange(New System.Windows.Forms.Control() {Me.stbSynch})
        Me.pnlSynchStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSynchStatus.Location = New System.Drawing.Point(0, 477)
        Me.pnlSynchStatus.Name = "pnlSynchStatus"
        Me.pnlSynchStatus.Size = New System.Drawing.Size(648, 20)
        Me.pnlSynchStatus.TabIndex = 3
        '
        'spltSynchHorizontal
        '
        Me.spltSynchHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.spltSynchHorizontal.Location = New System.Drawing.Point(0, 136)
        Me.spltSynchHorizontal.Name = "spltSynchHorizontal"
        Me.spltSynchHorizontal.Size = New System.Drawing.Size(648, 3)
        Me.spltSynchHorizontal.TabIndex = 4
        Me.spltSynchHorizontal.TabStop = False
        Me.spltSynchHorizontal.Height = 5
        spltSynchHorizontal.BorderStyle = BorderStyle.None
        '
        'lblLogHeading
        '
        Me.lblLogHeading.BorderStyle = BorderStyle.FixedSingle
        Me.lblLogHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLogHeading.Name = "lblLogHeading"
        Me.lblLogHeading.Size = New System.Drawing.Size(648, 16)
        Me.lblLogHeading.TabIndex = 0
        Me.lblLogHeading.Text = "Automated Transfer Log"
        '
        'lstSynchLog
        '
        Me.lstSynchLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chSynchLog1, Me.chSynchLog2})
        Me.lstSynchLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSynchLog.Location = New System.Drawing.Point(0, 16)
        Me.lstSynchLog.Name = "lstSynchLog"
        Me.lstSynchLog.Size = New System.Drawing.Size(648, 120)
        Me.lstSynchLog.TabIndex = 1
        Me.lstSynchLog.View = System.Windows.Forms.View.Details
        Me.lstSynchLog.GridLines = True
        '
        'lstSynchQueue
        '
        Me.lstSynchQueue.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chSynchQ1, Me.chSynchQ2, Me.chSynchQ3, Me.chSynchQ4})
        Me.lstSynchQueue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSynchQueue.Location = New System.Drawing.Point(0, 16)
        Me.lstSynchQueue.Name = "lstSynchQueue"
        Me.lstSynchQueue.Size = New System.Drawing.Size(648, 349)
        Me.lstSynchQueue.TabIndex = 3
        Me.lstSynchQueue.View = System.Windows.Forms.View.Details
        Me.lstSynchQueue.GridLines = True
        '
        'lblQueueHeading
        '
        Me.lblQueueHeading.BorderStyle = BorderStyle.FixedSingle
        Me.lblQueueHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblQueueHeading.Name = "lblQueueHeading"
        Me.lblQueueHeading.Size = New System.Drawing.Size(648, 16)
        Me.lblQueueHeading.TabIndex = 2
        Me.lblQueueHeading.Text = "Automated Transfer Queue"
        '
        'stbSynch
        '
        Me.stbSynch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.stbSynch.Name = "stbSynch"
        Me.stbSynch.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbPanel1, Me.sbPanel2, Me.sbPanel3})
        Me.stbSynch.ShowPanels = True
        Me.stbSynch.Size = New System.Drawing.Size(648, 20)
        Me.stbSynch.SizingGrip = False
        Me.stbSynch.TabIndex = 0
        Me.stbSynch.Text = "stbSynch"
        '
        'sbPanel1
        '
        Me.sbPanel1.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        '
        'chSynchQ1
        '
        Me.chSynchQ1.Text = "File Name"
        '
        'chSynchQ2
        '
        Me.chSynchQ2.Text = "File Compare Summary"
        '
        'chSynchQ3
        '
        Me.chSynchQ3.Text = "Action Rule"
        '
        'chSynchQ4
        '
        Me.chSynchQ4.Text = "Action Completed"
        '
        'chSynchLog1
        '
        Me.chSynchLog1.Text = "File/Folder Name"
        '
        'chSynchLog2
        '
        Me.chSynchLog2.Text = "Comment"
        '
        'cSynchControls
        '
        Me.ClientSize = New System.Drawing.Size(New System.Drawing.Point(m_oTabPage.Width, m_oTabPage.Height))
        Me.pnlSynchMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlSynchBottom, Me.spltSynchHorizontal, Me.pnlSynchTop, Me.pnlButton, Me.pnlSynchStatus})
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlSynchMain})
        Me.pnlSynchTop.ResumeLayout(False)
        Me.pnlSynchBottom.ResumeLayout(False)
        Me.pnlSynchStatus.ResumeLayout(False)
        Me.pnlButton.ResumeLayout(False)
        CType(Me.sbPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
