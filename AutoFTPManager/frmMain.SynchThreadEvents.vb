' Turns the synchronization worker's events into visible state on the main form: the profile list
' row, the per-profile transfer queue and status bar, the tree highlighting and menu and toolbar
' enablement. Every event names a profile. getProfileControlsIndex maps that name to an entry in
' arSynchControls, and GetProfileDescForName maps it to the description shown in lstProfile and
' the tree. Manual runs keep progress in arUdtSynch, while scheduler runs (bFromScheduler) keep it
' in oThreading.oThreadInfos. The shared counter iSynchProcess is changed only while oSynchMutex
' is held. Tab changes, the quick bar menu and a list window-procedure callback keep the docking
' UI and the progress overlays in step.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports Crownwood.Magic.Docking
Imports System.Security.Permissions
Imports System.Data.OleDb
Imports AutoFTPManager.IxsaZo
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMQuickConnectFunctions.modQuickConnect


Namespace AutoFTPManager
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every frmMain instance sees one list. eFinishedSynchronization writes into its
    ''' rows by the index from NewgetIndexOfProfileFromList, and the transfer handlers remove the
    ''' progress labels of manual runs from its Controls collection.
    ''' </summary>
    Public Shared lstP As ListView
    Public Shared lstSc As ListView
    ' Defines the array of thread information (process id...etc). It is used to update progress of each of the active thread [Auto Synch Profiles]
    Public Shared szSpeed As String
    ''' <summary>
    ''' The szSpeed and szComment parameters of addCommentToProfileList and
    ''' objMainSynchThread_eAddItemsToQueue shadow these Shared fields, so those methods read and
    ''' write their parameters, never the fields.
    ''' </summary>
    Public Shared szComment As String
    ' Defines the array of synch controls. It is used to update progress of each of the synch controls [Auto Synch Profiles]
