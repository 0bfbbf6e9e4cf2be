' Builds a file manager control bound to one profile and one tab page. The constructor first
' stores the profile name, tab page and layout flag and resets the transfer and edit state. It
' then creates the working lists, arrays and two log viewer forms, runs the designer setup, and
' calls Init to create the list views, image lists, combo boxes and labels. AddFMTab is called
' afterwards to name the stored tab page and lay the controls onto it in files-preview mode.
#Region "Imports Section"
Imports System.IO
Imports System.String
Imports System.Windows.Forms
Imports System.Collections
Imports Crownwood.Magic.Controls
Imports System.Runtime.InteropServices
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMEventsLogFunctions.modEventLog
Imports AutoFTPManager.AFMOutlookHelper.cOutlook
Imports AutoFTPManager.AFMGUIFunctions.modDesktopIcons
Imports AutoFTPManager.AFMFTPFunctions.modProfileTesting
Imports AutoFTPManager.AFMPublicFunctions.modPublicFuncs
Imports AutoFTPManager.AFMMailFunctions.modMessageCreator
Imports AutoFTPManager.AFMMailFunctions.modMessageOperations
Imports AutoFTPManager.AFMForeCoolFileFunctions.modForeCooleFileFuncs
Imports AutoFTPManager.AFMRegistryFunctions.modProfileRegistryOperations
Imports AutoFTPManager.AFMUserOperations.modUserOperations
#End Region
Namespace AutoFTPManager
Partial Public Class cFMControls : Inherits Control
#Region "Common FMControls Component designer code"
    Public WithEvents m_oTabPage As Crownwood.Magic.Controls.TabPage
