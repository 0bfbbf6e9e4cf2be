' Downloads chosen remote files and folders for one saved profile to the local disk, deletes
' chosen remote items, and reports progress and engine traffic through events. The constructor
' loads the profile and general settings and may adopt a caller's connected engine and time-bias
' detector. PerformDownLoad connects if needed, handles every top-level folder first through
' RecursiveDownLoadFolder and then every top-level file through DownLoadFile. Both paths turn
' remote paths into local ones through GetDownLoadDestn, which reads the per-item parent fields
' set just before each call. Overwrite answers persist in m_iConfirm and the resume and append
' flags from one file to the next, and failed items collect in retry lists that PerformDownLoad
' and PerformDelete return.
#Const PRO = 1
#Region "Imports"
Imports System.Threading
Imports System.IO
Imports AutoFTPManager.Settings
Imports System.IO.UnmanagedMemoryStream
Imports AutoFTPManager.clsTimeBiasDetector
Imports AutoFTPManager.cRegistry
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports AutoFTPManager.AFMFTPFunctions
Imports AutoFTPManager.AFMModalWindows
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMIniFileFunctions
Imports AutoFTPManager.AFMStringFunctions
Imports AutoFTPManager.AFMFileDirectoryFunctions
Imports AutoFTPManager.AFMSocketFunctions
Imports AutoFTPManager.AFMUtilFunctions
Imports AutoFTPManager.AFMEncryptionFunctions
Imports AutoFTPManager.AFMFileAssocFunctions
Imports AutoFTPManager.AFMExceptionHandling

#End Region

