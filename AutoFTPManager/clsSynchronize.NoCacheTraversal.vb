' Plans a synchronization between a local folder tree and a folder on an FTP server by comparing
' live directory listings, with no cached listing. Each difference goes into the class's in-memory
' lists: uploads, downloads, size- or date-based replacements and remote folders to create. New
' uploads, downloads and remote folders are also written through modStrManip.writeSynchrItem under
' the profile name plus "UF", "DF" or "UD". The flat variant compares one folder. The sub-folder
' variant moves the FTP session to the remote start folder and runs a recursive walk that enters
' each matching remote folder and leaves it again, keeping objDir as the listing of the session's
' current remote folder.
#Region "Imports and option"
Imports Microsoft.Win32
Imports System.Threading
Imports Scripting
Imports System.IO
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Environment

Imports AutoFTPManager.cFilePath
#End Region

Namespace AutoFTPManager
Partial Public Class clsSynchronize

#Region "Privatemembers"


    'Synchronization rule

#End Region

#Region "Private functions"



    ''' <summary>
    ''' Compares only the files of one folder (the local root, or root\szLocalFolder) with the
    ''' matching remote folder; sub-folders on either side are ignored. Remote files are matched
    ''' against local ones first, then local files against the remote listing, so a matched pair may
    ''' be queued for replacement, an unmatched remote file for download and an unmatched local file
    ''' for upload.
    ''' </summary>
    Public Function synchronizeWithNoCacheNoSubDirs()

        Dim bExistsRemote As Boolean
        Dim ofldr As New DirectoryInfo(m_szLocalRootFolder & "\" & szLocalFolder)
        Dim ofi As FileInfo

        Dim iCmp As Integer
        Dim i As Integer

        'Create files for file operations 
        fnInitializeSyncronizationFiles()

        ' When checkForIncludeList returns False, the files opened just above are closed and
        ' nothing is queued.
        If checkForIncludeList() = False Then
            fnCloseSyncronizationFiles()
            Exit Function
        End If


        Try


            ' With no sub-folder the remote root itself is compared. Otherwise separators become
            ' "/" and one doubled slash is collapsed, e.g. root "/pub/" and folder "a\b" give
            ' "/pub//a/b" then "/pub/a/b"; the rewritten value is stored back into szLocalFolder.
            If IsNothing(szLocalFolder) = True Then
                objFTP.FTPChangeDirectory(m_szRemoteRootFolder)
            Else
                szLocalFolder = szLocalFolder.Replace("\", "/")
                objFTP.FTPChangeDirectory((m_szRemoteRootFolder & "/" & szLocalFolder).Replace("//", "/"))
            End If

            ' An empty argument lists the folder just entered; objDir is shared with the other
            ' methods of the class.
            objDir = objFTP.GetDirectoryListing("")

        Catch ex As FtpException

            Throw ex
        End Try


        ' objDir is indexed from 1 to Count.
        For i = 1 To objDir.Count()

            ' Real sub-folders are skipped here; "." and ".." pass this test but are dropped by
            ' the file-only check below, so only files are compared.
            If (objDir.Item(i).m_bDirectory = True And objDir.Item(i).m_sFileName <> "." And objDir.Item(i).m_sFileName <> "..") Then
                Continue For
            End If

            If objDir.Item(i).m_bDirectory = False Then
                bExistsRemote = False

                For Each ofi In ofldr.GetFiles("*")

                    ' Names match case-insensitively, and the first local match ends the scan for
                    ' this remote file.
                    If objDir.Item(i).m_sFileName.ToLower() = ofi.Name.ToLower Then

                        'Add check for sync criteria

                        If m_ilsize <> 0 Or m_irsize <> 0 Then

                            'Locally bigger replace
                            Dim local As Long
                            Dim remote As Long
                            ' Size mode applies when either size flag is set, and then dates are
                            ' not consulted. The local length comes from the file system, the
                            ' remote one from a separate size request rather than the listing;
                            ' e.g. local 2000 bytes, remote 1500 and m_ilsize set queues a
                            ' replacement upload, and equal sizes queue nothing.
                            local = FileLen(ofi.FullName)
                            remote = objFTP.GetFileSize(objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName)

                            If local > remote And m_ilsize <> 0 Then

                                Debug.WriteLine("Replace Upload")
                                arLstReplaceUpload.Add(ofi.FullName)
                            ElseIf local < remote And m_irsize <> 0 Then

                                Debug.WriteLine("Replace Download")
                                ' Download entries hold the remote path, "*" and the listed size,
                                ' e.g. "/pub/a.txt*1500".
                                arLstReplaceDownload.Add((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/") & "*" & CStr(objDir.Item(i).m_lSize))

                            End If

                        Else
                            ' Date mode: the sign of compareFileDate picks the direction. Negative
                            ' queues the local file for replacement upload, positive queues the
                            ' remote file for download and records its remote date, and zero
                            ' queues nothing.
                            Dim lLocalDate As DateTime = FileDateTime(ofi.FullName)

                            iCmp = oTime.compareFileDate(lLocalDate, objDir.Item(i).m_dtDate)

                            If iCmp <> 0 Then

                                If iCmp < 0 Then

                                    Debug.WriteLine("Replace Upload")
                                    arLstReplaceUpload.Add(ofi.FullName)
                                ElseIf iCmp > 0 Then

                                    Debug.WriteLine("Replace Download")
                                    arLstReplaceDownload.Add((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/") & "*" & CStr(objDir.Item(i).m_lSize))
                                    addRemoteDate((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName), objDir.Item(i).m_dtDate)

                                End If

                            End If

                        End If
                        'End Of Evaluate

                        bExistsRemote = True
                        Exit For
                    End If

                Next

                ' With no local name match, the path alone goes to arLstDownloadFiles, while the
                ' DF record carries "*size"; the listed size is added to lTotalDownLoad.
                If bExistsRemote = False Then
                    arLstDownloadFiles.Add((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/"))

                    modStrManip.writeSynchrItem(szProfile & "DF", (objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/") & "*" & CStr(objDir.Item(i).m_lSize))
                    addRemoteDate((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName), objDir.Item(i).m_dtDate)

                    lTotalDownLoad = lTotalDownLoad + objDir.Item(i).m_lSize

                End If
            End If

        Next


        ' Any local file with no remote file of the same name is queued for upload; a remote
        ' folder of that name is not a match.
        For Each ofi In ofldr.GetFiles("*")

            bExistsRemote = False
            For i = 1 To objDir.Count()
                If ofi.Name.ToLower = objDir.Item(i).m_sFileName.ToLower And objDir.Item(i).m_bDirectory = False Then
                    bExistsRemote = True
                    Exit For
                End If
            Next


            If bExistsRemote = False Then
                ' The remote path is the remote root plus the file's path below the local root,
                ' where +1 drops the separator after the root. E.g. root "C:\Data", file
                ' "C:\Data\x\a.txt" and remote root "/pub" give "/pub/x\a.txt", then
                ' "/pub/x/a.txt".
                Dim szCurUploadFile As String = m_szRemoteRootFolder & "/" & ofi.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szCurUploadFile = szCurUploadFile.Replace("\", "/")
                szCurUploadFile = szCurUploadFile.Replace("//", "/")
                arLstUploadFiles.Add(szCurUploadFile)
                modStrManip.writeSynchrItem(szProfile & "UF", (szCurUploadFile))
                lTotalUpload = lTotalUpload + ofi.Length
            End If

        Next

        'Close the data structure that has been opened for file operations
        fnCloseSyncronizationFiles()

    End Function

    ''' <summary>
    ''' Compares the whole local tree, or the sub-tree at szLocalFolder, with the remote tree. It
    ''' positions the FTP session on the remote start folder with objDir holding that folder's
    ''' listing, runs the recursive walk, then scans each folder in arLstLocalDirsToCreate with
    ''' getAllSubcontents.
    ''' </summary>
    Public Function synchronizeWithNoCacheWithSubDirs()

        'Create Files for file operations
        fnInitializeSyncronizationFiles()


        'Assume remote folder to be root
        'open list of files available in this folder
        Dim szcurremotedir As String
        Dim szLocalStartPath As String
        Try

            szcurremotedir = objFTP.GetFTPCurrentDirectory

            ' Re-reading the directory after the change stores the server's own form of the root,
            ' which the restores below return to.
            If String.Compare(szcurremotedir, m_szRemoteRootFolder) <> 0 Then
                objFTP.FTPChangeDirectory(m_szRemoteRootFolder)
                szcurremotedir = objFTP.GetFTPCurrentDirectory()
            End If

            'Choose the local start folder
            If IsNothing(szLocalFolder) = True Then
                'We have to sync full folder
                szLocalStartPath = m_szLocalRootFolder
            Else
                'We have to sync a specific folder
                szLocalStartPath = m_szLocalRootFolder & "\" & szLocalFolder
                ' Each pass enters one remote segment and cuts it from szLocalFolder, so after the
                ' loop szLocalFolder holds only the last segment. The first segment that can't be
                ' entered ends the method: the start folder's whole remote path is queued for creation,
                ' the remote start folder is restored and everything below is queued for upload.
                Do While (InStr(szLocalFolder, "\") <> 0)

                    Dim szTemp As String = szLocalFolder.Substring(0, szLocalFolder.IndexOf("\"))
                    Try

                        objFTP.FTPChangeDirectory(szTemp)
                        objDir = objFTP.GetDirectoryListing("")

                    Catch


                        ' The folder queued for creation is the whole start path below the local
                        ' root, not only the segment that failed; e.g. local root "C:\Data", start
                        ' "C:\Data\a\b" and remote root "/pub" give "/pub/a/b".
                        Dim szNewRemoteDir As String = m_szRemoteRootFolder & "/" & szLocalStartPath.Substring(Len(m_szLocalRootFolder) + 1)

                        szNewRemoteDir = szNewRemoteDir.Replace("\", "/")
                        szNewRemoteDir = szNewRemoteDir.Replace("//", "/")

                        arLstRemoteDirsToCreate.Add(szNewRemoteDir)
                        modStrManip.writeSynchrItem(szProfile & "UD", szNewRemoteDir)
                        ' szcurremotedir holds the remote root read above, so the session returns
                        ' there before the whole local sub-tree is queued for upload.
                        objFTP.FTPChangeDirectory(szcurremotedir)

                        objDir = objFTP.GetDirectoryListing("")
                        travreseDestinationAbsent(szLocalStartPath, m_szLocalRootFolder, m_szRemoteRootFolder)
                        Exit Function

                    End Try
                    szLocalFolder = szLocalFolder.Substring(szLocalFolder.IndexOf("\") + 1)
                Loop


                Try
                    ' Only the last segment is left after the loop; entering it makes objDir the
                    ' start folder's listing.
                    objFTP.FTPChangeDirectory(szLocalFolder)
                    objDir = objFTP.GetDirectoryListing("")

                Catch

                    Dim szNewRemoteDir As String = m_szRemoteRootFolder & "/" & szLocalStartPath.Substring(Len(m_szLocalRootFolder) + 1)

                    szNewRemoteDir = szNewRemoteDir.Replace("\", "/")
                    szNewRemoteDir = szNewRemoteDir.Replace("//", "/")

                    arLstRemoteDirsToCreate.Add(szNewRemoteDir)
                    modStrManip.writeSynchrItem(szProfile & "UD", szNewRemoteDir)
                    objFTP.FTPChangeDirectory(szcurremotedir)
                    objDir = objFTP.GetDirectoryListing("")
                    travreseDestinationAbsent(szLocalStartPath, m_szLocalRootFolder, m_szRemoteRootFolder)
                    Exit Function
                End Try

            End If


            'check for the list of allowable top level folders (if any)
            If checkForIncludeList() = False Then

                'close the data structure that has been opened for file operations
                fnCloseSyncronizationFiles()
                Exit Function
            End If
            ' A specific sub-folder keeps its own listing, taken above.
            If szLocalFolder Is Nothing Then objDir = objFTP.GetDirectoryListing(szcurremotedir)


            ' The count of items in the remote start folder is the total that the progress updates
            ' below count against.
            m_iToltalRemoteRootItems = objDir.Count()
            ' The item counter starts at zero for this run.
            m_iCurrentRemoteItem = 0

        Catch fex As FtpException


            ' On an FTP error the session returns to the folder read at the start and objDir is
            ' refreshed; the method then ends without walking.
            objFTP.FTPChangeDirectory(szcurremotedir)

            objDir = objFTP.GetDirectoryListing("")

            Exit Function

        End Try

        szLocalFolderPath = szLocalStartPath
        ' Passes True because the session is now inside the remote copy of the start folder.
        travreseLocalAndRemoteDirs(szLocalStartPath, True)


        Dim i As Integer
        Dim szreminingdir As String
        szreminingdir = objFTP.GetFTPCurrentDirectory()

        ' Each queued folder is entered by its stored path, and getAllSubcontents reads it from
        ' the fresh listing. objRemote_eScanningDirectory gets -1 for each folder here and 100 for
        ' the remote root once the loop ends.
        For i = 0 To arLstLocalDirsToCreate.Count - 1
            objRemote_eScanningDirectory(CStr(arLstLocalDirsToCreate(i)), -1)

            objFTP.FTPChangeDirectory(CStr(arLstLocalDirsToCreate(i)))
            objDir = objFTP.GetDirectoryListing("")
            getAllSubcontents()
        Next

        objRemote_eScanningDirectory(m_szRemoteRootFolder, 100)

        'close the data structure that has been opened for file operations
        fnCloseSyncronizationFiles()

    End Function

    ''' <summary>
    ''' Recursive walk over one local folder. With bDirExists True, the session must be inside the
    ''' matching remote folder and objDir must hold its listing; sub-folders and files are compared,
    ''' and before the normal return the session moves to the parent and re-lists it, so the
    ''' caller's objDir again describes the caller's folder. With False nothing remote is touched
    ''' and everything below is queued.
    ''' </summary>
    Private Function travreseLocalAndRemoteDirs(ByVal szLocalPath As String, ByVal bDirExists As Boolean)
        '========================================================================================
        '    szLocalPath: Current local directory
        '    bDirExists : True if the local copy of the folder exists at remote too
        '========================================================================================

        If (Thread.CurrentThread.ThreadState = System.Threading.ThreadState.AbortRequested) Then
            ' The walk stops on entry when this thread has an abort request and either carries the
            ' profile's name or the scheduler reports an abort request for its name; entries
            ' already queued remain.
            If (Thread.CurrentThread.Name = szProfile) Then
                Exit Function
            ElseIf oThreading.IsSchedulerThreadAbortRequested(Thread.CurrentThread.Name) Then
                Exit Function
            End If
        End If

        Dim ofldr As DirectoryInfo

        ' A bare drive such as "D:" names that drive's current directory, so "\" is appended to
        ' mean its root.
        If szLocalPath.EndsWith(":") Then
            ofldr = New DirectoryInfo(szLocalPath & "\")
        Else
            ofldr = New DirectoryInfo(szLocalPath)
        End If

        If bDirExists = True Then
            ' addDirsToDownloadList receives the listing of this remote folder before objDir is
            ' replaced below.
            addDirsToDownloadList(objDir, ofldr)
        End If

        'Fetch the levels
        Try
            ' This call only probes access. A folder that can't be read is skipped, and an
            ' existing remote copy is left by going back to the parent first, so the caller stays
            ' in step.
            ofldr.GetDirectories("*")
        Catch ex As UnauthorizedAccessException
            If bDirExists = True Then
                objFTP.SetFTPParentDirectory()
                objDir = objFTP.GetDirectoryListing("")
            End If
            Exit Function

        End Try


            Dim i As Integer
            'For the directories in  current folder
            For Each ofd As DirectoryInfo In ofldr.GetDirectories("*")

                If bDirExists = True Then
                    Try

                        ' Progress is reported only for sub-folders directly under the local root,
                        ' one step each.
                        If ofd.Parent.FullName.ToLower = m_szLocalRootFolder.ToLower Then
                            updateScanningProgress()
                        End If


                        ' A relative change, so it only works while the session is in the remote
                        ' copy of ofldr; the recursive call brings the session back here and
                        ' re-lists it.
                        objFTP.FTPChangeDirectory(ofd.Name)

                        objDir = objFTP.GetDirectoryListing("")

                        travreseLocalAndRemoteDirs(ofd.FullName, True)

                    Catch fex As FtpException

                        ' A closed control connection ends the whole walk. Any other FTP error
                        ' means the remote folder is treated as absent, so it is queued for
                        ' creation and its contents are walked with False.
                        If fex.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                            Throw fex
                        End If

                        Dim szCurUploadFile As String = m_szRemoteRootFolder & "/" & ofd.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                        szCurUploadFile = szCurUploadFile.Replace("\", "/")
                        szCurUploadFile = szCurUploadFile.Replace("//", "/")

                        arLstRemoteDirsToCreate.Add(szCurUploadFile)
                        modStrManip.writeSynchrItem(szProfile & "UD", szCurUploadFile)
                        travreseLocalAndRemoteDirs(ofd.FullName, False)

                    End Try
                Else
                    ' The parent has no remote copy, so no sub-folder can have one, and each is
                    ' queued without any FTP call.
                    Dim sz As String = m_szRemoteRootFolder & "/" & ofd.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                    sz = sz.Replace("\", "/")
                    sz = sz.Replace("//", "/")

                    arLstRemoteDirsToCreate.Add(sz)
                    modStrManip.writeSynchrItem(szProfile & "UD", sz)
                    travreseLocalAndRemoteDirs(ofd.FullName, False)

                End If


            Next

            If bDirExists = True Then
                'Upload the files that do not exist at the destination
                Dim iCmp As Integer

                For Each fi As FileInfo In ofldr.GetFiles("*")

                    ' A local file matches any remote entry of the same name, folder or file, and
                    ' the first match is used.
                    For i = 1 To objDir.Count()

                        If fi.Name.ToLower = objDir.Item(i).m_sFileName.ToLower Then

                            'Replace Flag
                            If m_ilsize <> 0 Or m_irsize <> 0 Then

                                'Locally bigger replace
                                Dim local As Long
                                Dim remote As Long
                                ' The same size and date rules as the single-folder method, with
                                ' the local length read from disk and the remote one fetched from
                                ' the server.
                                local = FileLen(fi.FullName)
                                remote = objFTP.GetFileSize(objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName)

                                If local > remote And m_ilsize <> 0 Then

                                    Debug.WriteLine("Replace Upload")
                                    arLstReplaceUpload.Add(fi.FullName)
                                ElseIf local < remote And m_irsize <> 0 Then

                                    Debug.WriteLine("Replace Download")
                                    arLstReplaceDownload.Add((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/") & "*" & CStr(objDir.Item(i).m_lSize))

                                End If

                            Else
                                iCmp = oTime.compareFileDate(FileDateTime(fi.FullName), objDir.Item(i).m_dtDate)

                                If iCmp <> 0 Then

                                    If iCmp < 0 Then

                                        Debug.WriteLine("Replace Upload")
                                        arLstReplaceUpload.Add(fi.FullName)
                                    ElseIf iCmp > 0 Then

                                        Debug.WriteLine("Replace Download")
                                        arLstReplaceDownload.Add((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/") & "*" & CStr(objDir.Item(i).m_lSize))
                                        addRemoteDate((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName), objDir.Item(i).m_dtDate)

                                    End If

                                End If

                            End If
                            Exit For

                        End If

                    Next

                    ' After Exit For, i holds the match's index; a full loop leaves i at Count+1.
                    ' E.g. three entries and no match give i = 4, and an empty listing gives i = 1
                    ' > 0, so the file is queued for upload.
                    If i > objDir.Count() Then

                        Dim szCurUploadFile As String = m_szRemoteRootFolder & "/" & fi.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                        szCurUploadFile = szCurUploadFile.Replace("\", "/")
                        szCurUploadFile = szCurUploadFile.Replace("//", "/")

                        arLstUploadFiles.Add(szCurUploadFile)
                        modStrManip.writeSynchrItem(szProfile & "UF", szCurUploadFile)
                        lTotalUpload = lTotalUpload + fi.Length

                    End If

                Next
                ' Leaves this remote folder and re-lists the parent, so the caller's own file
                ' comparisons, which run after its sub-folder loop, see the caller's listing.
                objFTP.SetFTPParentDirectory()
                objDir = objFTP.GetDirectoryListing("")
            Else

            'Add all files in current folder to upload list
            For Each fi As FileInfo In ofldr.GetFiles("*")

                ' With no remote copy of this folder, every file in it is queued without
                ' comparison.
                Dim szCurUploadFile As String = m_szRemoteRootFolder & "/" & fi.FullName.Substring(Len(m_szLocalRootFolder) + 1)

                szCurUploadFile = szCurUploadFile.Replace("\", "/")
                szCurUploadFile = szCurUploadFile.Replace("//", "/")

                arLstUploadFiles.Add(szCurUploadFile)
                modStrManip.writeSynchrItem(szProfile & "UF", szCurUploadFile)
                lTotalUpload = lTotalUpload + fi.Length

            Next
        End If


    End Function

    ''' <summary>
    ''' Queues everything under a local folder that has no remote copy: each sub-folder as a remote
    ''' folder to create before descending into it, so parents come before children, then each file
    ''' as an upload. It makes no FTP calls.
    ''' </summary>
    Private Function travreseDestinationAbsent(ByVal szLocalPath As String, ByVal szLocalRootPath As String, ByVal szRemoteRootPath As String)
        '========================================================================================
        '    szLocalPath: Current local directory
        '========================================================================================

        Dim ofldr As DirectoryInfo
        Dim szRemoteDirPath As String
        Dim szRemoteFilePath As String

        If szLocalPath.EndsWith(":") Then

            ofldr = New DirectoryInfo(szLocalPath & "\")

        Else

            ofldr = New DirectoryInfo(szLocalPath)

        End If


        ' An UnauthorizedAccessException ends this level quietly; anything already queued stays in
        ' the lists.
        Try
            'For all the directories in the current folder
            For Each ofd As DirectoryInfo In ofldr.GetDirectories("*")


                szRemoteDirPath = m_szRemoteRootFolder & "/" & ofd.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szRemoteDirPath = szRemoteDirPath.Replace("\", "/")
                szRemoteDirPath = szRemoteDirPath.Replace("//", "/")


                ' When CheckForSynchLimitCrossed returns True only this level stops; each
                ' enclosing level checks again before its next item.
                If CheckForSynchLimitCrossed() = True Then
                    Exit Function
                End If

                arLstRemoteDirsToCreate.Add(szRemoteDirPath)
                modStrManip.writeSynchrItem(szProfile & "UD", szRemoteDirPath)
                travreseDestinationAbsent(ofd.FullName, szLocalRootPath, szRemoteRootPath)

            Next

            For Each fi As FileInfo In ofldr.GetFiles("*")

                ' Files use szRemoteRootPath while folders use m_szRemoteRootFolder; both callers
                ' pass m_szRemoteRootFolder, so they agree. Only backslashes are converted here.
                szRemoteFilePath = szRemoteRootPath & "/" & fi.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szRemoteFilePath = szRemoteFilePath.Replace("\", "/")



                If CheckForSynchLimitCrossed() = True Then
                    Exit Function
                End If

                arLstUploadFiles.Add(szRemoteFilePath)
                modStrManip.writeSynchrItem(szProfile & "UF", szRemoteFilePath)
                lTotalUpload = lTotalUpload + fi.Length
            Next


        Catch ex As UnauthorizedAccessException

        End Try


    End Function

#End Region


End Class
End Namespace
