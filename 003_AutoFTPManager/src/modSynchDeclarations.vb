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
End Module
End Namespace