#End Region
#Region "Component Constructor Code"
    ''' <summary>
    ''' oTabPage is kept in m_oTabPage, and AddFMTab later renames, fills and returns that same
    ''' page.
    ''' </summary>
    Public Sub New(ByVal sProfileName As String, ByRef oTabPage As Crownwood.Magic.Controls.TabPage, Optional ByVal bIsTopDown As Boolean = False)
        MyBase.New()
        Name = "cFMControls"
        m_sProfileName = sProfileName
        m_oTabPage = oTabPage
        m_bIsTopDown = bIsTopDown
        bIsFMAborted = False
        ' The filter starts as "*.*", so every file name matches until the user sets another
        ' filter.
        sFilterText = "*.*"
        bIsFolderCreation = False
        sBeforeEditName = Nothing
        sAfterEditName = Nothing
        bRefreshRemoteListing = False
        bIsDataTransferUnderWay = False
        m_RemListSortColumn = 1
        ' AppStarting is used while work runs, and the plain arrow is used otherwise.
        m_BusyCursor = System.Windows.Forms.Cursors.AppStarting
        m_NormalCursor = System.Windows.Forms.Cursors.Arrow
        ' The mark lists, the history of local folders, the copy list and the error logs are
        ' read and filled by the handlers, so they exist from the start.
        arLstUploadFiles = New ArrayList
        arLstDownloadFiles = New ArrayList
        arLstDirsUploaded = New ArrayList
        arLstDirsDownloaded = New ArrayList
        m_arLstDeleteLocalFiles = New ArrayList
        m_arLstDirectUpload = New ArrayList
        ' ReDim takes an upper bound, so each array holds one more element than its bound; a bound
        ' of 9 gives 10 slots.
        ReDim szTraverseArr(iArrUBound)
        ReDim lvselitemsarr(iArrSelItemsUbound)
        m_oFrmErrorLog = New frmViewLog
        m_oFrmErrorDirectLog = New frmViewLog
        InitializeComponent()
        ' Init assigns new ListView instances to lstFMLocal and lstFMRemote, so the settings below
        ' must come after it to reach the lists that are actually used.
        Init() 'Assumes creation of Main File Manager Interface
        SetHelpString(m_oTabPage, "WhatIsFileManager.htm")
        ' With HideSelection off, the selected items stay highlighted when focus moves to the
        ' other pane or to a menu.
        lstFMLocal.HideSelection = False
        lstFMRemote.HideSelection = False
    End Sub
    Private Sub Init()
        ''Intialise The objects.
        lstFMRemote = New System.Windows.Forms.ListView
        lstFMLocal = New System.Windows.Forms.ListView
        spltFMHorizontal = New System.Windows.Forms.Splitter
        pnlFMMain = New System.Windows.Forms.Panel
        pnlFMBottom = New System.Windows.Forms.Panel
        pnlFMTop = New System.Windows.Forms.Panel
        imlFMLocalSmall = New System.Windows.Forms.ImageList
        imlFMLocalLarge = New System.Windows.Forms.ImageList
        imlFMRemoteLarge = New System.Windows.Forms.ImageList
        imlFMRemoteSmall = New System.Windows.Forms.ImageList
        ' Both panes use 16 by 16 images for small icons and 32 by 32 images for large icons.
        imlFMLocalSmall.ImageSize = New System.Drawing.Size(16, 16)
        imlFMLocalLarge.ImageSize = New System.Drawing.Size(32, 32)
        imlFMRemoteSmall.ImageSize = New System.Drawing.Size(16, 16)
        imlFMRemoteLarge.ImageSize = New System.Drawing.Size(32, 32)
        cmbLocal = New vbAccelerator.Components.Controls.IconComboBox
        cmbRemote = New vbAccelerator.Components.Controls.IconComboBox
        lblLocalHeading = New System.Windows.Forms.Label
        lblRemoteHeading = New System.Windows.Forms.Label
        m_llblRemoteListHide = New System.Windows.Forms.LinkLabel
        m_llblLocalListHide = New System.Windows.Forms.LinkLabel

        lstFMRemote.SmallImageList = imlFMRemoteSmall
        lstFMRemote.LargeImageList = imlFMRemoteLarge
        lstFMLocal.SmallImageList = imlFMLocalSmall
        lstFMLocal.LargeImageList = imlFMLocalLarge
        ' The local and remote lists share one state image list, so their state marks look the
        ' same.
        lstFMLocal.StateImageList = ImgStateLoc
        lstFMRemote.StateImageList = ImgStateLoc
    End Sub
    Public Function AddFMTab(ByVal sProfileName As String) As Crownwood.Magic.Controls.TabPage
        ' The description replaces the profile name before naming the tab. A description of "Web"
        ' gives the tab name "Web [File Manager]", and PlaceFMControls also receives that
        ' description.
        sProfileName = GetProfileDescForName(sProfileName)
        m_oTabPage.Name = sProfileName & " [File Manager]"
        PlaceFMControls(m_oTabPage, sProfileName, modFTPDecl.Operations.OPER_FILESPREVIEW)
        Return m_oTabPage
    End Function
#End Region
    Private m_hashFMTblImg As New Hashtable
    Private m_imlRemoteList As New ImageList
    Private m_imlRemoteLargeList As New ImageList
    Public m_bIsStartOfFilesPrev As Boolean = False
    ''' <summary>
    ''' The confirmation choice starts at -1, which is outside the values a choice would normally
    ''' take.
    ''' </summary>
    Dim m_iConfirm As Integer = -1
    Dim iml16Temp As New ImageList
    Dim iml32Temp As New ImageList
    ''' <summary>
    ''' Starts true, so the one-time message is shown until this flag is cleared.
    ''' </summary>
    Dim m_bShowMsgAgain As Boolean = True
    Private m_oFrmOneTimeMsg As New frmOneTimeMsg
    Dim m_bDragUpload As Boolean = False
    Dim oTime As New clsTimeBiasDetector
    Dim imgIconCombolist As New System.Windows.Forms.ImageList
    Dim imgRemoteIconcombolist As New System.Windows.Forms.ImageList
    Private bstDelete As Boolean = False
    Private bstdownload As Boolean = False
End Class
End Namespace
