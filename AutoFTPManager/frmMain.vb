' Builds the main window of the transfer manager around a docking manager. The constructor shows a
' splash form while the main form stays hidden, fills the client area with a multi-document tab
' control, adds a three-panel status bar, and docks a profile tree and a schedule tree together on
' the left. The docking manager is told that the tab control is its inner control and that the
' status bar is its outer control. DefineContentState and DefineControlColors apply the form's
' pane flags and colour scheme to each docked pane as it is created.
#Region "Import Namespaces"

Imports FTPWrapper
Imports System.Data.OleDb
Imports System.IO
Imports System.Threading
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Net.Mail
Imports IxsaZo
Imports Crownwood.Magic.Controls
Imports System.ComponentModel

#End Region

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One mutex shared by every instance of the form, created unnamed and not initially owned.
    ''' </summary>
    Public Shared oSynchMutex As New System.Threading.Mutex

#Region "Declarations"

    Public WithEvents oTimer As New System.Timers.Timer
    Private WithEvents oFrmCleanup As frmRemoteCleanUp
    Private WithEvents OverViewTabPage As Crownwood.Magic.Controls.TabPage
    Private WithEvents pnlOverViewMain As New Panel
    Private WithEvents lstProfile As New ListView
    Private WithEvents lstSchedules As New ListView
    Private oFrmSplash As New frmsplash
    ''' <summary>
    ''' Fires every 10000 milliseconds, that is, every ten seconds.
    ''' </summary>
    Private WithEvents m_Win98Timer As New System.Timers.Timer(10000)
    Private WithEvents lstProfileWndProc As clsLstProfile.SubClassing
    Private components As System.ComponentModel.IContainer
    ' The Schedules pane and the docking window that it shares with the Profiles pane.
    Private cSchedule As Crownwood.Magic.Docking.Content
    Private winContent As Crownwood.Magic.Docking.WindowContent
    Private TrimSpaces As Boolean
    ' Percentage done of the transfer last reported to mBytesArrived.
    Private lLength As Long
    ' Title of the main window and of its message boxes.
    Private Const PROGRAM As String = "Auto FTP Manager"
    ' Scheduler timer interval in milliseconds.
    Private Const cOneMinute As Integer = 60000
    ' Separator of the fields of a task line in the task file.
    Private Const g_SCHDULE_TASK_DELIMITER As String = "?"

#End Region

#Region "Controls Declaration"

    Public WithEvents _manager As New Crownwood.Magic.Docking.DockingManager(Me, Crownwood.Magic.Common.VisualStyle.IDE)
    ''' <summary>
    ''' Raised once for each docked pane the constructor adds, so it ends at 2.
    ''' </summary>
    Private _count As Integer = 0
    ''' <summary>
    ''' Picks the scheme in DefineControlColors: 0 gives system colours, 1 to 3 give fixed colours,
    ''' and any other value leaves the pane's colours unchanged.
    ''' </summary>
    Private _colorIndex As Integer = 0
    Private _allowContextMenu As Boolean = True
    Private _customContextMenu As Boolean = False
    Private _tabsBottom As Boolean = True
    ''' <summary>
    ''' Copied onto each pane by DefineContentState.
    ''' </summary>
    Private _captionBars As Boolean = True
    Private _closeButtons As Boolean = True

    Public WithEvents _filler As New Crownwood.Magic.Controls.TabControl
    Private pnltree As New Panel
    Private pnlSchedule As New Panel
    Public WithEvents trvSchedules As New TreeView
    Public WithEvents trvProfiles As New TreeView()
    Public WithEvents objMainSynchThread As New clsSynchThreading
    Private blogclosed As Boolean = True
    Private bquickstart As Boolean = False
    Private bIsSynchComplete As Boolean = False

    Private iTabIndex As Integer = -1

#End Region

