' Finds entries on an FTP server that have no counterpart under the profile's local folder and
' deletes them from the server. GetCacheWithSubFolders walks the local tree and the remote tree
' side by side. It appends each remote-only folder to a .WCD cache file and each remote-only file
' to a .WCF cache file, then records everything beneath each remote-only folder as well.
' GetCleanUpListFromFiles reads both files back, folders first, and CleanUp deletes each record on
' the server. The walkers share the engine's current directory and the objDir listing: each one
' that enters a remote folder leaves it with SetFTPParentDirectory and reloads objDir, so the
' caller's listing again matches its folder. CleanUpForScheduler connects first, but
' CallGetCacheWithSubFolders does not, so Connect must come before it.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports IxsaZo
Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports IxsaZo.IxsaZo
Namespace AutoFTPManager
Public Class cCleanUpCache
    ''' <summary>
    ''' Raised by the constructor and by CallGetCacheWithSubFolders for exceptions they do not
    ''' rethrow; the other methods show frmSendError instead.
    ''' </summary>
    Public Event eError(ByVal sMessage As String)
    ''' <summary>
    ''' CleanUp passes the record's zero-based index as iItemsDeleted and the list length as
    ''' iTotalItems, so with three records the first completion reports 0 of 3 and the last reports
    ''' 2 of 3.
    ''' </summary>
    Public Event eDeletionComplete(ByVal sFileOrFolderName As String, ByVal bIsDirectory As Boolean, ByVal iItemsDeleted As Integer, ByVal iTotalItems As Integer)
    Public Event eStartingDelete(ByVal sFileOrFolderName As String, ByVal bIsDirectory As Boolean)
    ''' <summary>
    ''' Raised by CleanUp once for each item it gives up on, either at once for an FtpException with
    ''' another number or after the shared retry allowance runs out.
    ''' </summary>
    Public Event eDeletionFailed(ByVal sFileOrFolderName As String, ByVal bIsDirectory As Boolean, ByVal sErrorString As String)
    ''' <summary>
    ''' Raised by CallGetCacheWithSubFolders only when the build returned no message.
    ''' </summary>
    Public Event eGotCache()


    ''' <summary>
    ''' One engine serves the object's whole life; ConnectToServer reconnects it in place, and every
    ''' walker changes its current directory.
    ''' </summary>
    Private objFTP As CSocksFTPEngine
    ''' <summary>
    ''' Listing of the remote folder the engine is currently in. The walkers overwrite it as they
    ''' enter and leave folders, so what it holds depends on where the last call left the engine.
    ''' </summary>
    Private objDir As cFTPDirList
    ''' <summary>
    ''' Local and remote roots from the profile. A path under the local root becomes a remote path
    ''' by cutting the root plus one separator off the front and putting the remote root before the
    ''' rest.
    ''' </summary>
    Private m_szLocalRootFolder As String
    Private m_szRemoteRootFolder As String

    Private szLocalFolderPath As String
    ''' <summary>
    ''' Local-only folders and files, held as remote paths, with lTotalUpload summing the file
    ''' sizes; the walk fills them but never writes them to the cache files.
    ''' </summary>
    Private arLstRemoteDirsToCreate As New ArrayList
    Private arLstUploadFiles As New ArrayList
    ''' <summary>
    ''' Remote-only files and folders, also written to the .WCF and .WCD files. lTotalDownLoad sums
    ''' the remote-only file sizes, and GetCacheWithSubFolders enters each folder listed in
    ''' arLstLocalDirsToCreate for its second pass.
    ''' </summary>
    Private arLstDownloadFiles As New ArrayList
    Private arLstLocalDirsToCreate As New ArrayList
    Private szProfile As String
    Private szLocalFolder As String

    Private lTotalUpload As Long
    Private lTotalDownLoad As Long
    Private objUploadFileReader As StreamReader
    Private objDownloadFileReader As StreamReader


    Private m_szUploadFileAborted As String

    Private m_arLstDirsUploaded As New ArrayList
    Private m_arLstDirsDownloaded As New ArrayList
    Private m_iFileUploadAction, m_iFileDownloadAction As Integer
    Private m_iFolderUploadAction, m_iFolderDownloadAction As Integer

    Private m_bSafeTransfer As Boolean

    Private arUdtAssoc() As udtFileAssoc

    ''' <summary>
    ''' Profile settings: ConnectToServer takes host, credentials, proxy and timeouts from here, and
    ''' CleanUp takes its retry allowance.
    ''' </summary>
    Dim oProfileRec As udtProfileRec
    ''' <summary>
    ''' Opens the clean-up log entry, empties the two cache files and loads the profile, then
    ''' creates the FTP engine without connecting it. Any error other than a thread abort goes out
    ''' through eError and leaves the object only partly set up.
    ''' </summary>
    Public Sub New(ByVal szProfileName As String)
        Try
            'Write to Error log

            ModFnWriteStartStatmtToErrorLog(szProfileName, Operations.OPER_CLEANUP)

            ' A cache file is named after the profile with every backslash and forward slash
            ' removed, plus .WCD or .WCF; for example, profile "site\one" gives "siteone.WCD".
            ' WriteToFile and the readers use the same rule.
            Dim fs As FileStream
            'Delete and recreate the cache files so that any data is erased before the new connection
            If Not File.Exists(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCD") Then
                fs = File.Create(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCD")
                fs.Close()
            Else
                File.Delete(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCD")
                fs = File.Create(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCD")
                fs.Close()
            End If
            If Not File.Exists(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCF") Then
                fs = File.Create(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCF")
                fs.Close()
            Else
                File.Delete(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCF")
                fs = File.Create(g_sCleanUpCaheDir & "\" & szProfileName.Replace("\", "").Replace("/", "") & ".WCF")
                fs.Close()
            End If

            oProfileRec = ProfileRead(szProfileName)
            szProfile = szProfileName
            m_szLocalRootFolder = oProfileRec.m_sLocalFolder
            m_szRemoteRootFolder = oProfileRec.m_sRemoteFolder
            ' Left as Nothing so that GetCacheWithSubFolders uses the profile's local folder as
            ' the root of the walk.
            szLocalFolder = Nothing
            oProfileRec = ProfileRead(szProfileName)
            objFTP = New CSocksFTPEngine()
            ' The same timeouts are applied again each time ConnectToServer runs.
            objFTP.SetFTPTimeOut(oProfileRec.m_iOperTimeout, oProfileRec.m_iDataTimeout)

        Catch oEx As Threading.ThreadAbortException

        Catch oEx As Exception
            RaiseEvent eError(oEx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the cache files and reports the outcome. A message from the build is logged together
    ''' with the end-of-operation entry and returned. Otherwise eGotCache fires and the function
    ''' returns Nothing. Exceptions that IsGenIOException accepts go to the caller; all others
    ''' become eError.
    ''' </summary>
    Public Function CallGetCacheWithSubFolders() As String
        Dim szRet As String
        Try
            szRet = GetCacheWithSubFolders()
            ' Comparing a String with Nothing treats Nothing as an empty string, so only a
            ' non-empty message counts as a failure.
            If szRet <> Nothing Then
                ModFnWriteErrorStatmtToErrorLog(szProfile, "Server failed to return files and folder list. Reason : " & szRet)
                ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_CLEANUP)
                Return szRet
            End If
            RaiseEvent eGotCache()
        Catch oEx As ThreadAbortException
            Return Nothing
        Catch ex As Exception
            If IsGenIOException(ex) Then
                Throw ex
            End If
            RaiseEvent eError(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Deletes each record on the server, folders recursively and files one by one. bFailed ends
    ''' the retry loop for an item: it is set after a successful delete as well as after giving up,
    ''' and at once for an item inside a folder that an earlier record deleted. Returns True when
    ''' the list is Nothing or every item was attempted. An exception other than FtpException skips
    ''' the remaining items, shows the error dialog and returns False.
    ''' </summary>
    Public Function CleanUp(ByVal oCleanUpFileRecs() As udtCleanupFileRec) As Boolean
        Dim bFailed As Boolean
        Dim i As Int32
        ' iErrCount is declared once for the whole run and never reset, so the m_iLoginRetries
        ' allowance covers every item together. With 2 retries allowed, the third such error
        ' anywhere in the list ends the item it hits, and every later error of that number ends
        ' its item at once.
        Dim iErrCount As Int16
        ' Folders deleted so far in this run, used to skip the records beneath them.
        Dim arLstDeletedDirs As New ArrayList

        Try
            ' An empty list means there is nothing to delete, but the log entry is still closed.
            If oCleanUpFileRecs Is Nothing Then
                ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_CLEANUP)
                Return True
            End If
            For i = LBound(oCleanUpFileRecs) To UBound(oCleanUpFileRecs)
                bFailed = False
                ' An item inside a folder deleted above went with that folder's recursive delete.
                For Each szDeletedDir As String In arLstDeletedDirs
                    ' With "/pub/old" deleted, "/pub/old/a.txt" is skipped but "/pub/older.txt" is
                    ' not, because the test adds a slash after the folder name. The match is
                    ' case-sensitive.
                    If oCleanUpFileRecs(i).m_sName.StartsWith(szDeletedDir & "/") Then bFailed = True
                Next
                If oCleanUpFileRecs(i).m_bIsDirectory = True Then
                    While Not bFailed
                        Try
                            ' Reconnects first if the engine reports no connection; the message
                            ' that ConnectToServer returns is not checked here.
                            If Not objFTP.IsConnected() Then
                                ConnectToServer()
                            End If
                            RaiseEvent eStartingDelete(oCleanUpFileRecs(i).m_sName, True)
                            objFTP.RecurseFolderDelete(oCleanUpFileRecs(i).m_sName)
                            ' Recorded only after RecurseFolderDelete returns, so the contents of
                            ' a folder whose delete failed are still tried one by one.
                            arLstDeletedDirs.Add(oCleanUpFileRecs(i).m_sName)
                            RaiseEvent eDeletionComplete(oCleanUpFileRecs(i).m_sName, oCleanUpFileRecs(i).m_bIsDirectory, i, oCleanUpFileRecs.Length)
                            ' Ends the retry loop after a successful delete.
                            bFailed = True
                        Catch oEx As FtpException
                            ' Only this error number is retried. Each occurrence counts toward the
                            ' shared allowance and, until the allowance is exceeded, the code
                            ' reconnects and loops to try the same item again.
                            If oEx.m_nNumber = -2147220367 Then
                                iErrCount = iErrCount + 1
                                If iErrCount > oProfileRec.m_iLoginRetries Then
                                    RaiseEvent eDeletionFailed(oCleanUpFileRecs(i).m_sName, True, oEx.Message)
                                    ModFnWriteErrorStatmtToErrorLog(szProfile, "Unable to delete folder " & oCleanUpFileRecs(i).m_sName & " on server. Reason : " & oEx.Message)
                                    bFailed = True
                                End If
                                If Not bFailed Then
                                    ConnectToServer()
                                End If
                            Else
                                ' Any other FtpException gives up on the item at once, without
                                ' reconnecting.
                                RaiseEvent eDeletionFailed(oCleanUpFileRecs(i).m_sName, True, oEx.Message)
                                ModFnWriteErrorStatmtToErrorLog(szProfile, "Unable to delete folder " & oCleanUpFileRecs(i).m_sName & " on server. Reason : " & oEx.Message)
                                bFailed = True
                            End If

                        End Try
                    End While
                Else
                    ' Files follow the same retry rules as folders, but they use FileDelete and
                    ' are never added to arLstDeletedDirs.
                    While Not bFailed
                        Try
                            If Not objFTP.IsConnected() Then
                                ConnectToServer()
                            End If
                            RaiseEvent eStartingDelete(oCleanUpFileRecs(i).m_sName, False)
                            objFTP.FileDelete(oCleanUpFileRecs(i).m_sName)
                            RaiseEvent eDeletionComplete(oCleanUpFileRecs(i).m_sName, oCleanUpFileRecs(i).m_bIsDirectory, i, oCleanUpFileRecs.Length)
                            bFailed = True
                        Catch oEx As FtpException
                            If oEx.m_nNumber = -2147220367 Then
                                iErrCount = iErrCount + 1
                                If iErrCount > oProfileRec.m_iLoginRetries Then
                                    RaiseEvent eDeletionFailed(oCleanUpFileRecs(i).m_sName, False, oEx.Message)
                                    ModFnWriteErrorStatmtToErrorLog(szProfile, "Unable to delete file " & oCleanUpFileRecs(i).m_sName & " on server. Reason : " & oEx.Message)
                                    bFailed = True
                                End If
                                If Not bFailed Then
                                    ConnectToServer()
                                End If

                            Else
                                RaiseEvent eDeletionFailed(oCleanUpFileRecs(i).m_sName, False, oEx.Message)
                                ModFnWriteErrorStatmtToErrorLog(szProfile, "Unable to delete file " & oCleanUpFileRecs(i).m_sName & " on server. Reason : " & oEx.Message)
                                bFailed = True
                            End If

                        End Try
                    End While
                End If
            Next
            ' Reached once every record has been tried, whether or not each delete succeeded.
            ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_CLEANUP)
            Return True
        Catch oExp1 As ThreadAbortException
            ' A thread abort returns without writing the end-of-operation log entry.
            Return False
        Catch ex As Exception
            ' Any other exception stops the loop at the current record; the records after it are
            ' not tried.
            ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_CLEANUP)
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "Cleanup"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the whole clean-up unattended, in this order: connect, build the cache files, read them
    ''' into records, delete those records on the server, and remove the cache files. It returns the
    ''' connect or build message on failure and Nothing otherwise. CleanUp's Boolean result is not
    ''' passed on, so a run with failed deletes still returns Nothing.
    ''' </summary>
    Public Function CleanUpForScheduler() As String
        Dim szRet As String
        Dim oCleanUpFileRecs() As udtCleanupFileRec
        Try
            szRet = ConnectToServer()
            If szRet = Nothing Then
                szRet = GetCacheWithSubFolders()
                If szRet <> Nothing Then
                    Return szRet
                End If
                oCleanUpFileRecs = GetCleanUpListFromFiles()
                CleanUp(oCleanUpFileRecs)
                DeleteFiles()
                Return Nothing
            Else
                Return szRet
            End If

        Catch oEx As ThreadAbortException
            Return Nothing
        Catch ex As Exception
            ' Only an exception whose type is exactly IOException is rethrown; subclasses fall
            ' through to the error dialog. After the dialog the function returns Nothing.
            If ex.GetType.Equals(GetType(System.IO.IOException)) Then
                Throw ex
            End If
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "CleanUpForScheduler"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Public entry to ConnectToServer: returns Nothing on success, otherwise the failure message.
    ''' </summary>
    Public Function Connect() As String
        Dim szRet As String
        szRet = ConnectToServer()
        If szRet <> Nothing Then
            Return szRet
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Removes both cache files for the profile. CleanUpForScheduler calls it last, after the
    ''' records have been read into memory. A missing file is skipped.
    ''' </summary>
    Public Sub DeleteFiles()
        Try
            If File.Exists(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCF") Then
                File.Delete(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCF")
            End If
            If File.Exists(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCD") Then
                File.Delete(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCD")
            End If
        Catch ex As Exception
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanupCache"
                .SubroutineNameForBug = "DeleteFiles"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Truncates the cache files to zero length before a new build, so records appended by an
    ''' earlier run are not read again. Missing files are not created here; WriteToFile opens in
    ''' append mode, which creates them.
    ''' </summary>
    Private Sub InitializeSyncronizationFiles()

        Try
            'empty the environment file if it exists, as the constructor does; the reader opens both
            If File.Exists(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCF") Then
                File.Create(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCF").Close()
            End If
            'empty the environment file if it exists, as the constructor does; the reader opens both
            If File.Exists(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCD") Then
                File.Create(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCD").Close()
            End If
        Catch oEx As ThreadAbortException
        Catch oExp As Exception
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "InitializeSyncronizationFiles"
                .ErrDescriptionForBug = oExp.Message
                .Errn = -1
                .ErrStacktrace = oExp.StackTrace
                .Errp = oExp.Source
            End With
            fEx.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Recursively collects a local folder's subfolders as remote folder paths and its files as
    ''' remote file paths, adding the file sizes to lTotalUpload; nothing is written to the cache
    ''' files. Each subfolder is added before it is descended, so a parent always comes before its
    ''' children in arLstRemoteDirsToCreate.
    ''' </summary>
    Private Sub TraverseDestAbsent(ByVal szLocalPath As String, ByVal szLocalRootPath As String, ByVal szRemoteRootPath As String)
        Dim dirInfo As DirectoryInfo
        Dim dirSourceSubInfo As DirectoryInfo
        Dim fileInfo As FileInfo
        Dim szRemoteDir As String
        Dim szRemoteFile As String

        Try
            dirInfo = New DirectoryInfo(szLocalPath)
            For Each dirSourceSubInfo In dirInfo.GetDirectories("*")

                ' With local root C:\data and remote root /site, C:\data\sub\x gives Substring(8)
                ' = sub\x and then /site/sub/x. The +1 drops the separator after the root, so the
                ' path must lie under m_szLocalRootFolder.
                szRemoteDir = m_szRemoteRootFolder & "/" & dirSourceSubInfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szRemoteDir = szRemoteDir.Replace("\", "/")

                arLstRemoteDirsToCreate.Add(szRemoteDir)
                TraverseDestAbsent(dirSourceSubInfo.FullName, szLocalRootPath, szRemoteRootPath)
            Next
            For Each fileInfo In dirInfo.GetFiles("*")
                ' Files are prefixed with the szRemoteRootPath argument while folders use
                ' m_szRemoteRootFolder; both take their relative part against m_szLocalRootFolder.
                szRemoteFile = szRemoteRootPath & "/" & fileInfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szRemoteFile = szRemoteFile.Replace("\", "/")
                arLstUploadFiles.Add(szRemoteFile)
                lTotalUpload = lTotalUpload + fileInfo.Length

            Next

        Catch oEx As ThreadAbortException

        Catch oExp As Exception
            Throw oExp
        End Try
    End Sub


    ''' <summary>
    ''' Compares one local folder with the remote folder the engine is in. With bDirExists True,
    ''' objDir must already hold that remote folder's listing. Remote-only entries then go to the
    ''' cache files through AddDirsToDownloadList, each local subfolder is entered remotely and
    ''' compared in turn, and local files missing remotely are queued for upload. With False, the
    ''' remote side is taken as absent and every local subfolder and file is queued.
    ''' </summary>
    Private Sub TraverseLocalAndRemoteDirs(ByVal szLocalPath As String, ByVal bDirExists As Boolean)
        Dim dirInfo As DirectoryInfo
        Dim dirSourceSubInfo As DirectoryInfo
        Dim fileInfo As FileInfo
        Dim szRemoteDir As String
        Dim szRemoteFile As String

        dirInfo = New DirectoryInfo(szLocalPath)
        If (bDirExists) Then
            AddDirsToDownloadList(objDir, dirInfo)
        End If

        For Each dirSourceSubInfo In dirInfo.GetDirectories("*")
            If bDirExists Then
                ' The Try covers both the remote change of folder and the recursive call. Any
                ' failure while entering or walking the subfolder therefore queues it as a remote
                ' folder to create and walks it again with False.
                Try
                    objFTP.FTPChangeDirectory(dirSourceSubInfo.Name)
                    objDir = objFTP.GetDirectoryListing("")
                    ' The recursive call returns the engine to this folder and reloads objDir, so
                    ' the next iteration and the file check below see this folder's listing again.
                    Call TraverseLocalAndRemoteDirs(dirSourceSubInfo.FullName, True)
                Catch
                    szRemoteDir = m_szRemoteRootFolder & "/" & dirSourceSubInfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                    szRemoteDir = szRemoteDir.Replace("\", "/")
                    arLstRemoteDirsToCreate.Add(szRemoteDir)

                    Call TraverseLocalAndRemoteDirs(dirSourceSubInfo.FullName, False)
                End Try
            Else
                Call TraverseLocalAndRemoteDirs(dirSourceSubInfo.FullName, False)
            End If
        Next
        If bDirExists Then
            Dim iFTPCount As Int32

            For Each fileInfo In dirInfo.GetFiles("*")
                ' Case-sensitive linear search, unlike AddDirsToDownloadList, which ignores case.
                ' When no name matches, the loop leaves iFTPCount at Count + 1, for example 4 for
                ' a three-entry listing, and the test below detects that.
                For iFTPCount = 1 To objDir.Count
                    If fileInfo.Name = objDir.Item(iFTPCount).m_sFileName Then
                        Exit For
                    End If
                Next iFTPCount
                If iFTPCount > objDir.Count Then
                    szRemoteFile = m_szRemoteRootFolder & "/" & fileInfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                    szRemoteFile = szRemoteFile.Replace("\", "/")

                    arLstUploadFiles.Add(szRemoteFile)
                    lTotalUpload = lTotalUpload + fileInfo.Length
                End If

            Next

            ' Steps back to the parent and relists so that the caller's objDir matches the
            ' caller's folder. For the top-level call this leaves the engine in the parent of the
            ' profile's remote folder.
            objFTP.SetFTPParentDirectory()
            objDir = objFTP.GetDirectoryListing("")
        Else
            For Each fileInfo In dirInfo.GetFiles("*")
                szRemoteFile = m_szRemoteRootFolder & "/" & fileInfo.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szRemoteFile = szRemoteFile.Replace("\", "/")
                arLstUploadFiles.Add(szRemoteFile)
                lTotalUpload = lTotalUpload + fileInfo.Length

            Next
        End If
    End Sub

    ''' <summary>
    ''' Records every entry below the remote folder the engine is in, with objDir holding its
    ''' listing. Folders go to arLstLocalDirsToCreate and the .WCD file; files go to
    ''' arLstDownloadFiles and the .WCF file, and their sizes are added to lTotalDownLoad. Each
    ''' folder is written before its contents, so a parent's line comes before its children's. That
    ''' order lets CleanUp delete the parent first and skip the rest.
    ''' </summary>
    Private Sub GetAllSubContents()
        Dim iCount As Integer
        Dim szLocalFile As String
        ' The bound is fixed when the loop starts, and the recursive call replaces objDir with a
        ' fresh listing of this folder. The loop therefore relies on the server listing the folder
        ' in the same order each time.
        For iCount = 1 To objDir.Count
            If objDir.Item(iCount).m_sFileName <> "." And objDir.Item(iCount).m_sFileName <> ".." Then
                If objDir.Item(iCount).m_bDirectory = True Then
                    'Create the folder in local drive
                    szLocalFile = objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName
                    ' Joining with "/" doubles the slash when the parent is the server root: "/"
                    ' and "logs" give "//logs", which this line collapses to "/logs".
                    szLocalFile = szLocalFile.Replace("//", "/")
                    arLstLocalDirsToCreate.Add(szLocalFile)
                    ' Record format is path*size*date*time*attrib; GetCleanUpListFromFiles reads
                    ' only the path field.
                    WriteToFile(szProfile & ".WCD", szLocalFile & "*" & objDir.Item(iCount).m_lSize & "*" & objDir.Item(iCount).m_sDate & "*" & objDir.Item(iCount).m_sTime & "*" & objDir.Item(iCount).m_sAttrib)
                Else
                    szLocalFile = objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName
                    szLocalFile = szLocalFile.Replace("//", "/")
                    arLstDownloadFiles.Add(szLocalFile)
                    WriteToFile(szProfile & ".WCF", szLocalFile & "*" & objDir.Item(iCount).m_lSize & "*" & objDir.Item(iCount).m_sDate & "*" & objDir.Item(iCount).m_sTime & "*" & objDir.Item(iCount).m_sAttrib)
                    lTotalDownLoad = lTotalDownLoad + objDir.Item(iCount).m_lSize
                End If
                If objDir.Item(iCount).m_bDirectory Then
                    objFTP.FTPChangeDirectory(objDir.Item(iCount).m_sFileName)
                    objDir = objFTP.GetDirectoryListing("")
                    Call GetAllSubContents()
                End If
            End If

        Next
        ' Returns to the parent and relists. GetCacheWithSubFolders and the recursive call above
        ' rely on this to keep objDir in step with the engine.
        objFTP.SetFTPParentDirectory()
        objDir = objFTP.GetDirectoryListing("")

    End Sub

    ''' <summary>
    ''' Finds entries in the remote listing that have no same-named entry in the local folder,
    ''' ignoring case, and records them. Folders other than . and .. go to arLstLocalDirsToCreate
    ''' and the .WCD file; files go to arLstDownloadFiles and the .WCF file, with their sizes
    ''' summed. The objDir parameter hides the field of the same name, and the local folder is
    ''' listed again for each remote entry.
    ''' </summary>
    Private Sub AddDirsToDownloadList(ByRef objDir As cFTPDirList, ByRef dirInfo As DirectoryInfo)
        Dim bDirFound As Boolean
        Dim dirSubInfo As DirectoryInfo
        Dim fileInfo As FileInfo
        Dim iCount As Integer
        Dim szLocalFile As String
        Try
            For iCount = 1 To objDir.Count
                bDirFound = False
                If objDir.Item(iCount).m_bDirectory = True And objDir.Item(iCount).m_sFileName <> "." And objDir.Item(iCount).m_sFileName <> ".." Then
                    For Each dirSubInfo In dirInfo.GetDirectories("*")
                        If objDir.Item(iCount).m_sFileName.ToLower = dirSubInfo.Name.ToLower() Then
                            bDirFound = True
                            Exit For
                        End If
                    Next
                    If Not bDirFound Then
                        'Create the folder in local drive
                        szLocalFile = objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName
                        szLocalFile = szLocalFile.Replace("//", "/")
                        arLstLocalDirsToCreate.Add(szLocalFile)
                        WriteToFile(szProfile & ".WCD", szLocalFile & "*" & objDir.Item(iCount).m_lSize & "*" & objDir.Item(iCount).m_sDate & "*" & objDir.Item(iCount).m_sTime & "*" & objDir.Item(iCount).m_sAttrib)
                    End If
                End If
                ' A remote file is matched only against local files, not against a local folder of
                ' the same name; likewise a remote folder is matched only against local folders.
                If objDir.Item(iCount).m_bDirectory = False Then
                    bDirFound = False
                    For Each fileInfo In dirInfo.GetFiles("*")
                        If objDir.Item(iCount).m_sFileName.ToLower = fileInfo.Name.ToLower Then
                            bDirFound = True
                            Exit For
                        End If
                    Next
                    If Not bDirFound Then
                        szLocalFile = objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName
                        szLocalFile = szLocalFile.Replace("//", "/")
                        arLstDownloadFiles.Add(szLocalFile)
                        WriteToFile(szProfile & ".WCF", szLocalFile & "*" & objDir.Item(iCount).m_lSize & "*" & objDir.Item(iCount).m_sDate & "*" & objDir.Item(iCount).m_sTime & "*" & objDir.Item(iCount).m_sAttrib)
                        lTotalDownLoad = lTotalDownLoad + objDir.Item(iCount).m_lSize
                    End If
                End If
            Next iCount


        Catch oEx As ThreadAbortException

        Catch oExp As Exception
            ' General I/O exceptions go to the caller. Anything else shows the error dialog, after
            ' which the caller's walk carries on.
            If IsGenIOException(oExp) Then
                Throw oExp
            End If
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "AddDirsToDownloadList"
                .ErrDescriptionForBug = oExp.Message
                .Errn = -1
                .ErrStacktrace = oExp.StackTrace
                .Errp = oExp.Source
            End With
            fEx.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Shows a completion message, then four message boxes listing remote-only folders, remote-only
    ''' files, local-only folders and local-only files, and writes the same lists to the debug
    ''' output.
    ''' </summary>
    Private Sub displayAll()
        Dim iCount As Integer
        Dim szUploadList As String
        Dim szListText As String

        Try
            MsgBox("Completed Synchronization for " & szProfile, MsgBoxStyle.Information, "Synchronization Completion")
            For iCount = 0 To arLstLocalDirsToCreate.Count - 1
                szListText = szListText & arLstLocalDirsToCreate(iCount) & vbNewLine
            Next
            MsgBox(szListText, MsgBoxStyle.OkOnly, "Folders to Create At Local site")
            System.Diagnostics.Debug.WriteLine("Folders to Create At Local site")
            System.Diagnostics.Debug.WriteLine(szListText)
            szListText = ""
            For iCount = 0 To arLstDownloadFiles.Count - 1
                szListText = szListText & arLstDownloadFiles(iCount) & vbNewLine
            Next
            MsgBox(szListText, MsgBoxStyle.OkOnly, "List of Download Files")
            System.Diagnostics.Debug.WriteLine("List of Download Files")
            System.Diagnostics.Debug.WriteLine(szListText)
            szListText = ""
            For iCount = 0 To arLstRemoteDirsToCreate.Count - 1
                szListText = szListText & arLstRemoteDirsToCreate(iCount) & vbNewLine
            Next
            MsgBox(szListText, MsgBoxStyle.OkOnly, "Folders to Create At Remote site")
            System.Diagnostics.Debug.WriteLine("Folders to Create At Remote site")
            System.Diagnostics.Debug.WriteLine(szListText)

            For iCount = 0 To arLstUploadFiles.Count - 1
                szUploadList = szUploadList & arLstUploadFiles(iCount) & vbNewLine
            Next
            MsgBox(szUploadList, MsgBoxStyle.OkOnly, "List of Upload Files")
            System.Diagnostics.Debug.WriteLine("List of Upload Files")
            System.Diagnostics.Debug.WriteLine(szUploadList)
        Catch oEx As ThreadAbortException

        Catch oExp As Exception
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "displayAll"
                .ErrDescriptionForBug = oExp.Message
                .Errn = -1
                .ErrStacktrace = oExp.StackTrace
                .Errp = oExp.Source
            End With
            fEx.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Connects the shared engine with the profile's settings, choosing the FTPConnect overload
    ''' that matches the proxy type (NOSOCK, SOCK4, SOCK4A, SOCK5 with optional authentication, or
    ''' DIALUP). Keep-alive values come from the general settings and are reapplied on every call.
    ''' Returns Nothing on success or for a proxy type that no case names, and the server's message
    ''' for an FtpException.
    ''' </summary>
    Private Function ConnectToServer() As String
        Dim oGeneralSet As frmSettings.udtGeneralSettings

        Try
            oGeneralSet = RegGetGeneralSettings()
            objFTP.SetFTPKeepAliveSettings(oGeneralSet.m_bEnableKeepAlive, oGeneralSet.m_iKeepAliveIntervalSecs, oGeneralSet.m_sKeepAliveCommand)
            objFTP.SetFTPTimeOut(oProfileRec.m_iOperTimeout, oProfileRec.m_iDataTimeout)
            Select Case oProfileRec.m_iProxyType
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    objFTP.FTPConnect(oProfileRec.m_sHostName, oProfileRec.m_sUserName, oProfileRec.m_sPassWord, oProfileRec.m_iServerPort, Nothing, oProfileRec.m_bActive, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    objFTP.FTPConnect(oProfileRec.m_sHostName, oProfileRec.m_sUserName, oProfileRec.m_sPassWord, oProfileRec.m_sProxyName, oProfileRec.m_iServerPort, oProfileRec.m_iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    objFTP.FTPConnect(True, oProfileRec.m_sHostName, oProfileRec.m_sUserName, oProfileRec.m_sPassWord, oProfileRec.m_sProxyName, oProfileRec.m_iServerPort, oProfileRec.m_iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    objFTP.FTPConnect(oProfileRec.m_sHostName, oProfileRec.m_sUserName, oProfileRec.m_sPassWord, oProfileRec.m_sProxyName, oProfileRec.m_bUseAunthentication, oProfileRec.m_iServerPort, oProfileRec.m_iProxyPort, oProfileRec.m_sLoginName, oProfileRec.m_sLoginPassWord, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    objFTP.FTPConnect(oProfileRec.m_sHostName, oProfileRec.m_sUserName, oProfileRec.m_sPassWord, oProfileRec.m_bAutoDialUp, oProfileRec.m_sDialUpConnectionName, oProfileRec.m_iServerPort, Nothing, False, False)
            End Select
            Return Nothing

        Catch oEx As ThreadAbortException
            Return Nothing
        Catch ftpe As FtpException

            Return ftpe.Message
        Catch ex As Exception
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "ConnectToServer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
            ' With Option Strict Off this False becomes the String "False", so callers see a
            ' non-empty failure message.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends one line to a cache file in g_sCleanUpCaheDir, creating the file if it is absent.
    ''' Slashes are stripped from the given name the same way the constructor strips the profile
    ''' name, so both refer to the same file. An exception whose type is exactly IOException is
    ''' rethrown after the writer is closed.
    ''' </summary>
    Private Sub WriteToFile(ByVal szProfileFileName As String, ByVal szData As String)
        Dim swrData As StreamWriter
        Try
            szProfileFileName = szProfileFileName.Replace("\", "").Replace("/", "")
            swrData = New StreamWriter(New FileStream(g_sCleanUpCaheDir & "\" & szProfileFileName, FileMode.Append))
            swrData.WriteLine(szData)
            swrData.Close()

        Catch oEx As Threading.ThreadAbortException
            swrData.Close()
        Catch ex As Exception
            If Not swrData Is Nothing Then
                swrData.Close()
            End If

            If ex.GetType.Equals(GetType(System.IO.IOException)) Then
                Throw ex
            End If
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "WriteToFile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Writes szData over the start of an existing file without truncating it, because
    ''' FileMode.Open keeps the old length: writing "abc" over a 10-byte file leaves the last 7
    ''' bytes in place. Unlike WriteToFile, it uses the name exactly as given.
    ''' </summary>
    Private Sub EditCleanUpSynchStatus(ByVal szProfileFileName As String, ByVal szData As String)
        Dim swrData As StreamWriter

        Try
            swrData = New StreamWriter(New FileStream(g_sCleanUpCaheDir & "\" & szProfileFileName, FileMode.Open))
            swrData.Write(szData)
            swrData.Close()

        Catch oEx As Threading.ThreadAbortException
            swrData.Close()
        Catch ex As Exception
            If Not swrData Is Nothing Then
                swrData.Close()
            End If
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "EditCleanUpSynchStatus"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the two cache files for the profile. It empties them, moves the engine to the
    ''' profile's remote folder, lists that folder and compares it with the local root through
    ''' TraverseLocalAndRemoteDirs. It then enters each remote-only folder found and records
    ''' everything below it with GetAllSubContents. Returns Nothing on success and a message for the
    ''' failures it hands back.
    ''' </summary>
    Private Function GetCacheWithSubFolders() As String

        Dim iLoop As Integer
        Dim szCurrentDir As String
        Dim szLocalRootDir As String

        Try
            InitializeSyncronizationFiles()

            Try
                szCurrentDir = objFTP.GetFTPCurrentDirectory
                ' szLocalFolder is Nothing after the constructor, so the root is the profile's
                ' local folder. If it were set, szLocalRootDir would stay Nothing and the
                ' existence check below would return the not-found message.
                If szLocalFolder Is Nothing Then
                    szLocalRootDir = m_szLocalRootFolder
                End If

                Try
                    ' A failure to enter the remote folder returns its message at once, before any
                    ' listing is taken.
                    objFTP.FTPChangeDirectory(oProfileRec.m_sRemoteFolder)
                Catch oEx As FtpException
                    Return oEx.Message
                End Try
                objDir = objFTP.GetDirectoryListing("")

            Catch oEx As FtpException
                ' After reconnecting on this error, the function goes back to the previous folder
                ' and returns the server's message, so callers see the build as failed.
                If oEx.m_nNumber = -2147220367 Then
                    Dim szRet As String
                    szRet = Connect()
                    If szRet <> Nothing Then
                        Return szRet
                    End If
                End If
                If objFTP IsNot Nothing Then

                    objFTP.FTPChangeDirectory(szCurrentDir)
                    objDir = objFTP.GetDirectoryListing("")
                End If
                Return oEx.Message
            End Try

            szLocalFolderPath = szLocalRootDir
            ' Checked only after the remote side is ready, so a missing local folder returns
            ' without walking anything.
            If Not Directory.Exists(szLocalRootDir) Then
                Return "Local folder not found : " & szLocalRootDir
            End If
            TraverseLocalAndRemoteDirs(szLocalRootDir, True)
            szCurrentDir = objFTP.GetFTPCurrentDirectory
            ' The bound is fixed when the loop starts, so folders that GetAllSubContents adds to
            ' arLstLocalDirsToCreate are not entered again here; the walk of their ancestor
            ' already covered them.
            For iLoop = 0 To arLstLocalDirsToCreate.Count - 1
                objFTP.FTPChangeDirectory(arLstLocalDirsToCreate(iLoop))
                objDir = objFTP.GetDirectoryListing("")

                GetAllSubContents()

            Next


        Catch oEx As ThreadAbortException
            Return Nothing
        Catch oExp As FtpException
            Return oExp.Message
        Catch oEx As UnauthorizedAccessException
            Return oEx.Message
        Catch ex As Exception
            ' General I/O exceptions go to the caller. Other exceptions show the dialog, and the
            ' function then returns Nothing.
            If IsGenIOException(ex) Then
                Throw ex
            End If
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "GetCacheWithSubFolders"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()

        End Try
    End Function

    ''' <summary>
    ''' Reads the .WCD file and then the .WCF file into one array of records, folders first, taking
    ''' the path before the first '*' on each line. Returns Nothing when both files are empty, which
    ''' CleanUp treats as nothing to delete.
    ''' </summary>
    Public Function GetCleanUpListFromFiles() As udtCleanupFileRec()
        Dim arCleanUpFileRecs() As udtCleanupFileRec
        Dim oCacheFile As New cAsyncFile
        Dim iCount As Integer
        Dim szLine As String
        Dim arStr() As String
        Try
            oCacheFile.Open(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCD", FileMode.Open)
            Do While oCacheFile.EOF = False
                szLine = oCacheFile.ReadLine()
                arStr = szLine.Split(New Char() {"*"c})
                If arCleanUpFileRecs Is Nothing Then
                    ReDim arCleanUpFileRecs(0)
                Else
                    ' Both branches grow the array by exactly one element: Length 1 becomes upper
                    ' bound 1, and Length n becomes upper bound n, so the length runs 1, 2, 3 as
                    ' lines are read.
                    If arCleanUpFileRecs.Length = 1 Then
                        ReDim Preserve arCleanUpFileRecs(1)
                    Else
                        ReDim Preserve arCleanUpFileRecs(arCleanUpFileRecs.Length)
                    End If
                End If
                arCleanUpFileRecs(UBound(arCleanUpFileRecs)).m_sName = arStr(0)
                ' Every .WCD line becomes a folder record; the .WCF loop below marks its records
                ' as files.
                arCleanUpFileRecs(UBound(arCleanUpFileRecs)).m_bIsDirectory = True
            Loop
            oCacheFile.Close()
            oCacheFile = New cAsyncFile
            oCacheFile.Open(g_sCleanUpCaheDir & "\" & szProfile.Replace("\", "").Replace("/", "") & ".WCF", FileMode.Open)
            Do While oCacheFile.EOF = False
                szLine = oCacheFile.ReadLine()
                arStr = szLine.Split(New Char() {"*"c})
                If arCleanUpFileRecs Is Nothing Then
                    ReDim arCleanUpFileRecs(0)
                Else
                    If arCleanUpFileRecs.Length = 1 Then
                        ReDim Preserve arCleanUpFileRecs(1)
                    Else
                        ReDim Preserve arCleanUpFileRecs(arCleanUpFileRecs.Length)
                    End If
                End If
                arCleanUpFileRecs(UBound(arCleanUpFileRecs)).m_sName = arStr(0)
                arCleanUpFileRecs(UBound(arCleanUpFileRecs)).m_bIsDirectory = False
            Loop
            oCacheFile.Close()

            Return arCleanUpFileRecs
        Catch oEx As ThreadAbortException
            Return Nothing
        Catch ex As Exception
            ' On failure the dialog is shown and the function returns Nothing, so CleanUp treats a
            ' read error the same as empty cache files.
            oCacheFile.Close()
            Dim fEx As New frmSendError
            With fEx
                .FormNameForBug = "cCleanUpCache"
                .SubroutineNameForBug = "GetCleanUpListFromFiles"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fEx.ShowDialog()
        End Try
    End Function
End Class
End Namespace
