Option Strict Off
Option Explicit On

Imports System.IO

Namespace AutoFTPManager
Public Module modSynchDeclarations
    Public Const SYNCH_WIN_SCHEDULER As Integer = 1
    Public Const SYNCH_WIN_WITHOUT_SCHEDULER As Integer = 2

    Public Const UPLOAD_ACTION As String = "Upload"
    Public Const DOWNLOAD_ACTION As String = "Download"

    Public Const DELETE_LOCAL_FILE_ACTION As String = "Delete local file"
    Public Const DELETE_REMOTE_FILE_ACTION As String = "Delete remote file"

    Public Const UPLOAD_DELETE_ACTION As String = "Upload and delete local file"
    Public Const DOWNLOAD_DELETE_ACTION As String = "Download and delete remote file"

    Public Const LOCAL_SIDE_ACTION = 1
    Public Const REMOTE_SIDE_ACTION = 2

    ''' <summary>
    ''' The tens digit of each value equals LOCAL_SIDE_ACTION or REMOTE_SIDE_ACTION. The units digit
    ''' is 0 for by time and 1 for by size.
    ''' </summary>
    Public Const LOCAL_SIDE_ACTION_BY_TIME = 10
    Public Const LOCAL_SIDE_ACTION_BY_SIZE = 11
    Public Const REMOTE_SIDE_ACTION_BY_TIME = 20
    Public Const REMOTE_SIDE_ACTION_BY_SIZE = 21

    ''' <summary>
    ''' Values run from 0 to 4 without gaps.
    ''' </summary>
    Public Const IMAGE_DOWNLOAD As Integer = 0
    Public Const IMAGE_UPLOAD As Integer = 1
    Public Const IMAGE_DELETE As Integer = 2
    Public Const IMAGE_DOWNLOAD_DELETE As Integer = 3
    Public Const IMAGE_UPLOAD_DELETE As Integer = 4

    Public Const UPLOAD_COMPLETED As String = "Upload completed"
    Public Const DOWNLOAD_COMPLETED As String = "Download completed"
    Public Const LOCAL_FILE_DELETED As String = "Local file deleted"
    Public Const REMOTE_FILE_DELETED As String = "Remote file deleted"
    ''' <summary>
    ''' Each error prefix ends in "Reason : " so the failure text can be appended straight after it.
    ''' </summary>
    Public Const ERROR_IN_UPLOAD As String = "Error in file upload. Reason : "
    Public Const ERROR_IN_DOWNLOAD As String = "Error in file download. Reason : "
    Public Const ERROR_IN_LOCAL_DELETE As String = "Error in local deletion. Reason : "
    Public Const ERROR_IN_REMOTE_DELETE As String = "Error in remote deletion. Reason : "
    ''' <summary>
    ''' Copying this record copies the thread and control references, not the thread or controls
    ''' themselves.
    ''' </summary>
    Structure udtSynch
        Dim szSynchProfile As String
        Dim lTotalDone As Long
        Dim lTotalLength As Long
        Dim picProgress As PictureBox
        Dim lblProgress As Label
        Dim lblTextProgress As Label
        Dim threadSynch As System.Threading.Thread
        Dim iSynchType As Integer
    End Structure

    ''' <summary>
    ''' A value type: assigning it copies the counters, but the Hashtable and ArrayList fields stay
    ''' shared references and are Nothing until created.
    ''' </summary>
    Structure SharedData   ' will hold various transfer flags and counters
        Dim m_hsdownloadWithDate As Hashtable ' On web use in ftp, file is downloaded to temp location and then uploaded.
        '	The problem is that upload also change the outdated remote file time with upload time.
        '	So, to display the remote file as those that will be uploaded to server
        '	we need to use the stored date time so that it may not appear as those that will be uploaded.
        ' key for the hashtable is local path , while value is datetime object
        Dim lTotalDownload As Long
        Dim lTotalUpload As Long
        Dim arLstReplaceUpload As ArrayList
        Dim arLstReplaceDownload As ArrayList
        Dim m_arrDeleteLocal As ArrayList
        Dim m_arrDeleteRemote As ArrayList
    End Structure

    ''' <summary>
    ''' How the scan is built; the same values as SYNCH_NOUSECACHE_WITHNO_SUBDIRS and
    ''' SYNCH_NOUSECACHE_WITH_SUBDIRS of clsSynchronize.
    ''' </summary>
    Public Enum SynchronizationType
        NoCacheNoSubDirs = 0
        NoCacheWithSubDirs = 1
    End Enum

    ''' <summary>
    ''' The profile's file action codes (m_iRfnp, m_iLfnp, m_iLfNewer, m_iRfNewer, m_ilsize,
    ''' m_irsize), the O_* codes of modFTPDecl. UP: 1 upload, 2 upload with confirmation, 18 upload
    ''' and delete the local file, 5 delete local, 6 delete local with confirmation. DOWN: 3, 4, 17,
    ''' 7 and 8 the same way for the remote side.
    ''' </summary>
    Public Enum eFileActions
        ACT_UP_RENAME_NEW_DATE = 1
        ACT_UP_NULL = 2
        ACT_DOWN_RENAME_NEW_DATE = 3
        ACT_DOWN_NULL = 4
        ACT_UP_RENAME_2_DELETE = 5
        ACT_UP_DELETE = 6
        ACT_DOWN_RENAME_2_DELETE = 7
        ACT_DOWN_DELETE = 8
        ACT_DOWN_INFECT_AV = 17
        ACT_UP_INFECT_AV = 18
    End Enum

    ''' <summary>
    ''' The profile's folder action codes (m_iRfoldernp, m_iLfoldernp): 0 nothing, 9/10 delete the
    ''' remote folder, 11/12 download the folder, 13/14 delete the local folder, 15/16 upload the
    ''' folder; the even code of each pair asks first.
    ''' </summary>
    Public Enum eFoldernp
        ACT_FOLDER_UP_NULL = 0
        ACT_FOLDER_DOWN_NULL = 0
        ACT_FOLDER_DOWN_DELETE = 9
        ACT_FOLDER_DOWN_RENAME_DELETE = 10
        ACT_FOLDER_DOWN_ADD_DATE = 11
        ACT_FOLDER_DOWN_RENAME_ADD_DATE = 12
        ACT_FOLDER_UP_DELETE = 13
        ACT_FOLDER_UP_RENAME_DELETE = 14
        ACT_FOLDER_UP_ADD_DATE = 15
        ACT_FOLDER_UP_RENAME_ADD_DATE = 16
    End Enum

    ''' <summary>
    ''' The profile's action rule (m_actionrule): 0 replaces newer files, 1 replaces larger ones.
    ''' </summary>
    Public Enum eAction
        If_Newer = 0
        If_Less_Size = 1
    End Enum

    ''' <summary>
    ''' The first operation that the new profile wizard offers (its m_iOperation).
    ''' </summary>
    Public Enum AP_PROF_ACTIONS_OPERATIONS
        OPER_NONE = -1
        OPER_FILEMANAGER = 0
        OPER_SYNCHRONIZE = 1
        OPER_BACKUP = 2
        OPER_COMPARE = 3
        OPER_CLEANUP = 4
        OPER_SCHEDULE = 5
    End Enum

    ''' <summary>
    ''' Operations of a scheduler thread (cThreading's m_iOperation is 1 synchronize, 2 backup, 3
    ''' cleanup). getFileList only lists files and has no Stop.
    ''' </summary>
    Public Enum SyncronizeOptions
        getFileList = 0
    End Enum
End Module
End Namespace
