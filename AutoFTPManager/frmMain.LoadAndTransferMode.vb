' Handles the main window's startup, helpers for the profile tree, menu state and the file
' transfer mode, as one part of the main form. MainFormLoad fills the quick-connect list, the
' profile tree, the schedule tree and the menu checks from stored settings. OnLoad then restores
' the window position and selects the first saved profile. The profile tree keeps quick-connect
' entries under root node 0 and saved profiles under root node 1, and most helpers find a profile
' by the text of its node under these roots. The transfer mode is a registry value under the
' current user; getTransferMode reads it into two parallel menus, and the three click handlers
' keep both menus checked alike and write the choice back through setTransferMode.
Imports Microsoft.Win32
Imports IxsaZo.cIxsaZo
Imports IxsaZo.cScheduledTask
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMQuickConnectFunctions.modQuickConnect
Imports System.Threading
Imports System.IO

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the file manager tab of a profile given by its internal name, then shows that
    ''' profile's property window. The tree is searched by the profile's description, not by its
    ''' name, so GetProfileDescForName must map the name to the exact node text. The saved-profile
    ''' root is searched first and the quick-connect root second, so a description found under both
    ''' ends up selecting the quick-connect node.
    ''' </summary>
    Public Sub CloseFMOnError(ByVal sProfileName As String)
        'this function will close any file manager instance of the provided profile name
        Dim oTabPage As Crownwood.Magic.Controls.TabPage
        Dim sProfileDescr As String
        Dim iCount As Integer
        Dim iProfileIndex As Integer
        Dim oParentNode As TreeNode

        ' Node text holds the description, so the name is converted once here and reused in both
        ' loops.
        sProfileDescr = GetProfileDescForName(sProfileName)

        For iProfileIndex = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
            If trvProfiles.Nodes.Item(1).Nodes.Item(iProfileIndex).Text = sProfileDescr Then
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).Nodes.Item(iProfileIndex)
                Exit For
            End If
        Next

        For iProfileIndex = 0 To trvProfiles.Nodes.Item(0).GetNodeCount(False) - 1
            If trvProfiles.Nodes.Item(0).Nodes(iProfileIndex).Text = sProfileDescr Then
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(0).Nodes(iProfileIndex)
                Exit For
            End If
        Next

        ' Keeps the node just found so it can be selected again after the tab is closed, because
        ' the later steps can move the selection.
        oParentNode = trvProfiles.SelectedNode
        Dim oProfileRecord As cFMControls
        ' GetFMOfProfile is looked up by description; its record holds the tab page that belongs
        ' to this profile's file manager.
        oProfileRecord = GetFMOfProfile(GetProfileDescForName(sProfileName))
        oTabPage = oProfileRecord.m_oTabPage
        'find Filemanager tabpage and close it
        _filler.SelectedTab = oTabPage
        _filler_ClosePressed(_filler, New EventArgs())

        ' Clears the profile from the set of explicitly activated profiles once its file manager
        ' is gone.
        RemoveFromExplicitActivatedProfiles(sProfileName)

        ' A minimized window is maximized so that the property window opened next is seen by the
        ' user.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Maximized
        End If
        trvProfiles.SelectedNode = oParentNode

        'invoke profile property window 
        cMnuProfProps_Click(cMnuProfProps, New System.EventArgs())

    End Sub


    ''' <summary>
    ''' Removes the given page from the tab control; the page is found by reference, not by title.
    ''' </summary>
    Private Sub InvokeCloseFMTab(ByRef oTabPage As Crownwood.Magic.Controls.TabPage)
        _filler.TabPages.Remove(oTabPage)
    End Sub


    ''' <summary>
    ''' Reports whether a tab titled "&lt;description&gt; [..." exists for this profile, and returns
    ''' False when the tab control has not been created yet.
    ''' </summary>
    Private Function IsProfileTabOpen(ByVal sProfileDesc As String) As Boolean
        If _filler Is Nothing Then Return False

        Dim iCount As Integer
        Dim sTempName As String
        For iCount = 0 To _filler.TabPages.Count - 1
            ' Only the first tab whose title contains the description followed by " [" is checked,
            ' and the method returns at that tab. For example, with description "Site", the title
            ' "MySite [File Manager]" matches here, its prefix "MySite" differs, and the result is
            ' False without looking at any later tab.
            If _filler.TabPages(iCount).Title.IndexOf(sProfileDesc & " [") > -1 Then

                ' Mid is 1-based and IndexOf is 0-based, so taking IndexOf(" [") characters gives
                ' the text before the first " ["; for "Site [File Manager]" that is 4 characters,
                ' "Site".
                sTempName = Mid(_filler.TabPages(iCount).Title, 1, _filler.TabPages(iCount).Title.IndexOf(" ["))
                If String.Compare(sTempName, sProfileDesc) = 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the main window's state at startup. It is also reached again through CallOnLoad. The
    ''' window stays hidden while the trees and menus are filled, and OnLoad later decides how it is
    ''' shown.
    ''' </summary>
    Private Sub MainFormLoad()
        Try
            Me.Hide()
            SetHelpString(Me, "index.htm")
            SetHelpString(trvProfiles, "CreatingNewProfiles.htm")
            SetHelpString(trvSchedules, "WhatIsTaskScheduler.htm")
            SetHelpString(lstSchedules, "WhatIsTaskScheduler.htm")
            trvProfiles.ContextMenu = cMenuProfilesTree
            ' Marks the timer procedure as idle so that the first timer tick is not treated as
            ' still running.
            bTimerProcOver = True
            SysTrayIcon.Icon = Me.Icon 'set the system tray icon
            If WillRunAtStartup() Then
                mnuToolsAutoStart.Checked = True
            End If
            If WillMinimizeToSysTray() Then
                mnuToolsMinimize.Checked = True
            End If
            mnuToolsAutoNavigation.Checked = getNavigationState()
            getTransferMode()
            ' Subclasses the profile list view's window procedure through its handle, so the
            ' handle must already exist at this point.
            lstProfileWndProc = New clsLstProfile.SubClassing(Me.lstProfile.Handle)
            lstProfileWndProc.SubClass = True
            ' The global reference is set before the lists are filled, so that code run during the
            ' filling can reach this form.
            g_oFrmMain = Me  ' Assign this instance of the main form to the global variable
            FillQuickConnectList()
            FillProfileList() ' Fill all Profiles with the setting stored in the Registry

            trvProfiles.ExpandAll()
            ' Selects the first saved profile, if any, so that the profile-dependent menus have a
            ' target.
            If trvProfiles.Nodes.Item(1).GetNodeCount(False) > 0 Then
                trvProfiles.Focus()
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).Nodes(0)
            End If
            trvProfiles.HideSelection = False

            If gRegStatus <> registration.Registered Then
                Me.Text = "Auto FTP Manager - UNREGISTERED"
            End If
            Init()
            'if the product is not registered, disable the scheduled tasks of the first profile
            If moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_CHECKONLY) <> moduleReg.RegStatus.DR_REGISTERED Then
                If File.Exists(g_sTaskFileName) Then
                    Dim oTaskPurge As New IxsaZo.cScheduledTask
                    If trvProfiles.Nodes.Item(1).GetNodeCount(False) > 0 Then
                        oTaskPurge.DisableTasksForProfiles(trvProfiles.Nodes.Item(1).Nodes.Item(0).Text.Trim, g_sTaskFileName, System.Windows.Forms.Application.StartupPath & "\backupinfo.bkf", GetProfileNameForDesc(trvProfiles.Nodes.Item(1).Nodes.Item(0).Text.Trim))
                    End If
                End If
            End If

            'Load the ftp setting from the module
            g_FTPSetting = GetGeneralFTPSetting()
            ' The schedule tree is filled by the schedule manager's shared method before the
            ' selection is set here, so Nodes(0) already holds the task nodes.
            frmScheduleManager.SharedFillTaskList()
            trvSchedules.ContextMenu = CMenuSchedules

            ' Selects the first task when one exists, and otherwise selects the schedules root
            ' itself.
            If trvSchedules.Nodes.Item(0).GetNodeCount(False) <> 0 Then
                trvSchedules.Focus()
                trvSchedules.SelectedNode = trvSchedules.Nodes.Item(0).Nodes(0)
            Else
                trvSchedules.Focus()
                trvSchedules.SelectedNode = trvSchedules.Nodes.Item(0)
            End If
            trvSchedules.HideSelection = False
            AddItemsToTreeView()

            trvSchedules.ExpandAll()

            ' The splash form is closed only after all loading has finished, and it is closed
            ' again in each catch path so it never stays open after a failure.
            If Not oFrmSplash Is Nothing Then
                oFrmSplash.Close()
            End If
            ' A stored value of 0 for the scheduler setting is changed to 1 at every start, so the
            ' scheduler always begins enabled.
            If GetAppKeyValue(AFMRegData.ENABLE_SCHEDULER) = 0 Then
                SetAppKeyValue(AFMRegData.ENABLE_SCHEDULER, 1)
            End If
        Catch oThreadEx As System.Threading.ThreadAbortException
            If Not oFrmSplash Is Nothing Then
                oFrmSplash.Close()
            End If
            Exit Try
        Catch Ex As Exception
            If Not oFrmSplash Is Nothing Then
                oFrmSplash.Close()
            End If
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "MainFormLoad"
                .ErrDescriptionForBug = Ex.Message
                .Errn = -1
                .ErrStacktrace = Ex.StackTrace
                .Errp = Ex.Source
            End With
            frm.ShowDialog()
            Exit Try
        Finally
        End Try
    End Sub

    '******************************************************************************
    'Procedure:         frmMain->OnLoad
    'Description:       Minimizes the window when requested, restores the window
    '                   position saved in the registry and selects the first
    '                   profile
    'Parameters passed: None
    'Returns:           Nothing         
    '******************************************************************************
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        ' Settings are applied before the base load runs. A SecurityException raised while reading
        ' the registry shows the write-permission alert instead of ending the load.
        Try
            ' With minimize-to-tray checked, the window starts minimized and hidden from the
            ' taskbar, and the tray notice form is shown unless the startup message setting says
            ' not to show it.
            If mnuToolsMinimize.Checked Then
                Me.ShowInTaskbar = False
                Me.WindowState = FormWindowState.Minimized
                If getDisplayMessageAtStartup() = False Then
                    Dim frm As New frmMinimizedToTray
                    frm.ShowDialog()
                End If
            End If
            'restore position
            If GetAppKeyValue(AFMRegData.LEFT) <> -1 Then
                gfrm_main.WindowState = FormWindowState.Normal
                gfrm_main.Left = GetAppKeyValue(AFMRegData.LEFT)
                gfrm_main.Top = GetAppKeyValue(AFMRegData.TOP)
                gfrm_main.Width = GetAppKeyValue(AFMRegData.WIDTH)
                gfrm_main.Height = GetAppKeyValue(AFMRegData.HEIGHT)
            Else
                gfrm_main.WindowState = FormWindowState.Maximized
            End If

            If GetAppKeyValue(AFMRegData.NEWSLETTER) = 1 Then
                If gRegStatus <> registration.Registered Then
                    Dim oFrmNewsLetter As New frmNewsletter
                    Application.DoEvents()
                End If
            End If
        Catch Exp As System.Security.SecurityException
            ShowMsgBox(AFM_Message.AFM_Messages.NOT_WRITE_PERMISSION_ALERT, Me)
            Dim oFrmNewsLetter As New frmNewsletter
            Application.DoEvents()
        End Try
        ' Runs outside the Try so that the first saved profile is selected even after the security
        ' alert.
        If trvProfiles.Nodes.Item(1).GetNodeCount(False) > 0 Then
            trvProfiles.Focus()
            trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Lets other forms run the startup sequence again: the window is hidden and MainFormLoad
    ''' rebuilds its state. No value is ever assigned, so the function returns Nothing.
    ''' </summary>
    Public Function CallOnLoad()
        'this method can be called from other forms
        Me.Hide()
        MainFormLoad()

    End Function

    ' to invoke file manager when we double click on active profile
    Private Sub trvProfiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvProfiles.DoubleClick

        ' Double-clicking a root node switches to the first tab. If that root has no children, the
        ' matching create action opens: a new profile for root 1, or quick connect for root 0.
        If (trvProfiles.SelectedNode Is trvProfiles.Nodes(1)) Then
            _filler.SelectedIndex = 0
            If trvProfiles.Nodes.Item(1).GetNodeCount(False) = 0 Then
                mnuFileNewProfile_Click(mnuFileNewProfile, New System.EventArgs)
            End If
            Exit Sub
        ElseIf (trvProfiles.SelectedNode Is trvProfiles.Nodes(0)) Then
            _filler.SelectedIndex = 0
            If trvProfiles.Nodes.Item(0).GetNodeCount(False) = 0 Then
                mnuFileQuickConnect_Click(mnuFileQuickConnect, New System.EventArgs)
            End If
            Exit Sub
        End If

        ' For any profile node, the file manager is opened through the toolbar handler, just as if
        ' its button had been pressed.
        ToolBar1_ButtonClick(Me.tbFileManager, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.tbFileManager))
        ChangeStopEnablityForTransfer()

        ' For a saved profile that has an entry in the transfer thread's list (an index above -1),
        ' the stop command is enabled.
        If Not oThreading Is Nothing Then
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
                Dim iLoc As Integer
                iLoc = oThreading.GetIndexOfProfile(GetProfileNameForDesc(trvProfiles.SelectedNode.Text))
                If iLoc > -1 Then
                    EnableStop(True)
                End If
            End If
        End If
    End Sub

    Private Sub mnuToolsAutoNavigation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsAutoNavigation.Click
        If mnuToolsAutoNavigation.Checked = False Then
            mnuToolsAutoNavigation.Checked = True
            setAutomaticNavigationFlag(True)
        Else
            mnuToolsAutoNavigation.Checked = False
            setAutomaticNavigationFlag(False)
        End If
    End Sub

    ''' <summary>
    ''' Sets the File menu items just before it opens, based on the file manager's state. Any
    ''' exception is swallowed so the menu still opens with its last state.
    ''' </summary>
    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.Popup
        Try
            Dim oSelectedTab As Crownwood.Magic.Controls.TabPage
            oSelectedTab = _filler.SelectedTab
            ' The menu is updated only when the current tab's title contains "file manager" in any
            ' case, and the active control is not the docking window's tab strip.
            If (oSelectedTab.Title.ToLower.IndexOf("file manager") <> -1) Then
                If Not Me.ActiveControl.GetType.Equals(GetType(Crownwood.Magic.Docking.WindowContentTabbed)) Then
                    oFMControls.checkFileOpenWithVisiblityFromMenu()
                    If oFMControls.CheckForSelectedItem Then
                        mnuFileRename.Enabled = True
                    Else
                        mnuFileRename.Enabled = False
                    End If
                    ' The list view focus decides which side is checked: without focus the local
                    ' marks are checked, with focus the remote marks are checked.
                    If Not oFMControls.CheckForListviewFocus Then
                        If Not oFMControls.CheckForLocalItemMarked() Then
                            mnuFileClearAction.Enabled = False
                        Else
                            mnuFileClearAction.Enabled = True
                        End If
                    Else
                        If Not oFMControls.CheckForRemoteItemMarked Then
                            mnuFileClearAction.Enabled = False
                        Else
                            mnuFileClearAction.Enabled = True
                        End If
                    End If

                    If oFMControls.CheckForAnyMarkedFile Then
                        mnuFileClearAllMarks.Enabled = True
                    Else
                        mnuFileClearAllMarks.Enabled = False
                    End If

                    Dim oProfileRecord As cFMControls
                    ' The file manager record is looked up by the text of the selected tree node,
                    ' so a profile node must be selected while its file manager tab is open.
                    oProfileRecord = GetFMOfProfile(trvProfiles.SelectedNode.Text)

                    ' While a transfer runs, upload, download, delete and rename are disabled. The
                    ' else branch does not turn rename back on; it keeps the value set above from
                    ' the item selection.
                    If oProfileRecord.IsAnyDataTransferOn Then
                        mnuFileUpload.Enabled = False
                        mnuFileDownload.Enabled = False
                        mnuFileDelete.Enabled = False
                        mnuFileRename.Enabled = False
                    Else
                        mnuFileUpload.Enabled = True
                        mnuFileDownload.Enabled = True
                        mnuFileDelete.Enabled = True
                    End If
                End If
            End If
        Catch Exp As Exception
        End Try
    End Sub


    Private Sub mnuFileOpenWith_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenWith.Click
        oFMControls.operationOpenWith()
    End Sub

    ''' <summary>
    ''' Deletes the error log of every saved profile after the user confirms. Nothing happens when
    ''' there is no tree or no saved profile.
    ''' </summary>
    Private Sub MenuItem35_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        Dim indx As Integer
        If trvProfiles Is Nothing Then
            MsgBox("No profile present.")
            Exit Sub
        End If
        If trvProfiles.Nodes(1).GetNodeCount(False) <= 0 Then
            MsgBox("No profile present.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If ShowMsgBox(AFM_Message.AFM_Messages.DELETE_ALL_ERRORLOG, Me) = MsgBoxResult.Yes Then
            For indx = 0 To trvProfiles.Nodes(1).GetNodeCount(False) - 1
                ModFnDeleteErrorLog(trvProfiles.Nodes(1).Nodes(indx).Text)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the user's Yes, No or Cancel answer when at least one task node under the schedules
    ''' root has image index 1. It returns No without asking when the tree is missing, is empty or
    ''' has no such node.
    ''' </summary>
    Public Function CheckAnyTaskPresentAndMinimize() As MsgBoxResult
        If trvSchedules Is Nothing Then
            Return (MsgBoxResult.No)
        End If

        If trvSchedules.Nodes(0).GetNodeCount(False) <= 0 Then
            Return (MsgBoxResult.No)
        End If
        Dim iCounter As Integer
        For iCounter = 0 To trvSchedules.Nodes(0).GetNodeCount(False) - 1
            If trvSchedules.Nodes(0).Nodes(iCounter).ImageIndex = 1 Then
                Return MsgBox("You have one or more tasks scheduled in Task Scheduler." + ControlChars.CrLf + "If you close Auto FTP Manager, the scheduled tasks will not be invoked." + ControlChars.CrLf + "Do you want to run Auto FTP Manager in the background instead?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "Auto FTP Manager")
            End If
        Next
        Return (MsgBoxResult.No)
    End Function

    ''' <summary>
    ''' Adds a quick-connect profile and then brings the profile tab to the front.
    ''' </summary>
    Public Sub mnuFileQuickConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileQuickConnect.Click
        'this method will invoke Quick Connect
        AddQuickConnectProfile()
        Call SetProfileTabAtTop()
    End Sub

    ''' <summary>
    ''' Reloads the global quick-connect list from its stored source and returns nothing.
    ''' </summary>
    Private Function refreshQuickConnectList()
        g_arLstQuickConnect = getQuickConnectList()
    End Function

    ''' <summary>
    ''' Returns the position of a description in the profile description list. The scan starts at
    ''' index 1, so entry 0 is never matched, and -1 means the description is not found.
    ''' </summary>
    Public Function getIndexOfProfileRecord(ByVal szProfileDescrName As String) As Integer
        Dim indx As Integer
        Dim szProfNames() As String = GetProfileDescList()
        For indx = 1 To szProfNames.Length - 1
            If szProfNames(indx) = szProfileDescrName Then
                Return indx
            End If
        Next
        Return -1

    End Function

    Private Sub cMnuQuickConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cMnuQuickConnect.Click
        mnuFileQuickConnect_Click(mnuFileQuickConnect, New EventArgs)
    End Sub

    ''' <summary>
    ''' Disables the profile actions that the quick-connect mode turns off, including both
    ''' synchronize and stop.
    ''' </summary>
    Private Function QuickConnect_disableProfileActions()
        mnuFileProfActionsSynch.Enabled = False
        mnuViewErrorLog.Enabled = False
        mnuFileProfActionsErrorLogClear.Enabled = False
        mnuToolsBackup.Enabled = False
        mnuToolsCleanup.Enabled = False
        mnuToolsComparator.Enabled = False
        MenuItem35.Enabled = False
        mnuFileProfActionsStop.Enabled = False
        tbSynchronize.Enabled = False
        tbStop.Enabled = False
    End Function

    ''' <summary>
    ''' Turns the profile actions back on. Clearing all error logs is enabled only when some saved
    ''' profile has a log file, and stop is set by the transfer state instead of being enabled
    ''' outright.
    ''' </summary>
    Private Function QuickConnect_enableProfileActions()
        mnuFileProfActionsSynch.Enabled = True
        mnuViewErrorLog.Enabled = True
        mnuFileProfActionsErrorLogClear.Enabled = True
        mnuToolsBackup.Enabled = True

        Dim osFileName As String
        Dim iCnt As Integer
        Dim bErrorLog As Boolean
        For iCnt = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
            ' The log path is built from the trimmed node text; for example, a profile "Site1"
            ' maps to "<startup folder>\ErrorLog\Site1 error.log".
            osFileName = Application.StartupPath & "\ErrorLog\" & trvProfiles.Nodes.Item(1).Nodes(iCnt).Text.Trim & " error.log"
            If IO.File.Exists(osFileName) Then
                bErrorLog = True
            End If
        Next
        If bErrorLog = True Then
            MenuItem35.Enabled = True
        Else
            MenuItem35.Enabled = False
        End If

        tbSynchronize.Enabled = True

        ChangeStopEnablityForTransfer()
    End Function


    ''' <summary>
    ''' Sets the Tools menu items just before it opens. Convert is shown only for quick-connect
    ''' nodes, and the transfer mode item is enabled only when the current tab title contains "[File
    ''' Manager]", which is case-sensitive, unlike the check in mnuFile_Popup.
    ''' </summary>
    Private Sub mnuTools_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTools.Popup
        If trvProfiles.Nodes(1).GetNodeCount(False) > 0 Then
            mnuToolsScheduler.Enabled = True
            mnuToolsEnableScheduler.Enabled = True
        Else
            mnuToolsScheduler.Enabled = False
            mnuToolsEnableScheduler.Enabled = False
        End If
        If Not trvProfiles.SelectedNode Is Nothing Then
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
                mnuToolsConvert.Visible = True
            Else
                mnuToolsConvert.Visible = False
            End If
        End If
        If _filler.SelectedTab.Title.IndexOf("[File Manager]") <> -1 Then
            mnuToolsTransferMode.Enabled = True
        Else
            mnuToolsTransferMode.Enabled = False
        End If
        'the if next to the following code (which disables the tools>schedular menu) is written in case we are
        'calling the schedular to backup in the backup >> create new profile case. the backup menu is enabled.
        If mnuToolsEnableScheduler.Text <> "Disable Scheduler" Then
            mnuToolsScheduler.Enabled = False
        Else
            mnuToolsScheduler.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected quick-connect entry into the saved-profile tree and the profile list view
    ''' at the same position. It also drops the entry from the quick-connect list and writes that
    ''' list back to storage.
    ''' </summary>
    Private Sub mnuToolsConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsConvert.Click
        If Not trvProfiles.SelectedNode Is Nothing Then
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
                Dim szProfileName As String
                Dim tnProf As TreeNode
                Dim lviListItem As ListViewItem
                Dim iIndexOfTreeNode As Integer
                szProfileName = trvProfiles.SelectedNode.Text
                tnProf = trvProfiles.SelectedNode
                ' The target position comes from the entry's place in the description list.
                ' Positions past the end of the saved-profile list are clamped to the end; for
                ' example, index 5 with 3 saved profiles inserts at 3, which appends the entry.
                iIndexOfTreeNode = getQuickProfileIndexFromList(szProfileName)
                If iIndexOfTreeNode <> -1 Then
                    If iIndexOfTreeNode > trvProfiles.Nodes(1).GetNodeCount(False) Then
                        iIndexOfTreeNode = trvProfiles.Nodes(1).GetNodeCount(False)
                    End If
                    trvProfiles.Nodes.Item(1).Nodes.Insert(iIndexOfTreeNode, (New TreeNode(szProfileName, tnProf.ImageIndex, tnProf.SelectedImageIndex)))
                    ' The list view row gets four empty or default sub-items, so its columns line
                    ' up with the other rows; the last one shows "Not scheduled".
                    lviListItem = lstProfile.Items.Insert(iIndexOfTreeNode, szProfileName)
                    lviListItem.SubItems.Add("")
                    lviListItem.SubItems.Add("")
                    lviListItem.SubItems.Add("")
                    lviListItem.SubItems.Add("Not scheduled")

                    If g_arLstQuickConnect.IndexOf(szProfileName) <> -1 Then
                        g_arLstQuickConnect.Remove(szProfileName)
                        rewriteQuickList()
                    End If

                    ' The new node is selected before the old quick-connect node is removed. The
                    ' old node is removed only when it is still the selected node.
                    If tnProf.IsSelected Then
                        trvProfiles.SelectedNode = trvProfiles.Nodes(1).Nodes(iIndexOfTreeNode)
                        trvProfiles.Nodes.Remove(tnProf)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the 0-based position of a quick-connect description, taken as its index in the
    ''' description list minus 1, which skips entry 0. For example, with the list [entry0, A, B] and
    ''' B a quick-connect profile, the result is 1; otherwise the result is -1.
    ''' </summary>
    Private Function getQuickProfileIndexFromList(ByVal szProfileDescr As String) As Integer
        Dim szProfNames() As String = GetProfileDescList()
        Dim indx As Integer
        For indx = 1 To szProfNames.Length - 1
            If isQuickConnectProfile(szProfNames(indx)) And (szProfNames(indx) = szProfileDescr) Then
                Return (indx - 1)
            End If
        Next
        Return -1
    End Function

    Private Sub cMnuConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuConvert.Click
        mnuToolsConvert_Click(mnuToolsConvert, New EventArgs)
    End Sub

    ''' <summary>
    ''' Finds a node by exact text, checking saved profiles first and then quick-connect entries,
    ''' and returns Nothing when neither root holds it.
    ''' </summary>
    Private Function getProfileNode(ByVal szProfileName As String) As TreeNode
        Dim idx As Integer
        For idx = 0 To trvProfiles.Nodes(1).GetNodeCount(False) - 1
            If (szProfileName = trvProfiles.Nodes(1).Nodes(idx).Text) Then
                Return trvProfiles.Nodes(1).Nodes(idx)
            End If
        Next
        For idx = 0 To trvProfiles.Nodes(0).GetNodeCount(False) - 1
            If (szProfileName = trvProfiles.Nodes(0).Nodes(idx).Text) Then
                Return trvProfiles.Nodes(0).Nodes(idx)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows the active icon, both normal and selected, on the profile's node; an unknown profile
    ''' is ignored. The function returns Nothing.
    ''' </summary>
    Public Function setActiveProfileIcon(ByVal szProfileName As String)
        Dim nd As TreeNode
        nd = getProfileNode(szProfileName)
        If Not nd Is Nothing Then
            nd.ImageIndex = IMAGE_ACTIVE_PROFILE
            nd.SelectedImageIndex = IMAGE_ACTIVE_PROFILE

        End If

    End Function

    ''' <summary>
    ''' Shows the inactive icon on the profile's node. Any exception is swallowed, so callers see no
    ''' failure from this step.
    ''' </summary>
    Public Function setInActiveProfileIcon(ByVal szProfileName As String)
        Try
            Dim nd As TreeNode
            nd = getProfileNode(szProfileName)
            If Not nd Is Nothing Then
                nd.ImageIndex = IMAGE_INACTIVE_PROFILE
                nd.SelectedImageIndex = IMAGE_INACTIVE_PROFILE

            End If
        Catch Exp As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored transfer mode and checks the matching item in both the Tools menu and the
    ''' context menu. Items are only checked, never cleared, so this relies on being run at load,
    ''' when no item is checked yet.
    ''' </summary>
    Private Function getTransferMode() As Integer
        Try
            Dim rgRootNode As Microsoft.Win32.RegistryKey
            Dim iTransferMode As Integer

            rgRootNode = Registry.CurrentUser.OpenSubKey(m_sRegPath, False)
            ' When the value is missing, Auto is written back as the stored default and returned.
            ' A key that cannot be opened ends in the catch block instead, which also selects Auto
            ' but writes nothing.
            If rgRootNode.GetValue(m_sTransferMode) Is Nothing Then
                rgRootNode.Close()
                setTransferMode(BT_TRANSFER_AUTO)
                getTransferMode = BT_TRANSFER_AUTO
                mnuToolsTransferModeAuto.Checked = True
                cMnuTransferModeAuto.Checked = True
            Else
                iTransferMode = CInt(rgRootNode.GetValue(m_sTransferMode))
                rgRootNode.Close()
                ' A stored value that matches none of the three modes checks no item, but it is
                ' still returned as it was read.
                Select Case iTransferMode
                    Case BT_TRANSFER_AUTO
                        mnuToolsTransferModeAuto.Checked = True
                        cMnuTransferModeAuto.Checked = True
                    Case BT_TRANSFER_ASCII
                        mnuToolsTransferModeASCII.Checked = True
                        cMnuTransferModeASCII.Checked = True
                    Case BT_TRANSFER_BINARY
                        mnuToolsTransferModeBinary.Checked = True
                        cMnuTransferModeBinary.Checked = True
                End Select
                Return iTransferMode
            End If
        Catch Ex As Exception
            getTransferMode = BT_TRANSFER_AUTO
            mnuToolsTransferModeAuto.Checked = True
            cMnuTransferModeAuto.Checked = True
        End Try
    End Function

    ''' <summary>
    ''' Writes the mode under the current user's key, opened with write access. Failures are
    ''' swallowed, so the menus can show a mode that was not saved.
    ''' </summary>
    Private Function setTransferMode(ByVal iFlag As Integer)
        Try
            Dim rgRootNode As Microsoft.Win32.RegistryKey
            rgRootNode = Registry.CurrentUser. _
            OpenSubKey(m_sRegPath, True)
            rgRootNode.SetValue(m_sTransferMode, iFlag)
            rgRootNode.Close()
        Catch Ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Shared by the Tools item and the context menu item. Clicking the mode that is already
    ''' checked does nothing. Otherwise the six items are set so that exactly one mode is checked in
    ''' each menu, and the choice is saved.
    ''' </summary>
    Private Sub mnuToolsTransferModeAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsTransferModeAuto.Click, cMnuTransferModeAuto.Click
        If mnuToolsTransferModeAuto.Checked = True Then
        Else
            mnuToolsTransferModeAuto.Checked = True
            mnuToolsTransferModeASCII.Checked = False
            mnuToolsTransferModeBinary.Checked = False
            cMnuTransferModeAuto.Checked = True
            cMnuTransferModeASCII.Checked = False
            cMnuTransferModeBinary.Checked = False
            setTransferMode(BT_TRANSFER_AUTO)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for ASCII: the Tools menu item's check state decides, both menus are kept alike
    ''' and the mode is saved.
    ''' </summary>
    Private Sub mnuToolsTransferModeASCII_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsTransferModeASCII.Click, cMnuTransferModeASCII.Click

        If mnuToolsTransferModeASCII.Checked = True Then
        Else
            mnuToolsTransferModeAuto.Checked = False
            mnuToolsTransferModeASCII.Checked = True
            mnuToolsTransferModeBinary.Checked = False
            cMnuTransferModeAuto.Checked = False
            cMnuTransferModeASCII.Checked = True
            cMnuTransferModeBinary.Checked = False
            setTransferMode(BT_TRANSFER_ASCII)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for Binary: the Tools menu item's check state decides, both menus are kept
    ''' alike and the mode is saved.
    ''' </summary>
    Private Sub mnuToolsTransferModeBinary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsTransferModeBinary.Click, cMnuTransferModeBinary.Click
        If mnuToolsTransferModeBinary.Checked = True Then
        Else
            mnuToolsTransferModeAuto.Checked = False
            mnuToolsTransferModeASCII.Checked = False
            mnuToolsTransferModeBinary.Checked = True
            cMnuTransferModeAuto.Checked = False
            cMnuTransferModeASCII.Checked = False
            cMnuTransferModeBinary.Checked = True
            setTransferMode(BT_TRANSFER_BINARY)
        End If
    End Sub

    ''' <summary>
    ''' Starts the chosen first action on the current profile, mostly by calling the toolbar or menu
    ''' handlers directly. It returns True only when the schedule action adds a task for a non-empty
    ''' profile name; every other path, including OPER_NONE, returns the default False.
    ''' </summary>
    Private Function performFirstOpeartionOnProfile(ByVal iOperation As Integer, Optional ByVal m_sProfileName As String = "") As Boolean
        Select Case iOperation
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_FILEMANAGER
                ToolBar1_ButtonClick(tbFileManager, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.tbFileManager))
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_SYNCHRONIZE
                ToolBar1_ButtonClick(tbSynchronize, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.tbSynchronize))
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_BACKUP
                ToolBar1_ButtonClick(tbBackup, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.tbBackup))
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_CLEANUP
                mnuToolsCleanup_Click(mnuToolsCleanup, New System.EventArgs)
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_COMPARE
                ToolBar1_ButtonClick(tbComparator, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.tbComparator))
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_SCHEDULE
                If Not m_sProfileName = "" Then
                    If AddTaskForProfile(m_sProfileName) = True Then
                        Return True
                    End If
                End If
            Case AP_PROF_ACTIONS_OPERATIONS.OPER_NONE
        End Select
    End Function

    ''' <summary>
    ''' Passes the window handle to the serial entry routine. On success it records the registered
    ''' status, hides the registration menu items and removes the unregistered mark from the title.
    ''' </summary>
    Private Sub mnuHelpEnterSerial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpEnterSerial.Click
        Try
            If moduleReg.RegDoReg(Me.Handle.ToInt32, moduleReg.RegCmd.RC_ENTERSERIAL) = moduleReg.RegStatus.DR_REGISTERED Then
                gRegStatus = registration.Registered
                mnuRegSep.Visible = False
                mnuHelpRegister.Visible = False
                mnuHelpEnterSerial.Visible = False
                Me.Text = "Auto FTP Manager"

            End If

        Catch ex As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpEnterSerial_Click"
                .ErrDescriptionForBug = (ex.Message)
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frm.ShowDialog(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the support forum page by starting explorer with the quoted address.
    ''' </summary>
    Private Sub mnuHelpSupportForums_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSupportForums.Click

        Try  ' Try block to open the site URL in default browser window

            Dim sUrl As String
            sUrl = "explorer ""http://www.vendor-site.example/forums/default.aspx"""
            ' With Wait set to True and a timeout of -1, the call blocks until the started process
            ' exits.
            Shell(sUrl, AppWinStyle.MaximizedFocus, True, -1)

        Catch Exp As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpSupportForums_Click"
                .ErrDescriptionForBug = (Exp.Message)
                .Errn = -1
                .ErrStacktrace = Exp.StackTrace
                .Errp = Exp.Source
            End With
            frm.ShowDialog(Me)
        End Try

    End Sub

End Class
End Namespace
