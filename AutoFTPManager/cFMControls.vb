' Holds the instance state of a Windows Forms control, with paired local and remote fields for
' combo boxes, context menus, list sorters, sort columns and current items. It also holds worker
' threads, progress and confirmation forms, and the ArrayLists and record arrays that its methods
' share. Nothing here runs: each field keeps its type's default until the class's methods assign
' it, so every method reads and writes this one shared set of values.
Imports acclIconComboBox
Imports System
Imports Ras
Imports Interop.Scripting
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports AutoFTPManager.Connectivity
Imports IxsaZo
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.DataTransfer
Imports Microsoft.Win32
Imports System.Drawing.Printing

Namespace AutoFTPManager

Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

#Region "Windows Control Variables"
    ''' <summary>
    ''' A field declared WithEvents lets methods of this class handle the object's events through
    ''' Handles clauses. Assigning a new object to such a field detaches those handlers from the old
    ''' object and attaches them to the new one.
    ''' </summary>
    Private WithEvents pnlFMTop As System.Windows.Forms.Panel
    Private WithEvents pnlFMMain As System.Windows.Forms.Panel
    Private WithEvents cmbRemote As vbAccelerator.Components.Controls.IconComboBox
    Private WithEvents cmbLocal As vbAccelerator.Components.Controls.IconComboBox
    ''' <summary>
    ''' Public, so code outside the control can replace this engine, and because it is WithEvents
    ''' that assignment also moves the Handles methods onto the new instance.
    ''' </summary>
    Public WithEvents objOpenFileFTP As CSocksFTPEngine
    Private WithEvents m_llblRemoteListHide As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Friend makes these menu items reachable from any code in the same assembly, not only from
    ''' this class.
    ''' </summary>
    Friend WithEvents CMnuRtClicklvItemRemCopy As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClickRem As System.Windows.Forms.ContextMenu
    Friend WithEvents CmnuRemViews As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemRemPaste As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuNewRemEditSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents CMViewRemLarge As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemRemOpen As System.Windows.Forms.MenuItem
    Friend WithEvents CMViewRemSmall As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents CMViewRemList As System.Windows.Forms.MenuItem
    Friend WithEvents CMViewRemDet As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemRemRename As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklv As System.Windows.Forms.ContextMenu
    Friend WithEvents cMnuclearrem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnupropsrem As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuviews As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLoc As System.Windows.Forms.ContextMenu
    Friend WithEvents CMnuRtClicklvItemRemCreateFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuUpload As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnularge As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocMarkUpload As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocMarkDelete As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocCreateFolder As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocRename As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuNewLocSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnusmall As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuclearloc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuprops As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocCopy As System.Windows.Forms.MenuItem
    Friend WithEvents cmnulist As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocPaste As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuNewLocEditSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemLocOpen As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuLRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuLSprt As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRSprt As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuLOpenWith As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuROpenWith As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClickItemlocCompDate As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClickItemremCompDate As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClickItemlocSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClickItemremSelectAll As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' If these objects raise events from a worker thread, the handlers run on that thread and must
    ''' go through Control.Invoke before touching any control declared above.
    ''' </summary>
    Friend WithEvents m_oDirectDownLoader As cDownLoader
    Friend WithEvents objRemote As cRemoteListing
    Friend WithEvents CMnuRtClicklvItemRemMarkDelete As System.Windows.Forms.MenuItem
    Friend WithEvents rtbEventLog As System.Windows.Forms.RichTextBox
    Friend WithEvents lblRemoteListHideChild As System.Windows.Forms.Label
    Friend WithEvents CMnuRtClicklvItemRemMarkDownLoad As System.Windows.Forms.MenuItem
    Friend WithEvents cmnudetails As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents CmenuViews As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnudelrem As System.Windows.Forms.MenuItem
    Friend WithEvents cmnudownload As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSmIcon As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuRtClicklvItemRem As System.Windows.Forms.ContextMenu
    Friend WithEvents ImgStateLoc As System.Windows.Forms.ImageList
    Friend WithEvents MnuDetRem As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLstRem As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLargeIcRem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSmIcRem As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuViewsRem As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuDetails As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuNewSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLst As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLargeIcon As System.Windows.Forms.MenuItem
#End Region

#Region "Class level variables."
    Private m_lstFMRemoteSorter As ListViewItemSorterClass
    Private m_lstFMLocalSorter As ListViewItemSorterClass

    ''' <summary>
    ''' Int16 covers any column index. Assigning an Integer to it is a narrowing conversion that
    ''' throws OverflowException above 32767.
    ''' </summary>
    Private m_ilstLocalSortColumn As Int16
    Private m_ilstRemoteSortColumn As Int16
    Private m_llblLocalListHide As LinkLabel
    ''' <summary>
    ''' A Thread object can be started only once, so each new run needs a new Thread object. A field
    ''' still holding a finished thread reports IsAlive as False.
    ''' </summary>
    Private m_thdStartFilesPreview As System.Threading.Thread
    Private m_oFrmProgress As frmFMProgress
    Private m_oFrmConfirmFileUpload As frmOverWriteFile
    Private m_oFrmConfirmFolderUpload As frmOverWriteFolder
    Private m_arLstConfirmList As ArrayList
    Private m_arlstDeleteLocalList As ArrayList
    Private m_arLstLocalBack As ArrayList
    Private m_arLstLocalForward As ArrayList
    ''' <summary>
    ''' These values equal the members of System.Windows.Forms.DragDropEffects (None 0, Copy 1, Move
    ''' 2, Link 4). Because each is a separate bit, they combine with Or; for example, COPY Or MOVE
    ''' gives 3, and testing (effect And DROPEFFECT_MOVE) &lt;&gt; 0 picks out the move bit.
    ''' </summary>
    Private Const DROPEFFECT_NONE As Integer = 0
    Private Const DROPEFFECT_COPY As Integer = 1
    Private Const DROPEFFECT_MOVE As Integer = 2
    Private Const DROPEFFECT_LINK As Integer = 4
    Private oFrmFileOpenProgress As frmFMProgress
    Private threadFileOpen As System.Threading.Thread
    ' The remote item that Open downloads, taken on the UI thread before threadFileOpen starts.
    Private m_oFileToOpen As ListViewItem
    ''' <summary>
    ''' A stored ListViewItem keeps pointing at the item after it is removed from its list, and its
    ''' ListView property then returns Nothing.
    ''' </summary>
    Private m_lvLocCurrentItem As ListViewItem
    Private m_lvRemCurrentItem As ListViewItem
    Private New9m_iUploadLimit As Integer
    Private m_bDoNotContinue As Boolean
    ''' <summary>
    ''' Dim at class level declares a Private field, so these behave exactly like the Private fields
    ''' around them.
    ''' </summary>
    Dim m_previousfolderpath As String
    Dim keycodecount As Integer
    Dim m_bIsNewFolder As Boolean