#Region "Control Wise Comments"
    ''' <summary>
    ''' Runs on every selection change of the docking tab control, including when the last tab is
    ''' removed and SelectedTab becomes Nothing. It takes the profile name from the tab title,
    ''' highlights the matching tree node and sets menu and toolbar state for the tab kind. Any
    ''' exception other than ThreadAbortException opens the error report dialog.
    ''' </summary>
    Private Sub _filler_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _filler.SelectionChanged
        Try
            Dim i As Integer
            Dim oSelectedTab As Crownwood.Magic.Controls.TabPage

            ' ***************************************************************************************************************
            ' 1) Get selected tab content and accordingly show/hide 'Close' button available with Magic Library TabControl
            ' ***************************************************************************************************************

            oSelectedTab = _filler.SelectedTab
            ' Called before the Nothing check, so the Close button state is also updated when no
            ' tab remains.
            Me.ShowOrHideCloseButton()

            ' ***************************************************************************************************************
            ' 2) Record status of selected tab ('Overview' / '<Profile name> [Automated Transfer]' / '<Profile name> [File Manager]')
            '   a) If 'Overview' tab is selected,
            '          enable error log clear menu item.
            '   b) If '<Profile name> [Automated Transfer]' tab is selected,
            '          enable error log clear and 'Save Log' menu item.
            '   c) If '<Profile name> [File Manager]' tab is selected,
            '          enable file manager controls, get associated File Manager controls, accordingly make changes to menu items and show local/remote status in status bar
            ' ***************************************************************************************************************

            Select Case oSelectedTab Is Nothing
                ' With no tab left, every node under both tree roots returns to the normal colour.
                ' The method then exits, because the steps below read the title of the selected
                ' tab.
                Case True      'When user wants to remove all the tabs from across the dock
                    ' Root 1 holds the profiles added by FillProfileList, and root 0 holds the
                    ' quick connect entries added by FillQuickConnectList.
                    For i = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
                        trvProfiles.Nodes.Item(1).Nodes.Item(i).ForeColor = SystemColors.WindowText
                    Next
                    For i = 0 To trvProfiles.Nodes.Item(0).GetNodeCount(False) - 1
                        trvProfiles.Nodes.Item(0).Nodes.Item(i).ForeColor = SystemColors.WindowText

                    Next
                    Exit Sub
            End Select
            Dim szProfileTitle As String
            szProfileTitle = oSelectedTab.Title
            ' Disabled by default. Only the Automated Transfer branch below turns it back on.
            Me.mnuFileProfActionsSaveLog.Enabled = False
            ' These If cases would be true when a particular FM or ST tab is clicked.
            If oSelectedTab.Title.ToLower.IndexOf("file manager") <> -1 Then

                ' Controls are enabled first. The flag check just below can disable them again for
                ' the same profile.
                Me.enableFileManagerControls()

                ' The tab title is mapped to its profile and then to that profile's file manager
                ' controls. The result is kept in oFMControls, so the calls that follow act on
                ' that file manager.
                oFMControls = GetFMOfProfile(GetProfileOfFMTab(_filler.SelectedTab.Title))
                ' While this flag is set, the file manager controls enabled above are disabled
                ' again right away.
                If oFMControls.m_bIsStartOfFilesPrev = True Then
                    Me.disableFileManagerControls()
                End If
                oFMControls.showLocalOrRemoteStatus()
                ChangeMenuAndToolBarButton()
                oFMControls.EnableForSChange()

            Else
                ' Every tab that is not a File Manager tab disables the file manager controls.
                ' Status panel 0 then shows today's long date instead of the local or remote
                ' status.
                Me.disableFileManagerControls()
                ' Both sides are lower-cased, so the match ignores case, as does the "file
                ' manager" test above.
                If oSelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then  ' Invoked when automated tab is opened, stop/save log should be enabled
                    Me.mnuFileProfActionsStop.Enabled = True
                    Me.mnuFileProfActionsSaveLog.Enabled = True
                End If
                Me._statusBar.Panels.Item(0).Text = Date.Today.ToLongDateString

            End If

            ' Clearing the error log is allowed for every selected tab.
            Me.mnuFileProfActionsErrorLogClear.Enabled = True

            ' Exact, case-sensitive match. For example, with arUdtSynch holding 2 entries Stop is
            ' enabled, and with an empty array it is disabled without checking oThreading. Only
            ' when arUdtSynch is Nothing does oThreading.oThreadInfos decide.
            If szProfileTitle = "Overview" Then
                Try
                    If Not arUdtSynch Is Nothing Then
                        If arUdtSynch.Length <> 0 Then
                            Me.mnuFileProfActionsStop.Enabled = True
                        Else
                            Me.mnuFileProfActionsStop.Enabled = False
                        End If
                    Else
                        If Not oThreading.oThreadInfos Is Nothing Then
                            Me.mnuFileProfActionsStop.Enabled = True
                        Else
                            Me.mnuFileProfActionsStop.Enabled = False
                        End If
                    End If
                Catch ex1 As System.Exception
                    ' Any failure while checking, such as oThreading being Nothing, leaves Stop
                    ' disabled.
                    Me.mnuFileProfActionsStop.Enabled = False
                End Try
                For i = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
                    trvProfiles.Nodes.Item(1).Nodes.Item(i).ForeColor = SystemColors.WindowText
                Next
                ' The profile root becomes the selected node, and the method exits before parsing
                ' the title, since "Overview" contains no " [".
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1)
                For i = 0 To trvProfiles.Nodes.Item(0).GetNodeCount(False) - 1
                    trvProfiles.Nodes.Item(0).Nodes.Item(i).ForeColor = SystemColors.WindowText
                Next



                Exit Sub
            End If

            ' For example, "Backup [File Manager]" gives IndexOf(" [") = 6, so the name is
            ' "Backup". A title without " [" makes Substring throw, and the Catch below reports
            ' it.
            szProfileTitle = szProfileTitle.Substring(0, szProfileTitle.IndexOf(" ["))

            ' Marking the text of the profile, for which  a tab is currently selected with different color and making the other BLACK


            For i = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
                ' Exact, case-sensitive text match. The matching node is coloured HotTrack and
                ' selected, and every other node is reset.
                If trvProfiles.Nodes.Item(1).Nodes.Item(i).Text = (szProfileTitle) Then
                    trvProfiles.Nodes.Item(1).Nodes.Item(i).ForeColor = SystemColors.HotTrack
                    trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).Nodes.Item(i)
                Else
                    trvProfiles.Nodes.Item(1).Nodes.Item(i).ForeColor = SystemColors.WindowText

                End If
            Next

            ' Quick connect nodes are checked second. If a name appears under both roots, the
            ' quick connect node ends up as SelectedNode.
            For i = 0 To trvProfiles.Nodes.Item(0).GetNodeCount(False) - 1
                If trvProfiles.Nodes.Item(0).Nodes.Item(i).Text = (szProfileTitle) Then
                    trvProfiles.Nodes.Item(0).Nodes.Item(i).ForeColor = SystemColors.HotTrack
                    trvProfiles.SelectedNode = trvProfiles.Nodes.Item(0).Nodes.Item(i)
                Else
                    trvProfiles.Nodes.Item(0).Nodes.Item(i).ForeColor = SystemColors.WindowText
                End If
            Next

            ' An exact "Overview" title has already returned, so this is true for Automated
            ' Transfer tabs and any other title that contains neither "overview" nor "file
            ' manager".
            If oSelectedTab.Title.Trim.ToLower.IndexOf("overview") = -1 And oSelectedTab.Title.Trim.ToLower.IndexOf("file manager") = -1 Then
                For i = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
                    If trvProfiles.Nodes.Item(1).Nodes.Item(i).Text = szProfileTitle Then
                        ' Reads the icon of SelectedNode as left by the loops above, not of node
                        ' i. Stop is enabled only for icon 1. FillProfileList creates nodes with
                        ' icon 2, so Stop stays off until something else changes the icon.
                        If trvProfiles.SelectedNode.ImageIndex = 1 Then
                            Me.EnableStop(True)
                        Else
                            Me.EnableStop(False)
                        End If
                        Exit For
                    Else
                        Me.EnableStop(False)
                    End If
                Next
            Else
                Me.EnableStop(False)
            End If

            ' This method never re-enables these two buttons. Another handler must do that when
            ' the user leaves the tab.
            If oSelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then
                tbFileManager.Enabled = False
                tbSynchronize.Enabled = False
            End If
        Catch exp As System.Exception
            ' A thread abort falls through this empty branch silently. Every other exception is
            ' shown to the user.
            If exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then

            Else
                Dim oForm As New frmSendError
                With oForm
                    .FormNameForBug = "frmMain"
                    .SubroutineNameForBug = "_filler_SelectionChanged"
                    .ErrDescriptionForBug = exp.Message
                    .Errn = -1
                    .ErrStacktrace = exp.StackTrace
                    .Errp = exp.Source
                End With
                oForm.ShowDialog(Me)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles every docked content at once, and the menu check mark follows.
    ''' </summary>
    Private Sub mnuViewQuickBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQuickBar.Click
        Try
            If mnuViewQuickBar.Checked = True Then
                _manager.HideAllContents()
                mnuViewQuickBar.Checked = False
            Else
                _manager.ShowAllContents()
                mnuViewQuickBar.Checked = True
                ' Runs only after showing, so the profile tab is brought to the front of the newly
                ' shown contents.
                Me.SetProfileTabAtTop()
            End If
        Catch exp As System.Exception
            Dim frmObj As New frmSendError
            With frmObj
                .FormNameForBug = "frmmain"
                .SubroutineNameForBug = "mnuViewQuickBar_Click"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmObj.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Fires when any single content is hidden, so the check clears even if others are still
    ''' visible. The next click then takes the ShowAllContents branch.
    ''' </summary>
    Private Sub _manager_ContentHidden(ByVal c As Crownwood.Magic.Docking.Content, ByVal cea As System.EventArgs) Handles _manager.ContentHidden
        Me.mnuViewQuickBar.Checked = False
    End Sub


#End Region

    ''' <summary>
    ''' This handler and the next five only pass a fixed status text to AddCommentToLogger. That
    ''' call appends the text to the queue row whose file name matches.
    ''' </summary>
    Private Sub objMainSynchThread_eFileUploaded(ByVal szProfile As String, ByVal szFileName As String) Handles objMainSynchThread.eFileUploaded
        AddCommentToLogger(szProfile, szFileName, "Upload completed")
    End Sub
    Private Sub objMainSynchThread_eFileDownloaded(ByVal szProfile As String, ByVal szFileName As String) Handles objMainSynchThread.eFileDownloaded
        AddCommentToLogger(szProfile, szFileName, "Download completed")
    End Sub
    Private Sub objMainSynchThread_eDeletedLocalFile(ByVal szProfile As String, ByVal szFileName As String) Handles objMainSynchThread.eDeletedLocalFile
        AddCommentToLogger(szProfile, szFileName, "Local file deleted")
    End Sub
    ''' <summary>
    ''' AddCommentToLogger returns early for "Local folder deleted", "Remote folder deleted" and
    ''' "Folder Created", so the folder events change nothing in the queue.
    ''' </summary>
    Private Sub objMainSynchThread_eDeletedLocalFolder(ByVal szProfile As String, ByVal szFolderName As String) Handles objMainSynchThread.eDeletedLocalFolder
        AddCommentToLogger(szProfile, szFolderName, "Local folder deleted")
    End Sub
    Private Sub objMainSynchThread_eDeletedRemoteFile(ByVal szProfile As String, ByVal szFileName As String) Handles objMainSynchThread.eDeletedRemoteFile
        AddCommentToLogger(szProfile, szFileName, "Remote file deleted")
    End Sub
    Private Sub objMainSynchThread_eDeletedRemoteFolder(ByVal szProfile As String, ByVal szFolderName As String) Handles objMainSynchThread.eDeletedRemoteFolder
        AddCommentToLogger(szProfile, szFolderName, "Remote folder deleted")
    End Sub
    ''' <summary>
    ''' Each error handler writes to two places: the queue row gets the short reason, and
    ''' ModFnWriteErrorStatmtToErrorLog records a longer sentence in the profile's error log.
    ''' </summary>
    Private Sub objMainSynchThread_eErrorInFileDownload(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String) Handles objMainSynchThread.eErrorInFileDownload
        AddCommentToLogger(szProfile, szFileName, "Error in file download. Reason : " + szErrMsg)
        ModFnWriteErrorStatmtToErrorLog(szProfile, "Server returned error in downloading file : " + szFileName + " . Reason : " + szErrMsg)
    End Sub
    Private Sub objMainSynchThread_eErrorInFileUpload(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String) Handles objMainSynchThread.eErrorInFileUpload
        AddCommentToLogger(szProfile, szFileName, "Error in file upload. Reason : " + szErrMsg)
        ModFnWriteErrorStatmtToErrorLog(szProfile, "Server returned error in uploading file : " + szFileName + " . Reason : " + szErrMsg)
    End Sub
    Private Sub objMainSynchThread_eErrorInLocalDeletion(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String) Handles objMainSynchThread.eErrorInLocalDeletion
        AddCommentToLogger(szProfile, szFileName, "Error in local deletion. Reason : " + szErrMsg)
        ModFnWriteErrorStatmtToErrorLog(szProfile, "Error in local deletion : " + szFileName + " . Reason : " + szErrMsg)
    End Sub
    Private Sub objMainSynchThread_eErrorInRemoteDeletion(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String) Handles objMainSynchThread.eErrorInRemoteDeletion
        AddCommentToLogger(szProfile, szFileName, "Error in remote deletion. Reason : " + szErrMsg)
        ModFnWriteErrorStatmtToErrorLog(szProfile, "Error in remote deletion : " + szFileName + " . Reason : " + szErrMsg)
    End Sub
    Private Sub objMainSynchThread_eScanningDirectory(ByVal szProfile As String, ByVal szRemoteDir As String, ByVal bFromScheduler As Boolean, _
                                                ByVal iPercentage As Integer) Handles objMainSynchThread.eScanningDirectory
        ' Speed is reset to "0 KBps" and iPercentage is passed through unchanged. A scheduler run
        ' also writes its origin into the completed-status column, SubItems(1) of the lstProfile
        ' row.
        If bFromScheduler = False Then
            addCommentToProfileList(szProfile, "Scanning " + szRemoteDir, -1, "0 KBps", "", iPercentage)
        Else
            addCommentToProfileList(szProfile, "Scanning " + szRemoteDir, -1, "0 KBps", "Automated Transfer between local and remote folders(Invoked by scheduler)", iPercentage)
        End If
    End Sub
    Private Sub objMainSynchThread_eSubFolderCreated(ByVal szProfile As String, ByVal szSubFolderName As String) Handles objMainSynchThread.eSubFolderCreated
        AddCommentToLogger(szProfile, szSubFolderName, "Folder Created")
    End Sub
    ''' <summary>
    ''' Shows "Starting data transfer..." at 0%. For scheduler runs it also counts a new running
    ''' process, resets the bytes done for that thread and marks the lstP row.
    ''' </summary>
    Sub eFinishedSynchronization(ByVal szProfile As String, ByVal bFromScheduler As Boolean) Handles objMainSynchThread.eFinishedSynchronization
        addCommentToProfileList(szProfile, "Starting data transfer...", -1, "0 KBps", "", 0)
        If bFromScheduler = True Then
            ' The mutex orders this increment against the decrements in eStoppedSynchronization
            ' and eDataTransferComplete. Only scheduler runs increment the counter here.
            oSynchMutex.WaitOne()
            iSynchProcess = iSynchProcess + 1
            Dim iindex As Integer = oThreading.GetIndexOfProfile(szProfile)
            ' Zeroing the done count makes the scheduler progress for this run start again from
            ' 0%.
            oThreading.oThreadInfos(iindex).m_lTotDone = 0

            iindex = NewgetIndexOfProfileFromList(szProfile)
            ' iindex is reused as the lstP row index. -1 means the profile has no row there, and
            ' the update is skipped.
            If iindex <> -1 Then lstP.Items(iindex).SubItems(1).Text = "Invoked by scheduler :0%"
            oSynchMutex.ReleaseMutex()
        End If
    End Sub
    ''' <summary>
    ''' Shows "Operation Stopped", releases the profile from the explicitly activated set and
    ''' switches its tree icon to inactive. The shared counter is always decremented. Manual runs
    ''' also turn off Stop and show the help text in their synch controls.
    ''' </summary>
    Sub eStoppedSynchronization(ByVal szProfile As String, ByVal bFromScheduler As Boolean) Handles objMainSynchThread.eStoppedSynchronization
        addCommentToProfileList(szProfile, "Operation Stopped", -1, "0 KBps", "", 0)
        Dim iProfileControlsIndex As Integer
        RemoveFromExplicitActivatedProfiles(szProfile)
        ' Tree nodes are built from profile descriptions, so the name is converted before the icon
        ' lookup.
        gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
        oSynchMutex.WaitOne()
        ' Decremented for manual and scheduled runs alike, under the same mutex as every other
        ' change to the counter.
        iSynchProcess = iSynchProcess - 1
        oSynchMutex.ReleaseMutex()
        If bFromScheduler = False Then
            Try
                Dim oSynchContols As udtSynchControls
                iProfileControlsIndex = getProfileControlsIndex(szProfile)
                If iProfileControlsIndex <> -1 Then
                    arSynchControls(iProfileControlsIndex).EnableStop = False
                    arSynchControls(iProfileControlsIndex).HideHelpText(False)
                End If
            Catch exp As System.Exception

                Dim oForm As New frmSendError
                With oForm
                    .FormNameForBug = "frmMain"
                    .SubroutineNameForBug = "eStoppedSynchronization"
                    .ErrDescriptionForBug = exp.Message
                    .Errn = -1
                    .ErrStacktrace = exp.StackTrace
                    .Errp = exp.Source

                End With
                oForm.ShowDialog()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Every change to the progress arrays and the counter is made while oSynchMutex is held. The
    ''' mutex is released before the list and status bar text is updated.
    ''' </summary>
    Sub eDataTransferComplete(ByVal szProfile As String, ByVal bFromScheduler As Boolean) Handles objMainSynchThread.eDataTransferComplete
        oSynchMutex.WaitOne()
        Dim iIndex As Integer
        If bFromScheduler = False Then

            iIndex = getIndexOfProfile(szProfile)
            If iIndex <> -1 Then
                ' -1 goes in the total length, and both progress labels are hidden and detached
                ' from lstP, so the row no longer shows a progress overlay.
                arUdtSynch(iIndex).lTotalLength = -1
                arUdtSynch(iIndex).lblProgress.Visible = False
                arUdtSynch(iIndex).lblTextProgress.Visible = False
                lstP.Controls.Remove(arUdtSynch(iIndex).lblProgress)
                lstP.Controls.Remove(arUdtSynch(iIndex).lblTextProgress)
                Me.DisableStopButton(szProfile)
            End If
            ' Runs even when the profile has no entry in arUdtSynch.
            RemoveFromExplicitActivatedProfiles(szProfile)
        Else
            ' Scheduler runs keep their progress in oThreading instead, and only the total byte
            ' count is set to -1.
            iIndex = oThreading.GetIndexOfProfile(szProfile)
            oThreading.oThreadInfos(iIndex).m_lTotBytes = -1
        End If

        iSynchProcess = iSynchProcess - 1
        oSynchMutex.ReleaseMutex()
        ' The trailing space matters. addCommentToProfileList looks for "Automated Transfer
        ' Completed " and forces its percentage to 100, even though 0 is passed here, while "100%"
        ' goes into the completed-status column.
        addCommentToProfileList(szProfile, "Automated Transfer Completed ", -1, "0 KBps", "100%", 0)
        ' Only manual runs found in arUdtSynch release their thread. For scheduler runs,
        ' bFromScheduler is True, so the test fails whatever iIndex holds.
        If bFromScheduler = False And iIndex <> -1 Then 'If locking of profile is to be performed for AutoSynch and scheduler both disable the if condition by adding an OR condition in the if clause
            objMainSynchThread.removeThread(szProfile, True)
        End If
        ' Runs last, after the counter and the arrays are updated, so Stop enablement reflects the
        ' finished transfer.
        ChangeStopEnablityForTransfer()

    End Sub

    ' Displays the error in the comment field
    Sub eDataTransferError(ByVal szProfile As String, ByVal bFromScheduler As Boolean, ByVal szError As String) Handles objMainSynchThread.eDataTransferError
        ' Same cleanup as eDataTransferComplete for the manual and scheduler progress data. This
        ' path does not touch oSynchMutex or iSynchProcess. Here the profile leaves the explicitly
        ' activated set only when it was found in arUdtSynch.
        Dim iProfileControlsIndex As Integer
        Dim iIndex As Integer
        If bFromScheduler = False Then
            iIndex = getIndexOfProfile(szProfile)
            If iIndex <> -1 Then
                arUdtSynch(iIndex).lTotalLength = -1
                arUdtSynch(iIndex).lblProgress.Visible = False
                arUdtSynch(iIndex).lblTextProgress.Visible = False
                lstP.Controls.Remove(arUdtSynch(iIndex).lblProgress)
                lstP.Controls.Remove(arUdtSynch(iIndex).lblTextProgress)
                RemoveFromExplicitActivatedProfiles(szProfile)
                Me.DisableStopButton(szProfile)

                iProfileControlsIndex = getProfileControlsIndex(szProfile)
                If iProfileControlsIndex <> -1 Then arSynchControls(iProfileControlsIndex).HideHelpText(False)

            End If
        Else
            iIndex = oThreading.GetIndexOfProfile(szProfile)
            oThreading.oThreadInfos(iIndex).m_lTotBytes = -1
        End If

        ' An empty message shows "Operation Stopped". A message starting with "preview" in any
        ' case is shown as it is. Anything else gets a prefix, so "timeout" becomes "Error :
        ' timeout".
        If szError <> "" Then
            If szError.ToLower.StartsWith("preview") Then
                addCommentToProfileList(szProfile, szError, -1, "0 KBps", "", 0)
            Else
                addCommentToProfileList(szProfile, "Error : " + szError, -1, "0 KBps", "", 0)
            End If
        Else
            addCommentToProfileList(szProfile, "Operation Stopped", -1, "0 KBps", "", 0)
        End If

        ' As in eDataTransferComplete, only a manual run that was found releases its thread.
        If bFromScheduler = False And iIndex <> -1 Then

            objMainSynchThread.removeThread(szProfile, True)
        End If
        ChangeStopEnablityForTransfer()
    End Sub

    ''' <summary>
    ''' Fills the profile's queue list with one row per path in arLst. The columns are path, reason
    ''' from GetProperComment, action text and an empty status column. AddCommentToLogger later
    ''' appends results to that status column. Nothing is added when the profile has no synch
    ''' controls.
    ''' </summary>
    Private Sub objMainSynchThread_eAddItemsToQueue(ByVal szProfile As String, ByVal arLst As ArrayList, _
                ByVal szComment As String, ByVal iOperType As Integer) Handles objMainSynchThread.eAddItemsToQueue
        Dim iMainCnt As Integer
        Dim lstVLisItem As System.Windows.Forms.ListViewItem
        Dim szText As String
        Dim iIndex As Integer
        iIndex = getProfileControlsIndex(szProfile)
        If iIndex <> -1 Then
            With arSynchControls(iIndex).GetProfileSynchControls
                .m_olstSynchQueue.SmallImageList = imlSynch
                .m_olstSynchQueue.LargeImageList = imlSynch
                For iMainCnt = 0 To arLst.Count - 1
                    ' arLst holds Objects. With Option Strict Off, each one is converted to String
                    ' at run time.
                    szText = arLst.Item(iMainCnt)
                    ' Download Properties
                    If szText.StartsWith("*") And szComment = "Download" Then
                        szText = szText.Substring(1)
                        lstVLisItem = .m_olstSynchQueue.Items.Add(szText)
                        lstVLisItem.ImageIndex = 3
                        lstVLisItem.SubItems.Add(GetProperComment(iOperType))
                        lstVLisItem.SubItems.Add("Download and delete remote file")
                        lstVLisItem.SubItems.Add("")
                        'Upload Properties
                    ElseIf szText.StartsWith("*") And szComment = "Upload" Then
                        szText = szText.Substring(1)
                        lstVLisItem = .m_olstSynchQueue.Items.Add(szText)
                        lstVLisItem.ImageIndex = 4
                        lstVLisItem.SubItems.Add(GetProperComment(iOperType))
                        lstVLisItem.SubItems.Add("Upload and delete local file")
                        lstVLisItem.SubItems.Add("")
                    Else
                        ' Usual Properties
                        If iOperType = 1 Or CShort(iOperType / 10) = 1 Then
                            lstVLisItem = .m_olstSynchQueue.Items.Add(szText)
                            lstVLisItem.SubItems.Add(GetProperComment(iOperType))
                            lstVLisItem.SubItems.Add(szComment)
                            ' Icon 2 for any action containing "delete", otherwise icon 1 in this
                            ' branch and icon 0 in the next.
                            If szComment.ToLower.IndexOf("delete") <> -1 Then
                                lstVLisItem.ImageIndex = 2
                            Else
                                lstVLisItem.ImageIndex = 1
                            End If
                            lstVLisItem.SubItems.Add("")
                        ElseIf iOperType = 2 Or CShort(iOperType / 10) = 2 Then
                            lstVLisItem = .m_olstSynchQueue.Items.Add(szText)
                            If szComment.ToLower.IndexOf("delete") <> -1 Then
                                lstVLisItem.ImageIndex = 2
                            Else
                                lstVLisItem.ImageIndex = 0
                            End If
                            lstVLisItem.SubItems.Add(GetProperComment(iOperType))

                            lstVLisItem.SubItems.Add(szComment)
                            lstVLisItem.SubItems.Add("")
                        End If
                    End If
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Translates the comparison code into reason text: 1 and 2 mean the file is missing on one
    ''' side, 10 and 20 compare dates, and 11 and 21 compare sizes. Any other code leaves szText at
    ''' Nothing, which is returned.
    ''' </summary>
    Private Function GetProperComment(ByVal iOpertype As Integer) As String
        Dim szText As String
        Try
            If iOpertype = 1 Then
                szText = "File not found on Remote"
            ElseIf iOpertype = 2 Then
                szText = "File not found on Local"
            ElseIf iOpertype = 10 Then
                szText = "File found, Remote file is older than Local file"
            ElseIf iOpertype = 20 Then
                szText = "File found, Remote file is newer than Local file"
            ElseIf iOpertype = 11 Then
                szText = "File found, Local file is larger than remote file"
            ElseIf iOpertype = 21 Then
                szText = "File found, Remote file is larger than Local file"
            End If
            GetProperComment = szText
        Catch exp As System.Exception

            Dim oForm As New frmSendError
            With oForm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "GetProperComment"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source

            End With
            oForm.ShowDialog(Me)
        End Try
    End Function


    ''' <summary>
    ''' Linear search with an exact, case-sensitive match on Profilename. The first match wins. -1
    ''' is returned when the array is Nothing or no entry matches.
    ''' </summary>
    Function getProfileControlsIndex(ByVal szProfile As String) As Integer
        Dim iCount As Integer
        If arSynchControls Is Nothing Then
            getProfileControlsIndex = -1
        Else
            For iCount = 0 To arSynchControls.Length - 1
                If arSynchControls(iCount).Profilename = szProfile Then
                    getProfileControlsIndex = iCount
                    Exit Function
                End If
            Next iCount
            getProfileControlsIndex = -1
        End If
    End Function

    ''' <summary>
    ''' lstProfile rows hold profile descriptions, so the name is converted before matching. Columns
    ''' 1 to 3 receive the completed status, speed and comment. The same speed and comment go to the
    ''' profile's synch status bar, and iPercentage, unless -1, is stored in iCnt before the bar is
    ''' redrawn.
    ''' </summary>
    Sub addCommentToProfileList(ByVal szProfile As String, ByVal szComment As String, _
            Optional ByVal iOperation As Integer = -1, Optional ByVal szSpeed As String = "", _
            Optional ByVal szCompletedStatus As String = "", Optional ByVal iPercentage As Integer = 0)


        szProfile = GetProfileDescForName(szProfile)
        Dim i, iIndex As Integer
        Dim oSynchControls As udtSynchControls
        For i = 0 To lstProfile.Items.Count - 1
            If lstProfile.Items(i).Text = (szProfile) Then
                lstProfile.Items(i).SubItems(1).Text = szCompletedStatus
                lstProfile.Items(i).SubItems(2).Text = szSpeed
                lstProfile.Items(i).SubItems(3).Text = szComment
                ' arSynchControls is keyed by profile name, so the description is converted back.
                iIndex = getProfileControlsIndex(GetProfileNameForDesc(szProfile))
                If iIndex <> -1 Then
                    oSynchControls = arSynchControls(iIndex).GetProfileSynchControls
                    oSynchControls.m_oStatusBar.Panels(1).Text = "Speed : " + szSpeed
                    oSynchControls.m_oStatusBar.Panels(2).Text = szComment
                    oSynchControls.m_oStatusBar.Panels(2).ToolTipText = szComment
                    ' For example, eDataTransferComplete passes 0, but the completion text raises
                    ' it to 100, so the stored iCnt shows a full bar.
                    If szComment.IndexOf("Automated Transfer Completed ") <> -1 Then iPercentage = 100
                    ' When a preview finishes with nothing queued, the "Speed : " text is cleared
                    ' from panel 1.
                    If String.Compare(szComment.ToLower, "preview of " + "Automated Transfer".ToLower + " completed") = 0 Then
                        If oSynchControls.m_olstSynchQueue.Items.Count <= 0 Then
                            oSynchControls.m_oStatusBar.Panels(1).Text = ""
                        End If
                    End If

                    If iPercentage <> -1 Then
                        arSynchControls(iIndex).iCnt = iPercentage
                        oSynchControls.m_oStatusBar.Refresh()
                    End If

                    ' The loop stops only after a row whose profile has synch controls. Otherwise
                    ' it keeps scanning, so every row with the same description is updated.
                    Exit For
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Appends a (file, status) row to the profile's synch log list. It does nothing when the
    ''' profile has no synch controls.
    ''' </summary>
    Private Function addStatusToSynchLog(ByVal szProfile As String, ByVal szfile As String, ByVal szStatus As String)
        Dim iProfileControlsIndex As Integer
        iProfileControlsIndex = getProfileControlsIndex(szProfile)
        If iProfileControlsIndex <> -1 Then
            With arSynchControls(iProfileControlsIndex).GetProfileSynchControls
                .m_olstSynchLog.Items.Add(szfile)
                .m_olstSynchLog.Items.Item(.m_olstSynchLog.Items.Count - 1).SubItems.Add(szStatus)
            End With
        End If
    End Function


    ''' <summary>
    ''' Finds the first queue row whose path equals szFile, ignoring case, and appends szStatus to
    ''' its status column. For example, "Upload completed" followed by "Local file deleted" gives
    ''' "Upload completed, Local file deleted". Exceptions are dropped except a thread abort, which
    ''' is rethrown.
    ''' </summary>
    Private Function AddCommentToLogger(ByVal szProfileName As String, ByVal szFile As String, ByVal szStatus As String)

        Try
            Dim iProfileControlsIndex As Integer
            iProfileControlsIndex = getProfileControlsIndex(szProfileName)
            If iProfileControlsIndex <> -1 Then
                Dim oSynchControls As udtSynchControls
                oSynchControls = arSynchControls(iProfileControlsIndex).GetProfileSynchControls
                ' Folder events have no queue row of their own, so they are dropped before the
                ' search.
                If szStatus = "Folder Created" Or szStatus = "Local folder deleted" Or szStatus = "Remote folder deleted" Then Exit Function

                ' The index variable is reused as the row counter, since the controls are already
                ' held in oSynchControls.
                For iProfileControlsIndex = 0 To oSynchControls.m_olstSynchQueue.Items.Count - 1
                    If oSynchControls.m_olstSynchQueue.Items(iProfileControlsIndex).Text.ToLower = szFile.ToLower Then
                        If oSynchControls.m_olstSynchQueue.Items(iProfileControlsIndex).SubItems(3).Text.Trim <> "" Then
                            oSynchControls.m_olstSynchQueue.Items(iProfileControlsIndex).SubItems(3).Text = oSynchControls.m_olstSynchQueue.Items(iProfileControlsIndex).SubItems(3).Text + ", " + szStatus
                        Else
                            oSynchControls.m_olstSynchQueue.Items(iProfileControlsIndex).SubItems(3).Text = szStatus
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch exp As System.Exception
            ' Rethrowing lets an aborting worker thread end instead of swallowing the abort, which
            ' would let it keep running.
            If exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Throw exp
            End If
        End Try

    End Function
    ''' <summary>
    ''' Adds every quick connect entry under root 0 with icon 2. Existing child nodes are not
    ''' cleared first.
    ''' </summary>
    Private Function FillQuickConnectList()
        Dim i As Integer
        g_arLstQuickConnect = getQuickConnectList()
        For i = 0 To g_arLstQuickConnect.Count - 1
            trvProfiles.Nodes.Item(0).Nodes.Add(New TreeNode(g_arLstQuickConnect.Item(i), 2, 2))
        Next
    End Function
    ''' <summary>
    ''' Rebuilds the profile branch of the tree and appends a row to lstProfile for every profile
    ''' that is not a quick connect entry. The lstProfile rows are not cleared here.
    ''' </summary>
    Private Function FillProfileList()
        Dim i As Short
        Dim arProfileDesc() As String
        Dim arLocalFolder() As String
        Dim arRemoteFolder() As String
        Dim udtProfile As udtProfileRec
        Dim lstListItem As ListViewItem
        Try

            ' Called for its side effect only. The result does not change what follows.
            If CheckProfileFileForChange() = True Then
            End If
            trvProfiles.Nodes.Item(1).Nodes.Clear()
            arProfileDesc = GetProfileDescList()
            arLocalFolder = GetLocalFolder()
            arRemoteFolder = GetRemoteFolder()
            ' Starts at 1, so element 0 of each array is skipped. The description, local folder
            ' and remote folder arrays are read by the same index, so they must line up.
            For i = 1 To arProfileDesc.Length - 1
                If isQuickConnectProfile(arProfileDesc(i)) = False Then
                    trvProfiles.Nodes.Item(1).Nodes.Add(New TreeNode(arProfileDesc(i), 2, 2))
                    lstListItem = lstProfile.Items.Add(arProfileDesc(i), 0)
                    ' The three empty columns are the completed status, speed and comment slots
                    ' that addCommentToProfileList fills later.
                    lstListItem.SubItems.Add("")
                    lstListItem.SubItems.Add("")
                    lstListItem.SubItems.Add("")
                    lstListItem.SubItems.Add("Not scheduled")
                    lstListItem.SubItems.Add(arLocalFolder(i))
                    lstListItem.SubItems.Add(arRemoteFolder(i))
                End If
            Next
            If lstProfile.Items.Count > 0 Then
                lstProfile.Items.Item(0).Selected = True
            End If
            ' Lets the form repaint the new rows and the selection before the caller continues.
            System.Windows.Forms.Application.DoEvents()

        Catch exp As System.Exception
            Dim oForm As New frmSendError
            With oForm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "FillProfList"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source

            End With
            oForm.ShowDialog(Me)

        End Try
    End Function
    ' This function closes the tab perviously opened while starting scheduled synchronization
    Private Function closeEarlierActionTab(ByVal szProfile As String)
        ' Matches both the Automated Transfer and the File Manager tab of the profile by exact
        ' title.
        Dim i As Integer
        Dim oPage As Crownwood.Magic.Controls.TabPage
        ' Walking backwards means removing a page never shifts the indices still to be visited.
        ' For example, with pages 0 to 3, removing page 2 leaves pages 0 and 1 where they were.
        For i = _filler.TabPages.Count - 1 To 0 Step -1
            oPage = _filler.TabPages.Item(i)
            If oPage.Title = (szProfile + " [Automated Transfer]") Or oPage.Title = (szProfile + " [File Manager]") Then
                _filler.TabPages.Remove(oPage)
            End If
        Next
    End Function


    ''' <summary>
    ''' Receives raw window messages for the profile list. Mouse wheel, horizontal scroll and header
    ''' changes to column 0 or 1 call modifyProgressLength, so the progress overlays follow the
    ''' moved or resized cells. All other messages, and any exception, are ignored.
    ''' </summary>
    Private Sub lstProfileWndProc_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles lstProfileWndProc.CallBackProc
        Dim pHdr As modStrManip.NMHDR
        Dim nmhBeginTrack As modStrManip.NMHEADER
        Dim nmhItemChanging As modStrManip.NMHEADER
        Dim nmhItemChanged As modStrManip.NMHEADER
        Dim nmhDividerDblClick As modStrManip.NMHEADER
        Try
            Select Case m.Msg
                Case 522 ' WM_MOUSEWHEEL
                    modifyProgressLength()
                Case 276 ' WM_HSCROLL
                    modifyProgressLength()
                Case 277 ' WM_VSCROLL

                Case 78 ' WM_NOTIFY

                    ' LParam is read as the common header first, only to find the notification
                    ' code. The same pointer is then re-read as the larger header structure to get
                    ' the column index.
                    pHdr = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, pHdr.GetType), modStrManip.NMHDR)

                    Select Case pHdr.code
                        Case -328 ' HDN_TRACKW

                        Case -326 ' HDN_BEGINTRACKW

                            ' Only columns 0 and 1 trigger a recalculation. Changes to column 2
                            ' are received but do nothing.
                            nmhBeginTrack = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, nmhBeginTrack.GetType), modStrManip.NMHEADER)

                            Select Case nmhBeginTrack.iItem
                                Case 0
                                    modifyProgressLength()

                                Case 1
                                    modifyProgressLength()

                            End Select

                        Case -320 ' HDN_ITEMCHANGINGW, column resize

                            nmhItemChanging = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, nmhItemChanging.GetType), modStrManip.NMHEADER)

                            Select Case nmhItemChanging.iItem
                                Case 0
                                    modifyProgressLength()

                                Case 1
                                    modifyProgressLength()

                                Case 2

                            End Select

                        Case -321 ' HDN_ITEMCHANGEDW

                            nmhItemChanged = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, nmhItemChanged.GetType), modStrManip.NMHEADER)

                            Select Case nmhItemChanged.iItem
                                Case 0
                                    modifyProgressLength()

                                Case 1
                                    modifyProgressLength()

                                Case 2

                            End Select

                        Case -325 ' HDN_DIVIDERDBLCLICKW

                            nmhDividerDblClick = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, nmhDividerDblClick.GetType), modStrManip.NMHEADER)

                            Select Case nmhDividerDblClick.iItem
                                Case 0
                                    modifyProgressLength()

                                Case 1
                                    modifyProgressLength()

                                Case 2

                            End Select

                    End Select

                Case Else

            End Select
        Catch excp As System.Exception
        End Try
    End Sub
End Class
End Namespace
