' Handles the end of an in-place label edit on the local file list. The edit either names a folder
' just added to the list or renames an existing file or folder on disk. It then updates the delete
' list and the upload list to use the new name. The edit handler reads the shared flags m_bRename
' and m_bIsNewFolder, which are set before the edit starts, to pick its mode, and clears them
' together with m_bEdit when the edit ends or fails. Upload-list entries are full paths, and a
' leading asterisk marks a newly added file; the two helper functions drop entries under an old
' name and add them under a new one. A recursive routine moves a folder's contents into another
' folder.
Option Strict Off
Option Explicit On
Imports vbAccelerator.Components.Shell
Imports vbAccelerator.Components.Controls
Imports System.Windows.Forms
Imports System.IO

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' New-folder mode applies only when m_bRename is False and m_bIsNewFolder is True; every other
    ''' flag combination is handled as a rename. After a folder is created the edit is still
    ''' cancelled, because the list is reloaded from disk. After a successful rename the edit is not
    ''' cancelled, so the item keeps the typed label.
    ''' </summary>
    Private Sub lstFMLocal_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstFMLocal.AfterLabelEdit

        Dim szLocalComboText As String
        Try
            ' Puts Del back as the File Delete shortcut before any branch runs, so the early exits
            ' below also restore it.
            g_oFrmMain.mnuFileDelete.Shortcut = Shortcut.Del

            If m_bRename = False And m_bIsNewFolder = True Then
                ' A Nothing label means the text was left unchanged. Unless the placeholder still
                ' reads New Folder, it is discarded rather than created.
                If e.Label Is Nothing Then
                    If String.Compare(lstFMLocal.Items(e.Item).Text.Trim, "New Folder") <> 0 Then
                        e.CancelEdit = True
                        lstFMLocal.Items(e.Item).Remove()
                        m_bEdit = False
                        Exit Sub
                    End If
                End If
                If e.Label IsNot Nothing Then
                    ' A label of only spaces blanks the item text. The empty-label branch further
                    ' down then sees the blank text and removes the placeholder.
                    If e.Label.TrimStart = "" Then
                        lstFMLocal.Items(e.Item).Text = ""
                    End If
                End If
                If e.Label IsNot Nothing Then
                    ' Rejects a trimmed name holding any of / \ | < > * : ? or a double quote and
                    ' reopens the editor. m_bIsNewFolder stays set, so the retry is still handled
                    ' as a new folder.
                    If e.Label.Trim.IndexOf("/") >= 0 Or e.Label.Trim().IndexOf("\") >= 0 Or _
                        e.Label.Trim.IndexOf("|") >= 0 Or e.Label.Trim.IndexOf("<") >= 0 Or e.Label.Trim.IndexOf(">") >= 0 Or _
                        e.Label.Trim.IndexOf("*") >= 0 Or e.Label.Trim.IndexOf(":") >= 0 Or _
                        e.Label.Trim.IndexOf("?") >= 0 Or e.Label.Trim.IndexOf(ControlChars.Quote) >= 0 Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kInvalidName, gfrm_main)
                        lstFMLocal.Items(e.Item).BeginEdit()
                        e.CancelEdit = True
                        Exit Sub
                    End If
                End If
                ' Folders cannot be created at the My Computer level, so the placeholder item is
                ' removed instead.
                If GetPathForList() = "My Computer" Then
                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kNoCreationInMyComputer, gfrm_main)
                    e.CancelEdit = True
                    lstFMLocal.Items(e.Item).Remove()
                    m_bEdit = False
                    Exit Sub
                End If

                If e.Label IsNot Nothing Then
                    ' VB treats a comparison of a string with Nothing as a comparison with an
                    ' empty string, so this tests that the trimmed label is not empty.
                    If e.Label.Trim <> Nothing Then
                        szLocalComboText = GetPathForList()
                        ' Drops one trailing backslash so the join below gives a single separator,
                        ' e.g. C:\ plus Docs becomes C:\Docs rather than C:\\Docs.
                        If szLocalComboText.EndsWith("\") Then
                            szLocalComboText = szLocalComboText.Substring(0, szLocalComboText.Length - 1)
                        End If
                        ' If a folder or file of that name already exists, the editor reopens for
                        ' another name and m_bIsNewFolder stays set.
                        If Directory.Exists(szLocalComboText & "\" & e.Label.Trim) Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kDirExists, gfrm_main)
                            lstFMLocal.Items(e.Item).BeginEdit()
                            e.CancelEdit = True
                        ElseIf File.Exists(szLocalComboText & "\" & e.Label.Trim) Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kNameForFile, gfrm_main)
                            lstFMLocal.Items(e.Item).BeginEdit()
                            e.CancelEdit = True
                        Else
                            ' Once the folder exists, the edit is cancelled and the list is
                            ' rebuilt through the combo's selection handler. The new folder then
                            ' appears from the disk listing, not from the edited placeholder.
                            System.IO.Directory.CreateDirectory(szLocalComboText & "\" & e.Label.Trim)
                            e.CancelEdit = True
                            Call cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs())
                            m_bIsNewFolder = False
                        End If
                    Else
                        e.CancelEdit = True
                        If lstFMLocal.Items(e.Item).Text = "" Then
                            lstFMLocal.Items(e.Item).Remove()
                            m_bIsNewFolder = False
                        End If
                    End If


                Else
                    ' The label was left unchanged, so the placeholder is created under its
                    ' default name New Folder, with the same clash checks as a typed name.
                    e.CancelEdit = True
                    If lstFMLocal.Items(e.Item).Text = "" Then
                        lstFMLocal.Items(e.Item).Remove()
                        m_bIsNewFolder = False
                    ElseIf lstFMLocal.Items(e.Item).Text = "New Folder" Then
                        szLocalComboText = GetPathForList()
                        If szLocalComboText.EndsWith("\") Then
                            szLocalComboText = szLocalComboText.Substring(0, szLocalComboText.Length - 1)
                        End If
                        If Directory.Exists(szLocalComboText & "\New Folder") Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kDirExists, gfrm_main)
                            lstFMLocal.Items(e.Item).BeginEdit()
                            e.CancelEdit = True
                        ElseIf File.Exists(szLocalComboText & "\New Folder") Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kNameForFile, gfrm_main)
                            lstFMLocal.Items(e.Item).BeginEdit()
                            e.CancelEdit = True
                        Else
                            System.IO.Directory.CreateDirectory(szLocalComboText & "\New Folder")
                            e.CancelEdit = True
                            Call cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs())
                            m_bIsNewFolder = False
                        End If
                    End If

                End If

            Else

                ' In rename mode, an unchanged label ends the rename without touching the disk and
                ' clears all three edit flags.
                If e.Label Is Nothing Then
                    e.CancelEdit = True
                    m_bEdit = False
                    m_bRename = False
                    m_bIsNewFolder = False
                    Exit Sub
                End If
                If e.Label IsNot Nothing Then
                    If e.Label.Trim.IndexOf("/") >= 0 Or e.Label.Trim().IndexOf("\") >= 0 Or _
                        e.Label.Trim.IndexOf("|") >= 0 Or e.Label.Trim.IndexOf("<") >= 0 Or e.Label.Trim.IndexOf(">") >= 0 Or _
                        e.Label.Trim.IndexOf("*") >= 0 Or e.Label.Trim.IndexOf(":") >= 0 Or _
                        e.Label.Trim.IndexOf("?") >= 0 Or e.Label.Trim.IndexOf(ControlChars.Quote) >= 0 Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kInvalidName, gfrm_main)
                        lstFMLocal.Items(e.Item).BeginEdit()
                        e.CancelEdit = True
                        Exit Sub
                    End If
                End If
                If e.Label IsNot Nothing Then
                    If e.Label.Trim() <> "" Then
                        ' Items shown under My Computer cannot be renamed, so the flags are
                        ' cleared and the old label is kept.
                        If GetPathForList() = "My Computer" Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kNoRenameInMyComputer, gfrm_main)
                            m_bRename = False
                            e.CancelEdit = True
                            m_bEdit = False
                            Exit Sub
                        End If
                        szLocalComboText = GetPathForList()
                        If szLocalComboText.EndsWith("\") Then
                            szLocalComboText = szLocalComboText.Substring(0, szLocalComboText.Length - 1)
                        End If
                        ' A clash keeps m_bRename True and cancels the edit, so the item shows its
                        ' old name and the next edit is still treated as a rename.
                        If Directory.Exists(szLocalComboText & "\" & e.Label.Trim) Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kDirExists, gfrm_main)
                            m_bRename = True
                            e.CancelEdit = True
                        ElseIf File.Exists(szLocalComboText & "\" & e.Label.Trim) Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.kNameForFile, gfrm_main)
                            m_bRename = True
                            e.CancelEdit = True
                        Else
                            ' The item text still holds the old name at this point, which is why
                            ' it builds the source path. Anything that is not an existing folder
                            ' is moved as a file.
                            If System.IO.Directory.Exists(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text) = False Then
                                File.Move(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text, szLocalComboText & "\" & e.Label.Trim)
                                ' State image 2 marks an item on the delete list. Its entry is
                                ' swapped from the old full path to the new one, without adding a
                                ' duplicate.
                                If lstFMLocal.Items(e.Item).StateImageIndex = 2 Then
                                    If m_arLstDeleteLocalFiles.IndexOf(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text) <> -1 Then
                                        m_arLstDeleteLocalFiles.Remove(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text)
                                    End If
                                    If m_arLstDeleteLocalFiles.IndexOf(szLocalComboText & "\" & e.Label.Trim) = -1 Then
                                        m_arLstDeleteLocalFiles.Add(szLocalComboText & "\" & e.Label.Trim)
                                    End If
                                ElseIf lstFMLocal.Items(e.Item).StateImageIndex = 0 Then
                                    ' State image 0 marks an item on the upload list. Old entries
                                    ' are dropped, and the new path is added with the asterisk
                                    ' unless the plain path is already listed.
                                    removeMarkUploadEntriesAfterRename(szLocalComboText, lstFMLocal.Items(e.Item).Text)
                                    'the control char * indicates a newly added file, this one will be marked with a dot on the icon
                                    If arLstUploadFiles.IndexOf(szLocalComboText & "\" & Trim(e.Label.Trim)) = -1 Then
                                        arLstUploadFiles.Add("*" & szLocalComboText & "\" & e.Label.Trim)
                                    End If
                                End If

                            ElseIf System.IO.Directory.Exists(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text) = True Then
                                ' A blank old name cannot be moved, so the handler leaves here;
                                ' m_bRename and m_bEdit keep their values.
                                If lstFMLocal.Items(e.Item).Text.Trim = "" Then
                                    m_bIsNewFolder = False
                                    Exit Sub
                                Else
                                    Directory.Move(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text, szLocalComboText & "\" & e.Label.Trim)
                                End If
                                If lstFMLocal.Items(e.Item).StateImageIndex = 2 Then
                                    If m_arLstDeleteLocalFiles.IndexOf(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text) <> -1 Then
                                        m_arLstDeleteLocalFiles.Remove(szLocalComboText & "\" & lstFMLocal.Items(e.Item).Text)
                                    End If
                                    If m_arLstDeleteLocalFiles.IndexOf(szLocalComboText & "\" & e.Label.Trim) = -1 Then
                                        m_arLstDeleteLocalFiles.Add(szLocalComboText & "\" & e.Label.Trim)
                                    End If
                                ElseIf lstFMLocal.Items(e.Item).StateImageIndex = 0 Then
                                    ' For a folder, the new path is added without the asterisk,
                                    ' and addMarkUploadEntriesAfterRename then adds the files
                                    ' inside it under the new name.
                                    removeMarkUploadEntriesAfterRename(szLocalComboText, lstFMLocal.Items(e.Item).Text)
                                    If arLstUploadFiles.IndexOf(szLocalComboText & "\" & Trim(e.Label.Trim)) = -1 Then
                                        arLstUploadFiles.Add(szLocalComboText & "\" & e.Label.Trim)
                                    End If

                                    addMarkUploadEntriesAfterRename(szLocalComboText, e.Label.Trim)
                                End If
                            End If
                            ' On success CancelEdit stays False, so the list shows the typed label
                            ' without a reload.
                            m_bRename = False
                        End If
                    Else
                        e.CancelEdit = True
                    End If
                End If
            End If
            ' Reached on every path that does not exit early, and ends the edit state.
            m_bEdit = False
        Catch ex As System.Exception

            ' Any exception, such as a move refused by the file system, resets m_bEdit and
            ' m_bIsNewFolder and shows the message. m_bRename is left as it was.
            m_bEdit = False
            m_bIsNewFolder = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Auto FTP Manager")
        End Try

    End Sub

    ''' <summary>
    ''' When the plain old path is listed, removes it, every plain entry beneath it and every
    ''' asterisk entry beneath it; otherwise removes only an asterisk entry for the path itself.
    ''' Example with old name Docs in C:\Up: C:\Up\Docs, C:\Up\Docs\a.txt and *C:\Up\Docs\b.txt are
    ''' removed, but C:\Up\Docs2 stays because the prefix test ends with a backslash.
    ''' </summary>
    Private Function removeMarkUploadEntriesAfterRename(ByVal szLocalComboText As String, ByVal szOldName As String)
        ' The index is an Object, so under Option Strict Off it is compared and incremented
        ' late-bound.
        Dim I As Object = 0

        Dim iPosToInsert As Integer
        If arLstUploadFiles.IndexOf(szLocalComboText & "\" & szOldName) <> -1 Then
            iPosToInsert = arLstUploadFiles.IndexOf(szLocalComboText & "\" & Trim(szOldName))
            Do While I <= arLstUploadFiles.Count - 1
                Dim szUploadItem As String
                szUploadItem = arLstUploadFiles(I)
                If szUploadItem = szLocalComboText & "\" & szOldName Then
                    'remove file
                    arLstUploadFiles.Remove(szUploadItem)
                    ' Stepping back after a removal makes the next pass reread the same index,
                    ' which now holds the item that slid down. Without it, that item would be
                    ' skipped.
                    I = I - 1
                ElseIf szUploadItem.StartsWith(szLocalComboText & "\" & szOldName & "\") Then
                    'Remove directory
                    arLstUploadFiles.Remove(szUploadItem)
                    I = I - 1
                ElseIf szUploadItem.StartsWith("*" & szLocalComboText & "\" & szOldName & "\") Then
                    'was newly uploaded (marked with asterisk)
                    arLstUploadFiles.Remove(szUploadItem)
                    I = I - 1
                End If
                I = I + 1
            Loop
        ElseIf arLstUploadFiles.IndexOf("*" & szLocalComboText & "\" & szOldName) <> -1 Then
            ' Reached only when the plain path is absent, for an item that was itself listed as a
            ' newly added file.
            arLstUploadFiles.Remove("*" & szLocalComboText & "\" & Trim(szOldName))
        End If
    End Function

    ''' <summary>
    ''' For a folder, adds the plain folder path if it is missing, then an asterisk entry for each
    ''' file directly inside it (subfolders are not walked here), then calls MarkForUpload on the
    ''' folder. For anything else, adds one asterisk entry unless the plain path is already listed.
    ''' </summary>
    Private Function addMarkUploadEntriesAfterRename(ByVal szLocalComboText As String, ByVal szNewName As String)
        If System.IO.Directory.Exists(szLocalComboText & "\" & szNewName) = True Then
            If arLstUploadFiles.IndexOf(szLocalComboText & "\" & Trim(szNewName)) = -1 Then
                arLstUploadFiles.Add(szLocalComboText & "\" & Trim(szNewName))
            End If
            Dim szFile As String
            For Each szFile In System.IO.Directory.GetFiles(szLocalComboText & "\" & Trim(szNewName))
                arLstUploadFiles.Add("*" & szFile)
            Next
            MarkForUpload(szLocalComboText & "\" & szNewName)
        Else
            If arLstUploadFiles.IndexOf(szLocalComboText & "\" & Trim(szNewName)) = -1 Then
                arLstUploadFiles.Add("*" & szLocalComboText & "\" & Trim(szNewName))
            End If
        End If
    End Function


    ''' <summary>
    ''' Moves rather than copies everything under szFromFolder into szTofolder. Each subfolder is
    ''' created in the destination and filled by a recursive call before the files at this level are
    ''' moved, which leaves the source as empty folders. Example: C:\A holding sub\x.txt and y.txt,
    ''' moved to D:\B, gives D:\B\sub\x.txt and D:\B\y.txt. File.Move throws if a file of the same
    ''' name already exists in the destination.
    ''' </summary>
    Public Function CopyFolder(ByVal szFromFolder As String, ByVal szTofolder As String, Optional ByVal sFilter As String = "*.*") As Boolean

        ' A ThreadAbortException is caught with no handling, so an aborted thread shows no dialog.
        Try

            Dim folder As New DirectoryInfo(szFromFolder)
            For Each dir As DirectoryInfo In folder.GetDirectories("*")
                System.IO.Directory.CreateDirectory(szTofolder & "\" & dir.Name)
                ' Each level catches its own errors. A failure in a subfolder that is not rethrown
                ' is reported at that level, and the loop here carries on.
                CopyFolder(dir.FullName, szTofolder & "\" & dir.Name)
            Next
            For Each oFile As FileInfo In folder.GetFiles("*")
                File.Move(oFile.FullName, szTofolder & "\" & oFile.Name)
            Next
        Catch oTAEx As Threading.ThreadAbortException
        Catch ex As System.Exception
            ' Errors that IsGenIOException accepts are rethrown to the caller, and they meet the
            ' same test again at each outer recursion level. All other errors open the
            ' error-report dialog and end the move at this level.
            If IsGenIOException(ex) Then
                Throw ex
            End If
            ' Fills the report form with the class and method names, the message, a fixed code of
            ' -1, the stack trace and the source, then blocks until the form is closed.
            Dim fsendError As New frmSendError
            With fsendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CopyFolder"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fsendError.ShowDialog()
        End Try

    End Function

End Class
End Namespace
