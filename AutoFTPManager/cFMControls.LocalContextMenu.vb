' Context-menu and focus handlers for the local and remote file panes of cFMControls. The local
' right-click popup decides which menu items are enabled or visible. It goes through its checks in
' a fixed order, so a later check can overwrite an earlier one. Those checks use the selection,
' item mark state, clipboard contents, the "My Computer" pseudo-location and the state of
' m_oDirectTransferThread and m_threadDataTransfer. The Enter and heading-click handlers highlight
' one pane and set Back/Forward from that pane's own history lists. Create Folder and Rename set
' m_bRename and m_bIsNewFolder, then start an in-place label edit that BeforeLabelEdit marks as
' active through m_bEdit.
Option Strict Off
Option Explicit On

Imports System.IO

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control

#Region "Pvt Vars"

#End Region

#Region "Controls"

#End Region

#Region "Form Control events"
    ''' <summary>
    ''' Rebuilds the whole menu state every time it opens. Paste, Create Folder and Open With are
    ''' each assigned in several places, so the last assignment reached decides what the user sees.
    ''' </summary>
    Private Sub CMnuRtClicklvItemLoc_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLoc.Popup
        Try
            ' While m_bIsStartOfFilesPrev is set, nothing is recalculated and the menu keeps the
            ' states from its previous popup.
            If m_bIsStartOfFilesPrev Then Exit Sub
            ' A right-click on the local list while the remote pane has focus moves the highlight
            ' to the local side first.
            If bIsRemoteFocused Then
                HighLightLocal()
            End If
            ' Paste needs files on the clipboard and no running transfer. It can be switched off
            ' again further down for a selection during a transfer or for "My Computer".
            If areFilesPresentInClipboard() = True And Not IsAnyDataTransferOn() Then
                CMnuRtClicklvItemLocPaste.Enabled = True
            Else
                CMnuRtClicklvItemLocPaste.Enabled = False
            End If

            ' Properties and Rename act on exactly one item. Rename is also blocked while the
            ' direct transfer thread is Running or in WaitSleepJoin; a thread in any other state
            ' counts as idle here.
            If Me.lstFMLocal.SelectedItems.Count() = 1 Then
                Me.cmnuprops.Enabled = True
                Me.cmnuprops.Enabled = True

                If m_oDirectTransferThread IsNot Nothing Then
                    If m_oDirectTransferThread.ThreadState = Threading.ThreadState.WaitSleepJoin Or m_oDirectTransferThread.ThreadState = Threading.ThreadState.Running Then
                        Me.CMnuRtClicklvItemLocRename.Enabled = False
                    Else
                        Me.CMnuRtClicklvItemLocRename.Enabled = True
                    End If
                Else
                    Me.CMnuRtClicklvItemLocRename.Enabled = True
                End If
            Else
                Me.cmnuprops.Enabled = False
                Me.CMnuRtClicklvItemLocRename.Enabled = False
            End If
            ' With any selection, Copy and the main form's Edit menu follow the transfer state.
            ' During a transfer, Paste is forced off in both menus even if the clipboard check
            ' enabled it.
            If Me.lstFMLocal.SelectedItems.Count() > 0 Then
                'You cannot copy and paste files while data transfer is on.
                If IsAnyDataTransferOn() Then
                    Me.CMnuRtClicklvItemLocCopy.Enabled = False
                    g_oFrmMain.mnuEditCopy.Enabled = False
                    Me.CMnuRtClicklvItemLocPaste.Enabled = False
                    g_oFrmMain.mnuEditPaste.Enabled = False
                Else
                    Me.CMnuRtClicklvItemLocCopy.Enabled = True
                    g_oFrmMain.mnuEditCopy.Enabled = True
                End If
                Me.CMnuRtClicklvItemLocOpen.Enabled = True
                Me.cmnuLOpenWith.Enabled = True
                ' Open and Open With were just enabled, but a busy direct transfer thread turns
                ' them off together with Upload and Delete.
                If m_oDirectTransferThread Is Nothing Then
                    Me.cmnuUpload.Enabled = True
                    Me.cmnuDel.Enabled = True
                ElseIf m_oDirectTransferThread.ThreadState = Threading.ThreadState.WaitSleepJoin Or m_oDirectTransferThread.ThreadState = Threading.ThreadState.Running Then
                    Me.cmnuUpload.Enabled = False
                    Me.cmnuDel.Enabled = False
                    Me.CMnuRtClicklvItemLocOpen.Enabled = False
                    Me.cmnuLOpenWith.Enabled = False
                Else
                    Me.cmnuUpload.Enabled = True
                    Me.cmnuDel.Enabled = True
                End If

            Else
                Me.cmnuUpload.Enabled = False
                Me.cmnuDel.Enabled = False
                Me.CMnuRtClicklvItemLocCopy.Enabled = False
                Me.CMnuRtClicklvItemLocOpen.Enabled = False
                Me.cmnuLOpenWith.Enabled = False
            End If

            ' StateImageIndex above -1 means a selected item carries a mark image. This first pass
            ' enables Clear if at least one selected item is marked.
            Dim bIsAnyMarked As Boolean
            Dim sLstVw As ListViewItem

            bIsAnyMarked = False

            If Me.lstFMLocal.SelectedItems.Count > 0 Then
                For Each sLstVw In Me.lstFMLocal.SelectedItems
                    If sLstVw.StateImageIndex > -1 Then
                        bIsAnyMarked = True
                        Exit For
                    End If
                Next sLstVw
                Me.cmnuclearloc.Enabled = bIsAnyMarked
            Else
                Me.cmnuclearloc.Enabled = False
            End If

            ' The second pass is the inverse: Mark Delete and Mark Upload stay enabled only if
            ' none of the selected items is marked. For example, with two items selected and one
            ' marked, Clear is enabled and both mark items are disabled.
            bIsAnyMarked = True

            If Me.lstFMLocal.SelectedItems.Count > 0 Then
                For Each sLstVw In Me.lstFMLocal.SelectedItems
                    If sLstVw.StateImageIndex > -1 Then
                        bIsAnyMarked = False
                        Exit For
                    End If
                Next sLstVw
                Me.CMnuRtClicklvItemLocMarkDelete.Enabled = bIsAnyMarked
                Me.CMnuRtClicklvItemLocMarkUpload.Enabled = bIsAnyMarked
            Else
                Me.CMnuRtClicklvItemLocMarkDelete.Enabled = False
                Me.CMnuRtClicklvItemLocMarkUpload.Enabled = False
            End If


            ' Runs before the "My Computer" check below, so it can be called for that location
            ' too.
            If Me.CMnuRtClicklvItemLocMarkUpload.Enabled Then
                CheckLocalMarkVisibility(GetPathForList)
            End If

            If IsAnyDataTransferOn() Then
                Me.CMnuRtClicklvItemLocCreateFolder.Enabled = False
            Else
                Me.CMnuRtClicklvItemLocCreateFolder.Enabled = True
            End If

            ' "My Computer" is the pseudo-path of the top-level view, not a folder. Copying,
            ' pasting, renaming, creating and marking make no sense there, so all are disabled.
            If GetPathForList() = "My Computer" Then
                Me.CMnuRtClicklvItemLocCopy.Enabled = False
                Me.CMnuRtClicklvItemLocPaste.Enabled = False
                Me.CMnuRtClicklvItemLocRename.Enabled = False
                Me.CMnuRtClicklvItemLocCreateFolder.Enabled = False
                Me.cmnuUpload.Enabled = False
                Me.cmnuDel.Enabled = False
                Me.CMnuRtClicklvItemLocMarkDelete.Enabled = False
                Me.CMnuRtClicklvItemLocMarkUpload.Enabled = False
            End If

            ' With no item under the cursor, or with nothing selected, the menu offers view,
            ' compare-date and select-all commands instead of Open and Open With.
            If m_lvLocCurrentItem Is Nothing Then
                Me.cmnuviews.Visible = True
                Me.CMnuRtClicklvItemLocOpen.Visible = False
                Me.cmnuLOpenWith.Visible = False
                Me.CMnuRtClickItemlocCompDate.Visible = True
                Me.CMnuRtClickItemlocSelectAll.Visible = True
            Else
                If Me.lstFMLocal.SelectedItems.Count() <= 0 Then
                    Me.cmnuviews.Visible = True
                    Me.CMnuRtClicklvItemLocOpen.Visible = False
                    Me.cmnuLOpenWith.Visible = False
                    Me.CMnuRtClickItemlocCompDate.Visible = True
                    Me.CMnuRtClickItemlocSelectAll.Visible = True
                Else
                    Me.cmnuviews.Visible = False
                    Me.CMnuRtClicklvItemLocOpen.Visible = True
                    Me.cmnuLOpenWith.Visible = True
                    Me.CMnuRtClickItemlocCompDate.Visible = False
                    Me.CMnuRtClickItemlocSelectAll.Visible = False
                End If
            End If

            ' This last assignment decides Create Folder: it is enabled only when nothing is
            ' selected and the list shows a real path, as when right-clicking empty space in a
            ' folder.
            If Me.lstFMLocal.SelectedItems.Count() = 0 And GetPathForList() <> "My Computer" Then
                Me.CMnuRtClicklvItemLocCreateFolder.Enabled = True
            Else
                Me.CMnuRtClicklvItemLocCreateFolder.Enabled = False
            End If

            If GetPathForList() = "My Computer" Then
                Me.cmnuLOpenWith.Enabled = False
            End If
            ' Open With stays enabled only when the first selected item is not a directory. The
            ' Replace handles root paths: "C:\" & "\" & "Temp" gives "C:\\Temp", which becomes
            ' "C:\Temp". Only the first selected item is checked.
            If Not GetPathForList() = "My Computer" And Me.lstFMLocal.SelectedItems.Count() > 0 Then
                If Directory.Exists((GetPathForList() & "\" & lstFMLocal.SelectedItems(0).Text).Replace("\\", "\")) Then
                    Me.cmnuLOpenWith.Enabled = False
                Else
                    Me.cmnuLOpenWith.Enabled = True
                End If
            End If
            ' Brings the start-transfer control and the main form's menu and toolbar in line with
            ' the new state.
            ChangeStatusOfstartDataTransfer()
            g_oFrmMain.ChangeMenuAndToolBarButton()
            ChangeButtonOFStartDataTransfer()

            ' Compare-date items in both panes are disabled while either thread is busy. When both
            ' threads exist, the data-transfer block runs second and its result is what stays.
            If m_oDirectTransferThread IsNot Nothing Then
                If m_oDirectTransferThread.ThreadState = Threading.ThreadState.WaitSleepJoin Or m_oDirectTransferThread.ThreadState = Threading.ThreadState.Running Then
                    Me.CMnuRtClickItemlocCompDate.Enabled = False
                    Me.CMnuRtClickItemremCompDate.Enabled = False
                Else
                    Me.CMnuRtClickItemlocCompDate.Enabled = True
                    Me.CMnuRtClickItemremCompDate.Enabled = True
                End If
            End If
            If m_threadDataTransfer IsNot Nothing Then
                If m_threadDataTransfer.ThreadState = Threading.ThreadState.WaitSleepJoin Or m_threadDataTransfer.ThreadState = Threading.ThreadState.Running Then
                    Me.CMnuRtClickItemlocCompDate.Enabled = False
                    Me.CMnuRtClickItemremCompDate.Enabled = False
                Else
                    Me.CMnuRtClickItemlocCompDate.Enabled = True
                    Me.CMnuRtClickItemremCompDate.Enabled = True
                End If
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' ThreadAbortException is swallowed silently. Any other exception is shown modally in
            ' frmSendError with its message, stack trace and source.
            Dim oFrmSendError = New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuRtClicklvItemLoc_Popup"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Entering the local path combo highlights the local pane and sets Back/Forward from the local
    ''' history lists. A list that is Nothing and an empty list both disable the button.
    ''' </summary>
    Private Sub cmbLocal_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLocal.Enter
        Try
            HighLightLocal()
            If Not m_arLstLocalBack Is Nothing Then
                If m_arLstLocalBack.Count > 0 Then
                    EnableBack(True)
                Else
                    EnableBack(False)
                End If
            Else
                EnableBack(False)
            End If
            If Not m_arLstLocalForward Is Nothing Then
                If m_arLstLocalForward.Count > 0 Then
                    EnableForward(True)
                Else
                    EnableForward(False)
                End If
            Else
                EnableForward(False)
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmSendError = New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = ""
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the local handler, using the remote back and forward lists.
    ''' </summary>
    Private Sub cmbRemote_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRemote.Enter
        Try
            HighLightRemote()
            If Not sRemoteBackList Is Nothing Then
                If sRemoteBackList.Count > 0 Then
                    EnableBack(True)
                Else
                    EnableBack(False)
                End If
            Else
                EnableBack(False)
            End If
            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then
                    EnableForward(True)
                Else
                    EnableForward(False)
                End If
            Else
                EnableForward(False)
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmSendError = New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmbRemote_Enter"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same highlight and history-button logic as cmbLocal_Enter. After that, focus moves to the
    ''' local list so keyboard input goes there.
    ''' </summary>
    Private Sub lblLocalHeading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLocalHeading.Click
        Try
            HighLightLocal()
            If Not m_arLstLocalBack Is Nothing Then
                If m_arLstLocalBack.Count > 0 Then
                    EnableBack(True)
                Else
                    EnableBack(False)
                End If
            Else
                EnableBack(False)
            End If

            If Not m_arLstLocalForward Is Nothing Then
                If m_arLstLocalForward.Count > 0 Then
                    EnableForward(True)
                Else
                    EnableForward(False)
                End If
            Else
                EnableForward(False)
            End If
            lstFMLocal.Focus()
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmSendError = New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lblLocalHeading_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Remote counterpart of the local heading click; it ends by focusing the remote list.
    ''' </summary>
    Private Sub lblRemoteHeading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRemoteHeading.Click
        Try
            HighLightRemote()
            If Not sRemoteBackList Is Nothing Then
                If sRemoteBackList.Count > 0 Then
                    EnableBack(True)
                Else
                    EnableBack(False)
                End If
            Else
                EnableBack(False)
            End If
            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then
                    EnableForward(True)
                Else
                    EnableForward(False)
                End If
            Else
                EnableForward(False)
            End If
            lstFMRemote.Focus()
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmSendError = New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lblRemoteHeading_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Picks the menu item that matches the remote list's current view. A view not covered by a
    ''' Case, such as Tile, leaves every item unchanged.
    ''' </summary>
    Private Sub CMnuViewsRem_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuViewsRem.Popup

        Try
            Select Case lstFMRemote.View
                Case View.Details
                    Me.CMViewRemDet.RadioCheck = True
                Case View.LargeIcon
                    Me.CMViewRemLarge.RadioCheck = True
                Case View.List
                    Me.CMViewRemList.RadioCheck = True
                Case View.SmallIcon
                    Me.CMViewRemSmall.RadioCheck = True
            End Select
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception

            Dim oFrmSendError = New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuViewsRem_Popup"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Adds a placeholder item and puts it straight into edit mode. No directory is created here;
    ''' the user types the name in the label edit. m_bIsNewFolder and m_bRename tell this case apart
    ''' from a rename.
    ''' </summary>
    Private Sub CMnuRtClicklvItemLocCreateFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocCreateFolder.Click
        Try
            Dim oIcon As Icon
            Dim lItem As ListViewItem

            ' Refused with a message while any transfer runs, the same rule the popup uses to
            ' disable the item.
            If IsAnyDataTransferOn() Then
                modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.IDS_CANNOTRENAME, gfrm_main)
                Exit Sub
            End If

            m_bRename = False
            m_bIsNewFolder = True

            ' The sorter is removed while the item and its subitems are added and is restored
            ' before BeginEdit. LabelEdit must be True, because ListViewItem.BeginEdit throws when
            ' it is off.
            lstFMLocal.ListViewItemSorter = Nothing
            lstFMLocal.LabelEdit = True

            lItem = lstFMLocal.Items.Add("New Folder")

            ' One image is added to each list whatever the view, so the large and small lists keep
            ' the same count. For example, if both hold 10 images, the new item gets index 10 and
            ' both lists end with 11.
            If lstFMLocal.View = View.LargeIcon Then
                oIcon = modGetLocalIcon.getDirIcon(Application.UserAppDataPath, True)
                imlFMLocalLarge.Images.Add(oIcon)
                lItem.ImageIndex = imlFMLocalLarge.Images.Count - 1
                oIcon = modGetLocalIcon.getIcon(Application.UserAppDataPath)
                imlFMLocalSmall.Images.Add(oIcon.ToBitmap)
            Else
                oIcon = modGetLocalIcon.getDirIcon(Application.UserAppDataPath, False)
                imlFMLocalSmall.Images.Add(oIcon)
                lItem.ImageIndex = imlFMLocalSmall.Images.Count - 1
                oIcon = modGetLocalIcon.getDirIcon(Application.UserAppDataPath, True)
                imlFMLocalLarge.Images.Add(oIcon)
            End If
            ' Subitems fill the remaining columns in order: an empty size, the type text, the
            ' date, and "Folder".
            lItem.SubItems.Add("")
            lItem.SubItems.Add("File Folder")
            ' Now.Date carries no time of day, so the column shows the date at midnight.
            lItem.SubItems.Add(Now.Date.ToString)
            lItem.SubItems.Add("Folder")

            lstFMLocal.ListViewItemSorter = m_lstFMLocalSorter

            lItem.BeginEdit()
        Catch ex As Exception
            Dim oFrmSendError = New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuRtClicklvItemLocCreateFolder_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' During a transfer, label editing is switched off and nothing happens. Otherwise LabelEdit is
    ''' turned on, which BeginEdit requires.
    ''' </summary>
    Private Sub CMnuRtClicklvItemLocRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocRename.Click
        Try

            If IsAnyDataTransferOn() Then
                lstFMLocal.LabelEdit = False
                Exit Sub
            End If

            lstFMLocal.LabelEdit = True
            ' m_bEdit is set by BeforeLabelEdit. It prevents a second edit from starting while one
            ' is already open.
            If m_bEdit Then
                Exit Sub
            End If

            ' SelectedItems(0) relies on the popup enabling Rename only for exactly one selected
            ' item.
            m_bRename = True
            lstFMLocal.SelectedItems(0).BeginEdit()
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmSendError = New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuRtClicklvItemLocRename_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Runs as any local label edit begins, whether from Create Folder or Rename.
    ''' </summary>
    Private Sub lstFMLocal_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstFMLocal.BeforeLabelEdit
        Try
            m_bEdit = True

            ' Removes the File Delete menu's keyboard shortcut for the duration of the edit, so
            ' that keystroke reaches the edit box instead of the menu command.
            g_oFrmMain.mnuFileDelete.Shortcut = Shortcut.None
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = ""
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub
#End Region


End Class
End Namespace
