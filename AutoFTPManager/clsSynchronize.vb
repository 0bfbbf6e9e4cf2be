' Replays a profile's pending synchronization work between a local folder and an FTP folder. The
' pending uploads, downloads and remote folders are read from temporary files in the application's
' SynchFile folder. The constructors fix the local and remote roots, either from their arguments
' or from the stored profile. actualUpload and actualDownLoad load their list and decide per entry
' from the action fields whether to transfer it. They then create any missing folder through
' createRemoteDir or createLocalDir, transfer or resume the file, and report each outcome to
' m_oMainSynchThread. The caches m_arLstDirsUploaded and m_arLstDirsDownloaded are shared across
' calls so each folder is created once per instance, and a closed control connection is always
' rethrown to end the run.
Imports System.IO
Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions
Namespace AutoFTPManager
Partial Public Class clsSynchronize
    Public WithEvents objRemote As cRemoteListing
    Public Const SYNCH_NOUSECACHE_WITHNO_SUBDIRS As Integer = 0
    Public Const SYNCH_NOUSECACHE_WITH_SUBDIRS As Integer = 1
    ''' <summary>
    ''' FTP engine used for every remote call, including reconnects, creates, transfers, renames and
    ''' deletes; only the first constructor assigns it.
    ''' </summary>
    Private objFTP As CSocksFTPEngine
    ''' <summary>
    ''' Replaced by createRemoteDir with the listing of each remote folder it creates.
    ''' </summary>
    Private objDir As cFTPDirList
    Private m_szLocalRootFolder As String
    Private m_szRemoteRootFolder As String
    Private m_iSynchronizationType As Integer
    Private szLocalFolderPath As String
    ''' <summary>
    ''' Remote paths read from the UF file; cleared and rebuilt on every actualUpload call.
    ''' </summary>
    Private arLstRemoteDirsToCreate As New ArrayList
    Private arLstUploadFiles As New ArrayList
    ''' <summary>
    ''' Entries read from the DF file in the form remote path, "*", size, optionally led by another
    ''' "*"; rebuilt on every actualDownLoad call.
    ''' </summary>
    Private arLstDownloadFiles As New ArrayList
    Private arLstLocalDirsToCreate As New ArrayList
    Private szProfile As String
    Private trvRemote As TreeView
    Private szLocalFolder As String
    Dim lTotalUpload As Long
    Dim lTotalDownLoad As Long
    Private objUploadFileReader As StreamReader
    Private objDownloadFileReader As StreamReader
    ''' <summary>
    ''' Held only around the profile read in the second and third constructors.
    ''' </summary>
    Private oThreadMutex As New System.Threading.Mutex
    ''' <summary>
    ''' Remote path of the upload entry in progress, without its leading "*"; the error handlers
    ''' rebuild the local path from it.
    ''' </summary>
    Private m_szUploadFileAborted As String
    ''' <summary>
    ''' Remote path, "*" and size of the download in progress, in the same form that
    ''' m_szPreviouslyDownloadFileAborted is compared against to decide on a resume.
    ''' </summary>
    Private m_szDownloadFileAborted As String
    ''' <summary>
    ''' When equal, ignoring case, to the current remote name (with or without the safe-transfer
    ''' suffix), actualUpload resumes instead of starting a new upload.
    ''' </summary>
    Private m_szPreviouslyUploadFileAborted As String
    Private m_szPreviouslyDownloadFileAborted As String
    ''' <summary>
    ''' Remote folders already created or confirmed, consulted before createRemoteDir by both
    ''' actualUpload and UploadDirectories.
    ''' </summary>
    Private m_arLstDirsUploaded As New ArrayList
    ''' <summary>
    ''' Local folders createLocalDir has already handled, whether it created them or found them
    ''' present.
    ''' </summary>
    Private m_arLstDirsDownloaded As New ArrayList
    ''' <summary>
    ''' Upload codes 1, 2 and 18 let starred (local-only) entries through; 18 also deletes the local
    ''' file afterwards.
    ''' </summary>
    Private m_iFileUploadAction As Integer
    Private m_iFileDownloadAction As Integer
    ''' <summary>
    ''' Folder upload codes 15 and 16 let unstarred upload entries through.
    ''' </summary>
    Private m_iFolderUploadAction As Integer
    Private m_iFolderDownloadAction As Integer
    ''' <summary>
    ''' When True, each upload goes to the remote name plus "$SafeTransfer$" and is renamed to the
    ''' real name only after it completes.
    ''' </summary>
    Private m_bSafeTransfer As Boolean
    Private m_bFromScheduler As Boolean
    Private arUdtAssoc() As modFileAssoc.udtFileAssoc
    ''' <summary>
    ''' Receives every progress and error notification; the transfer methods call it without a null
    ''' check.
    ''' </summary>
    Private m_oMainSynchThread As clsSynchThreading
    Private m_iProfileThreadIndex As Integer = -1
    Private m_iProceed As Integer
    Private m_iToltalRemoteRootItems As Integer
    Private m_iCurrentRemoteItem As Integer
    Private m_bIncludeLocalFiles As Boolean = False
    Private m_bIncludeRemoteFiles As Boolean = False
    Private m_bIncludeExtensions As Boolean = False
    Private arLstReplaceUpload As New ArrayList
    Private arLstReplaceDownload As New ArrayList
    Private oTime As New clsTimeBiasDetector
    Private m_iReplaceUploadAction As Integer
    Private m_iReplaceDownloadAction As Integer
    Private m_ilsize As Integer
    Private m_irsize As Integer
    Private m_actionrule As Integer
    Private m_hashDownloadDates As New Hashtable
    Private m_iTransferCount As Integer
    Private m_bIsPreview As Boolean = False
    Private m_arrDeleteRemote As New ArrayList
    Private m_arrDeleteLocal As New ArrayList
    Private Const DELETE_EMPTY_FOLDER As Boolean = True
    Private szProcessedFolder As ArrayList
    Private szLocalProcessedFolder As ArrayList
    Public Sub New(ByRef oFTP As CSocksFTPEngine, ByRef oDir As cFTPDirList, ByVal szProfileName As String, ByVal szLocal As String, ByVal szRemote As String, ByRef trvR As TreeView, ByVal szLocalF As String)
        objFTP = oFTP
        objDir = oDir
        szProfile = szProfileName
        m_szLocalRootFolder = szLocal
        m_szRemoteRootFolder = szRemote
        trvRemote = trvR
        szLocalFolder = szLocalF
        ' Drops one trailing backslash so the later joins with "\" do not double it, e.g.
        ' "C:\Data\" becomes "C:\Data".
        If m_szLocalRootFolder.EndsWith("\") Then m_szLocalRootFolder = m_szLocalRootFolder.Substring(0, m_szLocalRootFolder.Length - 1)
        m_iTransferCount = 0
    End Sub
    ''' <summary>
    ''' Takes both roots from the stored profile; objFTP and objDir are left unassigned here.
    ''' </summary>
    Public Sub New(ByVal szProfileName As String, ByVal szLocalF As String)
        oThreadMutex.WaitOne()
        Dim udtProfile As modProfile.udtProfileRec = modProfile.ProfileRead(szProfileName)
        oThreadMutex.ReleaseMutex()
        szProfile = szProfileName
        m_szLocalRootFolder = udtProfile.m_sLocalFolder
        m_szRemoteRootFolder = udtProfile.m_sRemoteFolder
        szLocalFolder = szLocalF
        If m_szLocalRootFolder.EndsWith("\") Then m_szLocalRootFolder = m_szLocalRootFolder.Substring(0, m_szLocalRootFolder.Length - 1)
    End Sub
    ''' <summary>
    ''' Same profile read as above, but this one also strips a trailing "/" and records whether the
    ''' run is scheduled or a preview.
    ''' </summary>
    Public Sub New(ByVal szProfileName As String, Optional ByVal bIsFromScheduler As Boolean = False, Optional ByVal bpreview As Boolean = False)
        oThreadMutex.WaitOne()
        Dim udtProfile As modProfile.udtProfileRec = modProfile.ProfileRead(szProfileName)
        oThreadMutex.ReleaseMutex()
        szProfile = szProfileName
        m_szLocalRootFolder = udtProfile.m_sLocalFolder
        m_szRemoteRootFolder = udtProfile.m_sRemoteFolder
        szLocalFolder = Nothing
        m_bFromScheduler = bIsFromScheduler
        If m_szLocalRootFolder.EndsWith("\") Or m_szLocalRootFolder.EndsWith("/") Then m_szLocalRootFolder = m_szLocalRootFolder.Substring(0, m_szLocalRootFolder.Length - 1)
        m_bIsPreview = bpreview
    End Sub
    ''' <summary>
    ''' Uploads every entry of the UF file whose marker and action codes allow it. A failure on one
    ''' file is reported and the loop goes on, except on a closed connection or an unexpected
    ''' exception, which end the call.
    ''' </summary>
    Function actualUpload()
        '''-To Upload All The Files In Upload Folder.
        Dim arUdtAssoc() As modFileAssoc.udtFileAssoc
        Dim bTransfer As Boolean
        Dim bResult As Boolean
        Dim lFileCount As Integer
        Dim szFTPFile As String
        Dim szUpDownFile As String
        Dim ilsize As Integer
        Dim IrSize As Integer
        Dim iPerms As Integer
        Dim szLocalFile As String
        Try
            ' Profile name with slashes removed plus "UF", e.g. profile "My/Site" gives
            ' SynchFile\MySiteUF. A missing file becomes an FtpException E_FILE_NOT_FOUND; any
            ' other open error is rethrown unchanged.
            objUploadFileReader = New StreamReader(Application.StartupPath + "\SynchFile\" + szProfile.Replace("\", "").Replace("/", "") + "UF")
        Catch ex As Exception
            If ex.GetType.Equals(GetType(FileNotFoundException)) Then
                Throw New FtpException(FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try
        Debug.Write(Thread.CurrentThread.Name + "au1")
        ' The first two lines are header lines and are discarded; only the remaining lines are
        ' file entries.
        szFTPFile = objUploadFileReader.ReadLine
        szFTPFile = objUploadFileReader.ReadLine
        arLstUploadFiles.Clear()
        While True
            szFTPFile = objUploadFileReader.ReadLine
            If szFTPFile Is Nothing Then
                objUploadFileReader.Close()
                Exit While
            Else
                arLstUploadFiles.Add(szFTPFile)
            End If
        End While
        arUdtAssoc = modFileAssoc.GetAssociationList()

        For lFileCount = 0 To arLstUploadFiles.Count - 1
            bTransfer = True
            szFTPFile = CStr(arLstUploadFiles(lFileCount))
            ' Recorded before any work so the catch blocks can still name the local file if this
            ' entry fails.
            m_szUploadFileAborted = szFTPFile
            bResult = True
            Try
                ' A leading "*" marks a file present only locally; it passes only for actions 1, 2
                ' or 18 and the star is removed. Unstarred entries pass only for folder actions 15
                ' or 16.
                If szFTPFile.StartsWith("*") Then
                    If m_iFileUploadAction = 2 Or m_iFileUploadAction = 1 Or m_iFileUploadAction = 18 Then
                        ' if this file is present only in local and not present in remote
                        szFTPFile = szFTPFile.Substring(1)
                        m_szUploadFileAborted = szFTPFile
                    Else
                        bResult = False
                    End If
                Else
                    If m_iFolderUploadAction = 16 Or m_iFolderUploadAction = 15 Then
                        bResult = True
                    Else
                        bResult = False
                    End If
                End If
                If bResult Then
                    ' A dropped connection is reopened from a fresh profile read before each file,
                    ' so one disconnect between files does not fail the rest.
                    If Not objFTP.IsConnected Then
                        Debug.WriteLine("trying to reconnect while uploading file " + szFTPFile)
                        Dim udtReconnectProfile As modProfile.udtProfileRec = modProfile.ProfileRead(szProfile)
                        ConnectToFTPServer(udtReconnectProfile)
                        Debug.WriteLine("reconnected")
                    End If
                    ' Parent folder by the last "/": "/site/a/b.txt" gives "/site/a", while
                    ' "/b.txt" gives "" which is turned into "/".
                    szFTPFile = szFTPFile.Replace("\", "/")
                    szUpDownFile = szFTPFile.Substring(0, szFTPFile.LastIndexOf("/"))
                    If szUpDownFile = "" Then szUpDownFile = "/"
                    ' Folders already in the cache are trusted to exist, so createRemoteDir runs
                    ' at most once per folder unless it fails.
                    If m_arLstDirsUploaded.IndexOf(szUpDownFile) = -1 Then
                        Debug.Write(Thread.CurrentThread.Name + "au2")
                        bTransfer = createRemoteDir(szUpDownFile)
                    End If
                    If bTransfer Then
                        m_arLstDirsUploaded.Add(szUpDownFile)
                        ' Maps remote to local by cutting the root and its separator: root "/site"
                        ' and "/site/a/b.txt" give "C:\Data\a/b.txt", with slashes flipped later.
                        ' For root "/", only the single leading slash is cut.
                        If m_szRemoteRootFolder <> "/" Then
                            szLocalFile = m_szLocalRootFolder + "\" + szFTPFile.Substring(Len(m_szRemoteRootFolder) + 1)
                        Else
                            szLocalFile = m_szLocalRootFolder + "\" + szFTPFile.Substring(Len(m_szRemoteRootFolder))
                        End If
                        Dim pFileName As String
                        Dim pTransferType As Integer
                        ' The real name is kept in pFileName for the rename after upload.
                        If m_bSafeTransfer Then
                            pFileName = szFTPFile
                            szFTPFile = szFTPFile + "$SafeTransfer$"
                        End If
                        pTransferType = getfileTransferType(szLocalFile, iPerms)
                        ' Resume applies when this entry matches the previously aborted upload,
                        ' ignoring case, either by its plain name or by its safe-transfer name.
                        If (m_szPreviouslyUploadFileAborted.ToLower = szFTPFile.ToLower) Or (m_szPreviouslyUploadFileAborted + "$SafeTransfer$").ToLower = szFTPFile.ToLower Then
                            szLocalFile = szLocalFile.Replace("/", "\")
                            objFTP.FileResumeUpLoad(szLocalFile, szFTPFile)
                        Else
                            pTransferType = getfileTransferType(szLocalFile, iPerms)
                            szLocalFile = szLocalFile.Replace("/", "\")
                            ' A type of -1 from getfileTransferType falls back to an image
                            ' (binary) transfer.
                            If pTransferType <> -1 Then
                                objFTP.FileUpLoad(szLocalFile, szFTPFile, pTransferType)
                            Else
                                objFTP.FileUpLoad(szLocalFile, szFTPFile, FTPTransferType.TRANSFER_IMAGE)
                            End If
                        End If
                        ' Applied to the name just uploaded, which is still the temporary name
                        ' when safe transfer is on.
                        setUnixPermissions(szFTPFile, iPerms)
                        If m_bSafeTransfer = True Then
                            ' If the rename fails with an FtpException, the existing file under
                            ' the real name is deleted and the rename is tried once more. A second
                            ' failure goes to the per-file handler.
                            Try
                                objFTP.FileRename(szFTPFile, pFileName)
                            Catch ex As FtpException
                                objFTP.FileDelete(pFileName)
                                objFTP.FileRename(szFTPFile, pFileName)
                            End Try
                            szFTPFile = pFileName
                        End If
                        szLocalFile = szLocalFile.Replace("/", "\")
                        ' Reported only after the upload and any rename have completed.
                        m_oMainSynchThread.fileUploaded(szProfile, szLocalFile)
                        '''- To Delete Uploaded File, If Selected
                        Try
                            Dim szForDelete As String
                            ' The original list entry is rechecked because szFTPFile has lost its
                            ' "*" by now. Only local-only files under action 18 are deleted after
                            ' upload.
                            szForDelete = CStr(arLstUploadFiles(lFileCount))
                            If szForDelete.StartsWith("*") Then
                                If m_iFileUploadAction = 18 Then
                                    File.Delete(szLocalFile)
                                    m_oMainSynchThread.deletedLocalFile(szProfile, szLocalFile)
                                End If
                            End If
                        Catch ex As FtpException
                            ' A closed connection must propagate so the whole run stops. Other FTP
                            ' errors here are reported as deletion errors without failing the
                            ' upload already made.
                            If ex.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                                Throw ex
                            End If
                            szFTPFile = szFTPFile.Replace("\", "/")
                            m_oMainSynchThread.errorInRemoteDeletion(szProfile, szLocalFile, ex.Message)
                        Catch ex As Exception
                            m_oMainSynchThread.errorInLocalDeletion(szProfile, szLocalFile, ex.Message)
                        End Try
                    ElseIf bTransfer = False Then
                        If m_szRemoteRootFolder <> "/" Then
                            szLocalFile = m_szLocalRootFolder + "\" + m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder) + 1)
                        Else
                            szLocalFile = m_szLocalRootFolder + "\" + m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder))
                        End If
                        szLocalFile = szLocalFile.Replace("/", "\")
                        m_oMainSynchThread.errorInFileUpload(szProfile, szLocalFile, "Unable to create one of sub folders")
                    End If

                End If
            Catch ex As FtpException
                ' A closed control connection ends the whole upload run. Any other FTP error is
                ' reported for this file and the loop moves on.
                If ex.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    Debug.WriteLine(ControlChars.CrLf + ex.Message)
                    Throw ex
                End If
                If m_szRemoteRootFolder <> "/" Then
                    szLocalFile = m_szLocalRootFolder + "\" + m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder) + 1)
                Else
                    szLocalFile = m_szLocalRootFolder + "\" + m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder))
                End If
                szLocalFile = szLocalFile.Replace("/", "\")
                m_oMainSynchThread.errorInFileUpload(szProfile, szLocalFile, ex.Message)
            Catch ex As Exception
                Debug.WriteLine(ControlChars.CrLf + ex.Message)
                Debug.WriteLine(ControlChars.CrLf + ex.StackTrace)
                ' Only a file-in-use error is reported and skipped; every other exception stops
                ' the run.
                If ex.Message.StartsWith("The process cannot access the file") Then
                    If m_szRemoteRootFolder <> "/" Then
                        szLocalFile = m_szLocalRootFolder + "\" + m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder) + 1)
                    Else
                        szLocalFile = m_szLocalRootFolder + "\" + m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder))
                    End If
                    szLocalFile = szLocalFile.Replace("/", "\")
                    m_oMainSynchThread.errorInFileUpload(szProfile, szLocalFile, ex.Message)
                Else
                    Throw ex
                End If
            End Try

        Next
    End Function
    ''' <summary>
    ''' Downloads every entry of the DF file whose marker and action codes allow it, creating local
    ''' folders as needed. Per-file FTP errors are reported and skipped, while a closed connection
    ''' or any other exception ends the call.
    ''' </summary>
    Function actualDownLoad()
        '''-To Download All The Files In Download Folder.
        Dim bTransfer As Boolean
        Dim lFileCount As Integer
        Dim szUpDwn As String
        Dim ilsize As Integer
        Dim szFTPLocalFile As String
        Dim bResult As Boolean
        Dim lSizeofFile As Long
        Dim IrSize As Integer
        Try
            ' Same naming rule as the upload file, with the suffix "DF".
            objDownloadFileReader = New StreamReader(Application.StartupPath + "\SynchFile\" + szProfile.Replace("\", "").Replace("/", "") + "DF")
        Catch ex As Exception
            If ex.GetType.Equals(GetType(FileNotFoundException)) Then
                Throw New FtpException(FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try
        ' Two header lines are skipped, as in actualUpload.
        szUpDwn = objDownloadFileReader.ReadLine
        szUpDwn = objDownloadFileReader.ReadLine

        arLstDownloadFiles.Clear()
        While True
            szUpDwn = objDownloadFileReader.ReadLine
            If szUpDwn Is Nothing Then
                objDownloadFileReader.Close()
                Exit While
            Else
                arLstDownloadFiles.Add(szUpDwn)
            End If
        End While
        For lFileCount = 0 To arLstDownloadFiles.Count - 1
            Try
                szUpDwn = CStr(arLstDownloadFiles(lFileCount))
                bTransfer = True
                bResult = True
                ' Starred entries pass only for actions 3, 4 or 17; unstarred ones only for folder
                ' actions 11 or 12.
                If szUpDwn.StartsWith("*") Then
                    If m_iFileDownloadAction = 4 Or m_iFileDownloadAction = 3 Or m_iFileDownloadAction = 17 Then
                        szUpDwn = szUpDwn.Substring(1)
                    Else
                        bResult = False
                    End If
                Else
                    If m_iFolderDownloadAction = 12 Or m_iFolderDownloadAction = 11 Then
                        bResult = True
                    Else
                        bResult = False
                    End If
                End If
                If bResult Then
                    If Not objFTP.IsConnected Then
                        Debug.WriteLine("trying to reconnect while downloading file " + szUpDwn)
                        Dim udtReconnectProfile As modProfile.udtProfileRec = modProfile.ProfileRead(szProfile)
                        ConnectToFTPServer(udtReconnectProfile)
                        Debug.WriteLine("reconnected")
                    End If
                    ' Root "/site" and entry "/site/a/b.txt*1024" give "C:\Data\a/b.txt*1024". The
                    ' cut at the first "*" then leaves "C:\Data\a/b.txt", a size of 1024 and a
                    ' remote path of "/site/a/b.txt". This works because any leading star was
                    ' already removed above.
                    If m_szRemoteRootFolder <> "/" Then
                        szFTPLocalFile = m_szLocalRootFolder + "\" + szUpDwn.Substring(Len(m_szRemoteRootFolder) + 1)
                    Else
                        szFTPLocalFile = m_szLocalRootFolder + "\" + szUpDwn.Substring(Len(m_szRemoteRootFolder))
                    End If
                    szFTPLocalFile = szFTPLocalFile.Substring(0, szFTPLocalFile.IndexOf("*"))
                    lSizeofFile = Val(szUpDwn.Substring(szUpDwn.IndexOf("*") + 1))
                    szUpDwn = szUpDwn.Substring(0, szUpDwn.IndexOf("*"))
                    ' Rebuilt in the same "path*size" form as the stored previous marker so the
                    ' two can be compared.
                    m_szDownloadFileAborted = szUpDwn.Replace("\", "/") + "*" + CStr(lSizeofFile)
                    szFTPLocalFile = szFTPLocalFile.Replace("/", "\")
                    ' Parent folder is taken after slashes are flipped, e.g. "C:\Data\a\b.txt"
                    ' gives "C:\Data\a".
                    Dim tDir As String = szFTPLocalFile.Substring(0, szFTPLocalFile.LastIndexOf("\"))
                    bTransfer = createLocalDir(tDir)
                    If bTransfer Then
                        szUpDwn = szUpDwn.Replace("\", "/")
                        ' Both markers are compared without case, as in actualReplaceDownLoad.
                        If m_szDownloadFileAborted.ToLower = m_szPreviouslyDownloadFileAborted.ToLower Then
                            ' A resume happens only when path and size both match the previously
                            ' aborted download. Both calls also pass the value getRemotDate gives
                            ' for the remote file.
                            objFTP.FileResumeDownLoad(szFTPLocalFile, szUpDwn, getRemotDate(szUpDwn))
                        Else
                            objFTP.FileDownLoad(szUpDwn, szFTPLocalFile, lSizeofFile, True, 0, getRemotDate(szUpDwn))
                        End If
                        m_oMainSynchThread.fileDownloaded(szProfile, szUpDwn)
                        Try
                            Dim szForDelete As String
                            szForDelete = CStr(arLstDownloadFiles(lFileCount))
                            ' Only remote-only entries under action 17 are deleted from the server
                            ' after a successful download.
                            If szForDelete.StartsWith("*") Then
                                If m_iFileDownloadAction = 17 Then
                                    objFTP.FileDelete(szUpDwn)
                                    m_oMainSynchThread.deletedRemoteFile(szProfile, szUpDwn)
                                End If
                            End If
                        Catch ex As FtpException
                            If ex.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                                Throw ex
                            End If
                            szUpDwn = szUpDwn.Replace("\", "/")
                            m_oMainSynchThread.errorInRemoteDeletion(szProfile, szUpDwn, ex.Message)
                        End Try
                    Else
                        szUpDwn = szUpDwn.Replace("\", "/")
                        m_oMainSynchThread.errorInFileDownload(szProfile, szUpDwn, "Unable to create one of sub folders")
                    End If
                End If
            Catch ex As FtpException
                ' A closed connection stops all downloads; other FTP errors are reported for this
                ' entry only.
                If ex.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    Throw ex
                End If
                szUpDwn = szUpDwn.Replace("\", "/")
                m_oMainSynchThread.errorInFileDownload(szProfile, szUpDwn, ex.Message)
            Catch ex As Exception
                ' Non-FTP exceptions are not reported per file; they end the whole download run.
                Throw ex
            End Try
        Next
    End Function
    ''' <summary>
    ''' Builds a remote folder one path segment at a time from the root. The target must start with
    ''' the remote root and a separator, since the loop ends only when the built path equals it.
    ''' Example: root "/site", target "/site/a/b" gives "/site/a" and then "/site/a/b", and returns
    ''' True. The root itself returns True at once.
    ''' </summary>
    Private Function createRemoteDir(ByVal szCreateRemoteDir As String) As Boolean
        Dim bDirExists As Boolean = False
        Dim bRetVal As Boolean = False
        Dim szWorkingDir As String
        Dim tszCreateRemoteDir As String
        If szCreateRemoteDir.ToLower = m_szRemoteRootFolder.ToLower Then
            createRemoteDir = True
            Exit Function
        End If
        ' Removes the root and its separator, leaving the relative segments such as "a/b"; for
        ' root "/", only the first slash is removed.
        If m_szRemoteRootFolder <> "/" Then
            szWorkingDir = szCreateRemoteDir.Substring(m_szRemoteRootFolder.Length + 1)
        Else
            szWorkingDir = szCreateRemoteDir.Substring(m_szRemoteRootFolder.Length)
        End If
        Dim szFinalPath As String = m_szRemoteRootFolder
        While True
            If szFinalPath.ToLower = szCreateRemoteDir.ToLower Then Exit While
            ' Takes the next segment and shortens the remainder; the last segment has no "/" left
            ' and is used whole.
            If (szWorkingDir.IndexOf("/") = -1) Then
                tszCreateRemoteDir = szWorkingDir
            Else
                tszCreateRemoteDir = szWorkingDir.Substring(0, szWorkingDir.IndexOf("/"))
                szWorkingDir = szWorkingDir.Substring(szWorkingDir.IndexOf("/") + 1)
            End If
            Try
                ' Under root "/", the segment is joined with a single slash to avoid a "//"
                ' prefix.
                If String.Compare(szFinalPath, "/") = 0 Then
                    objFTP.CreateFTPDirectory("/" + tszCreateRemoteDir)
                Else
                    objFTP.CreateFTPDirectory(szFinalPath + "/" + tszCreateRemoteDir)
                End If
                If String.Compare(szFinalPath, "/") = 0 Then
                    objDir = objFTP.GetDirectoryListing("/" + tszCreateRemoteDir)
                Else
                    objDir = objFTP.GetDirectoryListing(szFinalPath + "/" + tszCreateRemoteDir)
                End If
                If String.Compare(szFinalPath, "/") = 0 Then
                    m_oMainSynchThread.SubFolderCreated(szProfile, szFinalPath + tszCreateRemoteDir)
                Else
                    m_oMainSynchThread.SubFolderCreated(szProfile, szFinalPath + "/" + tszCreateRemoteDir)
                End If
            Catch ex As FtpException 'we need this because this error hides the next
                If ex.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    createRemoteDir = False
                    Throw ex
                End If
            Catch ex As Exception
                createRemoteDir = False
                Exit Function
            End Try
            ' Extends the built path so the next pass creates the child, or the loop test finds
            ' the target reached.
            If String.Compare(szFinalPath, "/") <> 0 Then
                szFinalPath += "/" + tszCreateRemoteDir
            Else
                szFinalPath += tszCreateRemoteDir
            End If
        End While
        createRemoteDir = True
    End Function
    ''' <summary>
    ''' Returns True when the folder exists or was made, and False on any exception.
    ''' SubFolderCreated fires only for folders it actually created, and every path that gets
    ''' through is cached so later files skip the disk check.
    ''' </summary>
    Private Function createLocalDir(ByVal szCreateLocalDir As String) As Boolean
        Try
            If m_arLstDirsDownloaded.IndexOf(szCreateLocalDir) = -1 Then
                If (Directory.Exists(szCreateLocalDir) = False) Then
                    Directory.CreateDirectory(szCreateLocalDir)
                    m_oMainSynchThread.SubFolderCreated(szProfile, szCreateLocalDir)
                End If
                m_arLstDirsDownloaded.Add(szCreateLocalDir)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Creates every remote folder listed in the UD file after its two header lines, skipping
    ''' cached ones. The first folder that cannot be created is reported and stops the reading.
    ''' </summary>
    Private Function UploadDirectories()
        '''-To Upload All The Directories(for future reference)
        Dim dirReader As StreamReader
        Dim ldirCount As Integer
        Dim szRemoteDirectory As String
        Try
            dirReader = New StreamReader(Application.StartupPath + "\SynchFile\" + szProfile.Replace("\", "").Replace("/", "") + "UD")
        Catch ex As Exception
            If ex.GetType.Equals(GetType(FileNotFoundException)) Then
                Throw New FtpException(FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try
        Try
            szRemoteDirectory = dirReader.ReadLine
            szRemoteDirectory = dirReader.ReadLine
            While True
                szRemoteDirectory = dirReader.ReadLine
                If szRemoteDirectory Is Nothing Then
                    dirReader.Close()
                    Exit While
                Else
                    ' Each new folder is made through createRemoteDir and then added to the upload
                    ' folder cache.
                    If (m_arLstDirsUploaded.IndexOf(szRemoteDirectory)) = -1 Then
                        If createRemoteDir(szRemoteDirectory) = False Then
                            ' CREATION FAILS :ERROR HANDLING
                            m_oMainSynchThread.errorInFileUpload(szProfile, szRemoteDirectory, "Unable to create one of sub folders")
                            dirReader.Close()
                            Exit While
                        End If
                        'creation succeded update list
                        m_arLstDirsUploaded.Add(szRemoteDirectory)
                        If m_szRemoteRootFolder <> "/" Then
                            szRemoteDirectory = m_szLocalRootFolder + "\" + szRemoteDirectory.Substring(Len(m_szRemoteRootFolder) + 1)
                        Else
                            szRemoteDirectory = m_szLocalRootFolder + "\" + szRemoteDirectory.Substring(Len(m_szRemoteRootFolder))
                        End If
                        szRemoteDirectory = szRemoteDirectory.Replace("/", "\")
                    End If
                End If
            End While
        Catch ex As Exception
            ' Thread aborts pass silently; any other error is reported as an upload error and
            ' shown in an error dialog before the reader is closed.
            If Not ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                m_oMainSynchThread.errorInFileUpload(szProfile, szRemoteDirectory, "Unable to create one of sub folders")
                Dim objErr As New frmSendError
                With objErr
                    .FormNameForBug = "clsSynchronize"
                    .SubroutineNameForBug = "upload Directories"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                objErr.ShowDialog()
            End If
            dirReader.Close()
        End Try
    End Function
End Class
End Namespace
