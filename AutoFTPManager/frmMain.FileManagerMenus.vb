' Routes File Manager menu, context-menu and toolbar clicks to the shared oFMControls object,
' mostly by handing a fixed numeric code to FileManagerToolBarClick, so menu items and toolbar
' buttons share one dispatch path. Helper functions scan the _filler tab titles, treating the text
' before the first " [" as the profile name and a lowercase marker ("file manager" or "automated
' transfer") as the tab kind. The Edit menu popup sets item states from error-log files on disk
' and from the profile's transfer state. The cleanup handler runs a fixed chain of guards, records
' the profile as explicitly activated, builds the cleanup form and thread, then shows the form
' modally. Every failure it catches is undone as far as the UI goes and reported through
' frmSendError.
#Region " Imports "

Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions

#End Region

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only read in the cleanup handler's error path, where it is closed if set; it holds no value
    ''' otherwise in this code.
    ''' </summary>
    Private oFrmCleanupNotify As frmNotify
    ' As tracking of showing the forms as modeless start with cleanup so to assign this form as modeless and the object is stored in a global variable
    ' To make modular cleanup
    Private m_sCleanupProfile As String
    ' class to control File Manager events
#Region " Error Proof Variables "
#End Region
#Region " Private Properties "
    ' Made Private to eliminate NewEntry creation.
