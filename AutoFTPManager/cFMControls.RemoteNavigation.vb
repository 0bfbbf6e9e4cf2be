' Drives the remote pane of the FTP file manager: switching its view, deciding which context-menu
' commands are usable, walking back and forward through visited folders, opening folders, and
' showing file properties. Navigation always ends by setting cmbRemote.SelectedIndex, and the
' SelectedIndexChanged handler does the real work: it reconnects with retries if needed, changes
' directory, fetches a listing into objDir and fills lstFMRemote. sRemoteBackList and
' sRemoteForwardList act as two stacks of paths that must be updated before the index changes. The
' flag bdropdownremote lets a caller make one index change that the handler skips instead of
' reloading. Unexpected errors are reported through frmSendError, and ThreadAbortException is
' swallowed.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Threading

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control
    ''' <summary>
    ''' Makes the Details entry the only checked view item in the remote context menu, then hands
    ''' off to the main-menu Details handler so both menus share one code path for changing the
    ''' view.
    ''' </summary>
    Private Sub CMViewRemDet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMViewRemDet.Click

        Try
            CMViewRemDet.Checked = True
            CMViewRemSmall.Checked = False
            CMViewRemLarge.Checked = False
            CMViewRemList.Checked = False
            ' Returns early when the list is already in Details view, so an unneeded re-layout is
            ' avoided while the check marks still get refreshed.
            If lstFMRemote.View = View.Details Then Exit Sub
            MnuDetRem_Click(MnuDetRem, New System.EventArgs)
        Catch tae As System.Threading.ThreadAbortException
            'Do nothing
        Catch exp As Exception
            ' Sends unexpected errors to the bug-report dialog with the form and routine names,
            ' message, stack trace and source; Errn is fixed at -1 because no numeric error code
            ' exists here.
            Dim objSendError As New frmSendError
            With objSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMViewRemDet_Click"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            objSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes every remote context-menu item's Enabled and Visible state each time the menu
    ''' opens, from the selection, the clipboard, and whether the direct-transfer or data-transfer
    ''' thread is busy. Later checks can overwrite earlier ones, so the order of the blocks decides
    ''' the final state.
    ''' </summary>
    Private Sub CMnuRtClicklvItemRem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRem.Popup

        Dim blnAllTimeStampCleared As Boolean
        Dim lvItem As ListViewItem
        Try
            ' While m_bIsStartOfFilesPrev is set, the menu keeps whatever state it already has.
            If m_bIsStartOfFilesPrev Then Exit Sub
            If bIsRemoteFocused = False Then Call HighLightRemote()
            ' Paste needs local files on the clipboard and no transfer in progress; the selection
            ' block below can still turn it off.
            If areLocalFilesPresentInClipboard() = True And Not IsAnyDataTransferOn() Then
                CMnuRtClicklvItemRemPaste.Enabled = True
            Else
                CMnuRtClicklvItemRemPaste.Enabled = False
            End If
            ' Properties and Rename only make sense for exactly one selected item.
            If lstFMRemote.SelectedItems.Count = 1 Then
                cmnupropsrem.Enabled = True
                cmnupropsrem.Enabled = True
                If Not m_oDirectTransferThread Is Nothing Then
                    ' The thread counts as busy when it is Running or blocked in WaitSleepJoin. In
                    ' any other state, such as Stopped or Unstarted, it is treated as idle and
                    ' Rename stays available.
                    If m_oDirectTransferThread.ThreadState = ThreadState.WaitSleepJoin Or _
                        m_oDirectTransferThread.ThreadState = ThreadState.Running Then
                        CMnuRtClicklvItemRemRename.Enabled = False
                    Else
                        CMnuRtClicklvItemRemRename.Enabled = True
                    End If
                Else
                    CMnuRtClicklvItemRemRename.Enabled = True
                End If
            Else
                cmnupropsrem.Enabled = False
                CMnuRtClicklvItemRemRename.Enabled = False
            End If
            If lstFMRemote.SelectedItems.Count > 0 Then
                ' A running transfer disables Copy and Paste both here and on the main form's Edit
                ' menu, so the two menus stay in step.
                If IsAnyDataTransferOn() = True Then
                    CMnuRtClicklvItemRemCopy.Enabled = False
                    g_oFrmMain.mnuEditCopy.Enabled = False
                    CMnuRtClicklvItemRemPaste.Enabled = False
                    g_oFrmMain.mnuEditPaste.Enabled = False
                Else
                    CMnuRtClicklvItemRemCopy.Enabled = True
                    g_oFrmMain.mnuEditCopy.Enabled = True
                End If
                ' With no direct-transfer thread ever created, download, delete, open and
                ' open-with are allowed. Otherwise they are allowed only when that thread is idle.
                If m_oDirectTransferThread Is Nothing Then
                    cmnudownload.Enabled = True
                    cmnudelrem.Enabled = True
                    CMnuRtClicklvItemRemOpen.Enabled = True
                    cmnuROpenWith.Enabled = True
                Else
                    If m_oDirectTransferThread.ThreadState = ThreadState.WaitSleepJoin Or _
                        m_oDirectTransferThread.ThreadState = ThreadState.Running Then
                        cmnudownload.Enabled = False
                        cmnudelrem.Enabled = False
                        CMnuRtClicklvItemRemOpen.Enabled = False
                        cmnuROpenWith.Enabled = False
                    Else
                        cmnudownload.Enabled = True
                        cmnudelrem.Enabled = True
                        CMnuRtClicklvItemRemOpen.Enabled = True
                        cmnuROpenWith.Enabled = True
                    End If
                End If

            Else
                cmnudownload.Enabled = False
                cmnudelrem.Enabled = False
                CMnuRtClicklvItemRemCopy.Enabled = False
                CMnuRtClicklvItemRemOpen.Enabled = False
                cmnuROpenWith.Enabled = False
            End If
            ' Despite its name, in this first pass the flag means that at least one selected item
            ' carries a state image (StateImageIndex > 0). Clear is enabled only then. For
            ' example, with three items selected and one at index 1, Clear is enabled.
            blnAllTimeStampCleared = False
            If lstFMRemote.SelectedItems.Count > 0 Then
                For Each lvItem In Me.lstFMRemote.SelectedItems
                    If lvItem.StateImageIndex > 0 Then
                        blnAllTimeStampCleared = True
                        Exit For
                    End If
                Next
                cMnuclearrem.Enabled = blnAllTimeStampCleared
            Else
                cMnuclearrem.Enabled = blnAllTimeStampCleared
            End If
            ' Second pass with the opposite meaning: the mark-for-delete and mark-for-download
            ' items are enabled only when no selected item has a state image. In the three-item
            ' example above they are disabled.
            blnAllTimeStampCleared = True
            If lstFMRemote.SelectedItems.Count > 0 Then
                For Each lvItem In Me.lstFMRemote.SelectedItems
                    If lvItem.StateImageIndex > 0 Then
                        blnAllTimeStampCleared = False
                        Exit For
                    End If
                Next
                CMnuRtClicklvItemRemMarkDelete.Enabled = blnAllTimeStampCleared
                CMnuRtClicklvItemRemMarkDownLoad.Enabled = blnAllTimeStampCleared
            Else
                CMnuRtClicklvItemRemMarkDelete.Enabled = False
                CMnuRtClicklvItemRemMarkDownLoad.Enabled = False
            End If
            ' The result of this transfer check is replaced by the selection-count check a few
            ' lines below, which sets the final Create Folder state.
            If Me.IsAnyDataTransferOn Then
                CMnuRtClicklvItemRemCreateFolder.Enabled = False
            Else
                CMnuRtClicklvItemRemCreateFolder.Enabled = True
            End If

            ' The menu shows two layouts. With nothing selected it offers views, compare-date and
            ' select-all. With a selection it offers open and open-with in their place.
            If m_lvRemCurrentItem Is Nothing Or lstFMRemote.SelectedItems.Count = 0 Then
                CmnuRemViews.Visible = True
                CMnuRtClicklvItemRemOpen.Visible = False
                cmnuROpenWith.Visible = False
                CMnuRtClickItemremCompDate.Visible = True
                CMnuRtClickItemremSelectAll.Visible = True
            Else
                CmnuRemViews.Visible = False
                CMnuRtClicklvItemRemOpen.Visible = True
                cmnuROpenWith.Visible = True
                CMnuRtClickItemremCompDate.Visible = False
                CMnuRtClickItemremSelectAll.Visible = False
            End If
            If lstFMRemote.SelectedItems.Count = 0 Then
                CMnuRtClicklvItemRemCreateFolder.Enabled = True
            Else
                CMnuRtClicklvItemRemCreateFolder.Enabled = False
            End If
            If lstFMRemote.SelectedItems.Count > 0 Then
                ' SubItems(4) holds the permission string, as PropertiesRemote also reads it. A
                ' leading "d" or "l" marks a directory or link, and Open With is turned off for
                ' those.
                If lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("d") Or lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("l") Then
                    cmnuROpenWith.Enabled = False
                End If
            End If
            Me.ChangeStatusOfstartDataTransfer()
            ' Compare-date depends on both transfer threads. The data-transfer check runs second,
            ' so when both threads exist its state decides. If neither thread exists, the items
            ' keep their previous state.
            If Not m_oDirectTransferThread Is Nothing Then
                If m_oDirectTransferThread.ThreadState = ThreadState.WaitSleepJoin Or _
                m_oDirectTransferThread.ThreadState = ThreadState.Running Then
                    CMnuRtClickItemlocCompDate.Enabled = False
                    CMnuRtClickItemremCompDate.Enabled = False
                Else
                    CMnuRtClickItemlocCompDate.Enabled = True
                    CMnuRtClickItemremCompDate.Enabled = True
                End If
            End If
            If Not m_threadDataTransfer Is Nothing Then
                If m_threadDataTransfer.ThreadState = ThreadState.WaitSleepJoin Or _
                m_threadDataTransfer.ThreadState = ThreadState.Running Then
                    CMnuRtClickItemlocCompDate.Enabled = False
                    CMnuRtClickItemremCompDate.Enabled = False
                Else
                    CMnuRtClickItemlocCompDate.Enabled = True
                    CMnuRtClickItemremCompDate.Enabled = True
                End If
            End If
        Catch tae As System.Threading.ThreadAbortException
            'Do nothing
        Catch exp As Exception
            Dim objSendError As New frmSendError
            With objSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuRtClicklvItemRem_Popup"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            objSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a path onto the back-history stack and creates the list on first use.
    ''' </summary>
    Private Function AddToRemoteBackList(ByVal sRemotePath As String)
        If sRemoteBackList Is Nothing Then
            sRemoteBackList = New ArrayList()
        End If
        sRemoteBackList.Add(sRemotePath)
    End Function
    ''' <summary>
    ''' Pops the newest back entry. The list must not be empty; ShowRemoteBackFolder checks Count
    ''' &gt; 0 before calling this.
    ''' </summary>
    Private Function RemoveLastFromRemoteBackList()
        If sRemoteBackList Is Nothing Then Exit Function
        sRemoteBackList.RemoveAt(sRemoteBackList.Count - 1)
    End Function
    ''' <summary>
    ''' Pushes a path onto the forward-history stack and creates the list on first use.
    ''' </summary>
    Private Function AddToRemoteForwardList(ByVal sRemotePath As String)

        If sRemoteForwardList Is Nothing Then
            sRemoteForwardList = New ArrayList()
        End If
        sRemoteForwardList.Add(sRemotePath)

    End Function
    ''' <summary>
    ''' Pops the newest forward entry. As with the back list, the caller must already have checked
    ''' that an entry exists.
    ''' </summary>
    Private Sub RemoveLastFromRemoteForwardList()
        If sRemoteForwardList Is Nothing Then Exit Sub
        sRemoteForwardList.RemoveAt(sRemoteForwardList.Count - 1)
    End Sub

    ''' <summary>
    ''' Goes one step back. The current address-bar path is pushed onto the forward stack, and the
    ''' top back entry is popped and selected in cmbRemote, which triggers the listing reload. For
    ''' example, with back = ["/", "/pub"] and current "/pub/x", forward gains "/pub/x", "/pub" is
    ''' selected, and back becomes ["/"].
    ''' </summary>
    Private Sub ShowRemoteBackFolder()
        Dim index As Integer
        Dim sRemotePathTemp As String
        ' If there is no back history, only the Forward button state changes and nothing else
        ' happens.
        If Not sRemoteBackList Is Nothing Then
            If sRemoteBackList.Count > 0 Then
                AddToRemoteForwardList(GetLastItemFromRemoteAddressbar())
                EnableForward(True)
            Else
                EnableForward(False)
                Exit Sub
            End If
        Else
            EnableForward(False)
            Exit Sub
        End If
        sRemotePathTemp = CStr(sRemoteBackList.Item(sRemoteBackList.Count - 1))
        ' If the target path is no longer in the combo, it is added again so a valid index can be
        ' selected.
        index = cmbRemote.FindStringExact(sRemotePathTemp)
        If index < 0 Then
            index = AddToRemoteAddressBar(-1, sRemotePathTemp)
        End If
        ' The pop has to happen before SelectedIndex is set, because setting it runs the change
        ' handler synchronously and the stack must already be in its final state by then.
        RemoveLastFromRemoteBackList()
        cmbRemote.SelectedIndex = index
    End Sub
    ''' <summary>
    ''' Mirror of ShowRemoteBackFolder. The current path goes onto the back stack, and the top
    ''' forward entry is popped and selected in the combo.
    ''' </summary>
    Private Sub ShowRemoteForwardFolder()
        Dim index As Integer
        Dim sRemotePathTemp As String
        If Not sRemoteForwardList Is Nothing Then
            If sRemoteForwardList.Count > 0 Then
                AddToRemoteBackList(GetLastItemFromRemoteAddressbar())
                EnableBack(True)
            Else
                EnableBack(False)
                Exit Sub
            End If
        Else
            EnableBack(False)
            Exit Sub
        End If

        sRemotePathTemp = CStr(sRemoteForwardList.Item(sRemoteForwardList.Count - 1))
        index = cmbRemote.FindStringExact(sRemotePathTemp)
        If index < 0 Then
            index = AddToRemoteAddressBar(-1, sRemotePathTemp)
        End If
        RemoveLastFromRemoteForwardList()
        cmbRemote.SelectedIndex = index
    End Sub
    Private Sub RemoteTbRemote_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        Dim selitem As ListViewItem

        Dim oDelete As AutoFTPManager.AFMProfileFunctions.modProfile.udtDeleteRec
        Dim odownload As AutoFTPManager.AFMProfileFunctions.modProfile.udtDownLoadRec
    End Sub

    ''' <summary>
    ''' Opens a double-clicked remote folder or link. It reconnects first if needed, records
    ''' history, appends the new path to the address combo and selects it; the combo's change
    ''' handler then does the listing.
    ''' </summary>
    Private Sub lstFMRemote_DoubleClick(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles lstFMRemote.DoubleClick
        Try
            Dim iLastItem As Integer
            Dim sFolderPath As String

            Dim sFolderName As String
            If selitem Is Nothing Then Exit Sub
            ' The busy cursor shows that a listing is still being loaded, and a second navigation
            ' would overlap it.
            If lstFMRemote.Items.Count = 0 Or Me.Cursor Is m_BusyCursor Then Exit Sub
            If objFTP.IsConnected = False Then
                Dim intcounter As Short
                Dim error_login_retries As Boolean
                Dim ConnectSuccess As Boolean
                Dim strErrMsg As String
                intcounter = 0
                error_login_retries = True
                ConnectSuccess = False
                ' Retries the connection only while the error has the code the code treats as a
                ' login failure, and at most m_iLoginRetries times. With m_iLoginRetries = 3,
                ' attempts 1 and 2 fail and retry, and after attempt 3 the test 3 > 2 ends the
                ' loop. Any other FTP error stops at once.
                While error_login_retries

                    Try

                        intcounter = CType(intcounter + 1s, Short)
                        ConnectToServer()
                        ConnectSuccess = True
                        error_login_retries = False

                    Catch excptn As FtpException
                        If excptn.m_nNumber <> -CType(&H80041611, Long) Then 'checks whether a login error has occured
                            error_login_retries = False
                        Else
                            If intcounter > (objProf.m_iLoginRetries - 1s) Then
                                error_login_retries = False
                            Else
                                error_login_retries = True
                            End If
                        End If
                        strErrMsg = excptn.Message

                    End Try

                End While
                If ConnectSuccess = False Then
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_N_CONNECTED_MSG, strErrMsg, gfrm_main)
                    Exit Sub
                End If
            End If

            ' A new navigation throws away the forward history, like a browser, and the current
            ' folder goes onto the back stack.
            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then sRemoteForwardList.Clear()
                EnableForward(False)
            End If
            AddToRemoteBackList(GetLastItemFromRemoteAddressbar())
            EnableBack(True)
            If lstFMRemote.SelectedItems.Count > 0 Then
                ' State image 2 stops navigation into the item. State image 1 sets
                ' bIsRemoteFolderSelected, which the trailing comments tie to the resume and
                ' delete lists.
                If lstFMRemote.SelectedItems(0).StateImageIndex = 2 Then
                    Exit Sub
                ElseIf lstFMRemote.SelectedItems(0).StateImageIndex = 1 Then
                    bIsRemoteFolderSelected = True ' folder in resume list
                Else
                    bIsRemoteFolderSelected = False ' folder in del list
                End If
            End If

            If checkfordir(selitem) Or IsLinkItem(selitem) = True Then
                iLastItem = cmbRemote.Items.Count - 1
                ' Clearing bdropdownremote makes sure the SelectedIndex change below actually
                ' reloads the listing rather than being skipped.
                bdropdownremote = False
                ' Joins the child name to the last combo entry without doubling the root slash:
                ' "/" plus "pub" gives "/pub", and "/pub" plus "docs" gives "/pub/docs".
                If GetLastItemFromRemoteAddressbar() = "/" Then
                    sFolderPath = GetFolderNameFromIndex(iLastItem) & selitem.Text
                Else
                    sFolderPath = GetFolderNameFromIndex(iLastItem) & "/" & selitem.Text
                End If
                AddToRemoteAddressBar(iLastItem + 1, sFolderPath)
                cmbRemote.SelectedIndex = iLastItem + 1
                ' After the new entry is selected, any entry just past it is removed, so the combo
                ' ends at the current folder.
                If cmbRemote.Items.Count > (cmbRemote.SelectedIndex + 1) Then cmbRemote.Items.RemoveAt(cmbRemote.SelectedIndex + 1)
                If bIsRemoteFocused Then
                    If selitem Is Nothing Then
                        If GetLastItemFromRemoteAddressbar() <> "/" Then
                            sFolderName = GetLastItemFromRemoteAddressbar()
                            sFolderName = sFolderName.Substring(sFolderName.LastIndexOf("/") + 1)
                        End If
                    Else
                        sFolderName = selitem.Text
                    End If
                    ' When the remote pane has focus, the opened folder's name is passed on so a
                    ' local folder with the same name can be matched.
                    checkForSameLocalFolder(sFolderName)
                End If

            ElseIf IsLinkItem(selitem) = False Then

                Exit Sub
            End If
            ' In Details view the method ends here, so ApplyRemoteFileMask and the reset of
            ' bIsRemoteFolderSelected run only in the other views.
            If lstFMRemote.View = View.Details Then  'optiomization of remote itemsortdefault
                Exit Sub
            End If
            ApplyRemoteFileMask()
            bIsRemoteFolderSelected = False
        Catch exp As Exception
            Dim objSendError As New frmSendError
            With objSendError
                .FormNameForBug = "FrmFilesPrev"
                .SubroutineNameForBug = "lvRemote_DoubleClick"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            objSendError.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Loads the folder now shown in the address combo into lstFMRemote. The "loading" label and
    ''' busy cursor stay up for the whole operation and are cleared on every exit path.
    ''' </summary>
    Private Sub cmbRemote_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRemote.SelectedIndexChanged
        Call m_llblRemoteListHide.Show()
        If cmbRemote.Items.Count = 0 Then
            Call m_llblRemoteListHide.Hide()
            Exit Sub
        End If
        ' When bdropdownremote is set, this change was made on purpose without a reload; the flag
        ' is reset so it only suppresses one change.
        If Not bdropdownremote Then
            Try
                Dim strNewdir As String
                Dim sdircheck As String
                Dim strErrMsg As String
                Dim filenumber As Short
                Dim error_login_retries As Boolean
                Dim ConnectSuccess As Boolean
                Me.Cursor = m_BusyCursor
                cmnudownload.Enabled = False
                cmnudelrem.Enabled = False
                cMnuclearrem.Enabled = False
                ' An entry with no "/" is a bare folder name, so the previous combo entry is put
                ' in front of it. For example, a previous entry "/pub" and a last entry "docs"
                ' give "/pub/docs".
                If InStr(GetLastItemFromRemoteAddressbar, "/") = 0 Then
                    strNewdir = GetFolderNameFromIndex(Me.cmbRemote.SelectedIndex - 1) & "/" & GetLastItemFromRemoteAddressbar()
                Else
                    strNewdir = GetLastItemFromRemoteAddressbar()
                End If
                ' With the cache enabled, the connect, change-directory and listing steps are
                ' skipped, and only the tidy-up at restquick runs on the listing already shown.
                If bSouldUseCache = True Then GoTo restquick
                If objFTP.IsConnected = False Then
                    filenumber = 0
                    error_login_retries = True
                    ConnectSuccess = False
                    ' Same login retry rule as in the double-click handler, with filenumber
                    ' counting the attempts. Here the message text is kept only for the login
                    ' error code.
                    While error_login_retries

                        Try

                            filenumber = CType(filenumber + 1s, Short)
                            Me.ConnectToServer()
                            ConnectSuccess = True
                            error_login_retries = False

                        Catch excptn As FtpException
                            If excptn.m_nNumber <> -CType(&H80041611, Long) Then 'checks whether a login error has occured
                                error_login_retries = False
                            Else
                                If filenumber > (objProf.m_iLoginRetries - 1s) Then
                                    error_login_retries = False
                                Else
                                    error_login_retries = True
                                End If
                                strErrMsg = excptn.Message
                            End If

                        End Try

                    End While
                    If ConnectSuccess = False Then

                        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_N_CONNECTED_MSG, strErrMsg, gfrm_main)
                        Me.m_llblRemoteListHide.Hide()
                        Me.Cursor = m_NormalCursor
                        Exit Sub
                    End If
                End If

                ' If the server is already in this directory and neither bshowremote nor
                ' bRefreshRemoteListing asks for fresh data, the list is rebuilt from the stored
                ' objDir without contacting the server.
                If GetLastItemFromRemoteAddressbar.Trim = objFTP.GetFTPCurrentDirectory Then
                    If bshowremote = False And bRefreshRemoteListing = False Then
                        If lstFMRemote.View = View.Details Then
                            'Since the toolbarbutton is the representative of view, we sort in the bigicons clicked
                            lstFMRemote.ListViewItemSorter = Nothing
                            modRemoteFolder.showRemoteFolder(objDir, strNewdir, lstFMRemote, m_imlRemoteLargeList, m_hashFMTblImg, True)
                            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                        Else
                            'Since the toolbarbutton is the representative of view, we sort in the bigicons clicked
                            lstFMRemote.ListViewItemSorter = Nothing
                            modRemoteFolder.showRemoteFolder(objDir, strNewdir, lstFMRemote, m_imlRemoteList, m_hashFMTblImg, False)
                            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                        End If
                    Else
                        Try
                            ' Errors while clearing are ignored so that a failure there cannot
                            ' stop the reload.
                            If lstFMRemote.Items.Count > 0 Then lstFMRemote.Items.Clear()
                        Catch excptn As Exception
                        End Try
                        filenumber = 0
                        error_login_retries = True
                        ConnectSuccess = False
                        ' Changing directory and listing are retried as a pair on any
                        ' FtpException, up to m_iLoginRetries attempts, and the last message is
                        ' shown if every attempt fails.
                        While error_login_retries
                            Try
                                filenumber = CType(filenumber + 1s, Short)
                                objFTP.FTPChangeDirectory(strNewdir)
                                ' objDir is shared state. Later cache-based redraws in this
                                ' handler reuse it.
                                objDir = objFTP.GetDirectoryListing("")
                                ConnectSuccess = True
                                error_login_retries = False
                            Catch excptn As FtpException
                                If filenumber > (objProf.m_iLoginRetries - 1s) Then
                                    error_login_retries = False
                                Else
                                    error_login_retries = True
                                End If
                                strErrMsg = excptn.Message
                            End Try
                        End While
                        If ConnectSuccess = False Then
                            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_N_CONNECTED_MSG, strErrMsg, gfrm_main)
                            Me.m_llblRemoteListHide.Hide()
                            Me.Cursor = m_NormalCursor
                            Exit Sub
                        End If

                        If lstFMRemote.View = View.Details Then
                            'Since the toolbarbutton is the representative of view, we sort in the bigicons clicked
                            lstFMRemote.ListViewItemSorter = Nothing
                            modRemoteFolder.showRemoteFolder(objDir, strNewdir, lstFMRemote, m_imlRemoteLargeList, m_hashFMTblImg, True)
                            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                        Else
                            'Since the toolbarbutton is the representative of view, we sort in the bigicons clicked
                            lstFMRemote.ListViewItemSorter = Nothing
                            modRemoteFolder.showRemoteFolder(objDir, strNewdir, lstFMRemote, m_imlRemoteList, m_hashFMTblImg, False)
                            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                        End If

                        Me.ApplyRemoteFileMask()
                        ' Clearing bshowremote means that a later selection of this same folder
                        ' can use the stored listing.
                        bshowremote = False
                    End If
                Else

                    ' The server is in a different directory, so a fresh change-directory and
                    ' listing always happen here, with the same retry rule as above.
                    Try
                        If lstFMRemote.Items.Count > 0 Then lstFMRemote.Items.Clear()
                    Catch excptn As Exception
                    End Try
                    filenumber = 0
                    error_login_retries = True
                    ConnectSuccess = False
                    While error_login_retries

                        Try

                            filenumber = CType(filenumber + 1s, Short)
                            objFTP.FTPChangeDirectory(strNewdir)
                            objDir = objFTP.GetDirectoryListing("")
                            ConnectSuccess = True
                            error_login_retries = False

                        Catch excptn As FtpException
                            If filenumber > (objProf.m_iLoginRetries - 1s) Then
                                error_login_retries = False
                            Else
                                error_login_retries = True
                            End If
                            strErrMsg = excptn.Message

                        End Try

                    End While
                    If ConnectSuccess = False Then
                        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_N_CONNECTED_MSG, strErrMsg, gfrm_main)
                        Me.m_llblRemoteListHide.Hide()
                        Me.Cursor = m_NormalCursor
                        Exit Sub
                    End If

                    If lstFMRemote.View = View.Details Then
                        'Since the toolbarbutton is the representative of view, we sort in the bigicons clicked
                        lstFMRemote.ListViewItemSorter = Nothing
                        modRemoteFolder.showRemoteFolder(objDir, strNewdir, lstFMRemote, m_imlRemoteLargeList, m_hashFMTblImg, True)
                        lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                    Else
                        'Since the toolbarbutton is the representative of view, we sort in the bigicons clicked
                        lstFMRemote.ListViewItemSorter = Nothing
                        modRemoteFolder.showRemoteFolder(objDir, strNewdir, lstFMRemote, m_imlRemoteList, m_hashFMTblImg, False)
                        lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                    End If

                    Me.ApplyRemoteFileMask()
                    bshowremote = False


                End If
