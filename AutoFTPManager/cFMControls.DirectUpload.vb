' Uploads the items chosen in the local list to the current remote folder over a separate FTP
' connection, with overwrite prompts for each item, an error log and a retry pass. directUpload is
' the entry point. It gathers the local selection into m_arLstConfirmList through
' fillDirectUploadList, opens the data connection with ConnectToFTPServerForDataTransfer, and then
' runs performDirectUpload and performPostOperations. performDirectUpload asks confirmTransfer for
' a numeric action per item and writes each failure as a row in m_oFrmErrorDirectLog; when the
' user retries, RefillDirectUploadList turns those rows back into the confirm list. All these
' steps share the progress form m_oFrmProgress, the flags bIsDataTransferUnderWay and
' m_bDragUpload, and the remembered answer m_iConfirm, and the exit paths reset the flags and
' close or finish the progress form.
Option Strict Off
Option Explicit On
Imports IxsaZo.modInteropComponents
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports System.IO
Imports AutoFTPManager.CConnector.InteropAFMConnector
Imports vbAccelerator.Components.Controls
Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control


#Region " Functions to for Direct Upload "

    ''' <summary>
    ''' Runs one whole upload: it prepares the item list, connects with retries, uploads, and then
    ''' hands over to the post steps. Each catch block below undoes the state set here, so that the
    ''' next upload starts with the flags cleared and no progress form left open.
    ''' </summary>
    Private Sub directUpload()
        Dim i As Integer
        Try
            m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
            ' Set before any work, so that the catch blocks and performPostOperations have a flag
            ' to clear on every way out.
            bIsDataTransferUnderWay = True

            ' A drag upload keeps the current folders and the confirm list it already holds. Only
            ' a plain upload rebuilds them from the address bars and the local selection.
            If m_bDragUpload = False Then
                m_szLocalCurDir = GetPathForList()
                m_szRemoteCurDir = GetLastItemFromRemoteAddressbar()
                ' Removes the trailing backslash so that later Substring(Len(m_szLocalCurDir) + 1)
                ' calls cut exactly the folder and one separator. For example, with "C:\data" and
                ' the item "C:\data\a.txt", the relative part is "a.txt"; with "C:\data\" kept, it
                ' would be ".txt".
                If m_szLocalCurDir.EndsWith("\") Then
                    m_szLocalCurDir = m_szLocalCurDir.Substring(0, m_szLocalCurDir.Length - 1)
                End If
                m_oFrmConfirmFileUpload = New frmOverWriteFile
                m_oFrmConfirmFolderUpload = New frmOverWriteFolder
                ' A fresh list each run, so that fillDirectUploadList appends only the current
                ' selection.
                m_arLstConfirmList = New ArrayList
                fillDirectUploadList()
            End If
            m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ":" & "Uploading items"
            ' Tries up to m_iLoginRetries times. Exceptions are swallowed except on the last
            ' attempt, where they are rethrown to the FtpException handler below. A connected
            ' engine ends the loop early.
            For i = 0 To objProf.m_iLoginRetries - 1
                Try
                    ConnectToFTPServerForDataTransfer(objProf)
                    If m_oDataFTP.IsConnected = True Then Exit For
                Catch exp As FtpException
                    If i = objProf.m_iLoginRetries - 1 Then
                        Throw exp
                    End If
                End Try
            Next
            ' i equals m_iLoginRetries only when the loop ran to the end without Exit For and
            ' without a final exception, that is, when every attempt returned but IsConnected
            ' stayed False. With 3 retries that all fail quietly, i is 3 here. With zero retries
            ' the loop body never runs and i stays 0.
            If i > 0 AndAlso i = objProf.m_iLoginRetries Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_N_CONNECTED_MSG, objProf.m_sHostName, gfrm_main)
                m_bDragUpload = False
                bIsDataTransferUnderWay = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                Me.Cursor = m_NormalCursor
                Exit Sub
            End If
            m_bConnected = True
            If m_bDragUpload = False Then
                performDirectUpload()
            Else
                performDirectUpload()
            End If
            performPostOperations()
            SetSelectedIndexOfRemoteCombo()
        Catch exp As FtpException
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.excp_msg_FTP, exp.Message, gfrm_main)
            m_bDragUpload = False
            bIsDataTransferUnderWay = False
            m_oFrmProgress.m_bAbortThread = False
            m_oFrmProgress.Close()
            Me.Cursor = m_NormalCursor

        Catch exp As Threading.ThreadAbortException
            bIsDataTransferUnderWay = False
            m_bDragUpload = False
            m_oFrmProgress.m_bAbortThread = False
            m_oFrmProgress.Close()
            ' The flag tells the handler to reload the listing; the handler is called directly,
            ' without the combo's selection changing.
            bRefreshRemoteListing = True
            cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
            bRefreshRemoteListing = False
            Me.Cursor = m_NormalCursor

        Catch exp As Exception
            ' When the file manager itself was aborted, only the state is reset: no post steps and
            ' no error dialog.
            If bIsFMAborted = True Then
                m_bDragUpload = False
                bIsDataTransferUnderWay = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                Me.Cursor = m_NormalCursor
                Exit Sub
            End If
            If exp.GetType.Equals(GetType(Threading.ThreadAbortException)) Then
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                performPostOperations(True)
            ElseIf IsGenIOException(exp) Then
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                performPostOperations(True)
                Throw exp
            Else
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                bIsDataTransferUnderWay = False
                m_oFrmProgress.Close()
                Dim oFrmSendError As New frmSendError
                With oFrmSendError
                    .FormNameForBug = "cFMControls"
                    .SubroutineNameForBug = "directUpload"
                    .ErrDescriptionForBug = exp.Message
                    .Errn = -1
                    .ErrStacktrace = exp.StackTrace
                    .Errp = exp.Source
                End With
                oFrmSendError.ShowDialog()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Shows or hides the progress window on the thread that made it. The post steps run on the
    ''' transfer thread, and Mono, unlike Windows, does not hand the showing of a window over to
    ''' the thread that made it: it waits on the calling thread for ever.
    ''' </summary>
    Private Sub SetProgressVisible(ByVal bVisible As Boolean)
        ' Invoke calls this same method on the form's own thread with the same argument, so the
        ' second call reaches the Show or Hide branch.
        If m_oFrmProgress.InvokeRequired Then
            m_oFrmProgress.Invoke(New Action(Of Boolean)(AddressOf SetProgressVisible), bVisible)
        ElseIf bVisible Then
            m_oFrmProgress.Show()
        Else
            m_oFrmProgress.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Reports the result and offers a retry loop. After each retry, control jumps back to
    ''' Abortpost, so initPostOperations runs again and the error log is checked again. The loop
    ''' ends only when the log is empty or the user declines one of the two prompts, and all three
    ''' ways out then pass through Next1.
    ''' </summary>
    Private Function performPostOperations(Optional ByVal bAborted As Boolean = False)
