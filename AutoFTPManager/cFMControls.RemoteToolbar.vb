' Toolbar actions for the remote pane of the file manager control: moving forward and up through
' remote folders, starting a direct download or delete on a worker thread, marking items for the
' queued download or delete lists, clearing those marks, filtering by extension and switching the
' list view. Each toolbar handler does nothing while the control shows the busy cursor. A mark is
' kept in two places that must agree: the item's StateImageIndex (1 for download, 2 for delete, -1
' for none) and the matching download or remote delete list. Direct operations refuse to start
' while either the direct or the queued transfer thread is running or waiting. Thread aborts are
' swallowed, and other failures are mostly reported through frmSendError.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports Ras
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control
    ''' <summary>
    ''' Remote listing, read by column: item text is the entry name, column 1 its size, column 3 its
    ''' date, and column 4 a mode string in which a "d" marks a directory and a leading "l" marks an
    ''' entry the Up handler skips.
    ''' </summary>
    Private WithEvents lstFMRemote As System.Windows.Forms.ListView
    ''' <summary>
    ''' Declared WithEvents so the control can handle the engine's events; here it is used only to
    ''' read and change the server's working directory.
    ''' </summary>
    Public WithEvents objFTP As CSocksFTPEngine
#Region "Toolbar methods"
    ''' <summary>
    ''' Moves the remote pane to the next folder in the forward history and then enables the Forward
    ''' button only if history entries remain.
    ''' </summary>
    Private Sub RemoteTB_Forward()
        Dim sHighFwd As String
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then
                    ' The last entry is read before ShowRemoteForwardFolder runs, so the local
                    ' pane is matched against the folder the click targets; with a missing or
                    ' empty list sHighFwd stays Nothing.
                    sHighFwd = sRemoteForwardList.Item(sRemoteForwardList.Count - 1)
                End If
            End If
            If bIsRemoteFocused Then
                checkForLocalOneLevelForward(sHighFwd)
            End If

            ShowRemoteForwardFolder()

            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then
                    EnableForward(True)
                Else
                    EnableForward(False)
                End If
            Else
                EnableForward(False)
            End If
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            ' Shared error pattern: the report form gets the control name, the routine name, the
            ' message, stack trace and source, with -1 as the error number, and is shown modally.
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Forward"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Goes to the parent remote folder, first folding the download marks of the folder being left
    ''' into the download list and then reloading the listing for the parent.
    ''' </summary>
    Private Sub RemoteTB_Up()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            Dim lLvi As ListViewItem
            Dim lIcount As Integer
            Dim lCount As Integer
            Dim lDelRec As modProfile.udtDeleteRec
            Dim lDownLR As modProfile.udtDownLoadRec
            Dim lInt As Integer
            Dim lstart As Integer
            Dim lBack As String

            ' Going up starts a new path, so forward history is dropped and the folder being left
            ' becomes the newest back entry.
            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then
                    sRemoteForwardList.Clear()
                    EnableForward(False)
                End If
            End If
            AddToRemoteBackList(GetLastItemFromRemoteAddressbar())
            EnableBack(True)
            bIsRemoteFolderSelected = False

            ' Every item marked for download (state 1) becomes a download record named current
            ' folder + "/" + item text; Val turns a non-numeric size into 0, and records already
            ' present are not added twice.
            For lIcount = 0 To lstFMRemote.Items.Count - 1
                If lstFMRemote.Items(lIcount).StateImageIndex = 1 Then
                    ' Entries whose mode string starts with "l" are neither queued nor counted, so
                    ' a listing that holds one can never count as fully marked below.
                    If Not lstFMRemote.Items(lIcount).SubItems(4).Text.StartsWith("l") Then
                        lCount = lCount + 1
                        lDownLR.m_sName = GetLastItemFromRemoteAddressbar() + "/" + lstFMRemote.Items(lIcount).Text
                        If InStr(lstFMRemote.Items(lIcount).SubItems(4).Text, "d") > 0 Then
                            lDownLR.m_bIsDirectory = True
                        Else
                            lDownLR.m_bIsDirectory = False
                        End If
                        lDownLR.m_nFileSize = Val(lstFMRemote.Items(lIcount).SubItems(1).Text)
                        lDownLR.m_sDestDir = GetDownLoadDestn(lDownLR.m_sName)
                        lDownLR.m_sDate = lstFMRemote.Items(lIcount).SubItems(3).Text
                        If Not IsDownLoadItemPresent(lDownLR) Then
                            AddDownLoadItem(lDownLR)
                        End If
                    End If
                End If
            Next

            ' When every item is marked, the folder itself is queued and its separate file records
            ' are removed by name; for example 3 of 3 marked queues "/pub/docs" as one directory,
            ' while 2 of 3 marked drops any whole-folder record and keeps the two file records.
            If (lCount = lstFMRemote.Items.Count And lCount <> 0) Then
                lDownLR.m_sName = GetLastItemFromRemoteAddressbar()
                lDownLR.m_bIsDirectory = True
                lDownLR.m_nFileSize = 0
                lDownLR.m_sDestDir = GetDownLoadDestn(lDownLR.m_sName)
                lDownLR.m_sParentDir = GetLastItemFromRemoteAddressbar()
                If Not IsDownLoadItemPresent(lDownLR) Then
                    AddDownLoadItem(lDownLR)
                End If
                RemoveFilesOfFoldersFromList(lDownLR.m_sName)

            Else
                lDownLR.m_sName = GetLastItemFromRemoteAddressbar()
                lDownLR.m_bIsDirectory = True
                If IsDownLoadItemPresent(lDownLR) Then
                    RemoveFromDownloadList(lDownLR)
                End If
            End If

            ' The folder being left, read before the address bar moves to the parent.
            Dim sCurrentDir As String = GetLastItemFromRemoteAddressbar()

            lInt = 0
            ' lInt becomes 1 only when a parent folder can be entered; at "/" it stays 0 and the
            ' listing is left unchanged, though the history changes above have already been made.
            If GetIndexOfCurrentRemoteFolder() >= 0 Then
                Dim lCurFolder As String = objFTP.GetFTPCurrentDirectory
                If Not GetLastItemFromRemoteAddressbar.ToString.Trim = "/" Then
                    lInt = 1
                    ' Parent path from the last "/": "/pub/docs" gives lstart 5 and lBack "/pub",
                    ' while "/pub" gives lstart 1 and lBack "/".
                    lstart = InStrRev(GetLastItemFromRemoteAddressbar, "/", , CompareMethod.Binary)
                    If (lstart > 1) Then
                        lBack = Mid(GetLastItemFromRemoteAddressbar, 1, lstart - 1)
                    Else
                        lBack = "/"
                    End If
                    Try
                        ' Entering the parent and returning to the saved directory checks that the
                        ' parent is reachable while leaving the server's working directory as it
                        ' was; a failure shows the server message and leaves the listing
                        ' untouched.
                        objFTP.FTPChangeDirectory(lBack)
                        objFTP.FTPChangeDirectory(lCurFolder)
                        AddToRemoteAddressBar(0, lBack)
                        ' The Windows combo box moves its selection down with the entry that the insert
                        ' pushes down; Mono's keeps index 0, where the reload below would be no change.
                        If cmbRemote.SelectedIndex = 0 Then cmbRemote.SelectedIndex = 1
                    Catch lExcp As FtpException
                        ShowCustomMsgBoxWithOneString(AFM_Message.AFM_Messages.MSG_REMEXCP, lExcp.Message, Me)
                        lInt = 0
                        Exit Sub
                    End Try
                End If
            End If

            ' Setting index 0 after the index was forced to 1 changes the selection, so the
            ' combo's change handler runs for the newly inserted parent entry; the filter is then
            ' reapplied and, with the remote pane focused, the local pane is moved up to match.
            If lInt = 1 Then
                lstFMRemote.Items.Clear()
                cmbRemote.SelectedIndex = 0
                'check the filter and apply to the remote folder
                ApplyRemoteFileMask()

                If bIsRemoteFocused Then
                    checkForLocalOneLevelUp(sCurrentDir)
                End If

            End If

        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As FtpException
            ' FTP errors from the rest of the routine get a message box instead of an error
            ' report.
            ShowCustomMsgBoxWithOneString(AFM_Message.AFM_Messages.MSG_REMEXCP, lExcp.Message, gfrm_main)
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Up"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With
            lSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Starts a direct download of the selected remote items on a new worker thread, after checking
    ''' that no transfer is under way, that something is selected, and that the local pane is not at
    ''' "My Computer".
    ''' </summary>
    Private Sub RemoteTB_DownLoad()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            If Not m_oDirectTransferThread Is Nothing Then
                ' Only the exact Running and WaitSleepJoin states are treated as busy, so a thread
                ' that has ended or was never started does not block a new operation.
                If m_oDirectTransferThread.ThreadState = ThreadState.Running Or m_oDirectTransferThread.ThreadState = ThreadState.WaitSleepJoin Then
                    'Transfer is Under process the user can't view the progress dlg
                    ShowMsgBox(AFM_Message.AFM_Messages.MSG_TRANSFERISON, gfrm_main)
                    Exit Sub
                End If
            End If
            If Not m_threadDataTransfer Is Nothing Then
                If m_threadDataTransfer.ThreadState = ThreadState.Running Or m_threadDataTransfer.ThreadState = ThreadState.WaitSleepJoin Then
                    'Transfer is Under process the user can't view the progress dlg
                    ShowMsgBox(AFM_Message.AFM_Messages.MSG_TRANSFERISON, gfrm_main)
                    Exit Sub
                End If
            End If
            If lstFMRemote.SelectedItems.Count = 0 Then
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_NOSELECTED, gfrm_main)
                lstFMRemote.Focus()
                Exit Sub
            End If
            If (GetPathForList() = "My Computer") Then
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_DOWNLOAD_NOTALLOWED, gfrm_main)
                Exit Sub
            End If
            m_oDirectTransferThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf DirectDownLoad))
            m_oDirectTransferThread.Name = "Direct transfer for File Manager"
            ' Any earlier progress form is closed and disposed first, so m_oFrmProgress always
            ' refers to the form of the thread about to start.
            If Not m_oFrmProgress Is Nothing Then
                m_oFrmProgress.Close()
                m_oFrmProgress.Dispose()
                m_oFrmProgress = Nothing
            End If

            ' The form is given the thread and shown before Start, because the worker later
            ' reaches m_oFrmProgress through BeginInvoke on gfrm_main and needs it to exist.
            m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, GetProfileDescForName(m_sProfileName))
            m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ":" & "Downloading items"
            m_oFrmProgress.Owner = gfrm_main
            m_oFrmProgress.Show()
            m_oDirectTransferThread.Start()
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_DownLoad"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Worker body of a direct download: it clears the error log on the UI thread, gathers the
    ''' items and runs the download, keeping bIsDataTransferUnderWay set for the duration.
    ''' </summary>
    Private Sub DirectDownLoad()
        Try
            ' Invoke waits until the log is cleared on the UI thread, so no error from this run
            ' can be cleared by it.
            gfrm_main.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ClearDirectErrorLog))
            bIsDataTransferUnderWay = True
            Dim sCurrentFolder As String
            sCurrentFolder = GetLastItemFromRemoteAddressbar()
            AddDirectDataTransferItems()
            ExecuteDirectOperations(cFMControls.RemoteOperation.Download)
            bIsDataTransferUnderWay = False

        Catch lExcp As System.Threading.ThreadAbortException
            ' When the whole file manager is being aborted, nothing on the form is touched;
            ' otherwise the download list is dropped and the UI thread is asked to close the
            ' progress form and show the error log. The runtime raises the abort again when this
            ' catch ends.
            If bIsFMAborted Then
                Exit Sub
            End If
            oDirectDownloadList = Nothing
            bIsDataTransferUnderWay = False

            gfrm_main.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf CloseAbortedDirectDownLoad))
        Catch lExcp As System.Exception
            bIsDataTransferUnderWay = False
            ' General IO failures end the thread silently; any other error is reported from this
            ' worker thread.
            If IsGenIOException(lExcp) Then
                bIsDataTransferUnderWay = False
                Exit Sub
            End If
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "DirectDownLoad"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        Finally
            ' The Finally runs on every path, including aborts, so CloseDirectProgress is always
            ' queued, after CloseAbortedDirectDownLoad when both are queued.
            oDirectRemoteDeleteList = Nothing
            gfrm_main.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf CloseDirectProgress))

        End Try
    End Sub

    Private Sub ClearDirectErrorLog()
        Me.m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after an abort: clears the form's abort flag, closes it, refreshes the
    ''' local pane through its combo handler so partly downloaded files show, and shows the download
    ''' errors.
    ''' </summary>
    Private Sub CloseAbortedDirectDownLoad()
        m_oFrmProgress.m_bAbortThread = False
        m_oFrmProgress.Close()
        cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs)
        ShowRemoteErrorLog(cFMControls.RemoteOperation.Download)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread when the worker ends; the progress form stays open for the user unless
    ''' its auto-close box is checked.
    ''' </summary>
    Private Sub CloseDirectProgress()
        m_oFrmProgress.m_bAbortThread = False
        If m_oFrmProgress.chkAutoClose.Checked = True Then
            m_oFrmProgress.Close()
        End If
    End Sub


    ''' <summary>
    ''' Adds the selected remote items to the queued transfer list as downloads instead of
    ''' transferring them now.
    ''' </summary>
    Private Sub RemoteTB_Mark_DownLoad()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            If lstFMRemote.SelectedItems.Count = 0 Then
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_NOSELECTED, gfrm_main)
                lstFMRemote.Focus()
                Exit Sub
            End If
            If lstFMRemote.SelectedItems.Count <> 0 Then
                ' A blank name on the first selected item is treated as no selection.
                If lstFMRemote.SelectedItems.Item(0).Text.Trim = "" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.MSG_NOSELECTED, gfrm_main)
                    Exit Sub
                End If
            End If
            ' bstdownload is raised only for the span of AddQueueDataTransferItems, so code
            ' reached from that call sees it set.
            bstdownload = True
            AddQueueDataTransferItems()
            bstdownload = False
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Mark_DownLoad"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Removes any download or delete mark from the selected items, taking each from the list its
    ''' state says it is in.
    ''' </summary>
    Private Sub RemoteTB_CLearAction()

        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If

            Dim lLvi As ListViewItem
            Dim lDelRec As modProfile.udtDeleteRec
            Dim lDownLR As modProfile.udtDownLoadRec
            For Each lLvi In lstFMRemote.SelectedItems
                If lLvi.StateImageIndex = 1 Then
                    ' The record is rebuilt from the current folder and item name, with the
                    ' directory flag from the "d" in column 4, to match the record added when the
                    ' item was marked.
                    lDownLR.m_sName = GetLastItemFromRemoteAddressbar() + "/" + lLvi.Text
                    If InStr(lLvi.SubItems(4).Text, "d") > 0 Then
                        lDownLR.m_bIsDirectory = True
                    Else
                        lDownLR.m_bIsDirectory = False
                    End If
                    RemoveFromDownloadList(lDownLR)
                ElseIf lLvi.StateImageIndex = 2 Then
                    lDelRec.m_sPath = GetLastItemFromRemoteAddressbar() + "/" + lLvi.Text
                    If InStr(lLvi.SubItems(4).Text, "d") > 0 Then
                        lDelRec.m_bIsDirectory = True
                    Else
                        lDelRec.m_bIsDirectory = False
                    End If
                    RemoveFromRemoteDeleteList(lDelRec)
                End If
                ' Every selected item loses its state image, marked or not; Refresh repaints the
                ' list so the cleared marks show at once.
                lLvi.StateImageIndex = -1
            Next
            lstFMRemote.Refresh()
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_CLearAction"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected remote items at once on a worker thread, after the same transfer checks
    ''' as a direct download and a confirmation from the user.
    ''' </summary>
    Private Sub RemoteTB_Delete()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            If Not m_oDirectTransferThread Is Nothing Then
                If m_oDirectTransferThread.ThreadState = ThreadState.Running Or m_oDirectTransferThread.ThreadState = ThreadState.WaitSleepJoin Then
                    'Transfer is Under process the user can't view the progress dlg
                    ShowMsgBox(AFM_Message.AFM_Messages.MSG_TRANSFERISON, gfrm_main)
                    Exit Sub
                End If
            End If
            If Not m_threadDataTransfer Is Nothing Then
                If m_threadDataTransfer.ThreadState = ThreadState.Running Or m_threadDataTransfer.ThreadState = ThreadState.WaitSleepJoin Then
                    'Transfer is Under process the user can't view the progress dlg
                    ShowMsgBox(AFM_Message.AFM_Messages.MSG_TRANSFERISON, gfrm_main)
                    Exit Sub
                End If
            End If

            ' While a remote item is being renamed, the delete request is ignored so it does not
            ' act on the item being edited.
            If bIsRemoteLabelEditUnderWay Then
                Exit Sub
            End If

            If lstFMRemote.SelectedItems.Count > 0 Then
                ' Answering No cancels; with nothing selected the user is told there is nothing to
                ' delete.
                Dim lResult As MsgBoxResult = ShowMsgBox(AFM_Message.AFM_Messages.MSG_DELLBL, gfrm_main)
                If lResult = MsgBoxResult.No Then Exit Sub
            Else
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_NOFILESFORDEL, gfrm_main)
                Exit Sub
            End If
            ' Same start order as a direct download: the progress form is created with the thread
            ' and shown before the thread runs DirectDelete.
            m_oDirectTransferThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf DirectDelete))
            m_oDirectTransferThread.Name = "Direct remote delete for File Manager"
            If Not m_oFrmProgress Is Nothing Then
                m_oFrmProgress.Close()
                m_oFrmProgress.Dispose()
                m_oFrmProgress = Nothing
            End If
            m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, GetProfileDescForName(m_sProfileName))
            m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": " & "Deleting Remote items"
            m_oFrmProgress.Owner = gfrm_main
            m_oFrmProgress.Show()
            m_oDirectTransferThread.Start()
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Delete"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Marks the selected remote items for deletion, building a delete record and a download record
    ''' for each so the two lists can be checked together.
    ''' </summary>
    Private Sub RemoteTB_Mark_Delete()
        Dim lLvi As ListViewItem
        Dim lDelRec As modProfile.udtDeleteRec
        Dim lDownLR As modProfile.udtDownLoadRec
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            If lstFMRemote.SelectedItems.Count = 0 Then
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_NOSELECTED_FORDEL, gfrm_main)
                Exit Sub
            End If
            If lstFMRemote.SelectedItems.Count <> 0 Then
                If lstFMRemote.SelectedItems.Item(0).Text.Trim = "" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.MSG_NOSELECTED_FORDEL, gfrm_main)
                    Exit Sub
                End If
            End If
            For Each lLvi In lstFMRemote.SelectedItems
                lDelRec.m_sPath = GetLastItemFromRemoteAddressbar() + "/" + lLvi.Text
                lDownLR.m_sName = GetLastItemFromRemoteAddressbar() + "/" + lLvi.Text
                If InStr(lLvi.SubItems(4).Text, "d") > 0 Then
                    lDelRec.m_bIsDirectory = True
                    lDownLR.m_bIsDirectory = True
                Else
                    lDelRec.m_bIsDirectory = False
                    lDownLR.m_bIsDirectory = False
                End If
                ' An item is marked only if it is in neither the delete list nor the download
                ' list, so one path is never queued for both; items already queued keep their mark
                ' unchanged.
                If (Not IsRemoteDeleteItemPresent(lDelRec) And Not IsDownLoadItemPresent(lDownLR)) Then
                    AddToRemoteDelete(lDelRec)
                    lLvi.StateImageIndex = 2
                End If
            Next
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Mark_Delete"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Asks the user for a file extension filter for the remote pane, stores it and reloads the
    ''' listing with it applied.
    ''' </summary>
    Private Sub RemoteTB_Filter()
        Try
            Dim lFilter As New FileMask
            Dim lFilterText As String
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            With lFilter
                ' The stored mask holds the extension without its "*", so ".txt" is shown as
                ' "*.txt"; "*.*" is stored and shown as is.
                If sRemoteFileMask <> "*.*" Then
                    .txtExt.Text = ("*" & sRemoteFileMask)
                Else
                    .txtExt.Text = "*.*"
                End If

                ' The dialog's result is not checked, so the text the box holds when it closes is
                ' what gets used.
                lFilter.ShowDialog(Me)
                lFilterText = .txtExt.Text
            End With
            If lFilterText = "*.*" Then
                sRemoteFileMask = "*.*"
            Else
                ' Every "*" is removed: "*.log" is stored as ".log", and "*" alone becomes empty,
                ' which falls back to "*.*".
                lFilterText = lFilterText.Replace("*", "")
                sRemoteFileMask = lFilterText
                If sRemoteFileMask = "" Then sRemoteFileMask = "*.*"
            End If

            ' The combo handler reloads the current remote folder before the mask is applied to
            ' the new listing.
            cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
            ApplyRemoteFileMask()
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Filter"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Switches the remote list to large icons through the same handler as the context menu, then
    ''' brings the main menu's view checks into line with the list.
    ''' </summary>
    Private Sub RemoteTB_Views_Large()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            MnuLargeIcRem_Click(MnuLargeIcRem, New System.EventArgs)
            mainMenuViewUpdations(Me.lstFMRemote)
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Views_Large"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Same as the large icon handler, using the small icon menu handler.
    ''' </summary>
    Private Sub RemoteTB_Views_Small()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            mnuSmIcRem_Click(mnuSmIcRem, New System.EventArgs)
            mainMenuViewUpdations(Me.lstFMRemote)
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Views_Small"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Same as the large icon handler, using the list view menu handler.
    ''' </summary>
    Private Sub RemoteTB_Views_List()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            MnuLstRem_Click(MnuLstRem, New System.EventArgs)
            mainMenuViewUpdations(Me.lstFMRemote)
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Views_List"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Same as the large icon handler, using the details view menu handler, which shows the size,
    ''' date and mode columns the other handlers read.
    ''' </summary>
    Private Sub RemoteTB_Views_Details()
        Try
            If Cursor Is m_BusyCursor Then
                Exit Sub
            End If
            MnuDetRem_Click(MnuDetRem, New System.EventArgs)
            mainMenuViewUpdations(Me.lstFMRemote)
        Catch lExcp As System.Threading.ThreadAbortException
        Catch lExcp As System.Exception
            Dim lSendError As New frmSendError
            With lSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Views_Details"
                .ErrDescriptionForBug = lExcp.Message
                .Errn = -1
                .ErrStacktrace = lExcp.StackTrace
                .Errp = lExcp.Source
            End With

            lSendError.ShowDialog()
        End Try
    End Sub
#End Region
End Class
End Namespace
