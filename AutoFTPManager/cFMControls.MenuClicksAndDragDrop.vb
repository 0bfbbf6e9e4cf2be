' Handles the menu clicks, label edits and drag-and-drop events of the file manager control's
' local and remote list views, and turns them into calls on the class's marking, transfer, rename
' and folder-creation routines. Most menu handlers pass straight through to those routines and
' then call ChangeButtonOFStartDataTransfer, while the view items keep a radio-style check state
' on lstFMLocal. Remote renames and folder creation run as a pair of label-edit events that share
' the flags bIsFolderCreation and bIsRemoteLabelEditUnderWay and the fields sBeforeEditName and
' sAfterEditName; they switch the list sorter off for the edit and put m_lstFMRemoteSorter back
' afterwards. Drags carry either a custom marker format or a standard file-drop list, and the
' ItemDrag and DragDrop handlers do nothing while bIsDataTransferUnderWay is set. Handlers with a
' Try block swallow thread aborts and show any other error in the frmSendError dialog.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.Data.SqlClient


Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control


#Region "FileManagerClicks"
    ''' <summary>
    ''' Marks the selected local items for upload, then calls ChangeButtonOFStartDataTransfer, as
    ''' each marking handler here does after changing the marks.
    ''' </summary>
    Private Sub CMnuRtClicklvItemLocMarkUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocMarkUpload.Click

        Call LocalTB_Mark_UpLoad()
        Call ChangeButtonOFStartDataTransfer()

    End Sub

    Private Sub CMnuRtClicklvItemLocMarkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocMarkDelete.Click

        Call LocalTB_Mark_Delete()
        Call ChangeButtonOFStartDataTransfer()

    End Sub
    ''' <summary>
    ''' The local and remote refresh items both pass the same ftpControlsCommands.fourtenth value to
    ''' FileManagerToolBarClick, so they share the toolbar's handling of that command.
    ''' </summary>
    Private Sub cmnuLRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuLRefresh.Click

        Call FileManagerToolBarClick(modControlsDecl.ftpControlsCommands.fourtenth)

    End Sub
#Region "Local Menu Item Popup Menu clicks"

    ''' <summary>
    ''' The four view items act as a radio group: each handler unchecks the other three, checks
    ''' itself, switches lstFMLocal.View and then calls mainMenuViewUpdations with the list.
    ''' </summary>
    Private Sub cmnularge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnularge.Click
        Try
            cmnularge.RadioCheck = True
            cmnusmall.Checked = False
            cmnulist.Checked = False
            cmnudetails.Checked = False
            cmnularge.Checked = True
            ' Only the large-icon handler attaches an image list, so imlFMLocalLarge is in place
            ' before the view switches to LargeIcon.
            lstFMLocal.LargeImageList = imlFMLocalLarge
            lstFMLocal.View = View.LargeIcon
            Call mainMenuViewUpdations(lstFMLocal)
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            ' A ThreadAbortException is swallowed silently by the catch above, so aborting a
            ' worker thread shows no dialog. Any other exception opens frmSendError modally with
            ' the class name, the routine name, the message, -1, the stack trace and the source.
            ' The other handlers with a Try block repeat this pattern.
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmnularge_Click"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the large-icon handler, this one assigns no image list, so the small view uses
    ''' whatever image list the local list already has.
    ''' </summary>
    Private Sub cmnusmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnusmall.Click
        Try
            cmnusmall.RadioCheck = True
            cmnularge.Checked = False
            cmnusmall.Checked = False
            cmnulist.Checked = False
            cmnudetails.Checked = False
            cmnusmall.Checked = True
            lstFMLocal.View = View.SmallIcon
            Call mainMenuViewUpdations(lstFMLocal)
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmnusmall_Click"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub

    Private Sub cmnulist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnulist.Click
        Try
            cmnulist.RadioCheck = True
            cmnularge.Checked = False
            cmnusmall.Checked = False
            cmnudetails.Checked = False
            cmnulist.Checked = True
            lstFMLocal.View = View.List
            Call mainMenuViewUpdations(lstFMLocal)
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmnulist_Click"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With

            oFrmErrorReport.ShowDialog()
        End Try
    End Sub

    Private Sub cmnudetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnudetails.Click
        Try
            cmnudetails.RadioCheck = True
            cmnularge.Checked = False
            cmnusmall.Checked = False
            cmnulist.Checked = False
            cmnudetails.Checked = True
            lstFMLocal.View = View.Details
            Call mainMenuViewUpdations(lstFMLocal)
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmnudetails_Click"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub
#End Region