#Region "Form Properties and Methods"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        oFrmSplash.Owner = Me
        ' Keeps the main window hidden while the splash form is up.
        Me.Visible = False
        oFrmSplash.Show()
        ' Pumps pending messages so the splash form paints before the rest of the constructor
        ' runs.
        Application.DoEvents()
        _filler.Appearance = Crownwood.Magic.Controls.TabControl.VisualAppearance.MultiDocument
        _filler.Dock = System.Windows.Forms.DockStyle.Fill
        _filler.Style = Crownwood.Magic.Common.VisualStyle.IDE
        _filler.IDEPixelBorder = False
        Me.Controls.Add(_filler)
        _filler.ImageList = imlTabs
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, False)


        'Add the _filler tabcontrol to the docking manager.
        _manager.InnerControl = _filler

        'Create control and add controls to form
        _statusBar = New StatusBar
        _statusBar.Dock = DockStyle.Bottom
        _statusBar.ShowPanels = True
        _statusBar.SizingGrip = False

        'The StatusBarPanel #1
        Dim panel As New StatusBarPanel
        panel.AutoSize = StatusBarPanelAutoSize.Spring
        ' Shows the date of when the form was built, and nothing shown here refreshes it.
        panel.Text = DateTime.Today.ToLongDateString

        _statusBar.Panels.Add(panel)

        'The StatusBarPanel #2
        Dim panel2 As New StatusBarPanel
        Dim panel3 As New StatusBarPanel
        ' Only the second panel gets a fixed width; the first springs to fill the remaining space.
        panel2.Width = 80

        _statusBar.Panels.Add(panel2)
        _statusBar.Panels.Add(panel3)
        Me.Controls.Add(_statusBar)

        Me.Controls.Add(Panel1)

        'Add the statusbar to the docking manager.
        _manager.OuterControl = _statusBar

        ' add new content
        trvProfiles.ImageList = imlprofile
        ' Root node 0 holds quick-connect profiles and root node 1 holds automated-transfer
        ' profiles, both with image 0.
        trvProfiles.Nodes.Add(New TreeNode("Quick Connect Profiles", 0, 0))
        trvProfiles.Nodes.Add(New TreeNode(AUTOMATED_TRANSFER_PROFILE_NODE_TEXT, 0, 0))
        trvProfiles.Dock = DockStyle.Fill
        pnltree.Controls.Add(trvProfiles)
        ' The pane is titled "Profiles " with a trailing space, and it takes image 0 from the same
        ' list as the tree.
        Dim c As Crownwood.Magic.Docking.Content = _manager.Contents.Add(pnltree, "Profiles ", imlprofile, 0)
        c.DisplaySize = New Size(240, 100)
        _count += 1

        ' OnRTBDisposed has an empty body, so disposing either pane runs no code of this form.
        AddHandler c.Control.Disposed, AddressOf OnRTBDisposed
        AddHandler c.Control.VisibleChanged, AddressOf OnVisibleModeChanged

        ' The two helpers set separate properties, so calling them in the other order, as is done
        ' for the schedule pane, gives the same result.
        DefineContentState(c)
        DefineControlColors(c)

        ' add new content
        trvSchedules.ImageList = imlScheduler
        trvSchedules.Nodes.Add(New TreeNode("Schedules", 0, 0))
        trvSchedules.Dock = DockStyle.Fill
        pnlSchedule.Controls.Add(trvSchedules)
        cSchedule = _manager.Contents.Add(pnlSchedule, "Schedules", imlScheduler, 0)
        _count += 1

        AddHandler cSchedule.Control.Disposed, AddressOf OnRTBDisposed
        AddHandler cSchedule.Control.VisibleChanged, AddressOf OnVisibleModeChanged

        DefineControlColors(cSchedule)
        DefineContentState(cSchedule)

        ' Only the profile pane is docked directly; this creates the left-docked window that the
        ' schedule pane joins on the next line, so both panes share one docked window.
        winContent = _manager.AddContentWithState(c, Crownwood.Magic.Docking.State.DockLeft)
        _manager.AddContentToWindowContent(cSchedule, winContent)

        Me.AddOverViewTab()


        ' Points lstP and lstSc at this form's own profile and schedule list views.
        lstP = lstProfile
        lstSc = lstSchedules
        ' Sizes the toolbar to the panel's width at the moment of construction.
        tlbFileManager.Width = Panel1.Width
        TrimSpaces = True
    End Sub

    ''' <summary>
    ''' Applies the form's caption-bar and close-button flags to one docked pane, and it must be
    ''' called before the pane is docked to take effect at that point.
    ''' </summary>
    Protected Sub DefineContentState(ByVal c As Crownwood.Magic.Docking.Content)
        c.CaptionBar = _captionBars
        c.CloseButton = _closeButtons
    End Sub

    ''' <summary>
    ''' Colours only panes whose control is a Form or a Panel; both panes built in the constructor
    ''' are Panels. With _colorIndex at 0, the example traces to SystemColors.Control as background
    ''' and SystemColors.ControlText as text.
    ''' </summary>
    Protected Sub DefineControlColors(ByVal c As Crownwood.Magic.Docking.Content)
        If TypeOf c.Control Is Form Or TypeOf c.Control Is Panel Then
            Select Case _colorIndex
                Case 0
                    c.Control.BackColor = SystemColors.Control
                    c.Control.ForeColor = SystemColors.ControlText

                Case 1
                    c.Control.BackColor = Color.DarkSlateBlue
                    c.Control.ForeColor = Color.White

                Case 2
                    c.Control.BackColor = Color.Firebrick
                    c.Control.ForeColor = Color.White

                Case 3
                    c.Control.BackColor = Color.PaleGreen
                    c.Control.ForeColor = Color.Black
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Left empty, so the Disposed handlers attached in the constructor do nothing.
    ''' </summary>
    Protected Sub OnRTBDisposed(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Disposes the designer's component container only when called from Dispose(), not from the
    ''' finalizer, and then lets the base form release its own resources.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


#End Region

#Region "Component Form Designer Methods and Properties"
    Friend WithEvents MainMenu1 As MainMenu

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents imlTabs As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem

#End Region

#Region "Profile Tree ContextMenu"

    ''' <summary>
    ''' Menu for the profile tree with items to create, edit and delete a profile and to view or
    ''' clear the error log.
    ''' </summary>
    Friend WithEvents cMenuProfilesTree As ContextMenu
    Friend WithEvents cMnuNewProf As MenuItem
    Friend WithEvents cMnuProfProps As MenuItem
    Friend WithEvents cMnuDelProf As MenuItem
    Friend WithEvents cMnuViewErrorLog As MenuItem 'added to view the error log file
    Friend WithEvents cMnuClearErrorLog As MenuItem

#End Region

#Region "ErrorLog"
#End Region

#Region "Menu"

    ''' <summary>
    ''' Top-level File menu, with a sub-item for profile actions.
    ''' </summary>
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileProfActions As System.Windows.Forms.MenuItem


#End Region

End Class
End Namespace