Abortpost:
        initPostOperations(bAborted)
        ' An empty error log means that every item went through, so the summary and the retry
        ' offer are skipped.
        If m_oFrmErrorDirectLog.lvErrorLog.Items.Count > 0 Then
            If m_oFrmProgress.chkAutoClose.Checked = False Then
                ' The form is hidden so that the modal prompts are not covered. Next1 shows it
                ' again when auto-close is off.
                SetProgressVisible(False)
            End If
            If ShowMsgBox(AFM_Message.AFM_Messages.msg_OVERWRITE_COMPLETE_Upload, gfrm_main) = MsgBoxResult.Yes Then
                If m_oFrmErrorDirectLog.ShowDialog(gfrm_main) = Windows.Forms.DialogResult.Yes Then
                    ' This must run before the retry upload, because performDirectUpload
                    ' clears the error log as its first step. The log's path column becomes the
                    ' new confirm list.
                    RefillDirectUploadList()
                    ' The user may have closed the progress form during the first pass. A new one
                    ' is then built for the current thread, so that the retry has a live form to
                    ' update.
                    If m_oFrmProgress.IsDisposed = True Then
                        If m_oFrmProgress IsNot Nothing Then
                            m_oFrmProgress.m_bAbortThread = False
                            m_oFrmProgress.Close()
                            m_oFrmProgress.Dispose()
                            m_oFrmProgress = Nothing
                            m_oFrmProgress = New frmFMProgress(System.Threading.Thread.CurrentThread, GetProfileDescForName(m_sProfileName))
                        End If
                    End If
                    m_oFrmProgress.setParentThread(System.Threading.Thread.CurrentThread)
                    m_oFrmProgress.btnCancel.Text = "&Cancel"
                    m_oFrmProgress.lblFile.Text = "Starting upload operations, please wait..."
                    m_oFrmProgress.lblOverall.Text = "Preparing for upload operations..."
                    Debug.WriteLine("Retry for Thread: " & Threading.Thread.CurrentThread.Name)
                    m_oFrmProgress.Owner = gfrm_main
                    SetProgressVisible(True)
                    Application.DoEvents()
                    ' With bIsRetry set to True, each item is uploaded without calling
                    ' confirmTransfer: action 0 is forced, so no overwrite prompt appears.
                    performDirectUpload(True)
                    m_oFrmProgress.lblFile.Text = ""
                    m_oFrmProgress.prgOverall.Value = 100
                    m_oFrmProgress.lblOverall.Text = "Data Transfer Complete"
                    m_oFrmProgress.m_bAbortThread = False
                    If m_oFrmProgress.chkAutoClose.Checked = True Then
                        SetProgressVisible(False)
                    Else
                        m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": Operation Complete"
                        m_oFrmProgress.btnCancel.Text = "&Close"
                        FlashWnd(m_oFrmProgress.Handle.ToInt32)
                    End If
                Else
                    ' Declining the log dialog or the message box leaves the retry loop through
                    ' Next1.
                    initPostOperations(bAborted)
                    GoTo Next1
                End If
            Else
                initPostOperations(bAborted)
                GoTo Next1
            End If
        Else
            GoTo Next1
        End If
        ' Reached only after a retry. The loop goes back so that items that failed again can be
        ' offered once more.
        GoTo Abortpost