#End Region

#Region " Windows Control Designer code "
    ''' <summary>
    ''' An IContainer disposes every component added to it when it is disposed itself, so components
    ''' registered in it are released together.
    ''' </summary>
    Private components As IContainer
    Dim m_sProfileName As String
    Dim m_bIsTopDown As Boolean
    Dim bIsRemoteFocused As Boolean
    ''' <summary>
    ''' Arrays declared without bounds are Nothing until ReDim gives them a size. UBound or For Each
    ''' on them before that throws, and ReDim without Preserve discards the existing records.
    ''' </summary>
    Dim oDownloadList() As modProfile.udtDownLoadRec
    Dim oDirectDownloadList() As modProfile.udtDownLoadRec
    Dim oRemoteDeleteList() As modProfile.udtDeleteRec
    Dim oDirectRemoteDeleteList() As modProfile.udtDeleteRec
    Dim sParentFolder As String
    Dim bIsRemoteFolderSelected As Boolean
    Dim bSouldUseCache As Boolean
    Dim objProf As modProfile.udtProfileRec
    Dim trvCache As TreeView
    Dim sRemoteFileMask As String
    Dim sRemoteBackList As ArrayList
    Dim sRemoteForwardList As ArrayList
    Dim objDownLoadFTPDir As cFTPDirList
    Dim m_szRemoteRootFolder As String
    Dim m_szUploadFileAborted As String
    Dim trvRemote As TreeView
    Dim m_szDownloadFileAborted As String
    Dim m_szLocalRootFolder As String
    Dim sFilterText As String
    Dim m_oDirectTransferThread As Thread
    Dim m_oListingThread As Thread
    Dim bIsFolderCreation As Boolean
    ''' <summary>
    ''' In VB.NET the single As String applies to both names, so sBeforeEditName is a String too,
    ''' and both start as Nothing.
    ''' </summary>
    Dim sBeforeEditName, sAfterEditName As String
    Dim bRefreshRemoteListing As Boolean
    'arr sz dimensions
    Const iArrUBound As Integer = 1

    Private szLocPath As String
    Private szRemPath As String
    ''' <summary>
    ''' Like the record arrays, this is Nothing until ReDim or an assignment such as the result of
    ''' Split gives it elements.
    ''' </summary>
    Private szTraverseArr() As String
    Private selitem As ListViewItem
    Private szLastlevelLoc As String
    Private szLastlevelRem As String
    Private szCopyfrmPath As String
    ''' <summary>
    ''' These Integer flags and counters start at 0 until a method sets them.
    ''' </summary>
    Private iTotTraverse As Integer
    Private iTravIndex As Integer
    Private iBackFlag As Integer
    Private iNoLoad As Integer
    Private iNewFoldFlag As Integer
    Private iRenameFlag As Integer
    Private iCopyFlag As Integer
    Private iSplitstart As Integer
    Private iCurrentProfileIndex As Integer
    ''' <summary>
    ''' Each ArrayList is Nothing until created with New. ArrayList stores Object, so items read
    ''' back need a cast to their real type.
    ''' </summary>
    Private arLstUploadFiles As ArrayList
    Private arLstDownloadFiles As ArrayList
    Private arLstDirsUploaded As ArrayList
    Private arLstDirsDownloaded As ArrayList
    Private arUdtAssoc() As modFileAssoc.udtFileAssoc
    Private objDir As cFTPDirList
    Private fInfo As System.IO.FileInfo
    Private lvselitemsarr() As String
    Private SelLv As String
    ''' <summary>
    ''' Boolean fields start False, so the drop-down and show states begin off until a method sets
    ''' them.
    ''' </summary>
    Dim bdropdown As Boolean
    Dim bdropdownremote As Boolean
    Dim bshowremote As Boolean

    Private m_szPreviouslyUploadFileAborted As String
    Private m_szPreviouslyDownloadFileAborted As String
    Private m_iSynchronizationType As Integer

    'Synchronization types
    Public Const SYNCH_NOUSECACHE_WITHNO_SUBDIRS As Integer = 0
    ''' <summary>
    ''' Public Const values are fixed at compile time and copied into each caller, so changing one
    ''' needs a rebuild of every assembly that uses it.
    ''' </summary>
    Public Const SYNCH_NOUSECACHE_WITH_SUBDIRS As Integer = 1


    ''' <summary>
    ''' Like the other Thread fields, this keeps only the most recent thread assigned to it, and a
    ''' new Thread must be created for each run.
    ''' </summary>
    Dim m_threadDataTransfer As Threading.Thread
    Public m_oFrmTransferProgress As frmBackupProgress

    ''' <summary>
    ''' Two separate frmViewLog fields let two log windows exist at once, each with its own
    ''' instance.
    ''' </summary>
    Dim m_oFrmErrorLog As frmViewLog
    Dim m_oFrmErrorDirectLog As frmViewLog
    Dim m_arLstDeleteLocalFiles As ArrayList

    Private m_iProceed As Integer
    Dim bIsDataTransferUnderWay As Boolean
    Dim bIsRemoteLabelEditUnderWay As Boolean
    Public bIsFMAborted As Boolean
    Private m_RemListSortColumn As Integer
    Dim m_BusyCursor As Cursor
    Dim m_NormalCursor As Cursor
    Dim m_bRename As Boolean
    Dim m_bEdit As Boolean

    Dim m_oDataDirFTP As cFTPDirList

    Dim m_arLstDirectUpload As ArrayList

    Dim m_szLocalCurDir As String
    Dim m_szRemoteCurDir As String
    ''' <summary>
    ''' Starts False until a method records a connection, so code that reads it before then sees the
    ''' control as not connected.
    ''' </summary>
    Dim m_bConnected As Boolean
#End Region

End Class

End Namespace