#End Region

    ' Handles Clear Action Toolbar option to Clear Actions from GUI
    Private Sub mnuFileClearAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClearAction.Click
        ' Has no checks of its own; whether clearing is allowed is left to the dispatcher that
        ' also serves the toolbar.
        oFMControls.FileManagerToolBarClick(11)
    End Sub

    ' Handles Clear Action Toolbar option to Clear Marks from GUI
    Private Sub mnuFileClearAllMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClearAllMarks.Click
        ' Marks are cleared only while no start data transfer is in progress; during a transfer
        ' the click does nothing. Once cleared there is nothing left to apply or unmark, so both
        ' toolbar buttons are disabled on the global gfrm_main instance rather than on Me.
        If Not oFMControls.IsStartDataTransferInProgress() Then
            Call oFMControls.clearAllMarks()
            gfrm_main.tbApplyActions.Enabled = False
            gfrm_main.tbClearMark.Enabled = False
        End If
    End Sub

    ' Handles Properties Toolbar option to show Properties from GUI
    Private Sub mnuFileProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileProps.Click
        oFMControls.showPropertiesFromMenu()
    End Sub

    ' Handles View Toolbar option to show Folder's FileList in Small icons
    Private Sub mnuViewSmallIcons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSmallIcons.Click
        ' Code 142 is also sent by cmnuFMSmall, so the View menu and the context menu end in the
        ' same dispatcher branch; keep the two pairs of codes in step.
        oFMControls.FileManagerToolBarClick(142)
    End Sub

    ' Handles View Toolbar option to show Folder's FileList in Large icons
    Private Sub mnuViewLarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewLarge.Click
        oFMControls.FileManagerToolBarClick(141)
    End Sub

    ' Handles View Toolbar option to show Folder's FileList in List Style
    Private Sub mnuViewList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewList.Click
        oFMControls.FileManagerToolBarClick(143)
    End Sub

    ' Handles View Toolbar option to show Folder's FileList in Details Style
    Private Sub mnuViewDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDetails.Click
        oFMControls.FileManagerToolBarClick(144)
    End Sub

    ' Handles View Toolbar option to Go Back to Previous level of Folder's FileList
    Private Sub mnuViewGoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewGoBack.Click
        oFMControls.FileManagerToolBarClick(0)
    End Sub

    ' Handles View Toolbar option to Go Forward to Next level of Folder's FileList
    Private Sub mnuViewGoForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewGoForward.Click
        oFMControls.FileManagerToolBarClick(1)
    End Sub

    ' Handles View Toolbar option to Go One level Up of Folder's FileSystem
    Private Sub mnuViewGoOneLevelUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewGoOneLevelUp.Click
        oFMControls.FileManagerToolBarClick(2)
    End Sub

    ' Handles View Toolbar option to Filter  Folders and Files as per specified Wildcards fromGUI
    Private Sub mnuToolsFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsFilter.Click
        oFMControls.FileManagerToolBarClick(16)
    End Sub

    ' Handles View Toolbar option to start Data Transfer as per specified Actions
    Private Sub mnuToolsApplyActions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsApplyActions.Click
        oFMControls.FileManagerToolBarClick(12)
    End Sub

    ' Handles View Toolbar option to Refresh a Folder's FileList
    Private Sub mnuViewRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRefresh.Click
        oFMControls.FileManagerToolBarClick(14)
    End Sub

    ''' <summary>
    ''' Sends the clicked button's position in Buttons as the command code, the same parameter the
    ''' menu handlers fill with fixed codes, so reordering or inserting toolbar buttons changes
    ''' which command each button runs.
    ''' </summary>
    Private Sub tlbFileManager_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbFileManager.ButtonClick
        Call oFMControls.FileManagerToolBarClick(tlbFileManager.Buttons.IndexOf(e.Button))
    End Sub

    ''' <summary>
    ''' Same codes 141 to 144 as the matching View menu items.
    ''' </summary>
    Private Sub cmnuFMLarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuFMLarge.Click
        Call oFMControls.FileManagerToolBarClick(141)
    End Sub

    Private Sub cmnuFMSmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuFMSmall.Click
        Call oFMControls.FileManagerToolBarClick(142)
    End Sub

    Private Sub cmnuFMList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuFMList.Click
        Call oFMControls.FileManagerToolBarClick(143)
    End Sub

    Private Sub cmnuFMDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuFMDetails.Click
        Call oFMControls.FileManagerToolBarClick(144)
    End Sub

    Private Sub mnuFileNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewFolder.Click
        Call oFMControls.createNewFolderFromMenu()
    End Sub

    Private Sub mnuFileRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileRename.Click
        Call oFMControls.renameFromMenu()
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Call oFMControls.operationOpen()

    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        Call oFMControls.operationSelectAll()
    End Sub

    Private Sub mnuEditInvertSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditInvertSelection.Click
        Call oFMControls.operationInvertSelection()
    End Sub


    ' Check whether any earlier File manager tab is opened or not
    ' ---------------------------------------------------------------------
    Private Function checkAnyEarlierFMTab() As Boolean
        ' Selects the first tab whose title contains "file manager" in any case and asks whether
        ' to close it. On Yes it calls _filler_ClosePressed with that tab selected and returns
        ' False, otherwise True. If no tab matches, the loop ends without a Return and the
        ' function yields the Boolean default, False.
        Dim iCount As Integer
        Dim oTabPage As Crownwood.Magic.Controls.TabPage

        For iCount = 0 To Me._filler.TabPages.Count - 1
            oTabPage = Me._filler.TabPages(iCount)

            If oTabPage.Title.ToLower.IndexOf("file manager") <> -1 Then
                ' Selecting first makes SelectedTab the matched tab, which both the title read
                ' below and the close call rely on.
                oTabPage.Selected = True
                ' Needs a " [" in the title; without one IndexOf gives -1 and Substring throws.
                ' For a title such as "Docs [File Manager]" this yields "Docs".
                Dim szProfileName As String = Me._filler.SelectedTab.Title.Substring(0, _
                                                                Me._filler.SelectedTab.Title.IndexOf(" ["))

                Dim iAnswer As MsgBoxResult
                iAnswer = modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MI_FILE_MANAGER_ALIVE, Me)

                If iAnswer = MsgBoxResult.Yes Then
                    Me._filler_ClosePressed(Me._filler, New System.EventArgs())
                    Return False
                End If

                Return True
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the index of the first tab whose profile prefix equals szProfileName exactly and
    ''' case-sensitively and whose title contains "file manager" in any case, or -1 if none does.
    ''' With profile "Docs", title "Docs [File Manager]" matches. "MyDocs [File Manager]" also
    ''' contains "Docs [", but its prefix "MyDocs" fails the compare.
    ''' </summary>
    Private Function checkSpecificEarlierFMTab(ByVal szProfileName As String) As Integer
        Dim iCount As Integer
        Dim lTempCount As Long
        Dim oTabPage As Crownwood.Magic.Controls.TabPage
        Dim szTabProfile As String

        For iCount = 0 To Me._filler.TabPages.Count - 1
            oTabPage = Me._filler.TabPages(iCount)

            If oTabPage.Title.IndexOf(szProfileName & " [") <> -1 Then
                lTempCount = oTabPage.Title.IndexOf(" [")
                ' Mid is 1-based, so taking lTempCount characters from position 1 gives exactly
                ' the text before the first " ["; for "Docs [x" lTempCount is 4 and the result is
                ' "Docs".
                szTabProfile = Mid(oTabPage.Title, 1, CInt(lTempCount))

                If oTabPage.Title.ToLower.IndexOf("file manager") <> -1 And _
                                        String.Compare(szProfileName, szTabProfile) = 0 Then
                    Return iCount
                End If
            End If
        Next

        Return -1
    End Function

    ' check earlier synch tab is open or not
    Private Function checkSpecificEarlierSynchTab(ByVal szProfileName As String) As Integer
        ' Same prefix matching as checkSpecificEarlierFMTab, but the kind marker is "automated
        ' transfer". Both sides are lowercased, so the marker matches in any case while the
        ' profile name stays case-sensitive.
        Dim iCount As Integer
        Dim lTempCount As Long
        Dim oTabPage As Crownwood.Magic.Controls.TabPage
        Dim szTabProfile As String

        For iCount = 0 To Me._filler.TabPages.Count - 1
            oTabPage = Me._filler.TabPages(iCount)

            If oTabPage.Title.IndexOf(szProfileName & " [") <> -1 Then
                lTempCount = oTabPage.Title.IndexOf(" [")
                szTabProfile = Mid(oTabPage.Title, 1, CInt(lTempCount))

                If (oTabPage.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 And _
                                        String.Compare(szProfileName, szTabProfile) = 0) Then
                    Return iCount
                End If
            End If
        Next

        Return -1
    End Function

    ' handles the frmmain key up event to trap Ctrl+Tab and Tab key
    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Try
            ' Static keeps this counter across KeyUp calls, making it a two-state toggle. The
            ' first plain Tab while docking content is active sets it to 1, and the next one moves
            ' focus back to the selected tab and resets it. Other keys never reset it.
            Static iTabIndex As Integer = 0

            If e.Control = True And e.KeyCode = Keys.Tab Then

                ' Ctrl+Tab moves forward and wraps. With three tabs, index 0 goes to 1, 1 goes to
                ' 2, and 2 goes back to 0.
                If Me._filler.SelectedIndex < Me._filler.TabPages.Count - 1 Then
                    Me._filler.SelectedIndex = Me._filler.SelectedIndex + 1
                ElseIf Me._filler.SelectedIndex = Me._filler.TabPages.Count - 1 Then
                    Me._filler.SelectedIndex = 0
                End If

            ElseIf e.KeyCode = Keys.Tab Then
                ' The Tab toggle only applies while the selected tab is a File Manager tab.
                If Me._filler.SelectedTab.Title.ToLower.IndexOf("file manager") <> -1 Then

                    If Me.ActiveControl.GetType.Equals(GetType(Crownwood.Magic.Docking.WindowContentTabbed)) Then

                        If iTabIndex = 0 Then
                            iTabIndex = 1
                        ElseIf iTabIndex = 1 Then
                            Me._filler.SelectedTab.Focus()
                            iTabIndex = 0
                        End If

                    End If

                End If
            End If
        Catch exc As Exception
            ' Any other exception, such as one from a missing selected tab or active control, is
            ' shown in the error-report dialog; thread aborts are passed over silently.
            If exc.GetType.Equals(GetType(System.Threading.ThreadAbortException)) = False Then
                Dim frm As New frmSendError
                With frm
                    .FormNameForBug = "frmMain"
                    .SubroutineNameForBug = "frmMain_KeyUp"
                    .ErrDescriptionForBug = exc.Message
                    .Errn = -1
                    .ErrStacktrace = exc.StackTrace
                    .Errp = exc.Source
                End With
                frm.ShowDialog(Me)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs each time the Edit menu opens, so item states reflect the current moment. MenuItem35 is
    ''' enabled only if any profile under root node 1 has a log file. For a node whose text is "Docs
    ''' " the path checked is StartupPath\ErrorLog\Docs error.log, since the text is trimmed.
    ''' </summary>
    Private Sub mnuEdit_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Popup
        Dim sFileName As String
        Dim blnError As Boolean
        Dim i As Integer
        Dim otabpage As Crownwood.Magic.Controls.TabPage
        Dim oFM As cFMControls
        ' Assumes root node 1 exists. With no child profiles the loop does not run, blnError stays
        ' False, and the item is disabled.
        For i = 0 To trvProfiles.Nodes.Item(1).GetNodeCount(False) - 1
            sFileName = System.Windows.Forms.Application.StartupPath & "\ErrorLog\" & trvProfiles.Nodes.Item(1).Nodes.Item(i).Text.Trim & " error.log"
            If IO.File.Exists(sFileName) Then
                blnError = True
            End If
        Next
        If blnError Then
            Me.MenuItem35.Enabled = True
        Else
            Me.MenuItem35.Enabled = False
        End If
        otabpage = _filler.SelectedTab
        ' Everything below applies only to a File Manager tab, and SelectedTab must be set. With
        ' no active control the visibility check runs and the method returns, skipping the
        ' transfer test. With docking tabbed content active the visibility check is skipped.
        If otabpage.Title.ToLower.IndexOf("file manager") <> -1 Then
            If Me.ActiveControl Is Nothing Then
                Call oFMControls.checkEditOpeartionsVisibility()
                Exit Sub
            Else
                If Not Me.ActiveControl.GetType.Equals(GetType(Crownwood.Magic.Docking.WindowContentTabbed)) Then
                    Call oFMControls.checkEditOpeartionsVisibility()
                End If

            End If
            ' Uses the selected tree node's text, so a node must be selected. This method only
            ' ever disables Copy and Paste during a transfer and never re-enables them.
            oFM = GetFMOfProfile(Me.trvProfiles.SelectedNode.Text)
            If oFM.IsAnyDataTransferOn Then
                mnuEditCopy.Enabled = False
                mnuEditPaste.Enabled = False
            End If
        Else
        End If
    End Sub

    ' Handles View Toolbar option to Copy selected FileSystemItems - Folders and Files - to clipboard
    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Call oFMControls.operationCopy()
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Call oFMControls.operationPaste()
    End Sub
    ''' <summary>
    ''' A registered copy shows the splash form modally; otherwise frmReg is shown modally with
    ''' False. Any exception is reported instead of propagating to the caller.
    ''' </summary>
    Public Sub CheckRegistration()
        Try
            If (gRegStatus = registration.Registered) Then
                Dim ofrm As New frmsplash
                ofrm.ShowDialog()

            Else
                Dim ofrm As New frmReg(False)
                ofrm.ShowDialog()
            End If
        Catch exc As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "CheckRegistration"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            frm.ShowDialog(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the existing oFrmSplash instance modelessly. Setting Owner keeps it above the main
    ''' form and lets it minimize and close with it.
    ''' </summary>
    Public Sub ShowSplash()
        Try
            oFrmSplash.Owner = Me
            oFrmSplash.Show()
        Catch exc As Exception
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "ShowSplash"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            frm.ShowDialog(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Wired to both the Tools menu and the cleanup context menu. Each guard below exits before any
    ''' state changes, so a refused request leaves no profile marked as active.
    ''' </summary>
    Private Sub mnuToolsCleanup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuToolsCleanup.Click, cMnuCleanup.Click
        Dim sProfileName As String
        Try
            ' When no further operation is allowed, the limit message is shown only if the
            ' registration check reports registered, with the text "10" inserted. Either way the
            ' handler stops here.
            If IsNextOperationAllowed() = False Then
                Dim reply As Integer
                If RegDoReg(0, RegCmd.RC_CHECKONLY) = RegStatus.DR_REGISTERED Then
                    reply = 10
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.UNREG_MAX_LIMIT_EXTEND, reply.ToString.Trim, Me)
                End If 'If
                Exit Sub
            End If

            ' if no profiles
            '----------------------------------
            If trvProfiles.SelectedNode Is Nothing Then
                ShowMsgBox(AFM_Message.AFM_Messages.MI_EXPLICIT_PROFILE, Me)
                Exit Sub
            End If

            ' Check if one of the root nodes is selected instead of a profile
            If trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(0) Then
                Call ShowMsgBox(AFM_Message.AFM_Messages.MI_EXPLICIT_PROFILE, Me)
                Exit Sub
            End If


            If trvProfiles.SelectedNode Is Nothing Then
                m_sCleanupProfile = Nothing
                Exit Sub
            Else
                ' The tree shows profile descriptions, so the node text is mapped back to a
                ' profile name. setActiveProfileIcon below maps it forward again.
                sProfileName = GetProfileNameForDesc(trvProfiles.SelectedNode.Text)
            End If

            ' From here the code should be same for Manual and for the menu selection

            ' Not to Start Cleanup if Current Profile is Expired and Limit is reached
            If CheckForLimit() Then
                Exit Sub
            End If
            ' Whether or not its present in the Explicit Profile. This check has to be done for
            ' both Automated and Explicit Profile
            If IsExplicitlyActivatedProfile(sProfileName) Then
                Call ShowMsgBox(AFM_Message.AFM_Messages.MI_ALREADY_ACTIVATED, Me)
                Exit Sub
            End If

            ' if the Selected Profile is already AutoSynched or Cleanup is not allowed then
            ' returns true
            If objMainSynchThread.isConflicting(sProfileName, False) Or oThreading.IsConflicting(sProfileName) Then
                ' Blocks cleanup when the profile clashes with either the synchronisation thread
                ' or oThreading. Both calls are evaluated because Or does not short-circuit.
                Call ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.MI_ALREADY_SELECTED, sProfileName, Me)
                Exit Sub
            End If

            ' If the cleanup process is already launched then do not allow multiple process for the same
            If oCleanupThread Is Nothing = False Then
                ' ThreadState is compared by equality, so only those two exact values count as a
                ' cleanup already running; a finished or unstarted thread lets a new one be built.
                If oCleanupThread.ThreadState = System.Threading.ThreadState.Running Or oCleanupThread.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.MI_CLEANUP_STARTED, Me)
                    Exit Sub
                End If
            End If

            ' Registering the profile here makes the IsExplicitlyActivatedProfile guard above
            ' refuse a second cleanup of the same profile. The catch block below does not remove
            ' this entry.
            AddToExplicitActivatedProfiles(sProfileName, Operations.OPER_CLEANUP)

            ' Stored before the form and thread are built, since both the form setup and the
            ' thread name read it.
            m_sCleanupProfile = sProfileName
            setActiveProfileIcon(GetProfileDescForName(sProfileName))
            oFrmCleanup = New frmRemoteCleanUp(sProfileName)
            oFrmCleanup.SetCleanUpProfileName(m_sCleanupProfile)
            If trvProfiles.SelectedNode Is Nothing Then Exit Sub
            ' Lets pending UI messages, such as the icon change, be processed before the modal
            ' dialog blocks this handler.
            Application.DoEvents()
            ' The thread is only created and named here, not started. ShowDialog then blocks until
            ' the cleanup form closes.
            oCleanupThread = New Thread(AddressOf FnCleanupThread)
            oCleanupThread.Name = "CleanUpThread for " & m_sCleanupProfile
            oFrmCleanup.ShowDialog(Me)

        Catch exc As Exception
            ' Undoes the visible effects of a failed start: the profile icon goes back to
            ' inactive, any notify form is closed, and columns 1 to 3 of the first selected
            ' profile list item are blanked before the error is reported.
            setInActiveProfileIcon(GetProfileDescForName(sProfileName))
            If oFrmCleanupNotify Is Nothing = False Then
                oFrmCleanupNotify.Close()
            End If
            If lstProfile.SelectedItems.Count > 0 Then
                lstProfile.SelectedItems.Item(0).SubItems(1).Text = ""
                lstProfile.SelectedItems.Item(0).SubItems(2).Text = ""
                lstProfile.SelectedItems.Item(0).SubItems(3).Text = ""
            End If
            Dim frm As New frmSendError
            With frm
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuToolsCleanup_Click"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            frm.ShowDialog(Me)
        End Try
    End Sub

End Class
End Namespace