#Region "Right click Menu Items clicks"
    ''' <summary>
    ''' Marks the selected remote items for download, then calls ChangeButtonOFStartDataTransfer
    ''' like the other marking handlers.
    ''' </summary>
    Private Sub CMnuRtClicklvItemRemMarkDownLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemMarkDownLoad.Click

        Call RemoteTB_Mark_DownLoad()
        Call ChangeButtonOFStartDataTransfer()

    End Sub
    Private Sub CMnuRtClicklvItemRemMarkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemMarkDelete.Click

        Call RemoteTB_Mark_Delete()

        Call ChangeButtonOFStartDataTransfer()
    End Sub
    Private Sub cmnudownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnudownload.Click

        Call RemoteTB_DownLoad()

    End Sub
    ''' <summary>
    ''' RemoteTB_CLearAction runs before RemoteTB_Delete. Unlike the marking handlers, this handler
    ''' does not call ChangeButtonOFStartDataTransfer.
    ''' </summary>
    Private Sub cmnudelrem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnudelrem.Click

        Call RemoteTB_CLearAction()
        Call RemoteTB_Delete()

    End Sub
    Private Sub cMnuclearrem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuclearrem.Click

        Call RemoteTB_CLearAction()
        Call ChangeButtonOFStartDataTransfer()

    End Sub
    Private Sub cmnuRRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuRRefresh.Click

        Call FileManagerToolBarClick(modControlsDecl.ftpControlsCommands.fourtenth)

    End Sub
    Private Sub cmnuprops_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuprops.Click

        Call PropertiesLocal()

    End Sub
    Private Sub cmnupropsrem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnupropsrem.Click

        Call PropertiesRemote()

    End Sub
    ''' <summary>
    ''' Starts a remote folder creation. A placeholder item "New Folder" is appended and opened for
    ''' editing, and the server call itself happens in lstFMRemote_AfterLabelEdit once the edit
    ''' ends. While any transfer is on, only a wait message is shown.
    ''' </summary>
    Private Sub CMnuRtClicklvItemRemCreateFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemCreateFolder.Click
        Try
            If IsAnyDataTransferOn() Then
                Call modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.eWait_FileOperation_inProgress, ModuleMain.gfrm_main)
                Exit Sub
            End If

            ' This flag tells AfterLabelEdit to create a folder rather than rename. It stays set
            ' until that handler finishes.
            bIsFolderCreation = True

            Dim nItem As System.Windows.Forms.ListViewItem

            ' Sorting is switched off so the new item stays last. The BeginEdit below and the
            ' failure path in AfterLabelEdit both find it at Items.Count - 1, and AfterLabelEdit
            ' restores m_lstFMRemoteSorter.
            lstFMRemote.ListViewItemSorter = Nothing

            nItem = lstFMRemote.Items.Add("New Folder")

            ' The folder icon goes into the image list that the current view draws from: the large
            ' list for LargeIcon and the small list for every other view. Each call appends one
            ' more icon, and index 0 is used when getDirIcon returns Nothing.
            If lstFMRemote.View = View.LargeIcon Then
                Dim oIconToAdd As Icon
                ' Application.UserAppDataPath is a local directory passed here only to get a
                ' folder icon for the remote item.
                oIconToAdd = modGetLocalIcon.getDirIcon(Application.UserAppDataPath, True)

                If Not oIconToAdd Is Nothing Then
                    m_imlRemoteLargeList.Images.Add(oIconToAdd)
                    nItem.ImageIndex = m_imlRemoteLargeList.Images.Count - 1
                Else
                    nItem.ImageIndex = 0
                End If
            Else
                Dim oIconToAdd As Icon

                oIconToAdd = modGetLocalIcon.getDirIcon(Application.UserAppDataPath, False)

                If Not oIconToAdd Is Nothing Then

                    m_imlRemoteList.Images.Add(oIconToAdd)
                    nItem.ImageIndex = m_imlRemoteList.Images.Count - 1
                Else
                    nItem.ImageIndex = 0
                End If
            End If

            lstFMRemote.LabelEdit = True
            lstFMRemote.Items(lstFMRemote.Items.Count - 1).BeginEdit()

        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuRtClicklvItemRemCreateFolder_Click"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' While a transfer is on, label editing is switched off and the click does nothing. While an
    ''' edit is already open, the click is also ignored. Otherwise the first selected remote item
    ''' enters edit mode, and AfterLabelEdit carries out the rename.
    ''' </summary>
    Private Sub CMnuRtClicklvItemRemRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemRename.Click

        Try

            If IsAnyDataTransferOn() Then


                lstFMRemote.LabelEdit = False
                Exit Sub
            End If
            lstFMRemote.LabelEdit = True

            ' bIsRemoteLabelEditUnderWay is set in BeforeLabelEdit and cleared in AfterLabelEdit,
            ' so it stops a second BeginEdit while one edit is still open.
            If bIsRemoteLabelEditUnderWay Then
                Exit Sub
            End If

            ' Clearing the flag makes AfterLabelEdit treat the result as a rename even if an
            ' earlier folder creation left the flag set.
            bIsFolderCreation = False
            lstFMRemote.LabelEdit = True
            lstFMRemote.SelectedItems(0).BeginEdit()

        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CMnuRtClicklvItemRemRename_Click"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try

    End Sub