Namespace AutoFTPManager
''' <summary>
''' One instance holds the state of one job; apart from m_iConfirm, which PerformDownLoad sets again
''' on entry, the counters, flags and retry lists keep their values between calls on the same
''' instance.
''' </summary>
Public Class cDownLoader
    ''' <summary>
    ''' Values remembered in m_iConfirm between files. The "All" values suppress later dialogs.
    ''' Resume answers are held in m_bResume and m_bResumeAll instead, and the folder routine keeps
    ''' append answers in m_bappenddt and m_bappenddtall.
    ''' </summary>
    Private Enum OverWriteConfirm
        No = 0
        NoToAll = 1
        Yes = 2
        YesToAll = 3
        [Resume] = 4
        ResumeAll = 5
        AppendDateTime = 6
        AppendDatetimeAll = 7
    End Enum
    ''' <summary>
    ''' Declared WithEvents so the handlers at the end of the class relay its byte-count and message
    ''' events. The constructor swaps in a caller's engine when one is passed, so an existing
    ''' connection is reused.
    ''' </summary>
    Private WithEvents m_objFTP As New CSocksFTPEngine
    ''' <summary>
    ''' Top-level items to fetch. m_sName is the full remote path, m_sDestDir the local folder it
    ''' goes to and m_sParentDir the remote folder it sits in.
    ''' </summary>
    Dim m_oDownloadList() As udtDownLoadRec
    Dim m_oDeleteList() As udtDeleteRec
    Dim m_objProfile As udtProfileRec
    Dim m_bShouldUseCache As Boolean
    Dim m_sProfileName As String
    Dim trvCache As TreeView
    ''' <summary>
    ''' Running count of files handled, seeded from the constructor's iFilesUploaded argument and
    ''' increased once per top-level file and once per listing entry in folders.
    ''' </summary>
    Dim m_iFilesTransferred As Int16
    Dim m_bIsDirect As Boolean
    Dim m_bIsNagShown As Boolean

    Dim m_nTotalDownLoadSize As Long
    Dim m_nDonwloadCompletedBytes As Long
    Dim m_nRootItemCount As Integer
    Dim m_nItemsCompleted As Integer
    ''' <summary>
    ''' Overwrite answer carried across files and folders. A No or NoToAll makes existing files be
    ''' skipped without downloading; the folder dialog writes to it as well.
    ''' </summary>
    Dim m_iConfirm As OverWriteConfirm
    ''' <summary>
    ''' Once set by a ResumeAll answer it stays set for the rest of the job, so later existing files
    ''' that are shorter than the remote copy resume without a dialog.
    ''' </summary>
    Dim m_bResumeAll As Boolean
    Dim m_bResume As Boolean
    ''' <summary>
    ''' Failed downloads, returned by PerformDownLoad so the caller can retry them; grown one slot
    ''' at a time by AddToDownLoadRetryList.
    ''' </summary>
    Dim m_oRetryDownloadList() As udtDownLoadRec
    ''' <summary>
    ''' Failed deletes, returned by PerformDelete; grown by AddToDeleteRetryList.
    ''' </summary>
    Dim m_oRetryDeleteList() As udtDeleteRec
    ''' <summary>
    ''' Copied from the general settings in the constructor. When False, the first recorded failure
    ''' clears m_bContinueAfterError.
    ''' </summary>
    Dim m_bContinueOnError As Boolean = True
    ''' <summary>
    ''' Every loop in the download and delete paths checks this flag and stops early once a failure
    ''' has cleared it; nothing in this class sets it back to True.
    ''' </summary>
    Dim m_bContinueAfterError As Boolean = True
    ''' <summary>
    ''' Copied from the profile in the constructor; InitChangeOfLocalModTime does nothing unless it
    ''' is True.
    ''' </summary>
    Public m_bChangeLocalLastModTime As Boolean = False
    Public m_iTimeBiasMinutes As Integer = -1
    Public m_bIsTimeBiasDetected As Boolean = False
    ''' <summary>
    ''' The field initializer creates a detector, which the constructor replaces when the caller
    ''' passes one; the TimeBiasDetector property exposes whichever instance is current.
    ''' </summary>
    Dim m_oTimeBiasDetector As New clsTimeBiasDetector

    Dim lTotalDownLoadSize As Long
    ''' <summary>
    ''' Accumulator for GetRecursiveFolderSizeWithCache. That function adds to it without clearing
    ''' it first, so its result includes whatever the field already held.
    ''' </summary>
    Dim lFolderDownLoadSize As Long

    ''' <summary>
    ''' Local destination of the current top-level item. While it is Nothing, GetDownLoadDestn and
    ''' IsInsideDownLoadFolder fall back to the profile's local and remote folders.
    ''' </summary>
    Dim sLocalParentDir As String
    ''' <summary>
    ''' Remote folder that holds the current top-level item; GetDownLoadDestn strips it from each
    ''' remote path.
    ''' </summary>
    Dim sRemoteParentDir As String
    ''' <summary>
    ''' Per-file and sticky append-date answers used only by RecursiveDownLoadFolder. DownLoadFile
    ''' stores the same answers in m_iConfirm instead.
    ''' </summary>
    Public m_bappenddt As Boolean = False
    Public m_bappenddtall As Boolean = False

    Public Event ModifyProgressForSingleDownload(ByVal szFileName As String)
    Public Event FTPEvent(ByVal sEventString As String)
    Public Event StartingDownLoadOfTopLevelItem(ByVal iNumber As Integer, ByVal iTotalItems As Integer)
    Public Event StartingDownLoadWithCache(ByVal sFileName As String)
    ''' <summary>
    ''' Raised from the engine's byte-count event for the file currently transferring, with a
    ''' percentage and the raw byte counts.
    ''' </summary>
    Public Event IndividualFileProgress(ByVal iPer As Int16, ByVal nBytesCopied As Int64, ByVal nTotBytes As Int64)
    Public Event StartingDownLoadWithoutCache(ByVal sFileName As String)
    Public Event FinishedDownLoadWithCache(ByVal iProgress As Int16)
    Public Event RefreshLocalSide(ByVal sFileOrFolderName As String)
    Public Event EvalLimitExceeded()
    Public Event FinishedDownLoadWithoutCache(ByVal iProgress As Int16)
    Public Event ErrorInDownload(ByVal sFileName As String, ByVal sErrorString As String)
    Public Event ErrorInFolderListing(ByVal sFolder As String, ByVal sErrorString As String)
    Public Event StartingDeleteOfItem(ByVal sFileOrFolderPath As String)
    Public Event SetPerAfterFinishedDelete(ByVal iPer As Short)
    Public Event StartingDeleteOfItemNew(ByVal sFileOrFolderPath As String, ByVal iCurrent As Integer, ByVal iTotal As Integer)
    Public Event ErrorInDelete(ByVal sFileOrFolderPath As String, ByVal sErrorString As String)
    Public Event FinishedDelete(ByVal sFileOrFolderPath As String)

    ''' <summary>
    ''' Stores the job's inputs and settings but opens no connection; PerformDownLoad or
    ''' PerformDelete connects when the engine is not yet connected.
    ''' </summary>
    Public Sub New(ByVal bIsDirect As Boolean, _
                   ByVal sProfileName As String, _
                   ByVal oDownLoadList() As udtDownLoadRec, _
                   ByVal oDeleteList() As udtDeleteRec, _
                   ByVal iFilesUploaded As Int16, _
                   Optional ByRef objFTP As CSocksFTPEngine = Nothing, _
                   Optional ByVal trvRemoteCache As TreeView = Nothing, _
                   Optional ByRef oTimeBiasDetector As clsTimeBiasDetector = Nothing)
        Try
            ' Clears the progress counters before any item is processed, so both progress
            ' calculations start from zero.
            ResetVariables()
            m_sProfileName = sProfileName
            ' Profile fields read here drive connection, proxy type, login retries, local and
            ' remote roots and time-zone handling for the whole job.
            m_objProfile = ProfileRead(sProfileName)
            m_oDownloadList = oDownLoadList
            m_oDeleteList = oDeleteList
            m_iFilesTransferred = iFilesUploaded

            'Assign the existing FTP Object.
            If Not objFTP Is Nothing Then
                ' objFTP is ByRef but only read here. Adopting a connected engine lets
                ' PerformDownLoad skip ConnectToServer.
                Me.m_objFTP = objFTP
            End If
            ' Nothing makes GetDownLoadDestn use the profile's folders until PerformDownLoad sets
            ' values for a top-level item.
            sLocalParentDir = Nothing
            sRemoteParentDir = Nothing

            'Assign the existing Remote Browser cache (might be null).
            trvCache = trvRemoteCache

            'Flag if Download called through DOwnLoadDirect function.
            m_bIsDirect = bIsDirect
            ' A direct call starts with No, which shows a dialog for the first existing file. Any
            ' other call starts with YesToAll, which overwrites without asking except where a
            ' remote file is larger than the local one.
            If m_bIsDirect Then
                m_iConfirm = OverWriteConfirm.No
            Else
                m_iConfirm = OverWriteConfirm.YesToAll
            End If
            m_bResumeAll = False
            m_bResume = False
            Dim udtGenSettings As frmSettings.udtGeneralSettings
            udtGenSettings = RegGetGeneralSettings()
            ' Only the continue-on-error flag is taken from the general settings here;
            ' ConnectToServer reads them again for keep-alive values.
            m_bContinueOnError = udtGenSettings.m_bContinueOnError
            m_bIsNagShown = False
            Me.m_bChangeLocalLastModTime = m_objProfile.m_bChangeModificationTimeAfterUpload
            ' An argument replaces the detector created by the field initializer. Passing Nothing
            ' keeps that detector.
            If oTimeBiasDetector IsNot Nothing Then
                Me.m_oTimeBiasDetector = oTimeBiasDetector
            End If

        Catch objThreadEx As ThreadAbortException
            'Just return from here
        Catch ex As Exception
            ' Any other failure is shown in the error-report dialog owned by the main form, and
            ' the object is left partly initialized.
            With New frmSendError
                .FormNameForBug = "cDownLoader"
                .SubroutineNameForBug = "New"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
                .ShowDialog(gfrm_main)
            End With

        End Try

    End Sub

    ''' <summary>
    ''' Returns the retry list, which is Nothing when no item failed. It also returns Nothing when
    ''' the list is empty, the connection fails, an FtpException or general I/O error escapes, or an
    ''' unexpected error is reported.
    ''' </summary>
    Public Function PerformDownLoad() As udtDownLoadRec()
        Try
            ' Resets the overwrite answer so a sticky answer from an earlier call on this instance
            ' does not carry over; the resume and append flags are not reset here.
            If m_bIsDirect Then
                m_iConfirm = OverWriteConfirm.No
            Else
                m_iConfirm = OverWriteConfirm.YesToAll
            End If
            Dim iCount As Integer
            Dim iItemNumber As Integer
            Dim iPercent As Int16
            iItemNumber = 0
            If m_oDownloadList Is Nothing Then
                PerformDownLoad = Nothing
                Exit Function
            End If
            If Not m_objFTP.IsConnected Then
                If Not ConnectToServer() Then
                    PerformDownLoad = Nothing
                    Exit Function
                End If
            End If
            ' Counts the root items for GetProgressForWithoutCache. For a single-folder list this
            ' changes the server's current directory and lists it.
            m_nRootItemCount = GetDownLoadItemCountForWithoutCache()
            ' First pass handles folders only, so every top-level folder finishes before any
            ' top-level file starts.
            For iCount = LBound(m_oDownloadList) To UBound(m_oDownloadList)
                If Not m_bContinueAfterError Then
                    Exit For
                End If
                If m_oDownloadList(iCount).m_bIsDirectory Then
                    ' iItemNumber runs across both passes, so with two folders and one file the
                    ' file is announced as item 3 of 3.
                    iItemNumber += 1
                    RaiseEvent StartingDownLoadWithoutCache(m_oDownloadList(iCount).m_sName)
                    RaiseEvent StartingDownLoadOfTopLevelItem(iItemNumber, m_oDownloadList.Length)
                    ' These two fields must be set before DownLoadFolder, because GetDownLoadDestn
                    ' reads them for every path in the subtree.
                    sLocalParentDir = m_oDownloadList(iCount).m_sDestDir
                    sRemoteParentDir = m_oDownloadList(iCount).m_sParentDir
                    DownLoadFolder(m_oDownloadList(iCount).m_sName)
                    ' Share of the whole list completed. With three items, after the first the
                    ' value 33.33 is converted to the Int16 33.
                    iPercent = (iItemNumber / m_oDownloadList.Length) * 100
                    RaiseEvent FinishedDownLoadWithoutCache(iPercent)
                    RaiseEvent RefreshLocalSide(m_oDownloadList(iCount).m_sName)
                End If
            Next

            ' Second pass handles plain files in list order.
            For iCount = LBound(m_oDownloadList) To UBound(m_oDownloadList)
                If Not m_bContinueAfterError Then
                    Exit For
                End If
                If Not m_oDownloadList(iCount).m_bIsDirectory Then
                    iItemNumber += 1
                    RaiseEvent StartingDownLoadWithoutCache(m_oDownloadList(iCount).m_sName)
                    RaiseEvent StartingDownLoadOfTopLevelItem(iItemNumber, m_oDownloadList.Length)
                    ' Set again per file so each file is placed relative to its own item's
                    ' folders.
                    sLocalParentDir = m_oDownloadList(iCount).m_sDestDir
                    sRemoteParentDir = m_oDownloadList(iCount).m_sParentDir
                    ' Size and listing date travel with the record: the size is sent to the engine
                    ' and shown in the overwrite dialog, and the date is parsed for the time-bias
                    ' case.
                    DownLoadFile(m_oDownloadList(iCount).m_sName, _
                                                m_oDownloadList(iCount).m_nFileSize, _
                                                m_oDownloadList(iCount).m_sDate)
                    iPercent = (iItemNumber / m_oDownloadList.Length) * 100
                    RaiseEvent FinishedDownLoadWithoutCache(iPercent)
                    RaiseEvent RefreshLocalSide(m_oDownloadList(iCount).m_sName)
                End If
            Next

            PerformDownLoad = m_oRetryDownloadList

        Catch objEx As System.Threading.ThreadAbortException
            PerformDownLoad = m_oRetryDownloadList
        Catch objFTPEx As FtpException
            ShowMsgBoxWithOneString(102, objFTPEx.Message, gfrm_main)
            PerformDownLoad = Nothing
            Exit Function
        Catch objEx As Exception
            ' General I/O errors get the same message box as FTP errors; anything else goes to the
            ' error-report dialog and the function returns Nothing.
            If IsGenIOException(objEx) Then
                ShowMsgBoxWithOneString(102, objEx.Message, gfrm_main)
                PerformDownLoad = Nothing
                Exit Function
            Else
                With New frmSendError
                    .FormNameForBug = "cDownLoader"
                    .SubroutineNameForBug = "PerformDownLoad"
                    .ErrDescriptionForBug = objEx.Message
                    .Errn = -1
                    .ErrStacktrace = objEx.StackTrace
                    .Errp = objEx.Source
                    .ShowDialog(gfrm_main)
                End With
                Exit Function
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns True once the profile's connection method has been called without an exception and
    ''' the time-bias setup has run. An FtpException shows a message box and returns False, and any
    ''' other failure is reported and also yields False.
    ''' </summary>
    Private Function ConnectToServer() As Boolean
        Try

            Dim udtGenSettings As frmSettings.udtGeneralSettings
            udtGenSettings = RegGetGeneralSettings()
            ' Keep-alive settings are read fresh from the registry on each connect, so a reconnect
            ' during the job picks up current values.
            m_objFTP.SetFTPKeepAliveSettings(udtGenSettings.m_bEnableKeepAlive, udtGenSettings.m_iKeepAliveIntervalSecs, udtGenSettings.m_sKeepAliveCommand)
            m_objFTP.ChangeModificationTimeAfterUpload = m_objProfile.m_bChangeModificationTimeAfterUpload
            m_objFTP.SetFTPTimeOut(50, 50)
            ' The proxy type chooses which engine overload connects. A type not listed here makes
            ' no connection call, yet the function still runs the time-bias setup and returns
            ' True.
            Select Case m_objProfile.m_iProxyType
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    ' The skipped argument keeps the engine's default for that parameter;
                    ' m_bActive passes the profile's active-mode choice.
                    m_objFTP.FTPConnect(m_objProfile.m_sHostName, _
                                        m_objProfile.m_sUserName, _
                                        m_objProfile.m_sPassWord, _
                                        m_objProfile.m_iServerPort, _
                                        , _
                                        m_objProfile.m_bActive)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    m_objFTP.FTPConnect(m_objProfile.m_sHostName, _
                                        m_objProfile.m_sUserName, _
                                        m_objProfile.m_sPassWord, _
                                        m_objProfile.m_sProxyName, _
                                        m_objProfile.m_iServerPort, _
                                        m_objProfile.m_iProxyPort)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    ' The leading True is the only difference in argument shape from the SOCKS4
                    ' call and selects the SOCKS4A overload.
                    m_objFTP.FTPConnect(True, _
                                        m_objProfile.m_sHostName, _
                                        m_objProfile.m_sUserName, _
                                        m_objProfile.m_sPassWord, _
                                        m_objProfile.m_sProxyName, _
                                        m_objProfile.m_iServerPort, _
                                        m_objProfile.m_iProxyPort)
                ' SOCKS5 adds the proxy authentication flag and the proxy login name and password
                ' to the connect call.
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    m_objFTP.FTPConnect(m_objProfile.m_sHostName, _
                                        m_objProfile.m_sUserName, _
                                        m_objProfile.m_sPassWord, _
                                        m_objProfile.m_sProxyName, _
                                        m_objProfile.m_bUseAunthentication, _
                                        m_objProfile.m_iServerPort, _
                                        m_objProfile.m_iProxyPort, _
                                        m_objProfile.m_sLoginName, _
                                        m_objProfile.m_sLoginPassWord)
                ' The dial-up case passes the auto-dial flag and the connection name instead of
                ' proxy details.
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    m_objFTP.FTPConnect(m_objProfile.m_sHostName, _
                                        m_objProfile.m_sUserName, _
                                        m_objProfile.m_sPassWord, _
                                        m_objProfile.m_bAutoDialUp, _
                                        m_objProfile.m_sDialUpConnectionName, _
                                        m_objProfile.m_iServerPort)
            End Select
            ' Runs after the login because it may change the server's directory and list it to
            ' work out the time bias.
            InitChangeOfLocalModTime()
            ConnectToServer = True

        Catch objFTPEx As FtpException
            ShowMsgBoxWithOneString(2, objFTPEx.Message, gfrm_main)
            Return False
        Catch objThreaEx As ThreadAbortException
            'Just exit the Function
            Return False
        Catch objEx As Exception
            With New frmSendError
                .FormNameForBug = "cDownLoader"
                .SubroutineNameForBug = "ConnectToServer"
                .ErrDescriptionForBug = objEx.Message
                .Errn = -1
                .ErrStacktrace = objEx.StackTrace
                .Errp = objEx.Source
                .ShowDialog(gfrm_main)
            End With
            Exit Function
        End Try
    End Function
 
    ' If szRemotePath = m_objProfile.m_sRemoteFolder then create the sLocalParentDir + FileTitle(Remote)
    ' If szRemotePath = m_odproListProfile.m_sRemoteFolder + "SubDir" then create
    ' sLocalParentDir + \ + SubDir from remote listing
    Private Function GetDownLoadDestn(ByVal sRemotePath As String) As String
        ' With no current top-level item the profile's folders are the base. For remote root
        ' "/pub", local "C:\dl" and path "/pub/a/b.txt", Mid from position 6 gives "a/b.txt", so
        ' the result is "C:\dl\a\b.txt". When the remote root is "/", Mid starts at position 2 and
        ' drops only the leading slash.
        If sLocalParentDir = Nothing Then
            If m_objProfile.m_sRemoteFolder = "/" Then
                GetDownLoadDestn = _
                    m_objProfile.m_sLocalFolder & "\" & _
                    Mid(sRemotePath, (m_objProfile.m_sRemoteFolder.Length) + 1).Replace("/", "\")
            Else
                GetDownLoadDestn = _
                    m_objProfile.m_sLocalFolder & "\" & _
                    Mid(sRemotePath, (m_objProfile.m_sRemoteFolder.Length) + 2).Replace("/", "\")
            End If
            ' The concatenation can double a separator, for example when the local folder ends in
            ' "\" or the remainder starts with one, so each double backslash is folded to one.
            GetDownLoadDestn = GetDownLoadDestn.Replace("\\", "\")
            Exit Function
        End If

        ' For remote parent "/pub", local parent "D:\x" and path "/pub/docs/f.txt", Mid from
        ' position 6 gives "docs/f.txt", so the result is "D:\x\docs\f.txt".
        If sRemoteParentDir <> "/" Then
            GetDownLoadDestn = _
                sLocalParentDir & "\" & _
                Mid(sRemotePath, (sRemoteParentDir.Length) + 2).Replace("/", "\")
        Else
            ' With parent "/", Mid from position 1 keeps the whole path. "/docs" therefore gives
            ' "D:\x\" & "\docs", and the fold below turns that into "D:\x\docs".
            GetDownLoadDestn = _
                sLocalParentDir & "\" & _
                Mid(sRemotePath, (sRemoteParentDir.Length)).Replace("/", "\")
        End If
        GetDownLoadDestn = GetDownLoadDestn.Replace("\\", "\")
        Exit Function

    End Function

    'Checks that a local destination built from a remote listing stays below the local download folder.
    Private Function IsInsideDownLoadFolder(ByVal sLocalPath As String) As Boolean
        Try
            Dim sBase As String
            ' The base is chosen by the same rule GetDownLoadDestn uses, so the check matches how
            ' the path was built.
            If sLocalParentDir = Nothing Then
                sBase = m_objProfile.m_sLocalFolder
            Else
                sBase = sLocalParentDir
            End If
            ' The base gets a trailing separator so that "C:\dl" does not accept a sibling such as
            ' "C:\dl2\x". GetFullPath resolves any ".." segments that come from the listing before
            ' the prefix test runs, and gives the host's separator.
            Dim sFullBase As String = Path.GetFullPath(sBase & "\")
            ' GetFullPath keeps the trailing separator on Windows; the extra test covers any base
            ' for which it does not.
            If Not sFullBase.EndsWith(Path.DirectorySeparatorChar) Then
                sFullBase &= Path.DirectorySeparatorChar
            End If
            Dim sFullPath As String = Path.GetFullPath(sLocalPath)
            ' Ordinal and case-insensitive, matching how Windows compares paths. A path equal to
            ' the base without its trailing separator does not pass.
            Return sFullPath.StartsWith(sFullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Any exception, such as illegal path characters, makes the path count as outside, so
            ' the caller reports an invalid name and skips the entry.
            Return False
        End Try
    End Function

    'This function breaks a full path name into its parts and removes
    'the last one i.e file name, parent folder will be there in the root
    'bcoz C,D,E or  "/" are not supposed to be passed....Has corrected the - 1, so that
    'the last element is chopped off
    Private Function GetParentFolder(ByVal sFileOrFOlderName As String, Optional ByVal sSeparator As String = "\") As String
        Dim sArr() As String
        ' Only the first character of sSeparator is used. "C:\dl\a\b.txt" splits into four parts:
        ' "C:", "dl", "a" and "b.txt".
        sArr = sFileOrFOlderName.Split(CType(sSeparator, Char))
        Dim iCount As Integer
        ' Joins every part but the last two with the separator, and the line below appends the
        ' second-to-last part. "C:\dl\a\b.txt" gives "C:\dl\" and then "C:\dl\a". "/pub/f.txt"
        ' with "/" gives "/" and then "/pub".
        For iCount = LBound(sArr) To UBound(sArr) - 2
            GetParentFolder &= sArr(iCount) & sSeparator
        Next
        Try
            ' A path with no separator has only one part, so index -1 throws. The exception is
            ' swallowed and the function returns Nothing.
            GetParentFolder &= sArr(UBound(sArr) - 1)
        Catch ex1 As Exception
        End Try

    End Function

    ''' <summary>
    ''' Downloads one top-level file to its mapped local path. When the file already exists locally,
    ''' the sticky answers or a dialog decide whether to skip it, overwrite it, resume it or save it
    ''' under a date-stamped name. One engine error number is retried by reconnecting; any other
    ''' FtpException puts the file on the retry list.
    ''' </summary>
    Private Sub DownLoadFile(ByVal sRemotePath As String, ByVal lFileSize As Long, ByVal sDate As String)
        Dim oFileInfo As System.IO.FileInfo
        ' One dialog instance serves every prompt for this file and is disposed in the Finally
        ' block.
        Dim frmOverWrite As New frmOverWriteFile

        Dim bDone As Boolean
        bDone = False

        'New code 7/10/04 to add user and pass , if lost
        Dim iLoginCount As Integer
        iLoginCount = 0

        Try
            ' The result of ConnectToServer is ignored here; if it fails, the download call below
            ' raises the error that the retry handling deals with.
            If Not m_objFTP.IsConnected Then
                ConnectToServer()
            End If

            Try
                ' The parent folder comes from the same mapping as the file path, so missing
                ' intermediate folders are created before the transfer.
                If Not Directory.Exists(GetParentFolder(GetDownLoadDestn(sRemotePath), "\")) Then
                    Directory.CreateDirectory(GetParentFolder(GetDownLoadDestn(sRemotePath), "\"))
                Else
                    'OverWrite confirmation can still occur.
                End If
            Catch ex As ArgumentException
                ' An invalid local path ends this file without adding it to the retry list.
                RaiseEvent ErrorInDownload(sRemotePath, ex.Message)
                Exit Sub
            End Try

            m_iFilesTransferred += 1
            If (m_iFilesTransferred > 100 And gRegStatus <> registration.Registered) And False Then
                If Not m_bIsNagShown Then
                    RaiseEvent EvalLimitExceeded()
                    m_bIsNagShown = True
                End If
                Exit Sub
            End If

            ' Repeats only after a reconnect for the retryable error number; every other path sets
            ' bDone.
            Do While bDone = False
                Try
                    Dim sDestn As String
                    sDestn = GetDownLoadDestn(sRemotePath)

                    If IO.File.Exists(sDestn) Then
                        oFileInfo = New IO.FileInfo(sDestn)
                        ' The single-file resume answer is cleared for each attempt, while
                        ' m_bResumeAll keeps its value.
                        m_bResume = False
                        ' Prompts unless a NoToAll, YesToAll or AppendDatetimeAll answer is in
                        ' force. Single No, Yes and AppendDateTime answers lead to another prompt
                        ' for the next existing file.
                        If m_iConfirm <> OverWriteConfirm.NoToAll And _
                           m_iConfirm <> OverWriteConfirm.YesToAll And _
                           m_iConfirm <> OverWriteConfirm.AppendDatetimeAll Then
                            frmOverWrite.setParameters(True, GetFileTitle(sDestn, "\"), lFileSize, sDate, oFileInfo.Length, oFileInfo.LastWriteTime.ToString, sDestn)

                            'Try to resume
                            If oFileInfo.Length < lFileSize And g_FTPSetting.bResumeDownload Then
                                frmOverWrite.btnResume.Enabled = True
                                frmOverWrite.btnResumeAll.Enabled = True
                            Else
                                frmOverWrite.btnResume.Enabled = False
                                frmOverWrite.btnResumeAll.Enabled = False
                            End If
                            frmOverWrite.ShowDialog(gfrm_main)
                            ' Lets pending window messages run after the modal dialog closes,
                            ' before the transfer blocks the thread again.
                            Application.DoEvents()
                            ' The resume answers set flags and leave m_iConfirm unchanged, so the
                            ' overwrite answer from before still applies to later files.
                            Select Case frmOverWrite.m_iAction
                                Case OverWriteFile.NoToAll
                                    m_iConfirm = OverWriteConfirm.NoToAll

                                Case OverWriteFile.NO
                                    m_iConfirm = OverWriteConfirm.No
                                Case OverWriteFile.YES
                                    m_iConfirm = OverWriteConfirm.Yes
                                Case OverWriteFile.YesToAll
                                    m_iConfirm = OverWriteConfirm.YesToAll
                                Case OverWriteFile.Resume
                                    m_bResume = True
                                Case OverWriteFile.ResumeAll
                                    m_bResumeAll = True
                                Case OverWriteFile.AppendDateTime
                                    m_iConfirm = OverWriteConfirm.AppendDateTime
                                Case OverWriteFile.AppendDatetimeAll
                                    m_iConfirm = OverWriteConfirm.AppendDatetimeAll
                            End Select


                        Else
                            'will prevent the resume code if resume all wasclicked once before
                            'And new FileSIze>File.Length(previously downloaded)
                            If Not m_bResumeAll And lFileSize > oFileInfo.Length Then
                                frmOverWrite.setParameters(True, GetFileTitle(sDestn, "\"), lFileSize, sDate, oFileInfo.Length, oFileInfo.LastWriteTime.ToString, sDestn)
                                If oFileInfo.Length < lFileSize And g_FTPSetting.bResumeDownload Then
                                    frmOverWrite.btnResume.Enabled = True
                                    frmOverWrite.btnResumeAll.Enabled = True
                                Else
                                    frmOverWrite.btnResume.Enabled = False
                                    frmOverWrite.btnResumeAll.Enabled = False
                                End If
                                frmOverWrite.ShowDialog(gfrm_main)
                                Application.DoEvents()
                                Select Case frmOverWrite.m_iAction
                                    Case OverWriteFile.NoToAll
                                        m_iConfirm = OverWriteConfirm.NoToAll

                                    Case OverWriteFile.NO
                                        m_iConfirm = OverWriteConfirm.No
                                    Case OverWriteFile.YES
                                        m_iConfirm = OverWriteConfirm.Yes
                                    Case OverWriteFile.YesToAll
                                        m_iConfirm = OverWriteConfirm.YesToAll
                                    Case OverWriteFile.Resume
                                        m_bResume = True
                                    Case OverWriteFile.ResumeAll
                                        m_bResumeAll = True
                                    Case OverWriteFile.AppendDateTime
                                        m_iConfirm = OverWriteConfirm.AppendDateTime
                                    Case OverWriteFile.AppendDatetimeAll
                                        m_iConfirm = OverWriteConfirm.AppendDatetimeAll
                                End Select
                            End If
                        End If
                        'REsume all variable is added to handlelresume all from prcesssed listing
                        If m_bResume Or m_bResumeAll Then
                            ' Only with a detected time bias and the profile's modification-time
                            ' option is the parsed listing date sent; otherwise the engine
                            ' receives a fixed date literal.
                            If (m_oTimeBiasDetector.m_bTimeBiasDetected And _
                                m_objProfile.m_bChangeModificationTimeAfterUpload) Then
                                m_objFTP.FileResumeDownLoad(sDestn, _
                                                            sRemotePath, _
                                                            ConvertFTPStringToDate(sDate))
                            Else
                                m_objFTP.FileResumeDownLoad(sDestn, _
                                                            sRemotePath, _
                                                            #1/1/1857 1:01:00 AM#)
                            End If

                        Else
                            ' No and NoToAll leave the existing file as it is and raise no event
                            ' for it.
                            If (m_iConfirm) <> OverWriteConfirm.No And _
                                (m_iConfirm) <> OverWriteConfirm.NoToAll Then
                                Dim iTransferType As Integer
                                iTransferType = getFileTransferTypeForDirect(sRemotePath)
                                If m_iConfirm = OverWriteConfirm.AppendDateTime Or m_iConfirm = OverWriteConfirm.AppendDatetimeAll Then
                                    ' Appending the date and time to the name leaves the existing
                                    ' local file in place and writes a new one beside it.
                                    sDestn = ModFunction.AppendDateAndtime(sDestn)
                                End If
                                If (m_oTimeBiasDetector.m_bTimeBiasDetected And _
                                    m_objProfile.m_bChangeModificationTimeAfterUpload) Then
                                    m_objFTP.FileDownLoad(sRemotePath, _
                                                          sDestn, _
                                                          lFileSize, True, _
                                                          CType(iTransferType, FTPTransferType), _
                                                          ConvertFTPStringToDate(sDate))
                                Else
                                    m_objFTP.FileDownLoad(sRemotePath, _
                                                          sDestn, _
                                                          lFileSize, True, _
                                                          CType(iTransferType, FTPTransferType), _
                                                          #1/1/1857 1:01:00 AM#)
                                End If
                            End If
                        End If
                    Else
                        ' No local file exists, so the transfer starts without any dialog.
                        Dim iTransferType As Integer
                        iTransferType = getFileTransferTypeForDirect(sRemotePath)
                        If (m_oTimeBiasDetector.m_bTimeBiasDetected And _
                                m_objProfile.m_bChangeModificationTimeAfterUpload) Then
                            m_objFTP.FileDownLoad(sRemotePath, _
                                                  sDestn, _
                                                  lFileSize, True, _
                                                  CType(iTransferType, FTPTransferType), _
                                                  ConvertFTPStringToDate(sDate))
                        Else
                            m_objFTP.FileDownLoad(sRemotePath, _
                                                  sDestn, _
                                                  lFileSize, True, _
                                                  CType(iTransferType, FTPTransferType), _
                                                  #1/1/1857 1:01:00 AM#)
                        End If
                    End If
                    bDone = True
                Catch objFTPEx As FtpException
                    ' This engine error number is counted against the profile's login-retry limit.
                    ' With a limit of 2, the first two failures reconnect and loop; the third
                    ' makes the count 3, which is above 2, so the file is recorded as failed.
                    If objFTPEx.m_nNumber = -2147220367 Then
                        iLoginCount += 1
                        If iLoginCount > m_objProfile.m_iLoginRetries Then
                            Dim oDownLoadRec As udtDownLoadRec
                            With oDownLoadRec
                                .m_bIsDirectory = False
                                .m_nFileSize = lFileSize
                                .m_sName = sRemotePath
                                .m_sDate = sDate
                                ' The retry record keeps the top-level local folder and the remote
                                ' parent, so a retry can rebuild the same destination through
                                ' GetDownLoadDestn.
                                .m_sDestDir = sLocalParentDir
                                .m_sParentDir = GetParentFolder(sRemotePath, "/")
                            End With
                            AddToDownLoadRetryList(oDownLoadRec)
                            If Not m_bContinueOnError Then
                                m_bContinueAfterError = False
                            End If
                            RaiseEvent ErrorInDownload(sRemotePath, objFTPEx.Message)
                            bDone = True
                        End If
                        If Not bDone Then
                            ConnectToServer()
                        End If
                    Else
                        Dim oDownLoadRec As udtDownLoadRec
                        With oDownLoadRec
                            .m_bIsDirectory = False
                            .m_nFileSize = lFileSize
                            .m_sName = sRemotePath
                            .m_sDate = sDate
                            .m_sDestDir = sLocalParentDir
                            .m_sParentDir = GetParentFolder(sRemotePath, "/")
                        End With
                        AddToDownLoadRetryList(oDownLoadRec)
                        If Not m_bContinueOnError Then
                            m_bContinueAfterError = False
                        End If
                        RaiseEvent ErrorInDownload(sRemotePath, objFTPEx.Message)
                        bDone = True
                    End If
                End Try
            Loop

        Catch objThreadEx As ThreadAbortException
            ' Exceptions other than FtpException and thread aborts pass through to the handlers in
            ' PerformDownLoad.
            Throw objThreadEx
        Finally
            frmOverWrite.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing. After the whole subtree has been
    ''' processed it counts one finished root item and reports progress from that count.
    ''' </summary>
    Private Function DownLoadFolder(ByVal sRemoteFolder As String)
        Try
            RecursiveDownLoadFolder(sRemoteFolder)
            m_nItemsCompleted += 1
            RaiseEvent FinishedDownLoadWithCache(GetProgressForWithoutCache(m_nItemsCompleted))
        Catch objThreadEx As ThreadAbortException
            Throw objThreadEx
        End Try
    End Function

    ''' <summary>
    ''' Walks each root node of the trvCache field and returns the first node whose path matches
    ''' sRemoteFolder, or Nothing. The For Each casts every node to cRemoteTreeNode.
    ''' </summary>
    Private Function GetTreeOfRemoteFolder(ByVal oTrvCache As TreeView, _
                                            ByVal sRemoteFolder As String) As cRemoteTreeNode
        Dim oRetRemoteTreeNode As cRemoteTreeNode

        Dim oSelectedNode As New cRemoteTreeNode
        Dim oSelectedRemoteNode As New cRemoteTreeNode
        Dim oRemoteTreeNode As New cRemoteTreeNode

        For Each oRemoteTreeNode In trvCache.Nodes
            oRetRemoteTreeNode = RecursiveBrowse(oRemoteTreeNode, sRemoteFolder)
            If Not oRetRemoteTreeNode Is Nothing Then
                Return oRetRemoteTreeNode
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Tree paths use backslashes, so they are turned into slashes before being compared with the
    ''' remote path. The search goes down only into children whose path occurs within the target:
    ''' for "/pub/docs" it enters "/pub" but not "/tmp".
    ''' </summary>
    Private Function RecursiveBrowse(ByVal oRemoteNode As cRemoteTreeNode, _
                                    ByVal sRemoteFolder As String) As cRemoteTreeNode
        Dim oErrProvider As New ErrorProvider
        Dim oFoundNode As cRemoteTreeNode
        Dim oSubNode As cRemoteTreeNode

        If sRemoteFolder = oRemoteNode.FullPath.Replace("\", "/") Then
            Return oRemoteNode
        End If

        For Each oSubNode In oRemoteNode.Nodes
            If sRemoteFolder.IndexOf(oSubNode.FullPath.Replace("\", "/")) > -1 Then
                oFoundNode = RecursiveBrowse(oSubNode, sRemoteFolder)
                If Not oFoundNode Is Nothing Then
                    Return oFoundNode
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Lists one remote folder, makes sure the matching local folder exists (asking before reusing
    ''' an existing one), downloads each file entry and recurses into each folder and link entry.
    ''' Shared answer fields and m_bContinueAfterError carry state across every level.
    ''' </summary>
    Private Sub RecursiveDownLoadFolder(ByVal sRemoteFolder As String)
        Dim oDirList As New cFTPDirList
        Dim oFileInfo As System.IO.FileInfo
        Dim frmOverWrite As New frmOverWriteFile
        Dim frmOverWriteFolder As New frmOverWriteFolder
        Dim bDone As Boolean = False
        Dim iLoginCount As Integer = 0
        ' The Finally block disposes both dialogs at every exit, including the early Exit Sub
        ' lines.
        Try

        ' Checked on entry, so the recursion stops from the next folder onward once a failure has
        ' cleared the flag.
        If Not m_bContinueAfterError Then
            Exit Sub
        End If
        Dim iCount As Integer
        If Not m_objFTP.IsConnected Then
            ConnectToServer()
        End If

        Try
            ' The directory change must succeed before listing, because the listing describes the
            ' current server directory.
            m_objFTP.FTPChangeDirectory(sRemoteFolder)
            oDirList = m_objFTP.GetDirectoryListing()
        Catch objFTPEx As FtpException
            ' A failed listing leaves oDirList empty, so the loop below does nothing, but the
            ' local folder is still created or confirmed.
            RaiseEvent ErrorInFolderListing(sRemoteFolder, objFTPEx.Message)
            'Dont need to add to download retry list for this.
            'If the user comes across this error,then he would have to manually situate himself at this directory again
        End Try

        'check if the sRemoteFolder exists in local filesystem
        Dim sLocalDestn As String
        ' Maps the folder itself to its local path, for example "/pub/docs" to "D:\x\docs" when
        ' the top-level remote parent is "/pub".
        sLocalDestn = GetDownLoadDestn(sRemoteFolder)
        If Not Directory.Exists(sLocalDestn) Then
            Directory.CreateDirectory(sLocalDestn)
        Else
            'Confirm if to overwrite existing folder content

            If m_iConfirm <> OverWriteConfirm.NoToAll And _
                m_iConfirm <> OverWriteConfirm.YesToAll Then

                frmOverWriteFolder.setParameters(GetFileTitle(sLocalDestn, "\"))

                frmOverWriteFolder.ShowDialog(gfrm_main)

                Select Case frmOverWriteFolder.m_iAction
                    Case OverWriteFile.NoToAll
                        m_iConfirm = OverWriteConfirm.NoToAll
                    Case OverWriteFile.NO
                        m_iConfirm = OverWriteConfirm.No
                    Case OverWriteFile.YES
                        m_iConfirm = OverWriteConfirm.Yes
                    Case OverWriteFile.YesToAll
                        m_iConfirm = OverWriteConfirm.YesToAll
                End Select
                ' Clears any append answer after the folder prompt, so the files in this folder
                ' start with no append answer.
                m_bappenddt = False
                m_bappenddtall = False

            End If
            ' No or NoToAll skips the whole folder, including its subfolders. A single No stays in
            ' m_iConfirm, so the next existing folder prompts again.
            If m_iConfirm = OverWriteConfirm.No Or m_iConfirm = OverWriteConfirm.NoToAll Then
                Exit Sub
            End If
        End If

        ' Entries of the listing are indexed from 1.
        For iCount = 1 To oDirList.Count()
            m_iFilesTransferred += 1
            If (m_iFilesTransferred > 100 And gRegStatus <> registration.Registered) And False Then
                If Not m_bIsNagShown Then
                    RaiseEvent EvalLimitExceeded()
                    m_bIsNagShown = True
                End If
                Exit For
            End If

            bDone = False
            If Not oDirList.Item(iCount).m_bDirectory Then
                Dim sRemoteFilePath As String
                Dim nSize As Long
                Dim sDate As String

                ' Remote path and date string come from the listing. The date joins the listing's
                ' date and time with a space, which is the shape ConvertFTPStringToDate splits
                ' into four fields.
                sRemoteFilePath = oDirList.Item(iCount).m_sParentDir & "/" & oDirList.Item(iCount).m_sFileName
                nSize = oDirList.Item(iCount).m_lSize
                sDate = oDirList.Item(iCount).m_sDate & " " & oDirList.Item(iCount).m_sTime

                sLocalDestn = GetDownLoadDestn(sRemoteFilePath)
                ' Rejects an entry whose name would resolve outside the download base, for example
                ' one containing ".." segments. Setting bDone skips the download loop for it.
                If Not IsInsideDownLoadFolder(sLocalDestn) Then
                    RaiseEvent ErrorInDownload(sRemoteFilePath, "Invalid file name")
                    bDone = True
                End If
                Do While bDone = False
                    Try
                        'Now download the file
                        If System.IO.File.Exists(sLocalDestn) Then
                            oFileInfo = New System.IO.FileInfo(sLocalDestn)
                            ' The per-file append and resume answers are cleared for each attempt,
                            ' while the "All" flags keep their values.
                            m_bappenddt = False
                            m_bResume = False
                            ' Prompts unless AppendDatetimeAll, NoToAll or YesToAll is in force.
                            ' The last clause suppresses the prompt when m_iConfirm holds
                            ' ResumeAll and the remote entry is smaller than the local file.
                            If m_bappenddtall = False And m_iConfirm <> OverWriteConfirm.NoToAll And m_iConfirm <> OverWriteConfirm.YesToAll And _
                               Not (m_iConfirm = OverWriteConfirm.ResumeAll And oDirList.Item(iCount).m_lSize < oFileInfo.Length) Then
                                frmOverWrite.setParameters(True, GetFileTitle(sLocalDestn, "\"), nSize, _
                                                            sDate, oFileInfo.Length, oFileInfo.LastWriteTime.ToString, sLocalDestn)
                                If oFileInfo.Length < oDirList.Item(iCount).m_lSize And g_FTPSetting.bResumeDownload Then
                                    frmOverWrite.btnResume.Enabled = True
                                    frmOverWrite.btnResumeAll.Enabled = True
                                Else
                                    frmOverWrite.btnResume.Enabled = False
                                    frmOverWrite.btnResumeAll.Enabled = False
                                End If
                                frmOverWrite.ShowDialog(gfrm_main)
                                Application.DoEvents()
                                ' Unlike DownLoadFile, append answers go to the m_bappenddt flags
                                ' here, so m_iConfirm keeps the earlier overwrite answer.
                                Select Case frmOverWrite.m_iAction
                                    Case OverWriteFile.NoToAll
                                        m_iConfirm = OverWriteConfirm.NoToAll

                                    Case OverWriteFile.NO
                                        m_iConfirm = OverWriteConfirm.No
                                    Case OverWriteFile.YES
                                        m_iConfirm = OverWriteConfirm.Yes
                                    Case OverWriteFile.YesToAll
                                        m_iConfirm = OverWriteConfirm.YesToAll
                                    Case OverWriteFile.Resume
                                        m_bResume = True
                                    Case OverWriteFile.ResumeAll
                                        m_bResumeAll = True
                                    Case OverWriteFile.AppendDateTime
                                        m_bappenddt = True
                                    Case OverWriteFile.AppendDatetimeAll
                                        m_bappenddtall = True
                                End Select
                            Else
                                ' Under a sticky answer the user is asked again when the remote
                                ' entry is larger than the local file and ResumeAll has not been
                                ' chosen. Here the resume buttons depend on the sizes alone.
                                If Not m_bResumeAll And oDirList.Item(iCount).m_lSize > oFileInfo.Length Then
                                    frmOverWrite.setParameters(True, GetFileTitle(sLocalDestn, "\"), nSize, _
                                                             sDate, oFileInfo.Length, oFileInfo.LastWriteTime.ToString, sLocalDestn)
                                    If oFileInfo.Length < oDirList.Item(iCount).m_lSize Then
                                        frmOverWrite.btnResume.Enabled = True
                                        frmOverWrite.btnResumeAll.Enabled = True
                                    Else
                                        frmOverWrite.btnResume.Enabled = False
                                        frmOverWrite.btnResumeAll.Enabled = False
                                    End If
                                    frmOverWrite.ShowDialog(gfrm_main)
                                    Application.DoEvents()
                                    Select Case frmOverWrite.m_iAction
                                        Case OverWriteFile.NoToAll
                                            m_iConfirm = OverWriteConfirm.NoToAll

                                        Case OverWriteFile.NO
                                            m_iConfirm = OverWriteConfirm.No
                                        Case OverWriteFile.YES
                                            m_iConfirm = OverWriteConfirm.Yes
                                        Case OverWriteFile.YesToAll
                                            m_iConfirm = OverWriteConfirm.YesToAll
                                        Case OverWriteFile.Resume
                                            m_bResume = True
                                        Case OverWriteFile.ResumeAll
                                            m_bResumeAll = True
                                        Case OverWriteFile.AppendDateTime
                                            m_bappenddt = True
                                        Case OverWriteFile.AppendDatetimeAll
                                            m_bappenddtall = True
                                    End Select
                                End If
                            End If
                            'REsume all variable is added to handlelresume all from prcesssed listing
                            If m_bResume Or m_bResumeAll Then
                                RaiseEvent StartingDownLoadWithoutCache(sRemoteFilePath)
                                If (m_oTimeBiasDetector.m_bTimeBiasDetected And _
                                        m_objProfile.m_bChangeModificationTimeAfterUpload) Then
                                    m_objFTP.FileResumeDownLoad(sLocalDestn, _
                                                                sRemoteFilePath, _
                                                                ConvertFTPStringToDate(sDate))
                                Else
                                    m_objFTP.FileResumeDownLoad(sLocalDestn, _
                                                                sRemoteFilePath, _
                                                                #1/1/1857 1:01:00 AM#)
                                End If
                            Else
                                'When Ascii is Checked :- if extension matches, Send transfermode parameter ASCII
                                If ((m_iConfirm <> OverWriteConfirm.No And _
                                            m_iConfirm <> OverWriteConfirm.NoToAll) Or _
                                            m_bappenddt Or m_bappenddtall) Then
                                    RaiseEvent StartingDownLoadWithoutCache(sRemoteFilePath)
                                    Dim iTransferType As Integer
                                    iTransferType = getFileTransferTypeForDirect(sRemoteFilePath)
                                    If m_bappenddt Or m_bappenddtall Then
                                        sLocalDestn = ModFunction.AppendDateAndtime(sLocalDestn)
                                    End If
                                    If (m_oTimeBiasDetector.m_bTimeBiasDetected And _
                                    m_objProfile.m_bChangeModificationTimeAfterUpload) Then
                                        m_objFTP.FileDownLoad(sRemoteFilePath, _
                                                              sLocalDestn, _
                                                              oDirList.Item(iCount).m_lSize, True, _
                                                              CType(iTransferType, FTPTransferType), _
                                                              ConvertFTPStringToDate(sDate))
                                    Else
                                        m_objFTP.FileDownLoad(sRemoteFilePath, _
                                                              sLocalDestn, _
                                                              oDirList.Item(iCount).m_lSize, True, _
                                                              CType(iTransferType, FTPTransferType), _
                                                              #1/1/1857 1:01:00 AM#)
                                    End If
                                End If
                            End If

                        Else
                            'Condition when destn r u-0present in destn folder
                            Dim iTransferType As Integer
                            RaiseEvent StartingDownLoadWithoutCache(sRemoteFilePath)
                            iTransferType = getFileTransferTypeForDirect(sRemoteFilePath)

                            If (m_oTimeBiasDetector.m_bTimeBiasDetected And _
                                    m_objProfile.m_bChangeModificationTimeAfterUpload) Then
                                m_objFTP.FileDownLoad(sRemoteFilePath, _
                                                      sLocalDestn, _
                                                      oDirList.Item(iCount).m_lSize, True, _
                                                      CType(iTransferType, FTPTransferType), _
                                                      ConvertFTPStringToDate(sDate))
                            Else
                                m_objFTP.FileDownLoad(sRemoteFilePath, _
                                                      sLocalDestn, _
                                                      oDirList.Item(iCount).m_lSize, True, _
                                                      CType(iTransferType, FTPTransferType), _
                                                      #1/1/1857 1:01:00 AM#)
                            End If
                        End If

                        'oDirList already contains the current folder contents
                        If IsParentInDownLoadList(oDirList.Item(iCount).m_sParentDir) Then
                            Dim iPercent As Integer
                            iPercent = ((iCount * 100) / (oDirList.Count * m_oDownloadList.Length))
                            RaiseEvent FinishedDownLoadWithoutCache(iPercent)
                        End If
                        bDone = True
                    Catch objftpEx As FtpException
                        ' Same retry rule as DownLoadFile. Here the record's m_sDestDir is the
                        ' file's own local folder rather than the top-level one.
                        If objftpEx.m_nNumber = -2147220367 Then
                            iLoginCount += 1
                            If iLoginCount > m_objProfile.m_iLoginRetries Then
                                Dim oDownLoadRec As udtDownLoadRec
                                With oDownLoadRec
                                    .m_bIsDirectory = False
                                    .m_nFileSize = oDirList.Item(iCount).m_lSize
                                    .m_sName = sRemoteFilePath
                                    .m_sDate = sDate
                                    .m_sDestDir = GetParentFolder(GetDownLoadDestn(sRemoteFilePath), "\")
                                    .m_sParentDir = GetParentFolder(sRemoteFilePath, "/")
                                End With
                                AddToDownLoadRetryList(oDownLoadRec)
                                If Not m_bContinueOnError Then
                                    m_bContinueAfterError = False
                                End If
                                RaiseEvent ErrorInDownload(oDirList.Item(iCount).m_sParentDir & "/" & oDirList.Item(iCount).m_sFileName, objftpEx.Message)
                                bDone = True
                            End If
                            If Not bDone Then
                                ConnectToServer()
                            End If
                        Else
                            Dim oDownLoadRec As udtDownLoadRec
                            With oDownLoadRec
                                .m_bIsDirectory = False
                                .m_nFileSize = oDirList.Item(iCount).m_lSize
                                .m_sName = sRemoteFilePath
                                .m_sDate = sDate
                                .m_sDestDir = GetParentFolder(GetDownLoadDestn(sRemoteFilePath), "\")
                                .m_sParentDir = GetParentFolder(sRemoteFilePath, "/")
                            End With
                            AddToDownLoadRetryList(oDownLoadRec)
                            If Not m_bContinueOnError Then
                                m_bContinueAfterError = False
                            End If
                            RaiseEvent ErrorInDownload(oDirList.Item(iCount).m_sParentDir & "/" & oDirList.Item(iCount).m_sFileName, objftpEx.Message)
                            bDone = True
                        End If
                    End Try
                Loop
            Else
                ' "." and ".." are skipped so the recursion does not revisit the current or parent
                ' folder.
                If oDirList.Item(iCount).m_bDirectory And Not oDirList.Item(iCount).m_sFileName = "." And Not oDirList.Item(iCount).m_sFileName = ".." Then
                    Dim sRemoteSubFolder As String
                    sRemoteSubFolder = oDirList.Item(iCount).m_sParentDir & "/" & oDirList.Item(iCount).m_sFileName
                    sLocalDestn = GetDownLoadDestn(sRemoteSubFolder)

                    ' A folder entry whose local path falls outside the download base is reported
                    ' and not entered.
                    If Not IsInsideDownLoadFolder(sLocalDestn) Then
                        RaiseEvent ErrorInDownload(sRemoteSubFolder, "Invalid folder name")
                    ElseIf Directory.Exists(sRemoteSubFolder) Then
                        If m_iConfirm <> OverWriteConfirm.NoToAll And m_iConfirm <> OverWriteConfirm.YesToAll Then

                            ' The dialog names the parent of the folder now being listed.
                            frmOverWriteFolder.setParameters(GetParentFolder(sRemoteFolder, "/"))

                            frmOverWriteFolder.ShowDialog(gfrm_main)

                            Select Case frmOverWriteFolder.m_iAction
                                Case OverWriteFile.NoToAll
                                    m_iConfirm = OverWriteConfirm.NoToAll
                                Case OverWriteFile.NO
                                    m_iConfirm = OverWriteConfirm.No
                                Case OverWriteFile.YES
                                    m_iConfirm = OverWriteConfirm.Yes
                                Case OverWriteFile.YesToAll
                                    m_iConfirm = OverWriteConfirm.YesToAll
                            End Select
                        End If
                        If m_iConfirm <> OverWriteConfirm.No And m_iConfirm <> OverWriteConfirm.NoToAll Then
                            ' Each recursive call sets up its own listing and dialogs; the shared
                            ' answer fields carry choices made deeper in the tree back up to this
                            ' level.
                            RecursiveDownLoadFolder(sRemoteSubFolder)
                        End If
                    Else
                        RecursiveDownLoadFolder(sRemoteSubFolder)
                    End If

                    If IsParentInDownLoadList(oDirList.Item(iCount).m_sParentDir) Then
                        Dim iPercent As Integer

                        iPercent = ((iCount * 100) / (oDirList.Count * m_oDownloadList.Length))

                        'otherwise,the progress bar will be reset to 0 after the first RemoteSide folder has been downloaded..
                        RaiseEvent FinishedDownLoadWithoutCache(iPercent)
                    End If
                ElseIf oDirList.Item(iCount).m_bIsLink And Not oDirList.Item(iCount).m_sFileName = "." And Not oDirList.Item(iCount).m_sFileName = ".." Then
                    Dim sRemoteSubFolder As String
                    sRemoteSubFolder = oDirList.Item(iCount).m_sParentDir & "/" & oDirList.Item(iCount).m_sFileName
                    sLocalDestn = GetDownLoadDestn(sRemoteSubFolder)

                    If Not IsInsideDownLoadFolder(sLocalDestn) Then
                        RaiseEvent ErrorInDownload(sRemoteSubFolder, "Invalid folder name")
                    ElseIf Directory.Exists(sRemoteSubFolder) Then
                        If m_iConfirm <> OverWriteConfirm.NoToAll And m_iConfirm <> OverWriteConfirm.YesToAll Then

                            frmOverWriteFolder.setParameters(GetParentFolder(sRemoteFolder, "/"))

                            frmOverWriteFolder.ShowDialog(gfrm_main)

                            Select Case frmOverWriteFolder.m_iAction
                                Case OverWriteFile.NoToAll
                                    m_iConfirm = OverWriteConfirm.NoToAll
                                Case OverWriteFile.NO
                                    m_iConfirm = OverWriteConfirm.No
                                Case OverWriteFile.YES
                                    m_iConfirm = OverWriteConfirm.Yes
                                Case OverWriteFile.YesToAll
                                    m_iConfirm = OverWriteConfirm.YesToAll
                            End Select
                        End If
                        If m_iConfirm <> OverWriteConfirm.No And m_iConfirm <> OverWriteConfirm.NoToAll Then
                            RecursiveDownLoadFolder(sRemoteSubFolder)
                        End If
                    Else
                        RecursiveDownLoadFolder(sRemoteSubFolder)
                    End If

                    If IsParentInDownLoadList(oDirList.Item(iCount).m_sParentDir) Then
                        Dim iPercent As Integer

                        iPercent = ((iCount * 100) / (oDirList.Count * m_oDownloadList.Length))

                        RaiseEvent FinishedDownLoadWithoutCache(iPercent)
                    End If
                End If
            End If
        Next
        Finally
            frmOverWrite.Dispose()
            frmOverWriteFolder.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the size of each file node and recurses into each folder node. Folder sizes 10 and 20
    ''' plus a subfolder holding 5 give 35 when the field started at 0. The recursive results are
    ''' not used, because the field carries the running total.
    ''' </summary>
    Private Function GetRecursiveFolderSizeWithCache(ByVal oTreeNode As cRemoteTreeNode) As Long
        Dim oInnerNewTreeNode As cRemoteTreeNode
        ' A node with no children returns 0, not the field's current total.
        If oTreeNode.GetNodeCount(False) = 0 Then
            Return 0
        End If

        For Each oInnerNewTreeNode In oTreeNode.Nodes
            If Not oInnerNewTreeNode.bDirectory Then
                lFolderDownLoadSize += oInnerNewTreeNode.lSize
            Else
                GetRecursiveFolderSizeWithCache(oInnerNewTreeNode)
            End If
        Next
        Return lFolderDownLoadSize
    End Function

    ''' <summary>
    ''' A single file counts 1 and several items count as the list length. A single folder counts
    ''' the entries of its listing, which requires a connection and changes the server's current
    ''' directory.
    ''' </summary>
    Private Function GetDownLoadItemCountForWithoutCache() As Integer
        Dim oDirList As New cFTPDirList

        If m_oDownloadList Is Nothing Then
            Return 0
        End If

        If m_oDownloadList.Length = 1 Then
            If Not m_oDownloadList(0).m_bIsDirectory Then
                Return 1
            End If
            'ok now for the hell of it,check if the profile is changed and this directory cannot be browsed into,then we are in trouble..
            If Not m_objFTP.IsConnected Then
                ConnectToServer()
            End If

            m_objFTP.FTPChangeDirectory(m_oDownloadList(0).m_sName)
            oDirList = m_objFTP.GetDirectoryListing()
            Return oDirList.Count()
        Else
            Return m_oDownloadList.Length
        End If

    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing; it exists only to clear the four
    ''' progress fields.
    ''' </summary>
    Private Function ResetVariables()
        m_nTotalDownLoadSize = 0
        m_nDonwloadCompletedBytes = 0
        m_nRootItemCount = 0
        m_nItemsCompleted = 0
    End Function

    ''' <summary>
    ''' Uses the field rather than the argument; the one call passes the same value. One of four
    ''' roots gives 25. A root count of 0 yields an infinite quotient, the conversion to Int16
    ''' throws, the error is logged, and the function returns 0.
    ''' </summary>
    Private Function GetProgressForWithoutCache(ByVal iCompleted As Integer) As Int16
        Try
            Return (m_nItemsCompleted / m_nRootItemCount) * 100
        Catch ex As Exception
            DebugWriteLine("Error in GetProgressForWithoutCache : " & ex.Message, False)
        End Try

    End Function

    ''' <summary>
    ''' Byte-based progress, with 100 when no total is known.
    ''' </summary>
    Private Function GetProgressForWithCache(ByVal iCompleted As Integer) As Int16

        If m_nTotalDownLoadSize > 0 Then
            Return (m_nDonwloadCompletedBytes / m_nTotalDownLoadSize) * 100
        Else
            Return 100
        End If

    End Function

    ''' <summary>
    ''' Exact string match against each top-level remote path, so only listing entries whose parent
    ''' is a top-level item count. Entries in deeper subfolders do not.
    ''' </summary>
    Private Function IsParentInDownLoadList(ByVal sParentFolder As String) As Boolean
        If m_oDownloadList Is Nothing Then
            Return False
        End If

        Dim iCount As Integer

        For iCount = LBound(m_oDownloadList) To UBound(m_oDownloadList)
            If m_oDownloadList(iCount).m_sName = sParentFolder Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Grows the array by one and fills the new last slot: Nothing becomes one element, and
    ''' otherwise ReDim Preserve to the current length adds one element, so three become four. The
    ''' one-element case gives the same result by its own branch.
    ''' </summary>
    Private Sub AddToDownLoadRetryList(ByVal oDownLoadRec As udtDownLoadRec)
        If m_oRetryDownloadList Is Nothing Then
            ReDim m_oRetryDownloadList(0)
        Else
            If m_oRetryDownloadList.Length = 1 Then
                ReDim Preserve m_oRetryDownloadList(1)
            Else
                ReDim Preserve m_oRetryDownloadList(m_oRetryDownloadList.Length)
            End If
        End If
        m_oRetryDownloadList(UBound(m_oRetryDownloadList)).m_bIsDirectory = oDownLoadRec.m_bIsDirectory
        m_oRetryDownloadList(UBound(m_oRetryDownloadList)).m_nFileSize = oDownLoadRec.m_nFileSize
        m_oRetryDownloadList(UBound(m_oRetryDownloadList)).m_sDate = oDownLoadRec.m_sDate
        m_oRetryDownloadList(UBound(m_oRetryDownloadList)).m_sDestDir = oDownLoadRec.m_sDestDir
        m_oRetryDownloadList(UBound(m_oRetryDownloadList)).m_sName = oDownLoadRec.m_sName
        m_oRetryDownloadList(UBound(m_oRetryDownloadList)).m_sParentDir = oDownLoadRec.m_sParentDir

    End Sub

    ''' <summary>
    ''' Expects four space-separated fields: day, three-letter English month, year, and
    ''' hours:minutes. Seconds are set to 0.
    ''' </summary>
    Private Function ConvertFTPStringToDate(ByVal sDateTimeString As String) As DateTime
        Try
            Dim sDateParts() As String
            Dim sFields() As String
            sFields = sDateTimeString.Split(CType(" ", Char))
            ' The first three fields are joined and split again, which leaves the day, month and
            ' year in parts 0 to 2.
            sDateParts = (sFields(0) & " " & sFields(1) & " " & sFields(2)).Trim.Split(CType(" ", Char))
            Dim sTimeParts() As String = sFields(3).Trim.Split(CType(":", Char))
            Dim sMonthStr As String = sDateParts(1)
            Dim iMonthValue As Int16
            ' An unknown month leaves the value 0, so the DateTime constructor throws and the
            ' catch returns Now.
            Select Case sMonthStr
                Case "Jan"
                    iMonthValue = 1
                Case "Feb"
                    iMonthValue = 2
                Case "Mar"
                    iMonthValue = 3
                Case "Apr"
                    iMonthValue = 4
                Case "May"
                    iMonthValue = 5
                Case "Jun"
                    iMonthValue = 6
                Case "Jul"
                    iMonthValue = 7
                Case "Aug"
                    iMonthValue = 8
                Case "Sep"
                    iMonthValue = 9
                Case "Oct"
                    iMonthValue = 10
                Case "Nov"
                    iMonthValue = 11
                Case "Dec"
                    iMonthValue = 12
            End Select
            Dim iDay As Int16
            Dim iYear As Integer
            iDay = CType(Val(sDateParts(0)), Int16)
            iYear = CType(Val(sDateParts(2)), Integer)
            Dim iHour As Int16
            Dim iMinutes As Int16
            iHour = CType(Val(sTimeParts(0)), Int16)
            iMinutes = CType(Val(sTimeParts(1)), Int16)

            Return New DateTime(iYear, iMonthValue, iDay, iHour, iMinutes, 0)
        Catch ex As Exception
            ' Any malformed string, such as a missing field or an extra space that shifts the
            ' fields, gives the current local time instead of an error.
            Return Now
        End Try
    End Function

    Public ReadOnly Property TimeBiasDetector() As clsTimeBiasDetector
        Get
            Return m_oTimeBiasDetector
        End Get
    End Property

    ''' <summary>
    ''' Stores the three values and passes the bias to the engine. Both the engine's
    ''' modification-time option and the bias flag are enabled only when a bias was detected and
    ''' local times are to be changed.
    ''' </summary>
    Private Sub SetModTimeSettings(ByVal bChangeLocalLastModTime As Boolean, ByVal iTimeBiasMinutes As Integer, ByVal bIsTimeBiasDetected As Boolean)
        Me.m_bChangeLocalLastModTime = bChangeLocalLastModTime
        m_iTimeBiasMinutes = iTimeBiasMinutes
        m_bIsTimeBiasDetected = bIsTimeBiasDetected
        If (m_bIsTimeBiasDetected And Me.m_bChangeLocalLastModTime) Then
            m_objFTP.ChangeModificationTimeAfterUpload = True
            m_objFTP.SetTimeBias(m_iTimeBiasMinutes, True)
        Else
            m_objFTP.ChangeModificationTimeAfterUpload = False
            m_objFTP.SetTimeBias(m_iTimeBiasMinutes, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the profile asks for local modification times to be changed; otherwise it
    ''' returns False. A bias already detected is passed straight to the engine. If none was
    ''' detected, it changes to the profile's remote folder and applies the bias chosen by the
    ''' profile's time-zone type.
    ''' </summary>
    Private Function InitChangeOfLocalModTime() As Boolean
        Dim sRemoteTimeBias As String
        Dim oDircmd As New cFTPDirList
        If (Me.m_bChangeLocalLastModTime) Then
            If m_oTimeBiasDetector IsNot Nothing Then
                'If the time bias detector has been initialized and TimeBias was identified then we should just set it to the
                'FTP object
                If m_oTimeBiasDetector.m_bTimeBiasDetected Then
                    ' Skips detection on reconnect, because the detector already holds the bias
                    ' worked out earlier in the session.
                    Me.m_objFTP.SetTimeBias(m_oTimeBiasDetector.getTimeBiasCalculated, True)
                    Return True
                Else
                    ' A blank remote folder skips the directory change and stays in the login
                    ' directory.
                    If IsRemoteFolderForQuickConnect(Me.m_objProfile.m_sRemoteFolder) = False Then
                        Me.m_objFTP.FTPChangeDirectory(Me.m_objProfile.m_sRemoteFolder)
                    Else
                    End If
                    ' Type -1 sets a zero bias, type 1 works the bias out from the server, and
                    ' types 2 and 3 apply the profile's own difference. Any other type changes
                    ' nothing and still returns True.
                    If m_objProfile.m_iTimeZonetype = -1 Then
                        'TimeBias = 0 was specified
                        m_oTimeBiasDetector.SetTimeBiasToZero(Me.m_objFTP, 0)

                    ElseIf Me.m_objProfile.m_iTimeZonetype = 1 Then
                        sRemoteTimeBias = Me.m_oTimeBiasDetector.getRemoteTimeBias(Me.m_objFTP, oDircmd, GetProfileDescForName(m_sProfileName))
                    ElseIf Me.m_objProfile.m_iTimeZonetype = 2 Then
                        Me.m_oTimeBiasDetector.SetTimeBiasToUSerSpecifiedValue(Me.m_objFTP, Me.m_objProfile.m_iTimeZoneDifference)
                    ElseIf Me.m_objProfile.m_iTimeZonetype = 3 Then

                        Me.m_oTimeBiasDetector.SetTimeBiasToUSerSpecifiedValue(Me.m_objFTP, Me.m_objProfile.m_iTimeZoneDifference)
                    End If
                    Return True
                End If
            Else
                ' A detector is created here when the field holds none, and TimeBiasDetector then
                ' exposes it.
                Me.m_oTimeBiasDetector = New clsTimeBiasDetector
                If IsRemoteFolderForQuickConnect(Me.m_objProfile.m_sRemoteFolder) = False Then
                    Me.m_objFTP.FTPChangeDirectory(Me.m_objProfile.m_sRemoteFolder)
                Else
                End If
                If m_objProfile.m_iTimeZonetype = -1 Then
                    'TimeBias = 0 was specified
                    Me.m_oTimeBiasDetector.SetTimeBiasToZero(Me.m_objFTP, 0)

                ElseIf Me.m_objProfile.m_iTimeZonetype = 1 Then
                    sRemoteTimeBias = Me.m_oTimeBiasDetector.getRemoteTimeBias(Me.m_objFTP, oDircmd, GetProfileDescForName(m_sProfileName))
                ElseIf Me.m_objProfile.m_iTimeZonetype = 2 Then
                    Me.m_oTimeBiasDetector.SetTimeBiasToUSerSpecifiedValue(Me.m_objFTP, Me.m_objProfile.m_iTimeZoneDifference)
                ElseIf Me.m_objProfile.m_iTimeZonetype = 3 Then

                    Me.m_oTimeBiasDetector.SetTimeBiasToUSerSpecifiedValue(Me.m_objFTP, Me.m_objProfile.m_iTimeZoneDifference)
                End If
                Return True
            End If
        Else


        End If
    End Function

    ''' <summary>
    ''' Deletes each listed remote item in order, folders recursively, and returns the retry list of
    ''' failures. It returns Nothing when there is nothing to delete or when an unexpected error has
    ''' been reported.
    ''' </summary>
    Public Function PerformDelete() As udtDeleteRec()
        Try
            If m_oDeleteList Is Nothing Then
                PerformDelete = Nothing
                Exit Function
            End If
            ' Connects when there is no engine or when it is not connected. The result is not
            ' checked, so a failed connection surfaces as delete errors below.
            If m_objFTP Is Nothing Then
                ConnectToServer()
            Else
                If Not m_objFTP.IsConnected() Then
                    ConnectToServer()
                End If
            End If

            Dim bDone As Boolean
            ' Not reset per item, so reconnect attempts made for earlier items count toward the
            ' retry limit for later ones.
            Dim iLoginCount As Integer
            bDone = False
            Dim iCount As Integer
            For iCount = LBound(m_oDeleteList) To UBound(m_oDeleteList)
                If Not m_bContinueAfterError Then
                    Exit For
                End If
                'raise event,'Deleting item with count iCount
                RaiseEvent StartingDeleteOfItemNew(m_oDeleteList(iCount).m_sPath, iCount + 1, m_oDeleteList.Length)
                Do While bDone = False
                    Try
                        If m_oDeleteList(iCount).m_bIsDirectory Then
                            m_objFTP.RecurseFolderDelete(m_oDeleteList(iCount).m_sPath)
                        Else
                            m_objFTP.FileDelete(m_oDeleteList(iCount).m_sPath)
                        End If
                        bDone = True
                        RaiseEvent FinishedDelete(m_oDeleteList(iCount).m_sPath)
                        ' With 4 items the reports after each item are 25, 25, 50 and 75, because
                        ' index 0 uses 1/4 and index i uses i/4.
                        If iCount > 0 Then
                            RaiseEvent SetPerAfterFinishedDelete(((iCount) / m_oDeleteList.Length) * 100)
                        Else
                            RaiseEvent SetPerAfterFinishedDelete(1 / m_oDeleteList.Length * 100)
                        End If
                    Catch objftpEx As FtpException
                        ' Same retry rule as the downloads: this error number reconnects and tries
                        ' again until the count passes m_iLoginRetries, and then the item is
                        ' recorded.
                        If objftpEx.m_nNumber = -2147220367 Then
                            iLoginCount += 1
                            If iLoginCount > m_objProfile.m_iLoginRetries Then
                                bDone = True
                                Dim oDeleteRec As New udtDeleteRec
                                oDeleteRec.m_bIsDirectory = m_oDeleteList(iCount).m_bIsDirectory
                                oDeleteRec.m_sPath = m_oDeleteList(iCount).m_sPath
                                AddToDeleteRetryList(oDeleteRec)
                                If Not m_bContinueOnError Then
                                    m_bContinueAfterError = False
                                End If
                                RaiseEvent ErrorInDelete(m_oDeleteList(iCount).m_sPath, objftpEx.Message)
                            End If
                            If Not bDone Then
                                ConnectToServer()
                            End If
                        Else
                            Dim oDeleteRec As New udtDeleteRec
                            oDeleteRec.m_bIsDirectory = m_oDeleteList(iCount).m_bIsDirectory
                            oDeleteRec.m_sPath = m_oDeleteList(iCount).m_sPath
                            AddToDeleteRetryList(oDeleteRec)
                            If Not m_bContinueOnError Then
                                m_bContinueAfterError = False
                            End If
                            RaiseEvent ErrorInDelete(m_oDeleteList(iCount).m_sPath, objftpEx.Message)
                            bDone = True
                        End If
                        ' Progress is also raised after each failed attempt, including attempts
                        ' that only led to a reconnect.
                        If iCount > 0 Then
                            RaiseEvent SetPerAfterFinishedDelete(((iCount) / m_oDeleteList.Length) * 100)
                        Else
                            RaiseEvent SetPerAfterFinishedDelete(1 / m_oDeleteList.Length * 100)
                        End If
                    End Try
                Loop
                ' Lets the Do loop run again for the next item.
                bDone = False
            Next
            PerformDelete = m_oRetryDeleteList
        Catch objEx As System.Threading.ThreadAbortException
            ' Returns the failures gathered so far; the runtime raises the abort again once this
            ' catch ends.
            PerformDelete = m_oRetryDeleteList
        Catch objEx As Exception
            With New frmSendError
                .FormNameForBug = "cDownLoader"
                .SubroutineNameForBug = "PerformDelete"
                .ErrDescriptionForBug = objEx.Message
                .Errn = -1
                .ErrStacktrace = objEx.StackTrace
                .Errp = objEx.Source
                .ShowDialog(gfrm_main)
            End With
            Exit Function
        End Try


    End Function


    ''' <summary>
    ''' Same growth rule as AddToDownLoadRetryList: one new slot at the end, filled from the
    ''' argument.
    ''' </summary>
    Private Sub AddToDeleteRetryList(ByVal oDeleteRec As udtDeleteRec)
        If m_oRetryDeleteList Is Nothing Then
            ReDim m_oRetryDeleteList(0)
        Else
            If m_oRetryDeleteList.Length = 1 Then
                ReDim Preserve m_oRetryDeleteList(1)
            Else
                ReDim Preserve m_oRetryDeleteList(m_oRetryDeleteList.Length)
            End If
        End If
        m_oRetryDeleteList(UBound(m_oRetryDeleteList)).m_bIsDirectory = oDeleteRec.m_bIsDirectory
        m_oRetryDeleteList(UBound(m_oRetryDeleteList)).m_sPath = oDeleteRec.m_sPath

    End Sub
    ''' <summary>
    ''' Turns the engine's byte counts into a percentage: 512 of 2048 bytes gives 25. Nothing is
    ''' raised when the total is 0, which also avoids dividing by zero.
    ''' </summary>
    Private Sub m_objFTP_eBytesCopied(ByVal nLastBytesCopied As Long, _
                                      ByVal nBytesCopied As Long, _
                                      ByVal nTotBytes As Long, _
                                      ByVal lBytesPerSec As Long) Handles m_objFTP.eBytesCopied

        If nTotBytes > 0 Then
            Dim iPer As Int16
            iPer = (nBytesCopied / nTotBytes) * 100
            RaiseEvent IndividualFileProgress(iPer, nBytesCopied, nTotBytes)
            ' The single-download event is raised only when the whole job is one plain file.
            If (m_oDownloadList.Length = 1) Then
                If Not m_oDownloadList(0).m_bIsDirectory Then
                    RaiseEvent ModifyProgressForSingleDownload(m_oDownloadList(0).m_sName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Engine traffic is passed on through one event, with a prefix that tells commands, replies
    ''' and status messages apart.
    ''' </summary>
    Private Sub m_objFTP_eCommandSent(ByVal sCommandSent As String) Handles m_objFTP.eCommandSent
        RaiseEvent FTPEvent("Command : " & sCommandSent)
    End Sub

    Private Sub m_objFTP_eCtrlMsgArrival(ByVal sControl As String) Handles m_objFTP.eCtrlMsgArrival
        RaiseEvent FTPEvent("Reply : " & sControl)
    End Sub

    Private Sub m_objFTP_StatusMessage(ByVal sStatusMessage As String) Handles m_objFTP.StatusMessage
        RaiseEvent FTPEvent("Status : " & sStatusMessage)
    End Sub

    ''' <summary>
    ''' Chooses the transfer mode from the main form's menu. In automatic mode it looks up the
    ''' file's ending in the association list, and Binary is used when there is no list or no match.
    ''' If no mode item is checked the function returns 0.
    ''' </summary>
    Private Function getFileTransferTypeForDirect(ByVal szFileName As String) As Integer
        Try
            If gfrm_main.mnuToolsTransferModeAuto.Checked Then
                Dim oAssocArr() As udtFileAssoc
                oAssocArr = GetAssociationList()
                If oAssocArr Is Nothing Then
                    Return FileTransfer.Binary
                End If

                Dim iCount As Integer
                For iCount = 0 To oAssocArr.Length - 1
                    ' Drops the first character of each stored pattern and matches the rest as a
                    ' case-insensitive ending of the remote path.
                    If szFileName.ToLower.EndsWith(oAssocArr(iCount).m_sExtensions.Substring(1).ToLower) Then
                        Return oAssocArr(iCount).m_iTransferType
                    Else
                    End If
                Next
                Return FileTransfer.Binary
            ElseIf gfrm_main.mnuToolsTransferModeASCII.Checked Then
                Return FileTransfer.ASCII
            ElseIf gfrm_main.mnuToolsTransferModeBinary.Checked Then
                Return FileTransfer.Binary
            End If
        Catch objThreadEx As ThreadAbortException
            Throw objThreadEx
        End Try

    End Function

    ''' <summary>
    ''' A folder that is empty or only whitespace counts as a quick-connect profile, for which no
    ''' directory change is made.
    ''' </summary>
    Private Function IsRemoteFolderForQuickConnect(ByVal sRootFolder As String) As Boolean
        If sRootFolder.Trim.Trim = "" Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
