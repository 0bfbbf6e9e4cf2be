#Region "Imports"

Imports System.IO
Imports acclIconComboBox.acclIconComboBox.ImageComboItem
Imports System.Runtime.Serialization.Formatters.Binary
Imports AFM_Message
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions

#End Region

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Menu Items Handles"

    ''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' This routine handle the Delete Profile command which comes
    ''' under the Profile menu at level 1 (Edit->Profile->Delete) and
    ''' cMnuDelProf of the Context menu
    ''' </summary>
    ''' <param name="sender">Sender object</param>
    ''' <param name="e">sender arguments</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 26/02/07 Created
    ''' </history>
    Private Sub cMnuDelProf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuDelProf.Click
        Dim i As Integer
        Dim oTreeNode As TreeNode
        Try
            If trvProfiles.SelectedNode Is Nothing Then Exit Sub
            ' Nodes(0) is the quick connect root and Nodes(1) is the automated transfer root.
            ' Neither root can be deleted, and the tree must always have both.
            If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                ShowMsgBox(AFM_Messages.AP_NOT_TO_DEL_PROFILE_NODE, Me)
            ElseIf IsExplicitlyActivatedProfile(trvProfiles.SelectedNode.Text) Then
                'The profile is explicitly activated by the user. An attempt to delete it would
                'terminate the transfer, so ignore the delete attempt and display a message to the user
                Me.Cursor = Cursors.Arrow
                ShowMsgBox(AFM_Messages.AP_CANT_DEL_PROF_ACT_BY_USER, Me)
            Else
                oTreeNode = trvProfiles.SelectedNode
                ' -1 means no profile record matches the node text. The handler then returns
                ' without asking the user anything.
                i = Me.getIndexOfProfileRecord(oTreeNode.Text)
                If i = -1 Then Exit Sub

                If ShowMsgBox(AFM_Messages.AP_CONFIRM_DELETE_PROFILE, Me) = MsgBoxResult.Yes Then
                    'Check whether the profile being deleted is a quickconnect or not
                    If isQuickConnectProfile(oTreeNode.Text) = False Then
                        ' Deletion is refused while the profile is queued in oThreading, running
                        ' in objMainSynchThread, or open in a tab. The first two checks use the
                        ' profile name, not the description shown in the tree.
                        If (oThreading.GetIndexOfProfile(GetProfileNameForDesc(oTreeNode.Text)) > -1) Or objMainSynchThread.isProfileOpearting(GetProfileNameForDesc(oTreeNode.Text)) = True Or IsProfileTabOpen(oTreeNode.Text) = True Then
                            'The user attempted to delete a profile which is in open state
                            ShowMsgBox(AFM_Messages.AP_PROF_OPEN_IN_TABCONTROL, Me)
                        Else
                            ' GetNodeCount(False) counts only direct children. A count of 1 means
                            ' this is the last automated profile, so tasks stored under "<ALL>"
                            ' are removed along with its own tasks.
                            If trvProfiles.Nodes(1).GetNodeCount(False) = 1 Then
                                DeleteTasksByProfile(oTreeNode.Text)
                                DeleteTasksByProfile("<ALL>")
                            Else : DeleteTasksByProfile(oTreeNode.Text)
                            End If
                            ' The backup entries and the cache are keyed by the profile name, so
                            ' the tree text has to be turned into a name first.
                            modDeleteBackupEntries(GetProfileNameForDesc(oTreeNode.Text))
                            'removing the cached file if any
                            modfnDeleteCache(GetProfileNameForDesc(oTreeNode.Text))
                            'Deleting the profile record
                            DeleteProfile(i)
                            ' The list item is found by the same text as the tree node. It must be
                            ' removed before the tree is rebuilt, otherwise the list and the tree
                            ' fall out of step.
                            lstProfile.Items(getIndexOfProfileFromList(oTreeNode.Text)).Remove()
                            oTreeNode.Remove()
                            'In case the profile is also a scheduled profile and is being deleted,
                            'rebuild the scheduler
                            BuildScheduleStack(oTimer)
                            frmScheduleManager.SharedFillTaskList()
                            'Clear and refresh the TreeView
                            Me.ClearTreeView()
                            Me.AddItemsToTreeView()
                        End If
                    ElseIf IsProfileTabOpen(oTreeNode.Text) = True Then
                        ShowMsgBox(AFM_Messages.AP_PROF_OPEN_IN_TABCONTROL, Me)
                        Exit Sub
                    Else 'This is a quickconnect profile lets delete this
                        ' The quick connect entry is removed only if the name is in
                        ' g_arLstQuickConnect. The list is rewritten before the profile record is
                        ' deleted. If the name is missing, nothing is deleted, but the redirection
                        ' hash is still rebuilt.
                        If g_arLstQuickConnect.IndexOf(oTreeNode.Text) <> -1 Then
                            g_arLstQuickConnect.Remove(oTreeNode.Text)
                            rewriteQuickList()
                            DeleteProfile(i)
                            oTreeNode.Remove()
                        End If
                    End If
                    'Whether the deleted profile is a quickconnect profile or an
                    'automated profile the profile redirection hash needs to be reconstructed
                    'as it gets stale and may return erroneous positions.
                    BuildProfRedirectHash()
                End If
            End If
        Catch ex As Exception
            ' Every exception in this handler is reported through the frmSendError dialog and goes
            ' no further, and Errn is always -1.
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "cMnuDelProf_click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    ''' <summary>
    ''' This will add the empty subitems for a new entry of the profile list view.
    ''' </summary>
    ''' <param name="oPLVItem">Profile List View Item whose subitems needs to be added</param>
    ''' <remarks></remarks>
    Private Function AddSubItemsToProfileLV(ByVal oPLVItem As ListViewItem)
        Try
            ' The item text is SubItems(0), so these six entries take indexes 1 to 6. Index 4
            ' starts as "Not scheduled", and indexes 5 and 6 are filled later with the local and
            ' remote folders.
            oPLVItem.SubItems.Add("")
            oPLVItem.SubItems.Add("")
            oPLVItem.SubItems.Add("")
            oPLVItem.SubItems.Add("Not scheduled")
            oPLVItem.SubItems.Add("")
            oPLVItem.SubItems.Add("")
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "AddSubItemsToProfileLV"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Function

    ''' <summary>
    ''' This routine handles the View Sync Log command which comes
    ''' under the Profile menu at level 1 (Tools->Profile->View Sync Log) and
    ''' the cMnuViewErrorLog of the Context menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 26/02/07 Implemented
    ''' </history>
    Private Sub cMnuViewErrorLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuViewErrorLog.Click
        'Raise click on Edit->Profile->View Sync Log
        mnuViewErrorLog_Click(mnuViewErrorLog, New EventArgs)
    End Sub

    ''' <summary>
    ''' Raising click event for Edit->Profile->New Profile command
    ''' </summary>
    ''' <param name="sender">Sender Object</param>
    ''' <param name="e">Sender arguments</param>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Sub mnuFileNewProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNewProfile.Click
        Dim i_iOperation As Integer
        Dim oFrmNewProf As frmNewProfileWizard
        Dim i_sNewProfileDesc As String
        Dim i_sSelProfileNode As TreeNode
        Try
            Application.DoEvents()
            ' If GetTotalProfile returns False, the wizard is never opened.
            If GetTotalProfile() = False Then
                Exit Sub
            End If
            oFrmNewProf = New frmNewProfileWizard(0, "")
            'Preserve the selected node so that it can be restored if the user clicks on cancel button on profile wizard
            If trvProfiles.SelectedNode IsNot Nothing Then i_sSelProfileNode = trvProfiles.SelectedNode

            ' The flag is cleared before the wizard is shown, so the wizard always runs with
            ' g_bModifyProfile False.
            g_bModifyProfile = False
            'If the user Presses Cancel Then Exit This Sub.
            If oFrmNewProf.ShowDialog(Me) = DialogResult.Cancel Then
                'In case the user press cancel then clean up all the allocated resources and exit from the routine
                oFrmNewProf.Dispose()
                GC.Collect()
                'Restore the previously selected node in the treeview
                If Not i_sSelProfileNode Is Nothing Then trvProfiles.SelectedNode = i_sSelProfileNode
                Exit Sub
            End If
            'Save the to be performed operation on newly created profile
            i_iOperation = CType(oFrmNewProf.m_iOperation, AP_PROF_ACTIONS_OPERATIONS)
            ' If neither option is checked, no node is added and i_sNewProfileDesc stays Nothing
            ' when it reaches performFirstOpeartionOnProfile.
            If oFrmNewProf.OptAutomation.Checked = True Then
                'Add the place holders in ListView and TreeView
                'Append node on Automated Transfer Node
                trvProfiles.Nodes(1).Nodes.Add(New TreeNode(oFrmNewProf.m_sNewProfileName, IMAGE_INACTIVE_PROFILE, IMAGE_INACTIVE_PROFILE))
                AddSubItemsToProfileLV(lstProfile.Items.Add(oFrmNewProf.m_sNewProfileName, 0))
                ' SubItems(5) and SubItems(6) exist only because AddSubItemsToProfileLV added six
                ' subitems just above. The lookup uses the trimmed name.
                lstProfile.Items(getIndexOfProfileFromList(oFrmNewProf.m_sNewProfileName.Trim)).SubItems(5).Text = oFrmNewProf.txtLocalFolder.Text.Trim()
                lstProfile.Items(getIndexOfProfileFromList(oFrmNewProf.m_sNewProfileName.Trim)).SubItems(6).Text = oFrmNewProf.txtRemoteFolder.Text.Trim()
                ' The node just added is the last child of the root. Selecting it supplies the
                ' description passed to the first operation.
                trvProfiles.SelectedNode = trvProfiles.Nodes(1).LastNode
                i_sNewProfileDesc = trvProfiles.SelectedNode.Text.Trim()
            ElseIf oFrmNewProf.OptQuickConnect.Checked = True Then
                'append node on quick connect node
                trvProfiles.Nodes(0).Nodes.Add(New TreeNode(oFrmNewProf.m_sNewProfileName, IMAGE_INACTIVE_PROFILE, IMAGE_INACTIVE_PROFILE))
                trvProfiles.SelectedNode = trvProfiles.Nodes(0).LastNode
                addQuickConnect(oFrmNewProf.m_sNewProfileName)
                i_sNewProfileDesc = trvProfiles.SelectedNode.Text.Trim()
            End If
            oFrmNewProf.Dispose()
            GC.Collect()
            ' Adding a node changes profile positions, so the redirection hash is rebuilt here,
            ' just as it is after a delete.
            BuildProfRedirectHash()
            ' True brings the schedule tab to the front; otherwise the profile tab is shown.
            If performFirstOpeartionOnProfile(i_iOperation, i_sNewProfileDesc) = True Then
                SetScheduleTabAtTop()
            Else : SetProfileTabAtTop()
            End If
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "cMnuFileNewProfile_click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Raising click event of Tools->Synch Profile->submenu command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuFileProfActionsSynch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileProfActionsSynch.Click
        ' Menu commands go through the toolbar handler, so a menu item and its button always do
        ' the same thing.
        ToolBar1_ButtonClick(Me.tbSynchronize, New ToolBarButtonClickEventArgs(Me.tbSynchronize))
    End Sub

    ''' <summary>
    ''' Raising click event of Tools->Synch Profile->submenu command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuFileProfActionsStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileProfActionsStop.Click
        ToolBar1_ButtonClick(Me.tbStop, New ToolBarButtonClickEventArgs(Me.tbStop))
    End Sub

    ''' <summary>
    ''' Raising click event of Tools->Synch Profile->submenu command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuFileProfActionsPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileProfActionsPreview.Click
        ToolBar1_ButtonClick(Me.tbFileManager, New ToolBarButtonClickEventArgs(Me.tbFileManager))
    End Sub

    ''' <summary>
    ''' Raising click event of Tools->Synch Profile->submenu command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuEditProfProps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditProfProps.Click
        ToolBar1_ButtonClick(Me.tbViewProfile, New ToolBarButtonClickEventArgs(Me.tbViewProfile))
    End Sub

    ''' <summary>
    ''' Raising click event of Tools->Synch Profile->submenu command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuEditProfDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditProfDel.Click
        ToolBar1_ButtonClick(Me.tbDelProfile, New ToolBarButtonClickEventArgs(Me.tbDelProfile))
    End Sub

    Private Sub mnuToolsSynchProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolBar1_ButtonClick(Me.tbSynchronize, New ToolBarButtonClickEventArgs(Me.tbSynchronize))
    End Sub

    Private Sub mnuToolsBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsBackup.Click, cMnuBackup.Click
        ToolBar1_ButtonClick(Me.tbBackup, New ToolBarButtonClickEventArgs(Me.tbBackup))
    End Sub

    Private Sub mnuToolsComparator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsComparator.Click, cMnuCompareFiles.Click
        ToolBar1_ButtonClick(Me.tbComparator, New ToolBarButtonClickEventArgs(Me.tbComparator))
    End Sub

    Private Sub mnuToolsScheduler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsScheduler.Click
        ToolBar1_ButtonClick(Me.tbScheduler, New ToolBarButtonClickEventArgs(Me.tbScheduler))
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' This routine deletes the sync log for the profile selected in the treeview.
    ''' The selected profile can be either the quick connect profile or an automated profile.
    ''' </summary>
    ''' <param name="sender">Sender Object</param>
    ''' <param name="e">Sender arguments</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 26/02/07 Implemented
    ''' </history>
    Private Sub mnuFileProfActionsErrorLogClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuClearErrorLog.Click, mnuFileProfActionsErrorLogClear.Click
        Try
            ' Or does not short-circuit, so Nodes(0) and Nodes(1) are read even when nothing is
            ' selected. This needs both root nodes to exist.
            If trvProfiles.SelectedNode Is Nothing Or (trvProfiles.SelectedNode Is trvProfiles.Nodes(1)) Or (trvProfiles.SelectedNode Is trvProfiles.Nodes(0)) Then
                ShowMsgBox(AFM_Messages.CANT_SHOW_ERR_LOG_FOR_NULL_PROF, Me)
            Else
                modUtilFuns.ModFnDeleteErrorLog(trvProfiles.SelectedNode.Text)
            End If
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuFileProfActionsErrorLogClear_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' This subroutine handles the Exit menu item click
    ''' and call the close method
    ''' </summary>
    ''' <param name="sender">Sender Object</param>
    ''' <param name="e">Sender arguments</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 26/02/07 Error Handling added
    ''' </history>
    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuFileExit_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' This method will load the Event/Error keepers of selected profiles and
    ''' Display to end user in frmErrorLogger
    ''' </summary>
    ''' <param name="sender">Sender Object</param>
    ''' <param name="e">Sender arguments</param>
    ''' <remarks></remarks>
    Private Sub mnuViewErrorLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewErrorLog.Click
        Dim i_sProfileName() As String
        Try
            If trvProfiles.SelectedNode Is Nothing Or (trvProfiles.SelectedNode Is trvProfiles.Nodes(1)) Or (trvProfiles.SelectedNode Is trvProfiles.Nodes(0)) Then
                ShowMsgBox(AFM_Messages.CANT_SHOW_ERR_LOG_FOR_NULL_PROF, Me)
            ElseIf Me.lstProfile.SelectedItems.Count > 1 Then
                For Each oSelItem As ListViewItem In Me.lstProfile.SelectedItems
                    If i_sProfileName Is Nothing Then
                        ReDim i_sProfileName(0)
                    ElseIf i_sProfileName.Length = 1 Then
                        ReDim Preserve i_sProfileName(1)
                    Else
                        ReDim Preserve i_sProfileName(UBound(i_sProfileName) + 1)
                    End If
                    i_sProfileName(UBound(i_sProfileName)) = oSelItem.Text
                Next
                ModFnShowMultipleErrorLogs(i_sProfileName)
            Else : ModFnShowErrorLog(Me.trvProfiles.SelectedNode.Text)
            End If
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuViewErrorLog_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

#Region "Item Click subs"

    ''''''''''''''''''''''
    'Help Menu items sub
    ''''''''''''''''''''''
    Private Sub mnuHelpHelpSection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpHelpSection.Click
        'Show Help
        Try
            Me.ToolBar1.Focus()
            Dim oHelpParent As New Windows.Forms.Control()

            ' The help file is looked up relative to the application's startup folder.
            Help.ShowHelp(oHelpParent, Application.StartupPath + "\Help\Auto FTP Manager.chm")

        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpHelpSection_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    ''''''''''''''''''''''
    'Help Menu items sub
    ''''''''''''''''''''''
    Private Sub mnuHelpRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpRegister.Click
        'Show Registration Wizard
        Try

            Dim RetVal As RegStatus
            ' RegDoReg gets the form's window handle. Only DR_REGISTERED hides the register and
            ' serial menu items, resets the title and sets gRegStatus. The About handler repeats
            ' these steps, so the two must be kept in step.
            RetVal = RegDoReg(Me.Handle.ToInt32, RegCmd.RC_REGISTER)
            If RetVal = RegStatus.DR_REGISTERED Then

                gRegStatus = registration.Registered

                mnuRegSep.Visible = False
                mnuHelpRegister.Visible = False
                mnuHelpEnterSerial.Visible = False

                Me.Text = "Auto FTP Manager"

            End If
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpRegister_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try

    End Sub

    ''''''''''''''''''''''
    'Help Menu items sub
    ''''''''''''''''''''''
    Private Sub mnuHelpReportBug_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim sBrowserCommand As String
            sBrowserCommand = "explorer ""http://www.talnevel.com/report_bug.aspx?pid=15"""
            ' With Wait set to True, Shell blocks the UI thread until the launched explorer
            ' process exits.
            Shell(sBrowserCommand, AppWinStyle.MaximizedFocus, True)
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpReportBug_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    Private Sub mnuHelpRequestNewFeature_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim sBrowserCommand As String
            sBrowserCommand = "explorer ""http://www.talnevel.com/new_feature.aspx"""
            Shell(sBrowserCommand, AppWinStyle.MaximizedFocus, True)
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = ""
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub


    Private Sub mnuHelpKnowledgeBase_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim sBrowserCommand As String
            sBrowserCommand = "explorer ""http://www.talnevel.com/knowledge_base.aspx?"""
            Shell(sBrowserCommand, AppWinStyle.MaximizedFocus, True)
        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpKnowledgeBase_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

    Private Sub mnuHelpNewVersion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpNewVersion.Click
        Dim RetVal As RegStatus

        'Check for upgrades
        RetVal = RegDoReg(Me.Handle.ToInt32, RegCmd.RC_CHECKFORUPGRADES)

    End Sub

    Private Sub mnuHelpNewsLetter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpNewsLetter.Click
        Dim RetVal As RegStatus

        RetVal = RegDoReg(Me.Handle.ToInt32, RegCmd.RC_NEWSLETTER)

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpAbout.Click
        Try

            Dim RetVal As RegStatus

            RetVal = RegDoReg(Me.Handle.ToInt32, RegCmd.RC_ABOUT)

            ' These steps mirror the registration handler, so a change to one needs the same
            ' change in the other.
            If RetVal = RegStatus.DR_REGISTERED Then
                mnuRegSep.Visible = False
                mnuHelpRegister.Visible = False
                mnuHelpEnterSerial.Visible = False
                Me.Text = "Auto FTP Manager"
                gRegStatus = registration.Registered
            End If

        Catch ex As Exception
            Dim oSendBug As New frmSendError
            With oSendBug

                .FormNameForBug = "mnuHelpAbout_Click"
                .SubroutineNameForBug = ""
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSendBug.ShowDialog(Me)
        End Try
    End Sub

#End Region

#Region "Save Log"
    ''''''''''''''''''''''''''''
    ''' <summary>
    ''' Handles the Save Log subcommand of the File->Action sub menu
    ''' </summary>
    ''' <param name="sender">Sender Object</param>
    ''' <param name="e">Sender arguments</param>
    ''' <remarks></remarks>
    Private Sub mnuFileProfActionsSaveLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileProfActionsSaveLog.Click
        Dim oSFD As New SaveFileDialog
        Dim i As Integer
        Dim sLogFilename As String
        Dim oWriter As StreamWriter
        Dim i_sProfName As String
        Dim oControls As udtSynchControls

        ' Automated transfer tabs are found by a case-insensitive "Automated Transfer" in the
        ' title. The profile description is the text before " [", so "Backup [Automated Transfer]"
        ' gives "Backup". If " [" is missing, Substring is given -1 and throws, and there is no
        ' handler here.
        If _filler.SelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then
            i_sProfName = _filler.SelectedTab.Title.Substring(0, _filler.SelectedTab.Title.IndexOf(" ["))
            i_sProfName = GetProfileNameForDesc(i_sProfName)
        Else
            ' Any other tab falls back to the tree selection. With no node selected there is no
            ' log to save.
            If trvProfiles.SelectedNode Is Nothing Then Exit Sub
            i_sProfName = trvProfiles.SelectedNode.Text
            i_sProfName = GetProfileNameForDesc(i_sProfName)
        End If
        i = getProfileControlsIndex(i_sProfName)
        If i <> -1 Then
            oControls = Me.arSynchControls(i).GetProfileSynchControls
        Else : Exit Sub
        End If
        'Chk whether the curr log view is empty or not
        If oControls.m_olstSynchQueue.Items.Count <= 0 Then
            'There is no log to save
        Else
            'Filter the dialog to html file only
            oSFD.Filter = "html files (*.html)|*.html"
            oSFD.FilterIndex = 1
            'Restore the current dir to the original dir
            oSFD.RestoreDirectory = True

            'Propose a default name for the current log file to be saved to
            oSFD.FileName = GetProfileDescForName(i_sProfName) + ".html"
            'Show the Save As dialog
            If oSFD.ShowDialog() = DialogResult.OK Then
                ' The item count is checked again after the modal dialog closes, and nothing is
                ' written if the log is empty by then.
                If oControls.m_olstSynchQueue.Items.Count > 0 Then
                    sLogFilename = oSFD.FileName
                    ' IndexOf is case-sensitive and matches anywhere in the name. "log.HTML"
                    ' becomes "log.HTML.html", while "a.html.txt" is left unchanged.
                    If sLogFilename.IndexOf(".html") < 0 Then sLogFilename = sLogFilename & ".html"
                    'check whether the log is a preview or a synch log;
                    'an empty sync type column means a preview log
                    If oControls.m_olstSynchQueue.Items(0).SubItems(3).Text = "" Then
                        CreateSynchLogInHtmlForPreview(sLogFilename)
                    Else : CreateSynchLogInHtmlSynch(sLogFilename)
                    End If

                End If
            End If
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' This function checks whether the tab for the passed profile
    ''' is open in the main frmMain tabcontrol
    ''' </summary>
    ''' <param name="szProfileName">The szProfileName to check</param>
    ''' <param name="bIsContinueTransfer">Flag to handle if the transfer request is 
    ''' a user specified restart transfer on the treenode's continue transfer node
    ''' or used when mainform is reopened with the enabled late restart option setup</param>
    ''' <returns>index of the tab if open, -1 in rest cases</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 26/02/07 Implemented
    ''' </history>
    Private Function checkAnyEarlierSynchTab(ByVal szProfileName As String, Optional ByVal bIsContinueTransfer As Boolean = False) As Integer
        Dim i As Integer
        Dim iStart As Integer
        Dim iOpenTabCount As Integer
        Dim iIndx As Long
        Dim sTempProfileDesc As String

        iStart = 0
        iOpenTabCount = _filler.TabPages.Count - 1
        For i = iStart To iOpenTabCount  'The command executed is for profiles
            ' The title test is a plain substring match, so looking for "Backup" also hits a tab
            ' titled "MyBackup [...]". The exact comparison further down sorts out the false hits.
            If _filler.TabPages(i).Title.IndexOf(szProfileName + " [") <> -1 Then
                'explicitly choosing the tab item instead of raising the treeview click event
                iIndx = _filler.TabPages(i).Title.IndexOf(" [")
                sTempProfileDesc = Microsoft.VisualBasic.Mid(_filler.TabPages(i).Title, 1, iIndx)
                ' The tab is selected before the "Automated Transfer" check because that check
                ' reads SelectedTab. A tab that matches but then fails the later tests stays
                ' selected.
                _filler.TabPages(i).Selected = True
                If _filler.SelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then

                    ' Only the text before " [" is compared here. For "MyBackup [Automated
                    ' Transfer]" that text is "MyBackup", which does not equal "Backup", so the
                    ' loop goes on to the next tab.
                    If String.Compare(sTempProfileDesc, szProfileName) = 0 Then
                        Me._filler.TabPages(i).Selected = True
                        Dim j As Integer
                        j = getProfileControlsIndex(GetProfileNameForDesc(szProfileName))
                        If j <> -1 Then
                            Dim oControls As udtSynchControls
                            oControls = arSynchControls(j).GetProfileSynchControls
                            ' On a normal start with a non-empty log, the user is offered the
                            ' chance to save it first. The log is cleared whether or not they
                            ' save. On a continue transfer the log is kept.
                            If bIsContinueTransfer = False Then
                                If oControls.m_olstSynchQueue.Items.Count > 0 Then
                                    If ShowMsgBoxWithOneString(AFM_Messages.AP_CONFIRM_DELETE_OPEN_SYNCH_LOG, szProfileName, Me) = MsgBoxResult.Yes Then
                                        mnuFileProfActionsSaveLog_Click(mnuFileProfActionsSaveLog, New EventArgs)
                                    End If
                                    oControls.m_olstSynchQueue.Items.Clear()
                                    Return i
                                End If
                            End If
                            Return i
                        End If
                    End If
                End If
            End If
        Next
        'No match found so, we cant find any earlier synch tab
        Return -1
    End Function


    ''''''''''''''''''''''''
    ''' <summary>
    ''' This routine handles the File->Close menu item
    ''' </summary>
    ''' <param name="sender">Source Object</param>
    ''' <param name="e">Source arguments</param>
    ''' <remarks></remarks>
    Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileClose.Click
        ' The "Overview" tab can never be closed from the menu.
        If _filler.SelectedTab.Title <> "Overview" Then _filler_ClosePressed(Me._filler, New System.EventArgs)
    End Sub

