' Builds the work lists for synchronizing a remote FTP directory with a local folder, and keeps
' the remote tree-view cache in step. Remote listings held in objDir are checked against local
' names without regard to case. Missing items go into arLstLocalDirsToCreate and
' arLstDownloadFiles, and local folder walks fill arLstRemoteDirsToCreate. Each item is also
' passed to writeSynchrItem under the profile name plus a suffix (UF, UD, DF, DD).
' fnInitializeSyncronizationFiles resets those four per-profile files before listing,
' fnCloseSyncronizationFiles marks them afterwards, and stopSynch deletes them and ends the FTP
' session.
Imports System.Net.Sockets

Namespace AutoFTPManager
Partial Public Class clsSynchronize

    ''' <summary>
    ''' Adds the remote files and directories of the listing that are
    ''' missing in the local directory to the download lists
    ''' </summary>
    Public Function addDirsToDownloadList(ByRef objDir As cFTPDirList, ByRef dirInfo As IO.DirectoryInfo)
        ' Compares one remote listing with one local directory and queues only remote entries
        ' whose lower-cased name is absent locally; it does not descend into subdirectories.
        Dim bInclude As Boolean
        Dim dir As IO.DirectoryInfo
        Dim file As IO.FileInfo
        'File hashtable for current directory
        Dim tbLocLowFiles As New Hashtable
        ' Both tables key on the lower-cased name, so "Images" remotely matches "images" locally.
        Dim tbLocLowDirs As New Hashtable
        For Each dir In dirInfo.GetDirectories("*")
            tbLocLowDirs.Add(dir.Name.ToLower, dir.Name.ToLower)
        Next
        For Each file In dirInfo.GetFiles("*")
            tbLocLowFiles.Add(file.Name.ToLower, file.Name.ToLower)
        Next

        Dim szTotalFolderPath As String
        Dim i As Integer
        Dim exUnAuthoziedDirErr As System.UnauthorizedAccessException

        ' Skipped for an empty listing, since Item(1) would not exist; the listing is indexed from
        ' 1 to Count.
        If objDir.Count > 0 Then
            objRemote_eScanningDirectory(objDir.Item(1).m_sParentDir, -1)
        End If

        Try
            For i = 1 To objDir.Count
                ' Entries whose name contains any character of g_chInvalidCharsArrs are skipped
                ' completely.
                If objDir.Item(i).m_sFileName.IndexOfAny(g_chInvalidCharsArrs) < 0 Then
                    bInclude = False
                    ' "." and ".." reach the Else branch but are ignored there because the check
                    ' below requires m_bDirectory = False.
                    If (objDir.Item(i).m_bDirectory = True) And (objDir.Item(i).m_sFileName <> ".") And (objDir.Item(i).m_sFileName <> "..") Then

                        ' Hashtable.Item returns Nothing for a missing key, so a non-Nothing
                        ' result means the folder already exists locally.
                        If tbLocLowDirs.Item(objDir.Item(i).m_sFileName.ToLower) IsNot Nothing Then bInclude = True
                        If bInclude = False Then
                            szTotalFolderPath = objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName
                            'here we are +ing the parent dir before (in case of root folder it del the root slash)
                            'cause upload folder is in format //public_html//images instead of /public_html/images
                            szTotalFolderPath = szTotalFolderPath.Replace("//", "/")
                            arLstLocalDirsToCreate.Add(szTotalFolderPath)
                            writeSynchrItem(szProfile & "DD", szTotalFolderPath)
                        End If
                    Else

                        If objDir.Item(i).m_bDirectory = False Then
                            bInclude = False
                            If tbLocLowFiles.Item(objDir.Item(i).m_sFileName.ToLower) IsNot Nothing Then bInclude = True
                            If bInclude = False Then
                                arLstDownloadFiles.Add((objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/"))
                                ' The DF record is path, "*", then size, e.g. "/img/a.png*2048".
                                writeSynchrItem(szProfile & "DF", (objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName).Replace("//", "/") & "*" & objDir.Item(i).m_lSize)
                                ' addRemoteDate gets the path before the "//" cleanup, so its key
                                ' may differ from the queued path.
                                addRemoteDate(objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName, objDir.Item(i).m_dtDate)
                                ' Adds the file's size in bytes to the running total queued for
                                ' download.
                                lTotalDownLoad += objDir.Item(i).m_lSize
                            End If 'bInclude=false
                        End If 'm_bDirectory=flas
                    End If 'm_bDirectory=true
                End If
            Next i
        Catch exUnAuthoziedDirErr
            ' Only the loop is guarded; after this exception the remaining entries are not queued
            ' and the function returns normally.
            Debug.WriteLine("exUnAuthoziedDirErr Exception Message : " & exUnAuthoziedDirErr.Message)
            Debug.WriteLine("exUnAuthoziedDirErr Exception StackTrace : " & exUnAuthoziedDirErr.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' This function basically is a recursive function which will read 
    ''' the entire contents of the folders and sub folders when the synchro
    ''' option selected is sync to the remote directory completely
    ''' </summary>
    Private Function getAllSubcontents()
        Dim szDestDir As String
        Dim szSourceFile As String
        Dim i As Integer

        ' Queues every entry of the current remote directory with no local comparison, depth
        ' first. objDir is shared state that each descent replaces. VB evaluates the loop limit
        ' once, so Count is fixed at entry.
        For i = 1 To objDir.Count
            If (objDir.Item(i).m_sFileName <> ".") And (objDir.Item(i).m_sFileName <> "..") Then
                ' Counts every entry except "." and "..", files and folders alike.
                m_iTransferCount += 1

                If objDir.Item(i).m_bDirectory Then
                    szDestDir = objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName
                    szDestDir = szDestDir.Replace("//", "/")
                    arLstLocalDirsToCreate.Add(szDestDir)

                    writeSynchrItem(szProfile & "DD", szDestDir)
                Else
                    szSourceFile = objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName
                    szSourceFile = szSourceFile.Replace("//", "/")
                    arLstDownloadFiles.Add(szSourceFile)

                    writeSynchrItem(szProfile & "DF", szSourceFile & "*" & objDir.Item(i).m_lSize)
                    addRemoteDate(objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName, objDir.Item(i).m_dtDate)
                    lTotalDownLoad = lTotalDownLoad + objDir.Item(i).m_lSize
                End If
                ' For a folder: report the scan, change into it by its relative name, load its
                ' listing into objDir, and recurse.
                If objDir.Item(i).m_bDirectory = True Then
                    szDestDir = objDir.Item(i).m_sParentDir & "/" & objDir.Item(i).m_sFileName
                    szDestDir = szDestDir.Replace("//", "/")
                    objRemote_eScanningDirectory(szDestDir, -1)
                    objFTP.FTPChangeDirectory(objDir.Item(i).m_sFileName)
                    objDir = objFTP.GetDirectoryListing("")
                    ' When the recursive call returns it has moved back up and reloaded this
                    ' directory's listing, so i keeps indexing into a fresh copy of the same
                    ' directory.
                    getAllSubcontents()
                End If
            End If
        Next i
        ' Leaves the directory just walked and reloads the parent listing, restoring objDir for
        ' the calling level.
        objFTP.SetFTPParentDirectory()
        objDir = objFTP.GetDirectoryListing("")
    End Function
    Private Function getAllLocalContents(ByVal szLocalPath As String)

        Dim dirInfo As IO.DirectoryInfo
        dirInfo = New IO.DirectoryInfo(szLocalPath)
        Dim dir As IO.DirectoryInfo
        Dim szTempSegmPath As String
        Try
            For Each dir In dirInfo.GetDirectories("*")
                ' Swaps the local root prefix for the remote root. Example: local root C:\site,
                ' folder C:\site\img\a, remote root /www gives "/www/img\a" and then "/www/img/a".
                ' With remote root "/" the "//img/a" becomes "/img/a".
                szTempSegmPath = m_szRemoteRootFolder & "/" & dir.FullName.Substring(Len(m_szLocalRootFolder) + 1)
                szTempSegmPath = szTempSegmPath.Replace("\", "/")
                szTempSegmPath = szTempSegmPath.Replace("//", "/")
                ' ArrayList.IndexOf is a linear search; it prevents queuing the same remote folder
                ' twice.
                If arLstRemoteDirsToCreate.IndexOf(szTempSegmPath) = -1 Then
                    ' When the limit is crossed, only this call ends; the outer recursive calls
                    ' keep looping and check the limit again.
                    If CheckForSynchLimitCrossed() Then GoTo ExitPoint
                    arLstRemoteDirsToCreate.Add(szTempSegmPath)
                    writeSynchrItem(szProfile & "UD", szTempSegmPath)
                End If
                ' Recurses into every subfolder, including those already queued; only folders are
                ' collected here, not files.
                getAllLocalContents(dir.FullName)
            Next

        Catch exUnAuthoziedDirErr As System.UnauthorizedAccessException

        End Try
ExitPoint:
    End Function
    Private Function displayAll()
        ' szMessage starts as Nothing, which VB concatenation treats as an empty string.
        Dim szMessage As String
        Dim szUploadList As String
        Dim i As Integer

        ' Shows a completion box, then one box and debug trace for each of the four lists.
        MsgBox("Completed Synchronization for " & szProfile, MsgBoxStyle.Information, "Synchronization Completion")

        For i = 0 To arLstLocalDirsToCreate.Count - 1
            szMessage = szMessage & arLstLocalDirsToCreate.Item(i) & vbCrLf

        Next
        MsgBox(szMessage, 0, "Folders to Create At Local site")
        Debug.WriteLine("Folders to Create At Local site")
        Debug.WriteLine(szMessage)

        szMessage = ""
        For i = 0 To arLstDownloadFiles.Count - 1
            szMessage = szMessage & arLstDownloadFiles.Item(i) & vbCrLf
        Next
        MsgBox(szMessage, 0, "List of Download Files")
        Debug.WriteLine("List of Download Files")
        Debug.WriteLine(szMessage)
        szMessage = ""
        For i = 0 To arLstRemoteDirsToCreate.Count - 1
            szMessage = szMessage & arLstRemoteDirsToCreate.Item(i) & vbCrLf
        Next
        MsgBox(szMessage, 0, "Folders to Create At Remote site")
        Debug.WriteLine("Folders to Create At Remote site")
        Debug.WriteLine(szMessage)
        ' The upload list uses its own accumulator, so szMessage is not reset before it.
        For i = 0 To arLstUploadFiles.Count - 1
            szUploadList = szUploadList & arLstUploadFiles.Item(i) & vbCrLf
        Next
        MsgBox(szUploadList, 0, "List of Upload Files")
        Debug.WriteLine("List of Upload Files")
        Debug.WriteLine(szUploadList)

    End Function

    Private Sub fnInitializeSyncronizationFiles()
        ' Each file sits at StartupPath\SynchFile\ with "\" and "/" removed from the profile name,
        ' plus the list suffix; stale files from an earlier run are deleted first.
        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UF") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UF")
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UD") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UD")
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DF") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DF")
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DD") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DD")
        End If

        ' Each list then starts with a "started" status line followed by "0".
        writeSynchrItem(szProfile & "UF", "started")
        writeSynchrItem(szProfile & "UF", "0")
        writeSynchrItem(szProfile & "UD", "started")
        writeSynchrItem(szProfile & "UD", "0")
        writeSynchrItem(szProfile & "DF", "started")
        writeSynchrItem(szProfile & "DF", "0")
        writeSynchrItem(szProfile & "DD", "started")
        writeSynchrItem(szProfile & "DD", "0")
    End Sub

    Private Sub fnCloseSyncronizationFiles()
        ' Changes each list's status to "listed " (with the trailing space) once listing is done.
        editSynchStatus(szProfile & "UF", "listed ")
        editSynchStatus(szProfile & "UD", "listed ")
        editSynchStatus(szProfile & "DF", "listed ")
        editSynchStatus(szProfile & "DD", "listed ")
    End Sub

    Public Function stopSynch(Optional ByVal bDisconnect As Boolean = False)

        ' The readers are closed first so the files they read are not held open while being
        ' deleted below.
        If objUploadFileReader IsNot Nothing Then
            objUploadFileReader.Close()
        End If
        If objDownloadFileReader IsNot Nothing Then
            objDownloadFileReader.Close()
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UF") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UF")
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UD") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UD")
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DF") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DF")
        End If

        If IO.File.Exists(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DD") = True Then
            IO.File.Delete(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DD")
        End If

        ' By default the transfer is aborted; with bDisconnect the session is closed instead.
        ' Errors from either call are swallowed.
        If objFTP IsNot Nothing Then
            If Not bDisconnect Then
                Try
                    objFTP.Abort()
                Catch ex As Exception
                End Try

            Else
                Try
                    objFTP.FTPDisconnect()
                Catch ex As Exception
                End Try
            End If
        End If
    End Function

    Public Function deleteNodeFromCacheTree(ByVal szPath As String, Optional ByVal checkForParentDeletion As Boolean = False)
        ' Synchronization types 0 and 1 do not maintain the cache tree, so nothing is removed for
        ' them.
        If (m_iSynchronizationType = 1) Or (m_iSynchronizationType = 0) Then Exit Function
        'we need to find if u r the last node at a path of that tree
        'if yes then move ahead and if not then dont
        If szPath = m_szRemoteRootFolder Then
        Else
            If m_szRemoteRootFolder = "/" Then
                szPath = szPath.Substring(m_szRemoteRootFolder.Length)
            Else
                szPath = szPath.Substring(m_szRemoteRootFolder.Length + 1)
            End If
        End If

        ' Walks from the root node through each segment before the last "/", matching node Text
        ' case-insensitively; an unmatched segment leaves the current node selected.
        trvRemote.SelectedNode = trvRemote.Nodes(0)
        Dim szTempPath As String
        Dim nodeTmpRemote As cRemoteTreeNode
        Dim bDirFound As Boolean
        Do
            If szPath.IndexOf("/") = -1 Then
                Exit Do
            End If

            szTempPath = szPath.Substring(0, szPath.IndexOf("/"))
            For Each nodeTmpRemote In trvRemote.SelectedNode.Nodes
                If nodeTmpRemote.Text.ToLower = szTempPath.ToLower Then
                    trvRemote.SelectedNode = nodeTmpRemote
                    Exit For
                End If
            Next
            If szPath.IndexOf("/") = -1 Then
                Exit Do
            Else
                szPath = szPath.Substring(szPath.IndexOf("/") + 1)
            End If
        Loop
        ' The last segment is matched against szName, not Text.
        For Each nodeTmpRemote In trvRemote.SelectedNode.Nodes
            If nodeTmpRemote.szName.ToLower = szPath.ToLower Then
                trvRemote.SelectedNode = nodeTmpRemote
                bDirFound = True
                Exit For
            End If
        Next
        ' After Exit For, nodeTmpRemote still holds the matched node; if nothing matched, no node
        ' is removed.
        If bDirFound Then
            Dim parentNode As cRemoteTreeNode
            ' The parent is taken before Remove detaches the node.
            parentNode = nodeTmpRemote.Parent
            nodeTmpRemote.Remove()
            If checkForParentDeletion Then
                trvRemote.SelectedNode = parentNode
                ' GetNodeCount(False) counts direct children only; a parent that still has
                ' children is kept.
                If trvRemote.SelectedNode.GetNodeCount(False) = 0 Then
                Else
                    Exit Function
                End If
                ' The root node is never removed.
                If parentNode Is trvRemote.Nodes(0) Then Exit Function
                Dim sFullPath As String
                ' Maps the parent's tree path to a local folder. Example: FullPath "/www/img",
                ' remote root "/www", local root C:\site gives "\www\img", then Substring(5) gives
                ' "img", so the result is "C:\site\img".
                sFullPath = parentNode.FullPath
                sFullPath = sFullPath.Replace("/", "\")
                If (m_szRemoteRootFolder <> "/") Then
                    sFullPath = m_szLocalRootFolder & "\" & sFullPath.Substring(Len(m_szRemoteRootFolder) + 1)
                Else
                    sFullPath = m_szLocalRootFolder & "\" & sFullPath.Substring(Len(m_szRemoteRootFolder))
                End If
                If IO.Directory.Exists(sFullPath) Then
                    ' Deletes the local folder and everything under it.
                    IO.Directory.Delete(sFullPath, True)
                End If
                ' Removes only the parent; emptied ancestors above it stay in the tree.
                trvRemote.SelectedNode.Remove()
            End If
        End If

    End Function

End Class
End Namespace