Next1:
        ' With auto-close on, the form is closed here, and the IsDisposed check below then skips
        ' showing it again.
        closeProgressForm()
        If m_oFrmProgress.IsDisposed = False Then
            If m_oFrmProgress.chkAutoClose.Checked = False Then
                SetProgressVisible(True)
            End If
        End If
        ' Cleared here on every way out of the post steps, including the aborted call from
        ' directUpload.
        bIsDataTransferUnderWay = False
        m_bDragUpload = False
    End Function

    ''' <summary>
    ''' Rebuilds the confirm list from the first column of the error log, which holds the same local
    ''' path that performDirectUpload logged. Duplicates are dropped through ArrayList.IndexOf,
    ''' which compares strings case-sensitively. For example, two rows for "C:\data\a.txt" give one
    ''' entry.
    ''' </summary>
    Private Function RefillDirectUploadList()
        Dim i As Integer
        Dim szFileName As String
        m_arLstConfirmList.Clear()
        For i = 0 To m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1
            szFileName = m_oFrmErrorDirectLog.lvErrorLog.Items.Item(i).Text
            If m_arLstConfirmList.IndexOf(szFileName) = -1 Then
                m_arLstConfirmList.Add(szFileName)
            End If
        Next
    End Function

    ''' <summary>
    ''' When bAborted is True this does nothing. Otherwise it puts the progress form into its
    ''' finished state and reloads the remote listing, so that new files are visible before the
    ''' retry prompt.
    ''' </summary>
    Private Function initPostOperations(ByVal bAborted As Boolean)
        If bAborted = False Then
            m_oFrmProgress.lblFile.Text = ""
            m_oFrmProgress.prgOverall.Value = 100
            m_oFrmProgress.lblOverall.Text = "Data Transfer Complete"
            m_oFrmProgress.m_bAbortThread = False
            If m_oFrmProgress.chkAutoClose.Checked = True Then
                SetProgressVisible(False)
            Else
                m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": Operation Complete"
                m_oFrmProgress.btnCancel.Text = "&Close"
                ' The window handle is read only while the form still exists. Flashing draws
                ' attention when the form stays open.
                If m_oFrmProgress.IsDisposed = False Then
                    FlashWnd(m_oFrmProgress.Handle.ToInt32)
                End If
            End If
            bRefreshRemoteListing = True
            cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
            bRefreshRemoteListing = False
        End If
    End Function

    ''' <summary>
    ''' Finishes the progress form: with auto-close on it is closed, otherwise it is relabelled so
    ''' that its button reads Close.
    ''' </summary>
    Private Function closeProgressForm()
        m_oFrmProgress.m_bAbortThread = False
        If m_oFrmProgress.chkAutoClose.Checked = True Then
            m_oFrmProgress.Close()
        Else
            m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": Operation Complete"
            m_oFrmProgress.btnCancel.Text = "&Close"
        End If
    End Function

    ''' <summary>
    ''' Uploads each entry of m_arLstConfirmList in order. confirmTransfer returns -1 when the local
    ''' item is missing (the item is logged), 4 to stop the whole run, 1 to skip the item, 0, 3, 7
    ''' or 8 to upload (7 and 8 with a date and time added to the remote name), and 5 or 6 to
    ''' resume. FTP errors are logged per item, and the run either goes on or stops according to
    ''' getFlagContinueOnError.
    ''' </summary>
    Private Function performDirectUpload(Optional ByVal bIsRetry As Boolean = False)
        Dim i As Integer
        Dim iRetValue As Integer
        Dim bIsConnected As Boolean
        Dim szLocalFileName As String
        Dim szDisplayName As String
        Dim szRemoteFileName As String
        Dim iFileType As Integer
        ' Cleared first on every pass, so after a retry the log holds only the items that failed
        ' again. For this reason RefillDirectUploadList runs before the retry.
        m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
        ' -1 clears any "apply to all" answer from an earlier run. Answers 3, 4, 6 and 8 stick for
        ' the rest of this run and are returned by confirmTransfer without a prompt.
        m_iConfirm = -1
        New9m_iUploadLimit = 0
        m_bDoNotContinue = False
        Debug.WriteLine("Current Thread Name : " & Threading.Thread.CurrentThread.Name)
        For i = 0 To m_arLstConfirmList.Count - 1
            ' The percentage shown is the count of items done before this one. For example, with 3
            ' items the values are 0, 100/3 ≈ 33.3 and 200/3 ≈ 66.7; the post steps set 100 at the
            ' end.
            updateOverallProgress(((i * 100) / (m_arLstConfirmList.Count)), "Uploading item " & i + 1 & " of " & m_arLstConfirmList.Count & " item(s)")
            szLocalFileName = m_arLstConfirmList(i)
            szDisplayName = szLocalFileName
            modifyOverAllProgressFromTitle(szDisplayName)
            If bIsRetry = False Then
                iRetValue = confirmTransfer(szLocalFileName)
            ElseIf bIsRetry = True Then
                iRetValue = 0
            End If
            If iRetValue <> -1 Then
                If iRetValue = 4 Then
                    Exit For
                End If
                If iRetValue <> 1 Then
                    New9m_iUploadLimit = New9m_iUploadLimit + 1
                    Try
                        ' The engine may have dropped the connection between items. Any error from
                        ' IsConnected counts as disconnected, and a reconnect is made before the
                        ' transfer.
                        Try
                            bIsConnected = m_oDataFTP.IsConnected()
                        Catch exp As Exception
                            bIsConnected = False
                        End Try
                        If bIsConnected = False Then
                            ConnectToFTPServerForDataTransfer(objProf)
                        End If
                        ' For a folder, any action other than -1, 1 and 4 creates the remote
                        ' folder and uploads its contents. The file-action cases below do not
                        ' apply here.
                        If Directory.Exists(szLocalFileName) = True Then
                            ' The remote name is the remote folder plus the path after the local
                            ' folder, with slashes made uniform. For example, remote "/" with
                            ' local "C:\data" and item "C:\data\sub" gives "//sub", then "/sub".
                            szRemoteFileName = m_szRemoteCurDir & "/" & szDisplayName.Substring(Len(m_szLocalCurDir) + 1)
                            szRemoteFileName = szRemoteFileName.Replace("\", "/")
                            szRemoteFileName = szRemoteFileName.Replace("//", "/")

                            m_oFrmProgress.lblFile.Text = "Creating Directory : " & szDisplayName
                            setUploadProgressTitle(szDisplayName, "Creating Directory", getoverallProgress(), getFileProgress())

                            m_oFrmProgress.prgFile.Value = 100
                            ' An FTP error from creating the folder is ignored, so a folder that
                            ' already exists on the server still has its contents uploaded.
                            Try
                                m_oDataFTP.CreateFTPDirectory(szRemoteFileName)
                                Debug.WriteLine(New9m_iUploadLimit & " File Uploaded Dir: " & szDisplayName)
                            Catch exp As FtpException
                            End Try
                            ' A False result from traverseLocalForDirect ends the whole run,
                            ' skipping all remaining items.
                            If traverseLocalForDirect(szDisplayName) = False Then
                                GoTo Abort
                            End If
                        Else
                            If iRetValue = 0 Or iRetValue = 3 Or iRetValue = 7 Or iRetValue = 8 Then
                                m_oFrmProgress.lblFile.Text = "Uploading: " & szDisplayName
                                setUploadProgressTitle(szDisplayName, "Uploading", getoverallProgress(), getFileProgress())
                                szRemoteFileName = m_szRemoteCurDir & "/" & szDisplayName.Substring(Len(m_szLocalCurDir) + 1)
                                szRemoteFileName = szRemoteFileName.Replace("\", "/")
                                szRemoteFileName = szRemoteFileName.Replace("//", "/")
                                Debug.WriteLine(New9m_iUploadLimit & " File Uploading : " & szDisplayName)
                                iFileType = getFileTransferTypeForDirect(szDisplayName)
                                ' Actions 7 and 8 keep the remote file by adding the date and time
                                ' to the new name. TrimFilename runs after that on every uploaded
                                ' name.
                                If iRetValue = 7 Or iRetValue = 8 Then
                                    szRemoteFileName = AppendDateAndtime(szRemoteFileName)
                                End If
                                szRemoteFileName = TrimFilename(szRemoteFileName)
                                m_oDataFTP.FileUpLoad(szDisplayName, szRemoteFileName, iFileType)
                            ElseIf iRetValue = 5 Or iRetValue = 6 Then
                                m_oFrmProgress.lblFile.Text = "Resuming Upload : " & szDisplayName
                                setUploadProgressTitle(szDisplayName, "Resuming Upload", getoverallProgress(), getFileProgress())
                                szRemoteFileName = m_szRemoteCurDir & "/" & szDisplayName.Substring(Len(m_szLocalCurDir) + 1)
                                szRemoteFileName = szRemoteFileName.Replace("\", "/")
                                szRemoteFileName = szRemoteFileName.Replace("//", "/")
                                Debug.WriteLine(New9m_iUploadLimit & " File- Resume Uploaded : " & szDisplayName)
                                m_oDataFTP.FileResumeUpLoad(szDisplayName, szRemoteFileName)
                            End If
                        End If
                    Catch exp As Threading.ThreadAbortException
                        Throw exp

                    Catch exp As FtpException
                        m_oFrmErrorDirectLog.lvErrorLog.Items.Add(szDisplayName)
                        m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                        m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add(exp.Message)
                        If getFlagContinueOnError() = False Then
                            Exit Function
                        End If
                    End Try
                End If
            Else
                m_oFrmErrorDirectLog.lvErrorLog.Items.Add(szDisplayName)
                m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Can not find file/folder")
                If getFlagContinueOnError() = False Then
                    Exit Function
                End If
            End If
        Next
Abort:
    End Function

    ''' <summary>
    ''' Strips a leading "*" marker before display, resets the bar for the item to 0 and updates the
    ''' title.
    ''' </summary>
    Private Function modifyOverAllProgressFromTitle(ByVal szFileName As String)
        If szFileName.StartsWith("*") = True Then
            szFileName = szFileName.Substring(1)
        End If
        m_oFrmProgress.lblFile.Text = "Uploading: " & szFileName
        m_oFrmProgress.prgFile.Value = 0
        setUploadProgressTitle(szFileName, "Uploading", getoverallProgress(), getFileProgress())
    End Function

    ''' <summary>
    ''' Returns the action for one local path. A stored answer of 3, 4, 6 or 8 is returned without
    ''' looking at the item. Otherwise the item's name after the last backslash is compared
    ''' case-insensitively with each row of lstFMRemote. The first conflicting match of the same
    ''' kind opens the folder or file dialog, and that dialog's m_iAction is both stored and
    ''' returned.
    ''' </summary>
    Private Function confirmTransfer(ByVal szFileName As String) As Integer
        Dim bIsLocalDir As Boolean
        Dim i As Integer
        Dim szName As String
        Dim lstItem As Windows.Forms.ListViewItem
        If m_iConfirm = 4 Then
            Return 4
        ElseIf m_iConfirm = 3 Then
            Return 3
        ElseIf m_iConfirm = 6 Then
            Return 6
        ElseIf m_iConfirm = 8 Then
            Return 8
        Else
            szName = szFileName.Substring(szFileName.LastIndexOf("\") + 1)
            If File.Exists(szFileName) = True Then
                bIsLocalDir = False
            ElseIf Directory.Exists(szFileName) = True Then
                bIsLocalDir = True
            Else
                Return -1
            End If

            For i = 0 To lstFMRemote.Items.Count - 1
                lstItem = lstFMRemote.Items.Item(i)
                If lstItem.Text.ToLower = szName.ToLower Then
                    ' Column 4 holds the remote attributes. An entry starting with "d" or "l"
                    ' counts as a folder when the local item is a folder.
                    If (lstItem.SubItems(4).Text.ToLower().StartsWith("d") Or lstItem.SubItems(4).Text.ToLower.StartsWith("l")) And bIsLocalDir = True Then
                        m_oFrmConfirmFolderUpload.setParameters(szName)
                        m_oFrmConfirmFolderUpload.ShowDialog(gfrm_main)
                        m_iConfirm = m_oFrmConfirmFolderUpload.m_iAction
                        Return m_iConfirm
                    Else
                        ' A local file conflicts only with a remote entry that is not a directory.
                        ' A local file against a remote folder, or the reverse, keeps scanning and
                        ' may end at 0.
                        If lstItem.SubItems(4).Text.ToLower.StartsWith("d") = False And bIsLocalDir = False Then
                            ' Resume is offered only when the remote size is smaller than the
                            ' local one and resume uploads are enabled. For example, remote "1024"
                            ' against a local 2048-byte file enables both resume buttons.
                            If Val(lstItem.SubItems(1).Text) < FileLen(szFileName) Then
                                If g_FTPSetting.bResumeUpload = True Then
                                    m_oFrmConfirmFileUpload.btnResume.Enabled = True
                                    m_oFrmConfirmFileUpload.btnResumeAll.Enabled = True
                                Else
                                    m_oFrmConfirmFileUpload.btnResume.Enabled = False
                                    m_oFrmConfirmFileUpload.btnResumeAll.Enabled = False
                                End If
                            Else
                                m_oFrmConfirmFileUpload.btnResume.Enabled = False
                                m_oFrmConfirmFileUpload.btnResumeAll.Enabled = False
                            End If
                            m_oFrmConfirmFileUpload.setParameters(False, szName, FileLen(szFileName), FileDateTime(szFileName), lstItem.SubItems(1).Text, lstItem.SubItems(3).Text, szFileName)
                            m_oFrmConfirmFileUpload.ShowDialog(gfrm_main)

                            m_iConfirm = m_oFrmConfirmFileUpload.m_iAction
                            Return m_iConfirm
                        End If
                    End If
                End If
            Next
            ' No conflict: 0 is stored, which also clears a one-time answer such as 7 that an
            ' earlier item left in m_iConfirm.
            m_iConfirm = 0
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Removes from m_arLstDirectUpload every entry beneath the remote folder szFileName and keeps
    ''' the entry equal to it. Entries starting with "*" are local paths; for these the remote
    ''' folder is mapped back to the local one first. For example, remote "/home/sub", with remote
    ''' folder "/home" and local folder "C:\data", gives the filter "C:\data\sub", so
    ''' "*C:\data\sub\a.txt" is removed.
    ''' </summary>
    Private Function removeSelectedUploadItems(ByVal szFileName As String)
        Dim i As Integer
        i = 0
        Do While i <= m_arLstDirectUpload.Count - 1
            Dim szFilter As String
            Dim szEntry As String = m_arLstDirectUpload(i)
            If szEntry.StartsWith(szFileName & "/") = True Then
                m_arLstDirectUpload.RemoveAt(i)
                ' Stepping back after RemoveAt makes the i + 1 below look at the entry that moved
                ' into this slot.
                i = i - 1
            ElseIf szEntry = szFileName Then
            ElseIf szEntry.StartsWith("*") = True Then
                szEntry = szEntry.Substring(1)
                szFilter = m_szLocalCurDir & "\" & szFileName.Substring(Len(m_szRemoteCurDir) + 1)
                szFilter = szFilter.Replace("/", "\")
                If szEntry.StartsWith(szFilter & "\") = True Then
                    m_arLstDirectUpload.RemoveAt(i)
                    i = i - 1
                End If
            End If
            i = i + 1
        Loop
    End Function

    ''' <summary>
    ''' Lists the parent of szFileName, the part before its last "/", and returns a directory node
    ''' for the entry whose parent and name match szFileName case-insensitively. It returns Nothing
    ''' when no entry matches. szFileName must contain "/". The listing replaces the shared
    ''' m_oDataDirFTP.
    ''' </summary>
    Private Function getDirNode(ByVal szFileName As String) As cRemoteTreeNode
        Dim i As Integer
        Dim szCurDir2 As String
        szCurDir2 = szFileName.Substring(0, szFileName.LastIndexOf("/"))
        m_oDataDirFTP = m_oDataFTP.GetDirectoryListing(szCurDir2)
        ' The listing collection is indexed from 1 to Count.
        For i = 1 To m_oDataDirFTP.Count()
            If m_oDataDirFTP.Item(i).m_sParentDir.ToLower() & "/" & m_oDataDirFTP.Item(i).m_sFileName.ToLower() = szFileName.ToLower Then
                Dim oNodeData As cRemoteTreeNode
                oNodeData = New cRemoteTreeNode
                oNodeData.bDirectory = True
                oNodeData.szName = szFileName
                oNodeData.lSize = m_oDataDirFTP.Item(i).m_lSize
                oNodeData.szDate = m_oDataDirFTP.Item(i).m_sDate
                oNodeData.szTime = m_oDataDirFTP.Item(i).m_sTime
                oNodeData.szAttributes = m_oDataDirFTP.Item(i).m_sAttrib
                oNodeData.Text = szFileName
                Return oNodeData
            End If
        Next
    End Function

    ''' <summary>
    ''' Replaces the data engine with a new one each call, configures keep-alive and timeouts, and
    ''' connects through the FTPConnect overload that matches the profile's proxy type. It then sets
    ''' the engine's time bias, which it reuses when one was already detected and otherwise sets
    ''' according to the profile when modification times are changed after upload.
    ''' </summary>
    Private Function ConnectToFTPServerForDataTransfer(ByVal objProfile As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec)
        m_oDataFTP = Nothing
        m_oDataFTP = New CSocksFTPEngine
        With modUtilFuns.RegGetGeneralSettings()
            m_oDataFTP.SetFTPKeepAliveSettings(.m_bEnableKeepAlive, .m_iKeepAliveIntervalSecs, .m_sKeepAliveCommand)
        End With
        m_oDataFTP.ChangeModificationTimeAfterUpload = objProf.m_bChangeModificationTimeAfterUpload
        m_oDataFTP.SetFTPTimeOut(objProfile.m_iOperTimeout, objProfile.m_iDataTimeout)
        Select Case objProfile.m_iProxyType
            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK
                m_oDataFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_iServerPort, vbNullString, objProfile.m_bActive, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4
                m_oDataFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, vbNullString, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4A
                m_oDataFTP.FTPConnect(True, objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, vbNullString, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK5
                m_oDataFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_bUseAunthentication, objProfile.m_iServerPort, objProfile.m_iProxyPort, objProfile.m_sLoginName, objProfile.m_sLoginPassWord, vbNullString, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP
                m_oDataFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_bAutoDialUp, objProfile.m_sDialUpConnectionName, objProfile.m_iServerPort, vbNullString, False, False)

        End Select

        If oTime.m_bTimeBiasDetected = True Then
            m_oDataFTP.SetTimeBias(oTime.getTimeBiasCalculated, True)
        Else
            Dim szTime As String
            If objProfile.m_bChangeModificationTimeAfterUpload = True Then
                ' The bias is measured in the folder shown in the remote address bar, so the
                ' engine changes to it first.
                m_oDataFTP.FTPChangeDirectory(GetLastItemFromRemoteAddressbar)
                ' Time zone type -1 uses no offset, 1 measures the offset from the server, and 2
                ' and 3 both use the offset the user entered.
                If objProfile.m_iTimeZonetype = -1 Then
                    oTime.SetTimeBiasToZero(m_oDataFTP, 0)
                ElseIf objProfile.m_iTimeZonetype = 1 Then
                    szTime = oTime.getRemoteTimeBias(m_oDataFTP, m_oDataDirFTP, GetProfileDescForName(m_sProfileName))
                ElseIf objProfile.m_iTimeZonetype = 2 Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(m_oDataFTP, objProfile.m_iTimeZoneDifference)
                ElseIf objProfile.m_iTimeZonetype = 3 Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(m_oDataFTP, objProfile.m_iTimeZoneDifference)
                End If

            End If
        End If

    End Function

    ''' <summary>
    ''' Adds one local path per selected item in lstFMLocal to m_arLstConfirmList. A backslash is
    ''' placed between folder and name only when the folder path lacks one. Folders are added only
    ''' once each, while files are added without a duplicate check. m_arLstDirectUpload is emptied
    ''' first.
    ''' </summary>
    Private Function fillDirectUploadList()
        Dim i As Integer
        Dim szRemotePath As String
        Dim szLocalPath As String
        m_arLstDirectUpload.Clear()
        For i = 0 To lstFMLocal.SelectedItems.Count - 1
            If GetPathForList.EndsWith("\") = False Then
                szLocalPath = GetPathForList() & "\" & lstFMLocal.SelectedItems(i).Text
            Else
                szLocalPath = GetPathForList() & lstFMLocal.SelectedItems(i).Text
            End If
            If Directory.Exists(szLocalPath) = True Then
                szRemotePath = m_szRemoteCurDir & "/" & szLocalPath.Substring(Len(m_szLocalCurDir) + 1)
                szRemotePath = szRemotePath.Replace("\", "/")
                If m_arLstConfirmList.IndexOf(szLocalPath) = -1 Then
                    m_arLstConfirmList.Add(szLocalPath)
                End If
            Else
                m_arLstConfirmList.Add(szLocalPath)
            End If
        Next
    End Function

#End Region

End Class
End Namespace