#Region "context menu handlers"
    ''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' It disables the menu and toolbar controls of the 
    ''' FileManager control
    ''' </summary>
    ''' <remarks></remarks>
    Public Function disableFileManagerControls()
        Dim i As Integer
        Me.mnuFileUpload.Enabled = False
        Me.mnuFileDownload.Enabled = False
        Me.mnuFileDelete.Enabled = False

        Me.mnuFileMUpload.Enabled = False
        Me.mnuFileMDownload.Enabled = False
        Me.mnuFileMDelete.Enabled = False
        Me.mnuFileClearAction.Enabled = False

        Me.mnuFileProps.Enabled = False
        Me.mnuViewSmallIcons.Enabled = False
        Me.mnuViewLarge.Enabled = False
        Me.mnuViewList.Enabled = False
        Me.mnuViewDetails.Enabled = False
        Me.mnuViewGo.Enabled = False
        Me.mnuToolsApplyActions.Enabled = False
        Me.mnuToolsFilter.Enabled = False
        ' The scheduler menu stays enabled even when the file manager controls are switched off.
        Me.mnuToolsScheduler.Enabled = True
        Me.mnuViewRefresh.Enabled = False
        mnuFileNewFolder.Enabled = False
        mnuFileRename.Enabled = False
        Me.mnuFileClearAllMarks.Enabled = False
        Me.mnuEditSelectAll.Enabled = False
        Me.mnuEditInvertSelection.Enabled = False
        Me.mnuFileOpen.Enabled = False
        Me.mnuEditCopy.Enabled = False
        Me.mnuEditPaste.Enabled = False
        Me.mnuFileOpenWith.Enabled = False

        For i = 0 To Me.ToolBar1.Buttons.Count - 1
            ' The stop button is found by an exact, case-sensitive match on its tooltip text.
            ' Renaming that tooltip would leave the button enabled. Every other ToolBar1 button is
            ' enabled in both this routine and the enable routine.
            If String.Compare(Me.ToolBar1.Buttons(i).ToolTipText, "Stop data transfer") <> 0 Then
                Me.ToolBar1.Buttons(i).Enabled = True
            Else : Me.ToolBar1.Buttons(i).Enabled = False
            End If
        Next i
        For i = 0 To Me.tlbFileManager.Buttons.Count - 1
            Me.tlbFileManager.Buttons(i).Enabled = False
        Next i
        If trvProfiles.SelectedNode IsNot Nothing Then
            ' Here the quick connect root itself also disables the profile actions. The enable
            ' routine checks only its children, so with the root selected the two routines behave
            ' differently.
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                QuickConnect_disableProfileActions()
            ElseIf trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
                QuickConnect_enableProfileActions()
            End If
        End If
    End Function

    ''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' It enables the menu and toolbar controls of the 
    ''' FileManager control
    ''' </summary>
    ''' <remarks></remarks>
    Public Function enableFileManagerControls()
        Dim i As Integer
        Me.mnuFileUpload.Enabled = True
        Me.mnuFileDownload.Enabled = True
        Me.mnuFileDelete.Enabled = True
        Me.mnuFileMUpload.Enabled = True
        Me.mnuFileMDownload.Enabled = True
        Me.mnuFileMDelete.Enabled = True
        Me.mnuFileClearAction.Enabled = True
        Me.mnuFileProps.Enabled = True
        Me.mnuViewSmallIcons.Enabled = True
        Me.mnuViewLarge.Enabled = True
        Me.mnuViewList.Enabled = True
        Me.mnuViewDetails.Enabled = True
        Me.mnuViewGo.Enabled = True
        Me.mnuToolsScheduler.Enabled = True
        Me.mnuToolsApplyActions.Enabled = True
        Me.mnuToolsFilter.Enabled = True
        Me.mnuViewRefresh.Enabled = True
        mnuFileNewFolder.Enabled = True
        mnuFileRename.Enabled = True
        Me.mnuFileClearAllMarks.Enabled = True
        Me.mnuEditSelectAll.Enabled = True
        Me.mnuEditInvertSelection.Enabled = True
        Me.mnuFileOpen.Enabled = True
        Me.mnuEditCopy.Enabled = True
        Me.mnuEditPaste.Enabled = True
        Me.mnuFileOpenWith.Enabled = True
        For i = 0 To Me.ToolBar1.Buttons.Count - 1
            If String.Compare(Me.ToolBar1.Buttons(i).ToolTipText, "Stop data transfer") <> 0 Then
                Me.ToolBar1.Buttons(i).Enabled = True
            Else : Me.ToolBar1.Buttons(i).Enabled = False
            End If
        Next i
        For i = 0 To Me.tlbFileManager.Buttons.Count - 1
            Me.tlbFileManager.Buttons(i).Enabled = True
        Next
        If trvProfiles.SelectedNode IsNot Nothing Then
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
                QuickConnect_disableProfileActions()
            ElseIf trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
                QuickConnect_enableProfileActions()
            End If
        End If
        ' Only the enable path calls ChangeMenuAndToolBarButton.
        ChangeMenuAndToolBarButton()
    End Function

    Private Sub mnuFileUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileUpload.Click
        ' Each menu entry passes a fixed number to FileManagerToolBarClick. Upload, download and
        ' delete use 4, 5 and 6, and their M variants use 8, 9 and 10. Changing a number changes
        ' which action runs.
        Me.oFMControls.FileManagerToolBarClick(4)
    End Sub
    Private Sub mnuFileMUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileMUpload.Click
        Me.oFMControls.FileManagerToolBarClick(8)
    End Sub
    Private Sub mnuFileDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileDownload.Click
        Me.oFMControls.FileManagerToolBarClick(5)
    End Sub
    Private Sub mnuFileMDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileMDownload.Click
        Me.oFMControls.FileManagerToolBarClick(9)
    End Sub
    Private Sub mnuFileDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileDelete.Click
        Me.oFMControls.FileManagerToolBarClick(6)
    End Sub
    Private Sub mnuFileMDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileMDelete.Click
        Me.oFMControls.FileManagerToolBarClick(10)
    End Sub

#End Region
#End Region
#End Region
End Class
End Namespace