' Every successful path, including the cache shortcut, ends here. It prunes the combo's sub-folder
' entries, disables the selection-only menu items because the selection is now gone, and reapplies
' the remote selection.
restquick:
                RemoveSubFolders(cmbRemote)
                cmnudownload.Enabled = False
                cmnudelrem.Enabled = False
                cMnuclearrem.Enabled = False
                Call Me.SelectRemoteItems()
                Call m_llblRemoteListHide.Hide()
                Me.Cursor = m_NormalCursor
            Catch excp As FtpException
                Me.m_llblRemoteListHide.Hide()
                If Me.bIsFMAborted Then Exit Sub
                Try : lstFMRemote.Items.Clear() : Catch exp As Exception : End Try
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.REMOTE_FOLDER_NOT_FOUND_MSG, excp.Message, gfrm_main)
                Me.Cursor = m_NormalCursor
                Exit Sub
            Catch tae As System.Threading.ThreadAbortException
                Me.m_llblRemoteListHide.Hide()
                Me.Cursor = m_NormalCursor
            Catch exp As Exception
                Me.m_llblRemoteListHide.Hide()
                If Me.bIsFMAborted Then Exit Sub
                ' Errors from controls that were already disposed, which happens when the form
                ' closes during a load, are dropped without a report.
                If exp.Message.ToLower.IndexOf("cannot access a disposed object named") <> -1 Then Exit Sub
                Dim objSendError As New frmSendError
                With objSendError
                    .FormNameForBug = "FrmFilesPrev"
                    .SubroutineNameForBug = "cmbRemote_SelectedIndexChanged"
                    .ErrDescriptionForBug = exp.Message
                    .Errn = -1
                    .ErrStacktrace = exp.StackTrace
                    .Errp = exp.Source
                End With
                objSendError.ShowDialog()
            End Try
        Else
            bdropdownremote = False
        End If
    End Sub
    ''' <summary>
    ''' Opens the properties dialog for a single selected remote item, using only the values already
    ''' in its list row, with no server call. Multiple selections do nothing.
    ''' </summary>
    Private Sub PropertiesRemote()
        Try
            Dim lastmod As String
            Dim permissions As String
            Dim filesize As String
            Dim oFileProp As frmFileProps
            Dim strDate() As String
            Dim str_date As String
            If lstFMRemote.SelectedItems.Count = 0 Then
                ShowMsgBox(AFM_Message.AFM_Messages.FILE_NOT_SELECTED, gfrm_main)
                Exit Sub
            End If
            If lstFMRemote.SelectedItems.Count > 0 Then
                If lstFMRemote.SelectedItems(0).Text.Trim = "" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.FILE_NOT_SELECTED, gfrm_main)
                    Exit Sub
                End If
            End If

            If lstFMRemote.SelectedItems.Count = 1 Then
                ' Column layout used here: 1 is the size, 3 is the last-modified text, and 4 is
                ' the permission string.
                permissions = lstFMRemote.SelectedItems(0).SubItems(4).Text
                filesize = lstFMRemote.SelectedItems(0).SubItems(1).Text
                lastmod = lstFMRemote.SelectedItems(0).SubItems(3).Text
                ' The modified text is split on spaces. The first three tokens form the date and
                ' the fourth is the time, so "A B C D" gives the date "A B C" and the time "D".
                ' Fewer than four tokens raise an exception that the general handler reports.
                strDate = lastmod.Split(New Char() {" "c})
                str_date = strDate(0) & " " & strDate(1) & " " & strDate(2)
                Dim str_time As String = strDate(3)
                ' Any "d" in the permission string makes the item be shown as a directory (third
                ' argument True). The four values are passed as one "*"-separated string:
                ' permissions*date*time*size.
                If InStr(permissions, "d") > 0 Then
                    oFileProp = New frmFileProps(GetLastItemFromRemoteAddressbar() & "/" & lstFMRemote.SelectedItems(0).Text, False, True, permissions & "*" & str_date & "*" & str_time & "*" & filesize)
                    oFileProp.ShowDialog(gfrm_main)
                Else
                    oFileProp = New frmFileProps(GetLastItemFromRemoteAddressbar() & "/" & lstFMRemote.SelectedItems(0).Text, False, False, permissions & "*" & str_date & "*" & str_time & "*" & filesize)
                    oFileProp.ShowDialog(gfrm_main)

                End If
            End If
        Catch tae As System.Threading.ThreadAbortException
            'Do nothing
        Catch exp As Exception
            Dim objSendError As New frmSendError
            With objSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "PropertiesRemote"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            objSendError.ShowDialog()
        End Try
    End Sub



    ''' <summary>
    ''' Checks by m_sName only whether a download record is already in oDirectDownloadList, using a
    ''' linear scan over the array's bounds. A list that was never created counts as empty and
    ''' returns False.
    ''' </summary>
    Private Function IsDirectDownLoadItemPresent(ByVal oDownloadRec As AutoFTPManager.AFMProfileFunctions.modProfile.udtDownLoadRec) As Boolean
        Dim ix As Integer
        If oDirectDownloadList Is Nothing Then
            IsDirectDownLoadItemPresent = False
        Else
            For ix = LBound(oDirectDownloadList) To UBound(oDirectDownloadList)
                If oDirectDownloadList(ix).m_sName = oDownloadRec.m_sName Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function
End Class
End Namespace