#End Region
#End Region


    ''' <summary>
    ''' Every remote edit, whether a rename or a new folder, passes through here first. The Delete
    ''' shortcut of the main window's delete menu item is removed for the length of the edit so the
    ''' key reaches the text being typed, and AfterLabelEdit sets it back to Shortcut.Del.
    ''' </summary>
    Private Sub lstFMRemote_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstFMRemote.BeforeLabelEdit
        Try
            bIsRemoteLabelEditUnderWay = True
            g_oFrmMain.mnuFileDelete.Shortcut = Shortcut.None

        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMRemote_BeforeLabelEdit"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()

        End Try


    End Sub

    ''' <summary>
    ''' Completes a remote label edit. A cancelled rename ends early, while a cancelled edit of an
    ''' untouched placeholder still creates "New Folder"; a blank label abandons either kind.
    ''' Otherwise the old and new paths are built from the remote address bar, the folder is created
    ''' or the item renamed on the server, and the listing is reloaded. Every path that finishes
    ''' without an exception cancels the typed label, so the names shown come from the reloaded
    ''' listing.
    ''' </summary>
    Private Sub lstFMRemote_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstFMRemote.AfterLabelEdit
        Dim oSelectedTreeNode As cRemoteTreeNode
        Dim aSelectedPath() As String
        Dim sOldPath As String
        Dim sNewPath As String
        Try
            oSelectedTreeNode = New cRemoteTreeNode

            ' The shortcut is restored before any early exit, so it comes back on every path
            ' through the handler.
            g_oFrmMain.mnuFileDelete.Shortcut = Shortcut.Del
            ' In the standard ListView, Label is Nothing when the user cancels the edit. For
            ' example, a new-folder edit cancelled while the text is still "New Folder" does not
            ' exit and goes on to create "New Folder", while a cancelled rename exits at the
            ' ElseIf below.
            If e.Label Is Nothing Then
                If bIsFolderCreation Then

                    ' A placeholder whose text no longer reads "New Folder" is removed, and the
                    ' handler exits further down.
                    If String.Compare(lstFMRemote.Items(e.Item).Text.Trim, "New Folder") <> 0 Then
                        lstFMRemote.Items(e.Item).Remove()
                    End If
                End If

                e.CancelEdit = True
                bIsRemoteLabelEditUnderWay = False

                ' Sorting stays off for an untouched placeholder that is about to be created, so
                ' it remains the last item.
                If String.Compare(lstFMRemote.Items(e.Item).Text.Trim, "New Folder") <> 0 Then
                    lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                End If

                If String.Compare(lstFMRemote.Items(e.Item).Text.Trim, "New Folder") <> 0 And bIsFolderCreation Then

                    Exit Sub

                ElseIf bIsFolderCreation = False Then

                    Exit Sub
                End If
            End If

            If Not e.Label Is Nothing Then

                ' In VB, comparing a string with Nothing treats Nothing as an empty string, so a
                ' label that is empty or only spaces lands here. The placeholder is dropped for a
                ' new folder, and a rename is abandoned.
                If e.Label.Trim = Nothing Then


                    If bIsFolderCreation Then
                        lstFMRemote.Items(e.Item).Remove()
                    End If
                    e.CancelEdit = True
                    bIsRemoteLabelEditUnderWay = False
                    lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
                    Exit Sub
                End If
            End If

            ' Example: if GetLastItemFromRemoteAddressbar returns "/pub" and item "a.txt" is
            ' renamed to " b.txt ", the paths are "/pub/a.txt" and "/pub/b.txt", because the label
            ' is trimmed.
            sBeforeEditName = GetLastItemFromRemoteAddressbar & "/" & lstFMRemote.Items(e.Item).Text

            If Not e.Label Is Nothing Then

                sAfterEditName = GetLastItemFromRemoteAddressbar & "/" & e.Label.Trim

            Else
                ' Reached only for a cancelled edit of an untouched placeholder; the folder is
                ' then created under its default name.
                If bIsFolderCreation Then
                    sAfterEditName = GetLastItemFromRemoteAddressbar & "/" & "New Folder"
                End If
            End If

            If bIsFolderCreation Then


                ' On success the listing is reloaded through cmbRemote_SelectedIndexChanged, with
                ' bRefreshRemoteListing set only around that call.
                If CreateRemoteFolder(sAfterEditName) Then
                    bRefreshRemoteListing = True
                    cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
                    bRefreshRemoteListing = False
                    e.CancelEdit = True
                Else
                    ' On failure the placeholder is removed; it is still last because sorting is
                    ' off. The create-folder handler is then called again so a new placeholder
                    ' opens for another try, and the flags and sorter are left for that new edit.
                    lstFMRemote.Items(lstFMRemote.Items.Count - 1).Remove()
                    e.CancelEdit = True
                    CMnuRtClicklvItemRemCreateFolder_Click(lstFMRemote, e)
                    Exit Sub
                End If

            Else
                If RenameFileOrFolder(sBeforeEditName, sAfterEditName) Then

                    ' After a successful rename, the pending delete and download entries are moved
                    ' to the new path before the listing reloads.
                    Call ChangeItemOfRemoteDeleteListAfterRename(sBeforeEditName, sAfterEditName)
                    Call ChangeItemOfRemoteDownLoadListAfterRename(sBeforeEditName, sAfterEditName)
                    bRefreshRemoteListing = True
                    cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
                    bRefreshRemoteListing = False
                    e.CancelEdit = True

                Else

                    ' The rename failed, so the marks keep pointing at the old name.
                    e.CancelEdit = True
                End If
            End If
            ' Clears the shared edit state so the next pair of label-edit events starts fresh, and
            ' puts back the sorter removed for folder creation.
            sBeforeEditName = Nothing
            sAfterEditName = Nothing
            bIsFolderCreation = False
            bIsRemoteLabelEditUnderWay = False
            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter

        Catch oExcep As Threading.ThreadAbortException
            ' Even on a thread abort, the sorter and the edit flag are reset, so a later rename
            ' click is not blocked by a stale bIsRemoteLabelEditUnderWay.
            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
            bIsRemoteLabelEditUnderWay = False
        Catch oExcep As Exception
            lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
            bIsRemoteLabelEditUnderWay = False
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMRemote_AfterLabelEdit"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub


#Region "Drag and Drop Events and Procedures"


    ''' <summary>
    ''' A remote drag carries no item names. Its data is only a marker in the custom "Remote AFM
    ''' Format", and lstFMLocal_DragDrop reacts to that marker by calling RemoteTB_DownLoad.
    ''' </summary>
    Private Sub lstFMRemote_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstFMRemote.ItemDrag
        'Set the e.Data property to the data you are dragging.
        Dim DragData As System.Windows.Forms.DataObject
        Try
            If Not bIsDataTransferUnderWay Then
                DragData = New System.Windows.Forms.DataObject("Remote AFM Format", "From Remote")
                'This statement starts the drag and drop.
                Try
                    ' The remote list stops taking drops while its own items are dragged, so they
                    ' cannot land back on it. It is turned back on when the drag ends.
                    lstFMRemote.AllowDrop = False
                Catch ex As Exception

                End Try
                ' DoDragDrop returns only when the drag ends, so the next line runs after the drop
                ' has been handled.
                lstFMRemote.DoDragDrop(DragData, DragDropEffects.All)
                lstFMRemote.AllowDrop = True
            End If
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMRemote_ItemDrag"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' A drop is offered with any effect only while no transfer is running.
    ''' </summary>
    Private Sub lstFMRemote_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFMRemote.DragEnter
        Try
            If Not bIsDataTransferUnderWay Then
                e.Effect = DragDropEffects.All
            End If
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception

            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMRemote_DragEnter"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
        'E.effect is set to enable the drag and drop to occur.
    End Sub

    ''' <summary>
    ''' m_bDragUpload is set before fillDragUploadList receives the drop. When that function returns
    ''' False, LocalTB_UpLoad runs with the flag still set; when it returns True, no upload starts
    ''' and the flag is cleared.
    ''' </summary>
    Private Sub lstFMRemote_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFMRemote.DragDrop

        Try
            If Not bIsDataTransferUnderWay Then


                Try
                    lstFMRemote.AllowDrop = True
                Catch ex As Exception

                End Try

                m_bDragUpload = True


                If Not fillDragUploadList(e) Then
                    LocalTB_UpLoad()
                    Exit Sub
                Else
                    m_bDragUpload = False

                End If
            End If
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMRemote_DragDrop"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' When items are selected in a folder view, their full paths are dragged as a standard
    ''' FileDrop with the Copy effect, so Windows Explorer can take the files. Otherwise a "Local
    ''' AFM Format" marker is dragged, and the local list refuses drops until the drag ends.
    ''' </summary>
    Private Sub lstFMLocal_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstFMLocal.ItemDrag
        'Set the e.Data property to the data you are dragging.
        Dim DragData As System.Windows.Forms.DataObject
        Try


            If Not bIsDataTransferUnderWay Then

                DragData = collectItemsToDrag()

                If DragData Is Nothing Then

                    Try
                        lstFMLocal.AllowDrop = False
                    Catch ex As Exception

                    End Try

                    DragData = New System.Windows.Forms.DataObject("Local AFM Format", "From Local")
                    'This statement starts the drag and drop.
                    lstFMLocal.DoDragDrop(DragData, DragDropEffects.All)
                    lstFMLocal.AllowDrop = True
                Else
                    lstFMLocal.DoDragDrop(DragData, DragDropEffects.Copy)
                End If

            End If


        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception

            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMLocal_ItemDrag"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Returns Nothing when nothing is selected or the list shows "My Computer" instead of a
    ''' folder; otherwise it builds one path per selected item. Example: folder "C:\" and item
    ''' "a.txt" give "C:\\a.txt", which Replace reduces to "C:\a.txt", while folder "C:\Data" gives
    ''' "C:\Data\a.txt" unchanged.
    ''' </summary>
    Private Function collectItemsToDrag() As System.Windows.Forms.DataObject
        Dim sFileDroplist() As String
        Dim i As Integer
        Dim myFileDrop As System.Windows.Forms.DataObject

        If lstFMLocal.SelectedItems.Count = 0 Or GetPathForList() = "My Computer" Then
            Return Nothing
        End If

        ReDim sFileDroplist(lstFMLocal.SelectedItems.Count - 1)

        For i = 0 To lstFMLocal.SelectedItems.Count - 1
            sFileDroplist(i) = GetPathForList() & "\" & lstFMLocal.SelectedItems(i).Text
            sFileDroplist(i) = sFileDroplist(i).Replace("\\", "\")
        Next
        myFileDrop = New System.Windows.Forms.DataObject(DataFormats.FileDrop, sFileDroplist)

        Return myFileDrop

    End Function


    ''' <summary>
    ''' The custom remote marker means a remote item was dragged here, so the remote download runs.
    ''' Any other data is treated as files from Explorer and copied into the current folder, and the
    ''' local list is reloaded through cmbLocal_SelectedIndexChanged when the copy routine returns
    ''' True.
    ''' </summary>
    Private Sub lstFMLocal_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFMLocal.DragDrop
        Dim DragDropObject As Object
        Dim bTemp As Boolean

        Try

            If Not bIsDataTransferUnderWay Then

                Try
                    lstFMLocal.AllowDrop = True
                Catch ex As Exception

                End Try

                DragDropObject = e.Data.GetData("Remote AFM Format")

                If Not DragDropObject Is Nothing Then
                    Call RemoteTB_DownLoad()
                Else
                    bTemp = copyLocalFilesFromExplorer(e, lstFMLocal.Handle)
                    If bTemp = True Then
                        cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs)
                    End If
                End If
            End If


        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "lstFMLocal_DragDrop"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Copies dropped files into the current local folder. It returns False when the data is not a
    ''' file list, when the view is "My Computer", or when a drive is among the items. If a drive
    ''' appears partway through the list, the loop stops after the earlier files have already been
    ''' passed to modFnFileCopy. True is returned once every item has been passed on.
    ''' </summary>
    Private Function copyLocalFilesFromExplorer(ByVal e As System.Windows.Forms.DragEventArgs, ByVal lsthandle As IntPtr) As Boolean
        Dim sFileList() As String
        Dim sThisFile As String


        ' With autoConvert False, GetData returns the list only when the data is stored in the
        ' file-drop format itself.
        sFileList = e.Data.GetData("FileDrop", False)

        If sFileList Is Nothing Then
            Return False

        End If


        If GetPathForList() = "My Computer" Then
            Call ShowMsgBox(AFM_Message.AFM_Messages.eInvalidDragDrop_FromExplorerDisplay, ModuleMain.gfrm_main)

            Return False
        End If

        For Each sThisFile In sFileList
            If checkIsDrive(sThisFile) Then

                Call ShowMsgBox(AFM_Message.AFM_Messages.eInvalidDragDrop_DriveNotAllowed, ModuleMain.gfrm_main)
                Return False
            End If
            ' The destination is the current folder plus the name after the last backslash. For
            ' example, "D:\src\report.doc" dropped on "C:\Docs" goes to "C:\Docs\report.doc". The
            ' list's window handle is passed along with the paths.
            Call modFnFileCopy(lsthandle, sThisFile, GetPathForList() & "\" & sThisFile.Substring(1 + sThisFile.LastIndexOf("\")), False)
        Next

        Return True

    End Function

    ''' <summary>
    ''' The second test offers a drop for Explorer file lists even while a transfer is running, but
    ''' lstFMLocal_DragDrop ignores every drop during a transfer.
    ''' </summary>
    Private Sub lstFMLocal_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFMLocal.DragEnter
        Try
            If Not bIsDataTransferUnderWay Then
                e.Effect = DragDropEffects.All
            End If

            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.All
            End If

        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception

            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = ""
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()
        End Try
    End Sub
#End Region


#Region "m_oDirectDownLoader Events"


    ''' <summary>
    ''' Raised by m_oDirectDownLoader when a server delete fails. The path, "Error in delete" and
    ''' the reason go into a new row of the direct error log's list view, and the same failure is
    ''' written to the error log under m_sProfileName.
    ''' </summary>
    Private Sub m_oDirectDownLoader_ErrorInDelete(ByVal sFileOrFolderPath As String, ByVal sErrorString As String) Handles m_oDirectDownLoader.ErrorInDelete
        Try
            Dim oLstViewItem As System.Windows.Forms.ListViewItem
            oLstViewItem = m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFileOrFolderPath)
            oLstViewItem.SubItems.Add("Error in delete")
            oLstViewItem.SubItems.Add(sErrorString)
            ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Unable to delete file " & sFileOrFolderPath & " on server. Reason : " & sErrorString)
        Catch oExcep As Threading.ThreadAbortException
        Catch oExcep As Exception
            Dim oFrmErrorReport As New frmSendError
            With oFrmErrorReport
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "m_oDirectDownLoader_ErrorInDelete"
                .ErrDescriptionForBug = oExcep.Message
                .Errn = -1
                .ErrStacktrace = oExcep.StackTrace
                .Errp = oExcep.Source
            End With
            oFrmErrorReport.ShowDialog()

        End Try


    End Sub


#End Region
End Class
End Namespace
