Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileNewProfile = New System.Windows.Forms.MenuItem
        Me.mnuFileQuickConnect = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenWith = New System.Windows.Forms.MenuItem
        Me.MenuItem46 = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActionsSaveLog = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActions = New System.Windows.Forms.MenuItem
        Me.mnuFileUpload = New System.Windows.Forms.MenuItem
        Me.mnuFileDownload = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.mnuFileNewFolder = New System.Windows.Forms.MenuItem
        Me.mnuFileRename = New System.Windows.Forms.MenuItem
        Me.mnuFileDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.mnuFileMUpload = New System.Windows.Forms.MenuItem
        Me.mnuFileMDownload = New System.Windows.Forms.MenuItem
        Me.mnuFileMDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.mnuFileClearAction = New System.Windows.Forms.MenuItem
        Me.mnuFileClearAllMarks = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.mnuToolsFilter = New System.Windows.Forms.MenuItem
        Me.MenuItem30 = New System.Windows.Forms.MenuItem
        Me.mnuToolsApplyActions = New System.Windows.Forms.MenuItem
        Me.MenuItem34 = New System.Windows.Forms.MenuItem
        Me.mnuFileProps = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.mnuFileClose = New System.Windows.Forms.MenuItem
        Me.MenuItem43 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuEditCopy = New System.Windows.Forms.MenuItem
        Me.mnuEditPaste = New System.Windows.Forms.MenuItem
        Me.MenuItem48 = New System.Windows.Forms.MenuItem
        Me.mnuEditSelectAll = New System.Windows.Forms.MenuItem
        Me.mnuEditInvertSelection = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActionsStop = New System.Windows.Forms.MenuItem
        Me.MenuItem47 = New System.Windows.Forms.MenuItem
        Me.MenuItem35 = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewQuickBar = New System.Windows.Forms.MenuItem
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.mnuViewSmallIcons = New System.Windows.Forms.MenuItem
        Me.mnuViewLarge = New System.Windows.Forms.MenuItem
        Me.mnuViewList = New System.Windows.Forms.MenuItem
        Me.mnuViewDetails = New System.Windows.Forms.MenuItem
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.mnuViewGo = New System.Windows.Forms.MenuItem
        Me.mnuViewGoBack = New System.Windows.Forms.MenuItem
        Me.mnuViewGoForward = New System.Windows.Forms.MenuItem
        Me.mnuViewGoOneLevelUp = New System.Windows.Forms.MenuItem
        Me.mnuViewRefresh = New System.Windows.Forms.MenuItem
        Me.MnuProfile = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActionsPreview = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActionsSynchPreview = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActionsSynch = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.mnuViewErrorLog = New System.Windows.Forms.MenuItem
        Me.mnuFileProfActionsErrorLogClear = New System.Windows.Forms.MenuItem
        Me.MenuItem41 = New System.Windows.Forms.MenuItem
        Me.mnuEditProfProps = New System.Windows.Forms.MenuItem
        Me.mnuEditProfDel = New System.Windows.Forms.MenuItem
        Me.Mnuduplicateprofile = New System.Windows.Forms.MenuItem
        Me.MnuConvertAutomationProfile = New System.Windows.Forms.MenuItem
        Me.MenuItem42 = New System.Windows.Forms.MenuItem
        Me.mnuToolsBackup = New System.Windows.Forms.MenuItem
        Me.mnuToolsCleanup = New System.Windows.Forms.MenuItem
        Me.mnuToolsComparator = New System.Windows.Forms.MenuItem
        Me.MnuSchedule = New System.Windows.Forms.MenuItem
        Me.MnuAddTask = New System.Windows.Forms.MenuItem
        Me.MnuSep1 = New System.Windows.Forms.MenuItem
        Me.MnuEditTask = New System.Windows.Forms.MenuItem
        Me.MnuDeletetask = New System.Windows.Forms.MenuItem
        Me.MnuDisable = New System.Windows.Forms.MenuItem
        Me.MnuSep2 = New System.Windows.Forms.MenuItem
        Me.MnuDeleteAll = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuToolsScheduler = New System.Windows.Forms.MenuItem
        Me.mnuToolsEnableScheduler = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.mnuToolsFileAssocs = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.mnuToolsTransferMode = New System.Windows.Forms.MenuItem
        Me.mnuToolsTransferModeAuto = New System.Windows.Forms.MenuItem
        Me.mnuToolsTransferModeASCII = New System.Windows.Forms.MenuItem
        Me.mnuToolsTransferModeBinary = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.mnuToolsAutoNavigation = New System.Windows.Forms.MenuItem
        Me.mnuToolsAutoStart = New System.Windows.Forms.MenuItem
        Me.mnuToolsMinimize = New System.Windows.Forms.MenuItem
        Me.mnuToolsSettings = New System.Windows.Forms.MenuItem
        Me.mnuToolsConvert = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpHelpSection = New System.Windows.Forms.MenuItem
        Me.MnuQuickStart = New System.Windows.Forms.MenuItem
        Me.mnuHelpTutorial = New System.Windows.Forms.MenuItem
        Me.mnuHelpTutAtStartUp = New System.Windows.Forms.MenuItem
        Me.MenuItem45 = New System.Windows.Forms.MenuItem
        Me.mnuHelpRegister = New System.Windows.Forms.MenuItem
        Me.mnuHelpEnterSerial = New System.Windows.Forms.MenuItem
        Me.mnuRegSep = New System.Windows.Forms.MenuItem
        Me.mnuOnlineR = New System.Windows.Forms.MenuItem
        Me.mnuHelpSupportForums = New System.Windows.Forms.MenuItem
        Me.mnucontacttechsupport = New System.Windows.Forms.MenuItem
        Me.mnuHelpNewsLetter = New System.Windows.Forms.MenuItem
        Me.mnuHelpNewVersion = New System.Windows.Forms.MenuItem
        Me.MenuItem55 = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.MenuItem57 = New System.Windows.Forms.MenuItem
        Me.mnuSysTrayRestore = New System.Windows.Forms.MenuItem
        Me.mnuSysTrayExit = New System.Windows.Forms.MenuItem
        Me.mnuFMFile = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.mnuFMView = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.mnuFMFTools = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuFMHelp = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbNewProfile = New System.Windows.Forms.ToolBarButton
        Me.tbQuickConnect = New System.Windows.Forms.ToolBarButton
        Me.tbSynchronize = New System.Windows.Forms.ToolBarButton
        Me.tbFileManager = New System.Windows.Forms.ToolBarButton
        Me.tbStop = New System.Windows.Forms.ToolBarButton
        Me.tbComparator = New System.Windows.Forms.ToolBarButton
        Me.tbBackup = New System.Windows.Forms.ToolBarButton
        Me.tbScheduler = New System.Windows.Forms.ToolBarButton
        Me.tbDelProfile = New System.Windows.Forms.ToolBarButton
        Me.tbViewProfile = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.imlTabs = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.cMenuProfilesTree = New System.Windows.Forms.ContextMenu
        Me.cMnuFileManager = New System.Windows.Forms.MenuItem
        Me.cMnuSynchrPreview = New System.Windows.Forms.MenuItem
        Me.cMnuSynchr = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.cMnuProfProps = New System.Windows.Forms.MenuItem
        Me.cMnuDelProf = New System.Windows.Forms.MenuItem
        Me.cMnuConvert = New System.Windows.Forms.MenuItem
        Me.MenuItem51 = New System.Windows.Forms.MenuItem
        Me.cMnuNewProf = New System.Windows.Forms.MenuItem
        Me.cMnuQuickConnect = New System.Windows.Forms.MenuItem
        Me.CMnuDuplicateProfile = New System.Windows.Forms.MenuItem
        Me.CMnuconvertquickconnect = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.cMnuViewErrorLog = New System.Windows.Forms.MenuItem
        Me.cMnuClearErrorLog = New System.Windows.Forms.MenuItem
        Me.MenuItem50 = New System.Windows.Forms.MenuItem
        Me.cMnuBackup = New System.Windows.Forms.MenuItem
        Me.cMnuCleanup = New System.Windows.Forms.MenuItem
        Me.cMnuCompareFiles = New System.Windows.Forms.MenuItem
        Me.SysTrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmnSysTray = New System.Windows.Forms.ContextMenu
        Me.cmnSysTrayRestore = New System.Windows.Forms.MenuItem
        Me.cmnSysTrayExit = New System.Windows.Forms.MenuItem
        Me.imlFileManager = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tlbFileManager = New System.Windows.Forms.ToolBar
        Me.tbBack = New System.Windows.Forms.ToolBarButton
        Me.tbForward = New System.Windows.Forms.ToolBarButton
        Me.tbOneLevelUp = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.tbUpload = New System.Windows.Forms.ToolBarButton
        Me.tbDownload = New System.Windows.Forms.ToolBarButton
        Me.tbDelete = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton
        Me.tbMarkForUpload = New System.Windows.Forms.ToolBarButton
        Me.tbMarkForDownload = New System.Windows.Forms.ToolBarButton
        Me.tbMarkForDelete = New System.Windows.Forms.ToolBarButton
        Me.tbClearMark = New System.Windows.Forms.ToolBarButton
        Me.tbApplyActions = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbViews = New System.Windows.Forms.ToolBarButton
        Me.cmnViewList = New System.Windows.Forms.ContextMenu
        Me.cmnuFMLarge = New System.Windows.Forms.MenuItem
        Me.cmnuFMSmall = New System.Windows.Forms.MenuItem
        Me.cmnuFMList = New System.Windows.Forms.MenuItem
        Me.cmnuFMDetails = New System.Windows.Forms.MenuItem
        Me.tbFilter = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbTransferMode = New System.Windows.Forms.ToolBarButton
        Me.cmnTransferMode = New System.Windows.Forms.ContextMenu
        Me.cMnuTransferModeAuto = New System.Windows.Forms.MenuItem
        Me.cMnuTransferModeASCII = New System.Windows.Forms.MenuItem
        Me.cMnuTransferModeBinary = New System.Windows.Forms.MenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.imlScheduler = New System.Windows.Forms.ImageList(Me.components)
        Me.CMenuSchedules = New System.Windows.Forms.ContextMenu
        Me.cMnuSAddtask = New System.Windows.Forms.MenuItem
        Me.cMnuSSep1 = New System.Windows.Forms.MenuItem
        Me.cMnuSEdittask = New System.Windows.Forms.MenuItem
        Me.cMnuSDeletetask = New System.Windows.Forms.MenuItem
        Me.cMnuSDisable = New System.Windows.Forms.MenuItem
        Me.cMnuSSep2 = New System.Windows.Forms.MenuItem
        Me.cMnuSDeleteAll = New System.Windows.Forms.MenuItem
        Me.imlprofile = New System.Windows.Forms.ImageList(Me.components)
        Me.imlSynch = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.MnuProfile, Me.MnuSchedule, Me.mnuTools, Me.mnuHelp, Me.MenuItem57, Me.mnuFMFile, Me.mnuFMView, Me.mnuFMFTools, Me.mnuFMHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNewProfile, Me.mnuFileQuickConnect, Me.MenuItem17, Me.mnuFileOpen, Me.mnuFileOpenWith, Me.MenuItem46, Me.mnuFileProfActionsSaveLog, Me.MenuItem13, Me.mnuFileProfActions, Me.mnuFileUpload, Me.mnuFileDownload, Me.MenuItem24, Me.mnuFileNewFolder, Me.mnuFileRename, Me.mnuFileDelete, Me.MenuItem25, Me.mnuFileMUpload, Me.mnuFileMDownload, Me.mnuFileMDelete, Me.MenuItem27, Me.mnuFileClearAction, Me.mnuFileClearAllMarks, Me.MenuItem29, Me.mnuToolsFilter, Me.MenuItem30, Me.mnuToolsApplyActions, Me.MenuItem34, Me.mnuFileProps, Me.MenuItem32, Me.mnuFileClose, Me.MenuItem43, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNewProfile
        '
        Me.mnuFileNewProfile.Index = 0
        Me.mnuFileNewProfile.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuFileNewProfile.Text = "&New Profile..."
        '
        'mnuFileQuickConnect
        '
        Me.mnuFileQuickConnect.Index = 1
        Me.mnuFileQuickConnect.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.mnuFileQuickConnect.Text = "&Quick Connect..."
        Me.mnuFileQuickConnect.Visible = False
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 2
        Me.MenuItem17.Text = "-"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 3
        Me.mnuFileOpen.Text = "&Open"
        '
        'mnuFileOpenWith
        '
        Me.mnuFileOpenWith.Index = 4
        Me.mnuFileOpenWith.Text = "Open &With..."
        '
        'MenuItem46
        '
        Me.MenuItem46.Index = 5
        Me.MenuItem46.Text = "-"
        '
        'mnuFileProfActionsSaveLog
        '
        Me.mnuFileProfActionsSaveLog.Index = 6
        Me.mnuFileProfActionsSaveLog.Text = "Sa&ve Automated Transfer Log"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 7
        Me.MenuItem13.Text = "-"
        '
        'mnuFileProfActions
        '
        Me.mnuFileProfActions.Index = 8
        Me.mnuFileProfActions.Text = "&Profile Actions"
        Me.mnuFileProfActions.Visible = False
        '
        'mnuFileUpload
        '
        Me.mnuFileUpload.Index = 9
        Me.mnuFileUpload.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.mnuFileUpload.Text = "&Upload"
        '
        'mnuFileDownload
        '
        Me.mnuFileDownload.Index = 10
        Me.mnuFileDownload.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuFileDownload.Text = "&Download"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 11
        Me.MenuItem24.Text = "-"
        '
        'mnuFileNewFolder
        '
        Me.mnuFileNewFolder.Index = 12
        Me.mnuFileNewFolder.Text = "New &Folder"
        '
        'mnuFileRename
        '
        Me.mnuFileRename.Index = 13
        Me.mnuFileRename.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.mnuFileRename.Text = "Rena&me"
        '
        'mnuFileDelete
        '
        Me.mnuFileDelete.Index = 14
        Me.mnuFileDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.mnuFileDelete.Text = "Dele&te"
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 15
        Me.MenuItem25.Text = "-"
        '
        'mnuFileMUpload
        '
        Me.mnuFileMUpload.Index = 16
        Me.mnuFileMUpload.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftU
        Me.mnuFileMUpload.Text = "&Mark For Upload"
        '
        'mnuFileMDownload
        '
        Me.mnuFileMDownload.Index = 17
        Me.mnuFileMDownload.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftD
        Me.mnuFileMDownload.Text = "Mar&k For Download"
        '
        'mnuFileMDelete
        '
        Me.mnuFileMDelete.Index = 18
        Me.mnuFileMDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlDel
        Me.mnuFileMDelete.Text = "M&ark For Delete"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 19
        Me.MenuItem27.Text = "-"
        '
        'mnuFileClearAction
        '
        Me.mnuFileClearAction.Index = 20
        Me.mnuFileClearAction.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuFileClearAction.Text = "Cle&ar Mark"
        '
        'mnuFileClearAllMarks
        '
        Me.mnuFileClearAllMarks.Index = 21
        Me.mnuFileClearAllMarks.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftR
        Me.mnuFileClearAllMarks.Text = "Clear All Marks"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 22
        Me.MenuItem29.Text = "-"
        '
        'mnuToolsFilter
        '
        Me.mnuToolsFilter.Index = 23
        Me.mnuToolsFilter.Text = "Filter..."
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 24
        Me.MenuItem30.Text = "-"
        '
        'mnuToolsApplyActions
        '
        Me.mnuToolsApplyActions.Index = 25
        Me.mnuToolsApplyActions.Text = "Start T&ransfer"
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 26
        Me.MenuItem34.Text = "-"
        '
        'mnuFileProps
        '
        Me.mnuFileProps.Index = 27
        Me.mnuFileProps.Text = "&Properties"
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 28
        Me.MenuItem32.Text = "-"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Index = 29
        Me.mnuFileClose.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuFileClose.Text = "&Close"
        '
        'MenuItem43
        '
        Me.MenuItem43.Index = 30
        Me.MenuItem43.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 31
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditCopy, Me.mnuEditPaste, Me.MenuItem48, Me.mnuEditSelectAll, Me.mnuEditInvertSelection, Me.MenuItem36, Me.mnuFileProfActionsStop, Me.MenuItem47, Me.MenuItem35})
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Index = 0
        Me.mnuEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuEditCopy.Text = "&Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Index = 1
        Me.mnuEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuEditPaste.Text = "&Paste"
        '
        'MenuItem48
        '
        Me.MenuItem48.Index = 2
        Me.MenuItem48.Text = "-"
        '
        'mnuEditSelectAll
        '
        Me.mnuEditSelectAll.Index = 3
        Me.mnuEditSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuEditSelectAll.Text = "Select &All"
        '
        'mnuEditInvertSelection
        '
        Me.mnuEditInvertSelection.Index = 4
        Me.mnuEditInvertSelection.Text = "&Invert Selection"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 5
        Me.MenuItem36.Text = "-"
        '
        'mnuFileProfActionsStop
        '
        Me.mnuFileProfActionsStop.Index = 6
        Me.mnuFileProfActionsStop.Text = "St&op"
        '
        'MenuItem47
        '
        Me.MenuItem47.Index = 7
        Me.MenuItem47.Text = "-"
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 8
        Me.MenuItem35.Text = "Clear All Logs"
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewQuickBar, Me.MenuItem33, Me.mnuViewSmallIcons, Me.mnuViewLarge, Me.mnuViewList, Me.mnuViewDetails, Me.MenuItem38, Me.mnuViewGo, Me.mnuViewRefresh})
        Me.mnuView.Text = "&View"
        '
        'mnuViewQuickBar
        '
        Me.mnuViewQuickBar.Checked = True
        Me.mnuViewQuickBar.Index = 0
        Me.mnuViewQuickBar.Text = "Profiles And Schedules"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 1
        Me.MenuItem33.Text = "-"
        '
        'mnuViewSmallIcons
        '
        Me.mnuViewSmallIcons.Index = 2
        Me.mnuViewSmallIcons.RadioCheck = True
        Me.mnuViewSmallIcons.Text = "Small Icons"
        Me.mnuViewSmallIcons.Visible = False
        '
        'mnuViewLarge
        '
        Me.mnuViewLarge.Index = 3
        Me.mnuViewLarge.RadioCheck = True
        Me.mnuViewLarge.Text = "Large Icons"
        '
        'mnuViewList
        '
        Me.mnuViewList.Index = 4
        Me.mnuViewList.RadioCheck = True
        Me.mnuViewList.Text = "List"
        '
        'mnuViewDetails
        '
        Me.mnuViewDetails.Index = 5
        Me.mnuViewDetails.RadioCheck = True
        Me.mnuViewDetails.Text = "Details"
        '
        'MenuItem38
        '
        Me.MenuItem38.Index = 6
        Me.MenuItem38.Text = "-"
        '
        'mnuViewGo
        '
        Me.mnuViewGo.Index = 7
        Me.mnuViewGo.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewGoBack, Me.mnuViewGoForward, Me.mnuViewGoOneLevelUp})
        Me.mnuViewGo.Text = "Go To"
        '
        'mnuViewGoBack
        '
        Me.mnuViewGoBack.Index = 0
        Me.mnuViewGoBack.Text = "Back"
        '
        'mnuViewGoForward
        '
        Me.mnuViewGoForward.Index = 1
        Me.mnuViewGoForward.Text = "Forward"
        '
        'mnuViewGoOneLevelUp
        '
        Me.mnuViewGoOneLevelUp.Index = 2
        Me.mnuViewGoOneLevelUp.Text = "One Level Up"
        '
        'mnuViewRefresh
        '
        Me.mnuViewRefresh.Index = 8
        Me.mnuViewRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mnuViewRefresh.Text = "&Refresh"
        '
        'MnuProfile
        '
        Me.MnuProfile.Index = 3
        Me.MnuProfile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileProfActionsPreview, Me.mnuFileProfActionsSynchPreview, Me.mnuFileProfActionsSynch, Me.MenuItem39, Me.mnuViewErrorLog, Me.mnuFileProfActionsErrorLogClear, Me.MenuItem41, Me.mnuEditProfProps, Me.mnuEditProfDel, Me.Mnuduplicateprofile, Me.MnuConvertAutomationProfile, Me.MenuItem42, Me.mnuToolsBackup, Me.mnuToolsCleanup, Me.mnuToolsComparator})
        Me.MnuProfile.Text = "&Profile"
        '
        'mnuFileProfActionsPreview
        '
        Me.mnuFileProfActionsPreview.Index = 0
        Me.mnuFileProfActionsPreview.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnuFileProfActionsPreview.Text = "&File Manager "
        '
        'mnuFileProfActionsSynchPreview
        '
        Me.mnuFileProfActionsSynchPreview.Index = 1
        Me.mnuFileProfActionsSynchPreview.Text = "&Preview Synchronization"
        Me.mnuFileProfActionsSynchPreview.Visible = False
        '
        'mnuFileProfActionsSynch
        '
        Me.mnuFileProfActionsSynch.Index = 2
        Me.mnuFileProfActionsSynch.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFileProfActionsSynch.Text = "Aut&omated Transfer"
        '
        'MenuItem39
        '
        Me.MenuItem39.Index = 3
        Me.MenuItem39.Text = "-"
        '
        'mnuViewErrorLog
        '
        Me.mnuViewErrorLog.Index = 4
        Me.mnuViewErrorLog.Text = "Show Log"
        '
        'mnuFileProfActionsErrorLogClear
        '
        Me.mnuFileProfActionsErrorLogClear.Index = 5
        Me.mnuFileProfActionsErrorLogClear.Text = "Clear Log"
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 6
        Me.MenuItem41.Text = "-"
        '
        'mnuEditProfProps
        '
        Me.mnuEditProfProps.Index = 7
        Me.mnuEditProfProps.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.mnuEditProfProps.Text = "Edit Prope&rties..."
        '
        'mnuEditProfDel
        '
        Me.mnuEditProfDel.Index = 8
        Me.mnuEditProfDel.Text = "&Delete Profile"
        '
        'Mnuduplicateprofile
        '
        Me.Mnuduplicateprofile.Index = 9
        Me.Mnuduplicateprofile.Text = "D&uplicate Profile..."
        '
        'MnuConvertAutomationProfile
        '
        Me.MnuConvertAutomationProfile.Index = 10
        Me.MnuConvertAutomationProfile.Text = "Convert To Automated Transfer Profile..."
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 11
        Me.MenuItem42.Text = "-"
        '
        'mnuToolsBackup
        '
        Me.mnuToolsBackup.Index = 12
        Me.mnuToolsBackup.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        Me.mnuToolsBackup.Text = "&Backup And Restore..."
        '
        'mnuToolsCleanup
        '
        Me.mnuToolsCleanup.Index = 13
        Me.mnuToolsCleanup.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mnuToolsCleanup.Text = "C&leanup..."
        Me.mnuToolsCleanup.Visible = False
        '
        'mnuToolsComparator
        '
        Me.mnuToolsComparator.Index = 14
        Me.mnuToolsComparator.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.mnuToolsComparator.Text = "Co&mpare Files..."
        Me.mnuToolsComparator.Visible = False
        '
        'MnuSchedule
        '
        Me.MnuSchedule.Index = 4
        Me.MnuSchedule.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAddTask, Me.MnuSep1, Me.MnuEditTask, Me.MnuDeletetask, Me.MnuDisable, Me.MnuSep2, Me.MnuDeleteAll})
        Me.MnuSchedule.Text = "&Schedule"
        '
        'MnuAddTask
        '
        Me.MnuAddTask.Index = 0
        Me.MnuAddTask.Text = "&Add Task..."
        '
        'MnuSep1
        '
        Me.MnuSep1.Index = 1
        Me.MnuSep1.Text = "-"
        '
        'MnuEditTask
        '
        Me.MnuEditTask.Index = 2
        Me.MnuEditTask.Text = "&Edit Task..."
        '
        'MnuDeletetask
        '
        Me.MnuDeletetask.Index = 3
        Me.MnuDeletetask.Text = "&Delete Task"
        '
        'MnuDisable
        '
        Me.MnuDisable.Index = 4
        Me.MnuDisable.Text = "Di&sable Task"
        '
        'MnuSep2
        '
        Me.MnuSep2.Index = 5
        Me.MnuSep2.Text = "-"
        '
        'MnuDeleteAll
        '
        Me.MnuDeleteAll.Index = 6
        Me.MnuDeleteAll.Text = "De&lete All Tasks"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 5
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsScheduler, Me.mnuToolsEnableScheduler, Me.MenuItem26, Me.mnuToolsFileAssocs, Me.MenuItem31, Me.mnuToolsTransferMode, Me.MenuItem28, Me.mnuToolsSettings, Me.mnuToolsConvert})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsScheduler
        '
        Me.mnuToolsScheduler.Index = 0
        Me.mnuToolsScheduler.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuToolsScheduler.Text = "Task S&cheduler..."
        Me.mnuToolsScheduler.Visible = False
        '
        'mnuToolsEnableScheduler
        '
        Me.mnuToolsEnableScheduler.Index = 1
        Me.mnuToolsEnableScheduler.Text = "&Enable Scheduler"
        Me.mnuToolsEnableScheduler.Visible = False
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 2
        Me.MenuItem26.Text = "-"
        Me.MenuItem26.Visible = False
        '
        'mnuToolsFileAssocs
        '
        Me.mnuToolsFileAssocs.Index = 3
        Me.mnuToolsFileAssocs.Text = "&File Transfer Types"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 4
        Me.MenuItem31.Text = "-"
        '
        'mnuToolsTransferMode
        '
        Me.mnuToolsTransferMode.Index = 5
        Me.mnuToolsTransferMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsTransferModeAuto, Me.mnuToolsTransferModeASCII, Me.mnuToolsTransferModeBinary})
        Me.mnuToolsTransferMode.Text = "Transfer Mode"
        '
        'mnuToolsTransferModeAuto
        '
        Me.mnuToolsTransferModeAuto.Index = 0
        Me.mnuToolsTransferModeAuto.RadioCheck = True
        Me.mnuToolsTransferModeAuto.Text = "Auto"
        '
        'mnuToolsTransferModeASCII
        '
        Me.mnuToolsTransferModeASCII.Index = 1
        Me.mnuToolsTransferModeASCII.RadioCheck = True
        Me.mnuToolsTransferModeASCII.Text = "ASCII"
        '
        'mnuToolsTransferModeBinary
        '
        Me.mnuToolsTransferModeBinary.Index = 2
        Me.mnuToolsTransferModeBinary.RadioCheck = True
        Me.mnuToolsTransferModeBinary.Text = "Binary"
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 6
        Me.MenuItem28.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsAutoNavigation, Me.mnuToolsAutoStart, Me.mnuToolsMinimize})
        Me.MenuItem28.Text = "Options"
        Me.MenuItem28.Visible = False
        '
        'mnuToolsAutoNavigation
        '
        Me.mnuToolsAutoNavigation.Index = 0
        Me.mnuToolsAutoNavigation.Text = "Automatic &Navigation"
        '
        'mnuToolsAutoStart
        '
        Me.mnuToolsAutoStart.Index = 1
        Me.mnuToolsAutoStart.Text = "&Autostart with Windows"
        '
        'mnuToolsMinimize
        '
        Me.mnuToolsMinimize.Index = 2
        Me.mnuToolsMinimize.Text = "&Run in Background"
        '
        'mnuToolsSettings
        '
        Me.mnuToolsSettings.Index = 7
        Me.mnuToolsSettings.Text = "&Settings..."
        '
        'mnuToolsConvert
        '
        Me.mnuToolsConvert.Index = 8
        Me.mnuToolsConvert.Text = "&Convert to Automation Profile..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 6
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpHelpSection, Me.MnuQuickStart, Me.mnuHelpTutorial, Me.mnuHelpTutAtStartUp, Me.MenuItem45, Me.mnuHelpRegister, Me.mnuHelpEnterSerial, Me.mnuRegSep, Me.mnuOnlineR, Me.mnuHelpSupportForums, Me.mnucontacttechsupport, Me.mnuHelpNewsLetter, Me.mnuHelpNewVersion, Me.MenuItem55, Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpHelpSection
        '
        Me.mnuHelpHelpSection.Index = 0
        Me.mnuHelpHelpSection.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuHelpHelpSection.Text = "Auto FTP Manager &Help..."
        '
        'MnuQuickStart
        '
        Me.MnuQuickStart.Index = 1
        Me.MnuQuickStart.Text = "&Quick Start"
        '
        'mnuHelpTutorial
        '
        Me.mnuHelpTutorial.Index = 2
        Me.mnuHelpTutorial.Text = "Tutorial"
        '
        'mnuHelpTutAtStartUp
        '
        Me.mnuHelpTutAtStartUp.Index = 3
        Me.mnuHelpTutAtStartUp.Text = "Show Tutorial at Startu&p"
        Me.mnuHelpTutAtStartUp.Visible = False
        '
        'MenuItem45
        '
        Me.MenuItem45.Index = 4
        Me.MenuItem45.Text = "-"
        '
        'mnuHelpRegister
        '
        Me.mnuHelpRegister.Index = 5
        Me.mnuHelpRegister.Text = "Re&gister Auto FTP Manager..."
        '
        'mnuHelpEnterSerial
        '
        Me.mnuHelpEnterSerial.Index = 6
        Me.mnuHelpEnterSerial.Text = "&Enter Serial Number..."
        '
        'mnuRegSep
        '
        Me.mnuRegSep.Index = 7
        Me.mnuRegSep.Text = "-"
        '
        'mnuOnlineR
        '
        Me.mnuOnlineR.Index = 8
        Me.mnuOnlineR.Text = "&Online Resources..."
        '
        'mnuHelpSupportForums
        '
        Me.mnuHelpSupportForums.Index = 9
        Me.mnuHelpSupportForums.Text = "Support Forums..."
        '
        'mnucontacttechsupport
        '
        Me.mnucontacttechsupport.Index = 10
        Me.mnucontacttechsupport.Text = "Contact Technical Support..."
        '
        'mnuHelpNewsLetter
        '
        Me.mnuHelpNewsLetter.Index = 11
        Me.mnuHelpNewsLetter.Text = "Talnevel News&Letter..."
        '
        'mnuHelpNewVersion
        '
        Me.mnuHelpNewVersion.Index = 12
        Me.mnuHelpNewVersion.Text = "&Check For Upgrade..."
        '
        'MenuItem55
        '
        Me.MenuItem55.Index = 13
        Me.MenuItem55.Text = "-"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 14
        Me.mnuHelpAbout.Text = "A&bout Auto FTP Manager"
        '
        'MenuItem57
        '
        Me.MenuItem57.Index = 7
        Me.MenuItem57.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSysTrayRestore, Me.mnuSysTrayExit})
        Me.MenuItem57.Text = "System Tray"
        Me.MenuItem57.Visible = False
        '
        'mnuSysTrayRestore
        '
        Me.mnuSysTrayRestore.Index = 0
        Me.mnuSysTrayRestore.Text = "&Restore"
        '
        'mnuSysTrayExit
        '
        Me.mnuSysTrayExit.Index = 1
        Me.mnuSysTrayExit.Text = "&Exit"
        '
        'mnuFMFile
        '
        Me.mnuFMFile.Index = 8
        Me.mnuFMFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem5, Me.MenuItem22, Me.MenuItem21})
        Me.mnuFMFile.Text = "File"
        Me.mnuFMFile.Visible = False
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Upload"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&Download"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "D&elete"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "C&lear Action"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 4
        Me.MenuItem22.Text = "-"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 5
        Me.MenuItem21.Text = "P&roperties"
        '
        'mnuFMView
        '
        Me.mnuFMView.Index = 9
        Me.mnuFMView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9, Me.MenuItem10, Me.MenuItem11, Me.MenuItem12, Me.MenuItem23, Me.MenuItem16})
        Me.mnuFMView.Text = "View"
        Me.mnuFMView.Visible = False
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 0
        Me.MenuItem9.Text = "Large Icons"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 1
        Me.MenuItem10.Text = "Small Icons"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "List"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 3
        Me.MenuItem12.Text = "Details"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 4
        Me.MenuItem23.Text = "-"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 5
        Me.MenuItem16.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem18, Me.MenuItem19, Me.MenuItem20})
        Me.MenuItem16.Text = "Go To"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 0
        Me.MenuItem18.Text = "Back"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 1
        Me.MenuItem19.Text = "Forward"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 2
        Me.MenuItem20.Text = "One Level Up"
        '
        'mnuFMFTools
        '
        Me.mnuFMFTools.Index = 10
        Me.mnuFMFTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14, Me.MenuItem15, Me.MenuItem1})
        Me.mnuFMFTools.Text = "Tools"
        Me.mnuFMFTools.Visible = False
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 0
        Me.MenuItem14.Text = "Direct Transfer"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 1
        Me.MenuItem15.Text = "Add to Queue"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "Filter"
        '
        'mnuFMHelp
        '
        Me.mnuFMHelp.Index = 11
        Me.mnuFMHelp.Text = "Help"
        Me.mnuFMHelp.Visible = False
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNewProfile, Me.tbQuickConnect, Me.tbSynchronize, Me.tbFileManager, Me.tbStop, Me.tbComparator, Me.tbBackup, Me.tbScheduler, Me.tbDelProfile, Me.tbViewProfile, Me.ToolBarButton7})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(24, 24)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(136, 32)
        Me.ToolBar1.TabIndex = 0
        '
        'tbNewProfile
        '
        Me.tbNewProfile.ImageIndex = 1
        Me.tbNewProfile.ToolTipText = "New Profile"
        '
        'tbQuickConnect
        '
        Me.tbQuickConnect.ImageIndex = 11
        Me.tbQuickConnect.ToolTipText = "New Quick Connect"
        Me.tbQuickConnect.Visible = False
        '
        'tbSynchronize
        '
        Me.tbSynchronize.ImageIndex = 4
        Me.tbSynchronize.ToolTipText = "Automated Transfer"
        '
        'tbFileManager
        '
        Me.tbFileManager.ImageIndex = 5
        Me.tbFileManager.ToolTipText = "File Manager"
        '
        'tbStop
        '
        Me.tbStop.ImageIndex = 10
        Me.tbStop.ToolTipText = "Stop data transfer"
        '
        'tbComparator
        '
        Me.tbComparator.ImageIndex = 6
        Me.tbComparator.ToolTipText = "Compare Local and Remote files "
        Me.tbComparator.Visible = False
        '
        'tbBackup
        '
        Me.tbBackup.ImageIndex = 7
        Me.tbBackup.ToolTipText = "Takes Backup of Remote Site "
        Me.tbBackup.Visible = False
        '
        'tbScheduler
        '
        Me.tbScheduler.ImageIndex = 8
        Me.tbScheduler.ToolTipText = "Schedule operation "
        Me.tbScheduler.Visible = False
        '
        'tbDelProfile
        '
        Me.tbDelProfile.ImageIndex = 3
        Me.tbDelProfile.ToolTipText = "Deletes selected Profile "
        Me.tbDelProfile.Visible = False
        '
        'tbViewProfile
        '
        Me.tbViewProfile.ImageIndex = 2
        Me.tbViewProfile.ToolTipText = "View/Edit Profile properties"
        Me.tbViewProfile.Visible = False
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'imlTabs
        '
        Me.imlTabs.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlTabs.ImageStream = CType(resources.GetObject("imlTabs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTabs.TransparentColor = System.Drawing.Color.Transparent
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem7})
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "Restore"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "Exit"
        '
        'cMenuProfilesTree
        '
        Me.cMenuProfilesTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cMnuFileManager, Me.cMnuSynchrPreview, Me.cMnuSynchr, Me.MenuItem40, Me.cMnuProfProps, Me.cMnuDelProf, Me.cMnuConvert, Me.MenuItem51, Me.cMnuNewProf, Me.cMnuQuickConnect, Me.CMnuDuplicateProfile, Me.CMnuconvertquickconnect, Me.MenuItem8, Me.cMnuViewErrorLog, Me.cMnuClearErrorLog, Me.MenuItem50, Me.cMnuBackup, Me.cMnuCleanup, Me.cMnuCompareFiles})
        '
        'cMnuFileManager
        '
        Me.cMnuFileManager.Index = 0
        Me.cMnuFileManager.Text = "File Manager"
        '
        'cMnuSynchrPreview
        '
        Me.cMnuSynchrPreview.Index = 1
        Me.cMnuSynchrPreview.Text = "&Preview Synchronization"
        Me.cMnuSynchrPreview.Visible = False
        '
        'cMnuSynchr
        '
        Me.cMnuSynchr.Index = 2
        Me.cMnuSynchr.Text = "Automated Transfer"
        '
        'MenuItem40
        '
        Me.MenuItem40.Index = 3
        Me.MenuItem40.Text = "-"
        '
        'cMnuProfProps
        '
        Me.cMnuProfProps.Index = 4
        Me.cMnuProfProps.Text = "Edit Properties..."
        '
        'cMnuDelProf
        '
        Me.cMnuDelProf.Index = 5
        Me.cMnuDelProf.Text = "Delete Profile"
        '
        'cMnuConvert
        '
        Me.cMnuConvert.Index = 6
        Me.cMnuConvert.Text = "Convert to Automated Transfer Profile..."
        '
        'MenuItem51
        '
        Me.MenuItem51.Index = 7
        Me.MenuItem51.Text = "-"
        '
        'cMnuNewProf
        '
        Me.cMnuNewProf.Index = 8
        Me.cMnuNewProf.Text = "New Profile..."
        '
        'cMnuQuickConnect
        '
        Me.cMnuQuickConnect.Index = 9
        Me.cMnuQuickConnect.Text = "New Quick Connect..."
        Me.cMnuQuickConnect.Visible = False
        '
        'CMnuDuplicateProfile
        '
        Me.CMnuDuplicateProfile.Index = 10
        Me.CMnuDuplicateProfile.Text = "Duplicate Profile"
        '
        'CMnuconvertquickconnect
        '
        Me.CMnuconvertquickconnect.Index = 11
        Me.CMnuconvertquickconnect.Text = "Convert To Automated Transfer Profile..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 12
        Me.MenuItem8.Text = "-"
        '
        'cMnuViewErrorLog
        '
        Me.cMnuViewErrorLog.Index = 13
        Me.cMnuViewErrorLog.Text = "Show Log"
        '
        'cMnuClearErrorLog
        '
        Me.cMnuClearErrorLog.Index = 14
        Me.cMnuClearErrorLog.Text = "Clear Log"
        Me.cMnuClearErrorLog.Visible = False
        '
        'MenuItem50
        '
        Me.MenuItem50.Index = 15
        Me.MenuItem50.Text = "-"
        '
        'cMnuBackup
        '
        Me.cMnuBackup.Index = 16
        Me.cMnuBackup.Text = "Backup && Restore..."
        '
        'cMnuCleanup
        '
        Me.cMnuCleanup.Index = 17
        Me.cMnuCleanup.Text = "Cleanup..."
        Me.cMnuCleanup.Visible = False
        '
        'cMnuCompareFiles
        '
        Me.cMnuCompareFiles.Index = 18
        Me.cMnuCompareFiles.Text = "Compare Files..."
        Me.cMnuCompareFiles.Visible = False
        '
        'SysTrayIcon
        '
        Me.SysTrayIcon.ContextMenu = Me.cmnSysTray
        Me.SysTrayIcon.Text = "Auto FTP Manager"
        '
        'cmnSysTray
        '
        Me.cmnSysTray.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnSysTrayRestore, Me.cmnSysTrayExit})
        '
        'cmnSysTrayRestore
        '
        Me.cmnSysTrayRestore.Index = 0
        Me.cmnSysTrayRestore.Text = "&Restore Auto FTP Manager"
        '
        'cmnSysTrayExit
        '
        Me.cmnSysTrayExit.Index = 1
        Me.cmnSysTrayExit.Text = "&Shutdown Auto FTP Manager"
        '
        'imlFileManager
        '
        Me.imlFileManager.ImageSize = New System.Drawing.Size(24, 24)
        Me.imlFileManager.ImageStream = CType(resources.GetObject("imlFileManager.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlFileManager.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tlbFileManager)
        Me.Panel1.Controls.Add(Me.ToolBar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(896, 32)
        Me.Panel1.TabIndex = 1
        '
        'tlbFileManager
        '
        Me.tlbFileManager.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbFileManager.AutoSize = False
        Me.tlbFileManager.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbBack, Me.tbForward, Me.tbOneLevelUp, Me.ToolBarButton6, Me.tbUpload, Me.tbDownload, Me.tbDelete, Me.ToolBarButton10, Me.tbMarkForUpload, Me.tbMarkForDownload, Me.tbMarkForDelete, Me.tbClearMark, Me.tbApplyActions, Me.ToolBarButton8, Me.tbRefresh, Me.tbViews, Me.tbFilter, Me.ToolBarButton1, Me.tbTransferMode})
        Me.tlbFileManager.ButtonSize = New System.Drawing.Size(100, 24)
        Me.tlbFileManager.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbFileManager.DropDownArrows = True
        Me.tlbFileManager.ImageList = Me.imlFileManager
        Me.tlbFileManager.Location = New System.Drawing.Point(136, 0)
        Me.tlbFileManager.Name = "tlbFileManager"
        Me.tlbFileManager.ShowToolTips = True
        Me.tlbFileManager.Size = New System.Drawing.Size(808, 32)
        Me.tlbFileManager.TabIndex = 1
        '
        'tbBack
        '
        Me.tbBack.ImageIndex = 0
        Me.tbBack.ToolTipText = "Back"
        '
        'tbForward
        '
        Me.tbForward.ImageIndex = 1
        Me.tbForward.ToolTipText = "Forward"
        '
        'tbOneLevelUp
        '
        Me.tbOneLevelUp.ImageIndex = 2
        Me.tbOneLevelUp.ToolTipText = "One Level Up"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbUpload
        '
        Me.tbUpload.ImageIndex = 3
        Me.tbUpload.ToolTipText = "Upload selected files"
        '
        'tbDownload
        '
        Me.tbDownload.ImageIndex = 4
        Me.tbDownload.ToolTipText = "Download selected files"
        '
        'tbDelete
        '
        Me.tbDelete.ImageIndex = 5
        Me.tbDelete.ToolTipText = "Delete selected files"
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbMarkForUpload
        '
        Me.tbMarkForUpload.ImageIndex = 9
        Me.tbMarkForUpload.ToolTipText = "Mark selected files for Upload"
        '
        'tbMarkForDownload
        '
        Me.tbMarkForDownload.ImageIndex = 10
        Me.tbMarkForDownload.ToolTipText = "Mark selected files for Download"
        '
        'tbMarkForDelete
        '
        Me.tbMarkForDelete.ImageIndex = 11
        Me.tbMarkForDelete.ToolTipText = "Mark selected files for Delete"
        '
        'tbClearMark
        '
        Me.tbClearMark.ImageIndex = 15
        Me.tbClearMark.ToolTipText = "Clear Mark for selected files"
        '
        'tbApplyActions
        '
        Me.tbApplyActions.ImageIndex = 13
        Me.tbApplyActions.ToolTipText = "Start Data Transfer for marked files"
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 12
        Me.tbRefresh.ToolTipText = "Refresh"
        '
        'tbViews
        '
        Me.tbViews.DropDownMenu = Me.cmnViewList
        Me.tbViews.ImageIndex = 8
        Me.tbViews.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbViews.ToolTipText = "View"
        '
        'cmnViewList
        '
        Me.cmnViewList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuFMLarge, Me.cmnuFMSmall, Me.cmnuFMList, Me.cmnuFMDetails})
        '
        'cmnuFMLarge
        '
        Me.cmnuFMLarge.Index = 0
        Me.cmnuFMLarge.RadioCheck = True
        Me.cmnuFMLarge.Text = "Large Icons"
        '
        'cmnuFMSmall
        '
        Me.cmnuFMSmall.Index = 1
        Me.cmnuFMSmall.Text = "Small Icons"
        Me.cmnuFMSmall.Visible = False
        '
        'cmnuFMList
        '
        Me.cmnuFMList.Index = 2
        Me.cmnuFMList.RadioCheck = True
        Me.cmnuFMList.Text = "List"
        '
        'cmnuFMDetails
        '
        Me.cmnuFMDetails.Index = 3
        Me.cmnuFMDetails.RadioCheck = True
        Me.cmnuFMDetails.Text = "Details"
        '
        'tbFilter
        '
        Me.tbFilter.ImageIndex = 6
        Me.tbFilter.ToolTipText = "File Filter"
        Me.tbFilter.Visible = False
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbTransferMode
        '
        Me.tbTransferMode.DropDownMenu = Me.cmnTransferMode
        Me.tbTransferMode.ImageIndex = 14
        Me.tbTransferMode.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbTransferMode.ToolTipText = "Transfer Mode"
        '
        'cmnTransferMode
        '
        Me.cmnTransferMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cMnuTransferModeAuto, Me.cMnuTransferModeASCII, Me.cMnuTransferModeBinary})
        '
        'cMnuTransferModeAuto
        '
        Me.cMnuTransferModeAuto.Index = 0
        Me.cMnuTransferModeAuto.RadioCheck = True
        Me.cMnuTransferModeAuto.Text = "Auto"
        '
        'cMnuTransferModeASCII
        '
        Me.cMnuTransferModeASCII.Index = 1
        Me.cMnuTransferModeASCII.RadioCheck = True
        Me.cMnuTransferModeASCII.Text = "ASCII"
        '
        'cMnuTransferModeBinary
        '
        Me.cMnuTransferModeBinary.Index = 2
        Me.cMnuTransferModeBinary.RadioCheck = True
        Me.cMnuTransferModeBinary.Text = "Binary"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "doc1"
        '
        'imlScheduler
        '
        Me.imlScheduler.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlScheduler.ImageStream = CType(resources.GetObject("imlScheduler.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlScheduler.TransparentColor = System.Drawing.Color.Transparent
        '
        'CMenuSchedules
        '
        Me.CMenuSchedules.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cMnuSAddtask, Me.cMnuSSep1, Me.cMnuSEdittask, Me.cMnuSDeletetask, Me.cMnuSDisable, Me.cMnuSSep2, Me.cMnuSDeleteAll})
        '
        'cMnuSAddtask
        '
        Me.cMnuSAddtask.Index = 0
        Me.cMnuSAddtask.Text = "Add Task..."
        '
        'cMnuSSep1
        '
        Me.cMnuSSep1.Index = 1
        Me.cMnuSSep1.Text = "-"
        '
        'cMnuSEdittask
        '
        Me.cMnuSEdittask.Index = 2
        Me.cMnuSEdittask.Text = "Edit Task..."
        '
        'cMnuSDeletetask
        '
        Me.cMnuSDeletetask.Index = 3
        Me.cMnuSDeletetask.Text = "Delete Task"
        '
        'cMnuSDisable
        '
        Me.cMnuSDisable.Index = 4
        Me.cMnuSDisable.Text = "Disable Task"
        '
        'cMnuSSep2
        '
        Me.cMnuSSep2.Index = 5
        Me.cMnuSSep2.Text = "-"
        '
        'cMnuSDeleteAll
        '
        Me.cMnuSDeleteAll.Index = 6
        Me.cMnuSDeleteAll.Text = "Delete All Tasks"
        '
        'imlprofile
        '
        Me.imlprofile.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlprofile.ImageStream = CType(resources.GetObject("imlprofile.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlprofile.TransparentColor = System.Drawing.Color.Transparent
        '
        'imlSynch
        '
        Me.imlSynch.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlSynch.ImageStream = CType(resources.GetObject("imlSynch.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSynch.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(896, 641)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.Text = "Auto FTP Manager "
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
