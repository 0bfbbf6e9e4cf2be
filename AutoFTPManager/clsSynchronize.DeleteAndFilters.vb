' Carries out the deletion phase of a profile's synchronization and prepares its transfer lists.
' Four deletion routines read per-profile work files in the application's SynchFile folder, with
' suffixes DF, DD, UF and UD, and delete the listed remote files, remote folders, local files and
' local folders, reporting results to m_oMainSynchThread. The other routines edit the class's
' shared ArrayLists of download, upload and replace entries in place: they add a "*" marker,
' attach records from the DF file, drop ignored paths and extensions, and reorder entries by
' per-extension priority. applyAssociationRules stores the association list in arUdtAssoc, and
' getfileTransferType reads that field, returning -1 while it is Nothing.
Imports System.IO
Imports System.Threading
Imports AutoFTPManager.AFMLogger.Logger
Imports AutoFTPManager.AFMProfileFunctions.modProfile


Namespace AutoFTPManager
Partial Public Class clsSynchronize

#Region "Delete"

#Region "Remote"


    ''' <summary>
    ''' Reads the DF work file and deletes on the server each entry that begins with "*". Each
    ''' success is reported through deletedRemoteFile and each FTPException through
    ''' errorInRemoteDeletion, and the loop carries on with the next line. Any other exception
    ''' closes the reader and propagates. Lines without the leading "*" are read and passed over.
    ''' </summary>
    Private Function actualRemoteDelete()
        Dim szString As String = ""
        Try
            ' The path is the startup folder's SynchFile subfolder, then the profile name with
            ' every "\" and "/" removed, then "DF"; a profile "a/b" gives "SynchFile\abDF". A
            ' missing file becomes an FTPException with E_FILE_NOT_FOUND, so callers get the error
            ' type they already handle.
            objDownloadFileReader = New StreamReader(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DF")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
                Throw New FTPException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            ' The bare Throw rethrows the original exception for every other open failure, keeping
            ' its stack trace.
            Throw
        End Try


        ' The first two lines are discarded; entries start on the third line.
        szString = objDownloadFileReader.ReadLine()
        szString = objDownloadFileReader.ReadLine()
        Do
            Try
                Dim FileIsFound As Boolean = True
                szString = objDownloadFileReader.ReadLine()

                ' ReadLine returns Nothing at end of file, which is the loop's only normal exit.
                ' The reader is closed here because the method has no Finally block.
                If szString Is Nothing Then
                    objDownloadFileReader.Close()
                    Exit Do
                Else
                    ' The connection is checked before every entry. If it has dropped during a
                    ' long list, the profile is re-read and the client reconnects, so the
                    ' remaining deletes can still run.
                    If Not objFTP.IsConnected Then
                        Debug.WriteLine("trying to reconnect while deleting file " + szString)

                        Dim udtProfile As udtProfileRec
                        udtProfile = ProfileRead(szProfile)
                        Me.ConnectToFTPServer(udtProfile)
                        Debug.WriteLine("reconnected")
                    End If


                    If szString.StartsWith("*") Then

                        szString = szString.Substring(1)
                        ' Val reads only the leading numeric part and yields 0 when there is none,
                        ' so a malformed size does not throw here.
                        Dim iIsize As Long = CLng(Val(szString.Substring(szString.IndexOf("*") + 1)))
                        ' If the stripped entry has no second "*", IndexOf returns -1 and
                        ' Substring throws; the general handler below then closes the reader and
                        ' propagates.
                        szString = szString.Substring(0, szString.IndexOf("*"))

                        ' Backslashes become "/" so the path handed to FileDelete uses only
                        ' forward slashes.
                        szString = szString.Replace("\", "/")
                        objFTP.FileDelete(szString)

                        m_oMainSynchThread.deletedRemoteFile(szProfile, szString)
                    End If

                End If
            Catch exp As FTPException
                ' Per-file FTP failures are reported and the loop moves to the next line, so one
                ' undeletable file does not stop the rest.
                m_oMainSynchThread.errorInRemoteDeletion(szProfile, szString, exp.Message)
            Catch exp As Exception
                ' Any non-FTP failure ends the run. The reader is closed first because nothing
                ' else closes it.
                objDownloadFileReader.Close()
                Throw exp
            End Try

        Loop

    End Function

    ''' <summary>
    ''' Reads the DD work file and recursively deletes each listed remote folder. A folder is
    ''' skipped if it equals, or sits under, one already deleted in this pass. FTP and thread-abort
    ''' exceptions close the reader and propagate. Any other exception is shown to the user in
    ''' frmSendError, and the method then returns normally.
    ''' </summary>
    Private Function DeleteRemoteDirectories()

        Dim szString As String
        ' This local list hides the class field of the same name and holds the folders already
        ' deleted in this call. Entries are stored as read from the file, before separator
        ' conversion.
        Dim arLstDownloadFiles As New ArrayList
        Dim i As Integer
        Dim DeletableDir As String
        Dim objDirDeleteReader As StreamReader

        Try
            ' Same naming rule as the DF file, with the suffix "DD"; a missing file again becomes
            ' E_FILE_NOT_FOUND.
            objDirDeleteReader = New StreamReader(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DD")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
                Throw New FTPException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try

        Try
            szString = objDirDeleteReader.ReadLine()
            szString = objDirDeleteReader.ReadLine()

            Dim isDeletable As Boolean = True
            Do While True
                szString = objDirDeleteReader.ReadLine()
                If szString Is Nothing Then
                    objDirDeleteReader.Close()
                    Exit Do
                Else
                    isDeletable = True
                    For i = 0 To arLstDownloadFiles.Count - 1
                        DeletableDir = CStr(arLstDownloadFiles(i))
                        ' Both tests ignore case. The "/" appended to the parent keeps siblings
                        ' apart: after "/site/a" is deleted, "/site/a/b" is skipped but "/site/ab"
                        ' is still deleted.
                        If szString.ToLower.StartsWith(DeletableDir.ToLower() & "/") Then
                            isDeletable = False
                            Exit For
                        Else
                            If szString.ToLower = DeletableDir.ToLower Then
                                isDeletable = False
                                Exit For
                            End If
                        End If
                    Next
                    If isDeletable = True Then

                        If Not objFTP.IsConnected Then
                            Debug.WriteLine("trying to reconnect while deleting remote dirs " + szString)

                            Dim udtProfile As udtProfileRec
                            udtProfile = ProfileRead(szProfile)
                            Me.ConnectToFTPServer(udtProfile)
                            Debug.WriteLine("reconnected")
                        End If

                        arLstDownloadFiles.Add(szString)
                        szString = szString.Replace("\", "/")

                        ' RecurseFolderDelete removes the folder together with its contents, which
                        ' is why descendants listed later need no call of their own.
                        objFTP.RecurseFolderDelete(szString)


                        m_oMainSynchThread.deletedRemoteFolder(szProfile, szString)
                    End If
                End If
            Loop

        Catch exp As FTPException
            If exp.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                objDirDeleteReader.Close()
                Throw exp
            Else
                objDirDeleteReader.Close()
                Throw exp
            End If

        Catch exp As System.Threading.ThreadAbortException
            objDirDeleteReader.Close()
            Throw exp
        Catch exp As Exception
            ' Unexpected errors are not propagated. A modal frmSendError dialog is filled with the
            ' message, stack trace and source, and it blocks this thread until closed; then the
            ' reader is closed and the method returns.
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "clsSynchronize"
                .SubroutineNameForBug = "DeleteRemoteDirectories"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frm.ShowDialog()
            objDirDeleteReader.Close()
        End Try

    End Function

#End Region

#Region "Local"
    ''' <summary>
    ''' Reads the UF work file and deletes from the local tree each "*"-prefixed entry, after
    ''' translating its remote path into a path under m_szLocalRootFolder. Success is judged by
    ''' whether the file still exists afterwards. Only a closed control connection or a thread abort
    ''' ends the loop early; every other exception is reported through errorInLocalDeletion and the
    ''' next line is read.
    ''' </summary>
    Public Function actualLocalDelete()
        Dim szUploadFile As String = ""
        Try
            objUploadFileReader = New StreamReader(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UF")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
                Throw New FTPException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try

        Debug.Write(Thread.CurrentThread.Name & "au1")
        szUploadFile = objUploadFileReader.ReadLine()
        szUploadFile = objUploadFileReader.ReadLine()

        Do
            Try
                Dim szLocalFile As String

                szUploadFile = objUploadFileReader.ReadLine()
                ' The raw line is kept in a field so the error handlers below can name the entry
                ' that failed, as it was read from the file.
                m_szUploadFileAborted = szUploadFile
                If szUploadFile Is Nothing Then
                    objUploadFileReader.Close()
                    Exit Do

                Else
                    If szUploadFile.StartsWith("*") Then

                        If Not m_szRemoteRootFolder = "/" Then
                            szLocalFile = m_szLocalRootFolder & "\" & szUploadFile.Substring(Len(m_szRemoteRootFolder) + 1)
                        Else
                            szLocalFile = m_szLocalRootFolder & "\" & szUploadFile.Substring(Len(m_szRemoteRootFolder))
                        End If

                        ' Continuing the example with local root "D:\loc": "D:\loc" & "\" &
                        ' "/a.txt" gives "D:\loc\/a.txt". That becomes "D:\loc\\a.txt" here and
                        ' "D:\loc\a.txt" after the next replacement.
                        szLocalFile = szLocalFile.Replace("/", "\")

                        'to avoid unnecessary '\' in string
                        szLocalFile = szLocalFile.Replace("\\", "\")

                        modLocalCopyFiles.LocalFileDelete(szLocalFile)
                        ' LocalFileDelete's own result is not consulted. A file still present
                        ' afterwards is reported as an error, and a path that was never there
                        ' counts as deleted.
                        If File.Exists(szLocalFile) Then
                            m_oMainSynchThread.errorInLocalDeletion(szProfile, szLocalFile, GetSTString(AFM_Message.AFM_Messages.FileDeleteFromLocal))
                        Else
                            m_oMainSynchThread.deletedLocalFile(szProfile, szLocalFile)
                        End If
                    End If
                End If

            Catch exp As FTPException
                ' A closed control connection is the one FTPException that stops the whole pass.
                ' Other FTP errors are reported against the current entry, and the loop continues.
                If exp.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    Debug.WriteLine(vbCrLf & exp.Message)
                    objUploadFileReader.Close()
                    Throw exp
                Else
                    m_oMainSynchThread.errorInLocalDeletion(szProfile, m_szUploadFileAborted, exp.Message)
                End If

            Catch exp As System.Threading.ThreadAbortException
                objUploadFileReader.Close()
                Throw exp
            Catch exp As Exception
                ' Any other exception is reported against the current entry, and the loop goes on
                ' to the next line.
                Debug.WriteLine(vbCrLf & exp.Message)
                m_oMainSynchThread.errorInLocalDeletion(szProfile, m_szUploadFileAborted, exp.Message)
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Reads the UD work file, maps each remote folder path to its local counterpart, and deletes
    ''' it through LocalFileDelete when it exists. It reports deletedLocalFolder when the folder is
    ''' gone afterwards and errorInLocalDeletion when it is still present. Every exception raised
    ''' inside the loop is reported, and the loop continues.
    ''' </summary>
    Private Function deleteLocalDirectories()
        Dim objDirDeleteReader As StreamReader
        Dim szDirsToBeDeleted As String

        Try
            objDirDeleteReader = New StreamReader(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "UD")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
                Throw New FTPException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try

        szDirsToBeDeleted = objDirDeleteReader.ReadLine()
        szDirsToBeDeleted = objDirDeleteReader.ReadLine()

        Do While True
            Try
                szDirsToBeDeleted = objDirDeleteReader.ReadLine()
                If szDirsToBeDeleted Is Nothing Then
                    objDirDeleteReader.Close()
                    Exit Do
                Else
                    ' No "*" is stripped here, so the extra 1 skips the separator after the root.
                    ' With root "/site", the entry "/site/sub" becomes "sub"; with root "/", it
                    ' becomes "site/sub". Unlike actualLocalDelete, no "\\" cleanup follows.
                    If Not m_szRemoteRootFolder = "/" Then
                        szDirsToBeDeleted = m_szLocalRootFolder & "\" & szDirsToBeDeleted.Substring(Len(m_szRemoteRootFolder) + 1)
                    Else
                        szDirsToBeDeleted = m_szLocalRootFolder & "\" & szDirsToBeDeleted.Substring(Len(m_szRemoteRootFolder))
                    End If

                    szDirsToBeDeleted = szDirsToBeDeleted.Replace("/", "\")

                    ' Deletion is attempted only when the folder exists. The second Exists check
                    ' then decides which report is sent, so a folder that was already missing is
                    ' reported as deleted.
                    If Directory.Exists(szDirsToBeDeleted) Then
                        modLocalCopyFiles.LocalFileDelete(szDirsToBeDeleted)
                    End If

                    If Directory.Exists(szDirsToBeDeleted) Then
                        m_oMainSynchThread.errorInLocalDeletion(szProfile, szDirsToBeDeleted, GetSTString(AFM_Message.AFM_Messages.FileDeleteFromLocal))
                    Else
                        m_oMainSynchThread.deletedLocalFolder(szProfile, szDirsToBeDeleted)
                    End If
                End If

            Catch exp As Exception
                m_oMainSynchThread.errorInLocalDeletion(szProfile, szDirsToBeDeleted, exp.Message)
            End Try
        Loop
    End Function


#End Region

#End Region

    ''' <summary>
    ''' Prefixes "*" to every entry of arLstDownloadFiles and arLstUploadFiles except entries equal
    ''' to "-1", which stay as they are. Later steps recognise this marker and strip it before
    ''' comparing names.
    ''' </summary>
    Private Function separateoutFilesForTransfer()
        Dim i, j As Integer
        Dim szFileName As String
        Dim szDir As String
        Dim fileToBeDeleted As Boolean

        For i = 0 To arLstDownloadFiles.Count - 1
            szFileName = CStr(arLstDownloadFiles(i))
            fileToBeDeleted = False
            ' Entries equal to "-1" are skipped in both loops, so they never gain the marker.
            If szFileName = "-1" Then
                Continue For
            End If
            For j = 0 To arLstLocalDirsToCreate.Count - 1
                szDir = CStr(arLstLocalDirsToCreate(j))
                If szFileName.ToLower.StartsWith(szDir.ToLower & "/") Then
                    fileToBeDeleted = True
                    Exit For
                End If
            Next
            arLstDownloadFiles(i) = "*" & szFileName
        Next

        For i = 0 To arLstUploadFiles.Count - 1
            szFileName = CStr(arLstUploadFiles(i))
            fileToBeDeleted = False
            If szFileName = "-1" Then
                Continue For
            End If
            For j = 0 To arLstRemoteDirsToCreate.Count - 1
                szDir = CStr(arLstRemoteDirsToCreate(j))
                If szFileName.ToLower.StartsWith(szDir.ToLower() & "/") Then
                    fileToBeDeleted = True
                    Exit For
                End If
            Next
            arLstUploadFiles(i) = "*" & szFileName
        Next
    End Function

    ''' <summary>
    ''' Replaces entries of arLstDownloadFiles with the matching records from the DF work file, so
    ''' each matched entry also carries the record's text after the name. A record's name is the
    ''' text before its first "*". The first list entry equal to that name is replaced and the
    ''' search stops: the comparison keeps case for entries with the "*" marker and ignores case for
    ''' entries without it.
    ''' </summary>
    Private Function getDownlodableFileSizes()
        Dim i As Integer
        Dim DeletableDir As String
        Dim objFileInfoReader As StreamReader
        Dim szDownloadFile As String
        Try
            objFileInfoReader = New StreamReader(Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DF")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
                Throw New FTPException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            End If
            Throw
        End Try

        ' As in the deletion readers, the first two lines are discarded.
        szDownloadFile = objFileInfoReader.ReadLine()
        szDownloadFile = objFileInfoReader.ReadLine()

        Try
            Do While True
                Dim szFileRec As String
                szFileRec = objFileInfoReader.ReadLine()
                szDownloadFile = szFileRec
                If szDownloadFile Is Nothing Then
                    objFileInfoReader.Close()
                    Exit Do
                Else
                    szDownloadFile = szDownloadFile.Substring(0, szDownloadFile.IndexOf("*"))

                    For i = 0 To arLstDownloadFiles.Count - 1
                        DeletableDir = CStr(arLstDownloadFiles(i))
                        If DeletableDir.StartsWith("*") Then
                            If DeletableDir = "*" & szDownloadFile Then
                                arLstDownloadFiles(i) = "*" & szFileRec
                                Exit For
                            Else
                                ' no need to do anything if a file exists with "*" in the start it can not be a remote file .
                            End If
                        Else
                            If DeletableDir.ToLower = szDownloadFile.ToLower Then

                                arLstDownloadFiles(i) = szFileRec
                                Exit For
                            End If
                        End If
                    Next
                End If
            Loop
        Catch exp As Exception
            ' Any exception ends the scan quietly. The reader is closed, nothing is reported or
            ' rethrown, and the list is left partly updated.
            objFileInfoReader.Close()

        End Try
    End Function

    ''' <summary>
    ''' Removes from arLstUploadFiles and arLstReplaceUpload every entry whose path is on the
    ''' profile's local ignore list or ends with one of its ignored extensions. The ignore list is
    ''' compared as full local paths, so upload entries are first mapped from the remote root to
    ''' m_szLocalRootFolder.
    ''' </summary>
    Private Function checkForLocalIgnoreList()
        Dim i, j As Integer

        Dim arLocalIgnoreList() As String = GlbGetLocalIgnoreList(szProfile)
        Dim arExtensionIgnoreList() As String = GlbGetExtensionIgnoreList(szProfile)
        ' A missing list is replaced by a one-element {"-1"} array, so the loops and Array.IndexOf
        ' below need no null checks.
        If arExtensionIgnoreList Is Nothing Then
            ReDim arExtensionIgnoreList(0)
            arExtensionIgnoreList(0) = "-1"
        End If
        If arLocalIgnoreList Is Nothing Then
            ReDim arLocalIgnoreList(0)
            arLocalIgnoreList(0) = "-1"
        End If

        Dim szFileName, szLocalFileName As String

        ' Lowercased so that comparisons against the lowercased path ignore case, and with "\"
        ' for the host's "/" (the paths below take that form).
        For i = 0 To arLocalIgnoreList.Length - 1
            arLocalIgnoreList(i) = arLocalIgnoreList(i).ToLower.Replace("/", "\")
        Next

        ' A manual index is used because entries are removed during the walk. After RemoveAt the
        ' index is stepped back, so the increment at the bottom revisits the slot that the next
        ' entry has shifted into.
        i = 0
        Do While i <= arLstUploadFiles.Count - 1
            szLocalFileName = CStr(arLstUploadFiles(i))
            If szLocalFileName = "-1" Then
                i = i + 1
                Continue Do
            End If
            If szLocalFileName.StartsWith("*") Then
                szLocalFileName = szLocalFileName.Substring(1)
            End If
            ' This is the same root-to-local mapping as in deleteLocalDirectories, applied after
            ' the "*" marker is dropped. For root "/site" and local root "D:\loc", "/site/a.txt"
            ' becomes "D:\loc\a.txt".
            If Not m_szRemoteRootFolder = "/" Then
                szFileName = m_szLocalRootFolder & "\" & szLocalFileName.Substring(Len(m_szRemoteRootFolder) + 1)
            Else
                szFileName = m_szLocalRootFolder & "\" & szLocalFileName.Substring(Len(m_szRemoteRootFolder))
            End If

            szFileName = szFileName.Replace("/", "\")
            ' The full path must match exactly, ignoring case because both sides are lowercased.
            ' The extension test below runs only if this one fails.
            If Array.IndexOf(arLocalIgnoreList, szFileName.ToLower) <> -1 Then
                arLstUploadFiles.RemoveAt(i)
                i = i - 1
            Else
                For j = 0 To arExtensionIgnoreList.Length - 1
                    ' Blank extension entries are skipped, because every name ends with an empty
                    ' string and would otherwise be removed. The extension comparison here ignores
                    ' case.
                    If Not arExtensionIgnoreList(j).Trim = "" Then
                        If szFileName.ToLower.EndsWith(arExtensionIgnoreList(j).ToLower) Then
                            arLstUploadFiles.RemoveAt(i)
                            i = i - 1
                            Exit For
                        End If
                    End If
                Next
            End If
            i = i + 1
        Loop
        i = 0
        Do While i <= arLstReplaceUpload.Count - 1
            ' Replace-upload entries are compared as stored, without the remote-to-local mapping
            ' used above (but for the separator).
            szLocalFileName = CStr(arLstReplaceUpload(i))

            If Array.IndexOf(arLocalIgnoreList, szLocalFileName.ToLower.Replace("/", "\")) <> -1 Then

                arLstReplaceUpload.RemoveAt(i)
                i = i - 1
            Else
                For j = 0 To arExtensionIgnoreList.Length - 1
                    If Not arExtensionIgnoreList(j).Trim = "" Then
                        If szLocalFileName.ToLower.EndsWith(arExtensionIgnoreList(j).ToLower) Then
                            arLstReplaceUpload.RemoveAt(i)
                            i = i - 1
                            Exit For
                        End If
                    End If
                Next
            End If
            i = i + 1
        Loop
    End Function

    ''' <summary>
    ''' Removes from arLstDownloadFiles and arLstReplaceDownload every entry whose remote name ends
    ''' in "$SafeTransfer$", appears in the profile's remote ignore list, or ends with an ignored
    ''' extension. The ignore-list comparison ignores case, but the extension comparison keeps it,
    ''' unlike checkForLocalIgnoreList.
    ''' </summary>
    Private Function checkForRemoteIgnoreList()
        Dim i, j As Integer
        Dim arLocalIgnoreList() As String = GlbGetRemoteIgnoreList(szProfile)
        Dim arExtensionIgnoreList() As String = GlbGetExtensionIgnoreList(szProfile)

        If arExtensionIgnoreList Is Nothing Then
            ReDim arExtensionIgnoreList(0)
            arExtensionIgnoreList(0) = "-1"
        End If
        If arLocalIgnoreList Is Nothing Then
            ReDim arLocalIgnoreList(0)
            arLocalIgnoreList(0) = "-1"
        End If


        Dim szFileName As String
        ' The remote ignore list is only lowercased. Remote names are compared in "/" form, which
        ' is why test names have "\" turned into "/" below rather than the reverse.
        For i = 0 To arLocalIgnoreList.Length - 1
            arLocalIgnoreList(i) = arLocalIgnoreList(i).ToLower
        Next

        ' This uses the same remove-and-step-back walk as the local pass. The "*" marker and any
        ' "\" are normalised only in the copy used for testing; the stored entry is never
        ' rewritten, only kept or removed.
        i = 0
        Do While i <= arLstDownloadFiles.Count - 1
            szFileName = CStr(arLstDownloadFiles(i))
            If szFileName.StartsWith("*") Then
                szFileName = szFileName.Substring(1)
            End If
            szFileName = szFileName.Replace("\", "/")
            ' Names ending in "$SafeTransfer$" are dropped before either ignore list is consulted.
            If szFileName.EndsWith("$SafeTransfer$") Then
                arLstDownloadFiles.RemoveAt(i)
                i = i - 1

            ElseIf Array.IndexOf(arLocalIgnoreList, szFileName.ToLower) <> -1 Then
                arLstDownloadFiles.RemoveAt(i)
                i = i - 1
            Else
                For j = 0 To arExtensionIgnoreList.Length - 1
                    If Not arExtensionIgnoreList(j).Trim = "" Then
                        If szFileName.EndsWith(arExtensionIgnoreList(j)) Then
                            arLstDownloadFiles.RemoveAt(i)
                            i = i - 1
                            Exit For
                        End If
                    End If
                Next
            End If
            i = i + 1
        Loop

        i = 0
        Do While i <= arLstReplaceDownload.Count - 1
            szFileName = CStr(arLstReplaceDownload(i))
            ' Replace-download entries are tested on the text before their first "*", with no
            ' separator conversion. An entry with no "*" makes Substring throw out of this method.
            szFileName = szFileName.Substring(0, szFileName.IndexOf("*"))
            If szFileName.EndsWith("$SafeTransfer$") Then
                arLstReplaceDownload.RemoveAt(i)
                i = i - 1

            ElseIf Array.IndexOf(arLocalIgnoreList, szFileName.ToLower) <> -1 Then
                arLstReplaceDownload.RemoveAt(i)
                i = i - 1
            Else
                For j = 0 To arExtensionIgnoreList.Length - 1
                    If Not arExtensionIgnoreList(j).Trim = "" Then
                        If szFileName.EndsWith(arExtensionIgnoreList(j)) Then
                            arLstReplaceDownload.RemoveAt(i)
                            i = i - 1
                            Exit For
                        End If
                    End If
                Next
            End If
            i = i + 1
        Loop


    End Function

    ''' <summary>
    ''' Reorders each of the four transfer lists by the priority of the file association matching
    ''' each entry's extension. Each entry is temporarily prefixed with "A" (high), "B" (normal) or
    ''' "C" (low), the list is sorted, and the first character is cut off again. The association
    ''' list is kept in arUdtAssoc for getfileTransferType; when it is Nothing, the lists keep their
    ''' order.
    ''' </summary>
    Private Function applyAssociationRules()
        arUdtAssoc = modFileAssoc.GetAssociationList()

        If arUdtAssoc Is Nothing Then
            Exit Function
        End If
        Dim i, j As Integer
        Dim fFileMatchAssoc As Boolean
        Dim szFileName As String

        For i = 0 To arLstUploadFiles.Count - 1
            fFileMatchAssoc = False
            szFileName = CStr(arLstUploadFiles(i))

            For j = 0 To arUdtAssoc.Length - 1
                ' The first association whose extension, minus its first character, ends the name
                ' decides the outcome. An enabled association sets the priority letter; a disabled
                ' one stops the search, so the entry falls back to "B". With m_sExtensions "*.zip"
                ' the test is EndsWith(".zip"). This upload test keeps case, while the other three
                ' lists compare in lowercase.
                If szFileName.EndsWith(arUdtAssoc(j).m_sExtensions.Substring(1)) Then
                    If arUdtAssoc(j).m_bEnabled Then
                        Select Case arUdtAssoc(j).m_iPriority
                            Case TransferPriorities.PRIORITY_HIGH
                                arLstUploadFiles(i) = "A" & szFileName
                            Case TransferPriorities.PRIORITY_NORMAL
                                arLstUploadFiles(i) = "B" & szFileName
                            Case TransferPriorities.PRIORITY_LOW
                                arLstUploadFiles(i) = "C" & szFileName
                        End Select
                        fFileMatchAssoc = True
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next

            ' Entries with no enabled match sort with normal priority.
            If Not fFileMatchAssoc Then
                arLstUploadFiles(i) = "B" & szFileName
            End If
        Next
        ' ArrayList.Sort uses the default string comparison, so "A" entries come first, then "B",
        ' then "C", with names alphabetical within each group. For example, "Cz.log", "Aa.zip" and
        ' "Bb.txt" sort as "Aa.zip", "Bb.txt", "Cz.log".
        arLstUploadFiles.Sort()
        For i = 0 To arLstUploadFiles.Count - 1
            szFileName = CStr(arLstUploadFiles(i))
            ' Substring(1) removes the priority letter added above, leaving the original entry
            ' text in its new position.
            szFileName = szFileName.Substring(1)
            arLstUploadFiles(i) = szFileName
        Next


        For i = 0 To arLstDownloadFiles.Count - 1
            fFileMatchAssoc = False
            szFileName = CStr(arLstDownloadFiles(i))
            For j = 0 To arUdtAssoc.Length - 1
                If szFileName.ToLower.EndsWith(arUdtAssoc(j).m_sExtensions.Substring(1).ToLower) Then
                    If arUdtAssoc(j).m_bEnabled Then
                        Select Case arUdtAssoc(j).m_iPriority
                            Case TransferPriorities.PRIORITY_HIGH
                                arLstDownloadFiles(i) = "A" & szFileName
                            Case TransferPriorities.PRIORITY_NORMAL
                                arLstDownloadFiles(i) = "B" & szFileName
                            Case TransferPriorities.PRIORITY_LOW
                                arLstDownloadFiles(i) = "C" & szFileName
                        End Select
                        fFileMatchAssoc = True
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next

            If Not fFileMatchAssoc Then
                arLstDownloadFiles(i) = "B" & szFileName
            End If
        Next
        arLstDownloadFiles.Sort()
        For i = 0 To arLstDownloadFiles.Count - 1

            szFileName = CStr(arLstDownloadFiles(i))
            szFileName = szFileName.Substring(1)
            arLstDownloadFiles(i) = szFileName
        Next
        For i = 0 To arLstReplaceUpload.Count - 1
            fFileMatchAssoc = False
            szFileName = CStr(arLstReplaceUpload(i))
            For j = 0 To arUdtAssoc.Length - 1
                If szFileName.ToLower.EndsWith(arUdtAssoc(j).m_sExtensions.Substring(1).ToLower) Then

                    If arUdtAssoc(j).m_bEnabled Then
                        Select Case arUdtAssoc(j).m_iPriority
                            Case TransferPriorities.PRIORITY_HIGH
                                arLstReplaceUpload(i) = "A" & szFileName
                            Case TransferPriorities.PRIORITY_NORMAL
                                arLstReplaceUpload(i) = "B" & szFileName
                            Case TransferPriorities.PRIORITY_LOW
                                arLstReplaceUpload(i) = "C" & szFileName
                        End Select
                        fFileMatchAssoc = True
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next

            If Not fFileMatchAssoc Then
                arLstReplaceUpload(i) = "B" & szFileName
            End If
        Next
        arLstReplaceUpload.Sort()
        For i = 0 To arLstReplaceUpload.Count - 1
            szFileName = CStr(arLstReplaceUpload(i))
            szFileName = szFileName.Substring(1)
            arLstReplaceUpload(i) = szFileName
        Next
        For i = 0 To arLstReplaceDownload.Count - 1
            fFileMatchAssoc = False
            szFileName = CStr(arLstReplaceDownload(i))
            ' Replace-download entries are matched on the text before their first "*". The whole
            ' stored entry, including what follows the "*", is what gets prefixed and later
            ' restored.
            Dim szRemoteFileNameWithStar As String = szFileName.Substring(0, szFileName.IndexOf("*"))
            For j = 0 To arUdtAssoc.Length - 1
                If szRemoteFileNameWithStar.ToLower.EndsWith(arUdtAssoc(j).m_sExtensions.Substring(1).ToLower) Then
                    If arUdtAssoc(j).m_bEnabled Then
                        Select Case arUdtAssoc(j).m_iPriority
                            Case TransferPriorities.PRIORITY_HIGH
                                arLstReplaceDownload(i) = "A" & szFileName
                            Case TransferPriorities.PRIORITY_NORMAL
                                arLstReplaceDownload(i) = "B" & szFileName
                            Case TransferPriorities.PRIORITY_LOW
                                arLstReplaceDownload(i) = "C" & szFileName
                        End Select
                        fFileMatchAssoc = True
                        Exit For
                    Else
                        Exit For
                    End If

                End If
            Next

            If Not fFileMatchAssoc Then
                arLstReplaceDownload(i) = "B" & szFileName
            End If
        Next
        arLstReplaceDownload.Sort()
        For i = 0 To arLstReplaceDownload.Count - 1
            szFileName = CStr(arLstReplaceDownload(i))
            szFileName = szFileName.Substring(1)
            arLstReplaceDownload(i) = szFileName
        Next

    End Function
    ''' <summary>
    ''' Returns the transfer type of the first association whose extension, minus its first
    ''' character, ends the name, ignoring case, and passes its Unix permissions back through
    ''' iUnixPermissions. Unlike applyAssociationRules, it does not check m_bEnabled. With no match
    ''' it returns -1 and sets iUnixPermissions to -1; when arUdtAssoc is Nothing it returns -1 and
    ''' leaves iUnixPermissions as the caller passed it.
    ''' </summary>
    Private Function getfileTransferType(ByVal szFileName As String, ByRef iUnixPermissions As Integer) As Integer
        Dim i As Integer
        If arUdtAssoc Is Nothing Then
            Return -1
        End If

        For i = 0 To arUdtAssoc.Length - 1
            If szFileName.ToLower.EndsWith(arUdtAssoc(i).m_sExtensions.Substring(1).ToLower) Then
                iUnixPermissions = arUdtAssoc(i).m_iUnixPermissions
                Return arUdtAssoc(i).m_iTransferType
            End If
        Next
        iUnixPermissions = -1
        Return -1
    End Function

    ''' <summary>
    ''' A value of -1, which getfileTransferType gives when no association matches, leaves
    ''' permissions alone. A failure to set permissions is written to the profile's error log
    ''' instead of being thrown, so the exception does not reach the caller.
    ''' </summary>
    Private Function setUnixPermissions(ByVal szFileName As String, ByVal iUnixPermissions As Integer)

        If Not iUnixPermissions = -1 Then
            Try
                objFTP.SetFilePermissions(szFileName, iUnixPermissions)
            Catch exp As Exception
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, "Error in Setting Unix File Permissions for File : " & szFileName & " . Reason : " & exp.Message)
            End Try

        End If
    End Function

End Class
End Namespace
