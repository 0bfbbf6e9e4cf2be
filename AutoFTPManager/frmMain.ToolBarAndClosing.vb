' Runs the main window's toolbar, tab closing and shutdown. Each toolbar button index is sent to
' an operation on the profile selected in the profile tree, such as starting an automated
' transfer, opening a file-manager tab, comparing files or running a backup. Operations that hold
' a profile register it as explicitly activated and later remove it, and the file-manager, compare
' and backup buttons check that registration before starting. Transfer and file-manager tabs are
' tracked in the arSynchControls and m_oFMs arrays. Closing a tab goes through
' _filler_ClosePressed, which acts on whichever tab is selected, so callers select the target tab
' first. Closing the form asks about scheduled tasks, stops the cleanup and worker threads, then
' releases the tray icon and the form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports Microsoft.Win32
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports Scripting
Imports Microsoft.VisualBasic.FileIO

Namespace AutoFTPManager
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared count of automated transfers started from the toolbar; it goes up by one each time a
    ''' transfer is launched, and nothing here lowers it.
    ''' </summary>
    Public Shared iSynchProcess As Integer
    ''' <summary>
    ''' One entry per automated-transfer tab opened here; it grows by one slot per new tab, and
    ''' closed entries are disposed but stay in the array.
    ''' </summary>
    Private arSynchControls() As cSynchControls
    'bIsSynchComplete is used to stop start/synch toolbar button.Since this button instantiates a object of synchronizaion thread
    ' Clicking second time will cause the instance of previous one to go away without being aborted
    '--------------------------------------------------------------------------------------------------------------------------

    Public oCleanupThread As Threading.Thread

    ''' <summary>
    ''' File-manager controls most recently created or closed; OnClosing disposes it, and closing a
    ''' File Manager tab re-points it.
    ''' </summary>
    Private oFMControls As cFMControls
    '===================================================================
    'Class name         : frmMain
    'Function name      : Form_Resize
    'Input Arguments    : None
    'OutPut Arguments   : None
    'Function Purpose   : related to form resizing
    '===================================================================

    '---------------------------------------------------------
    ' List containing the open FM controls.
    '---------------------------------------------------------
    Private m_oFMs() As cFMControls
    '---------------------------------------------------------
    ' Index of the curently active FM control.
    '---------------------------------------------------------
    Private m_iActiveFMIndex As Integer
    ''' <summary>
    ''' Status bar whose panels 1 and 2 are cleared, through gfrm_main, when a File Manager tab is
    ''' closed.
    ''' </summary>
    Public _statusBar As System.Windows.Forms.StatusBar

    ''' <summary>
    ''' Hides the form to the system tray when it is minimized while the minimize-to-tray menu
    ''' option is checked; the close path relies on this when it minimizes instead of closing.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If mnuToolsMinimize.Checked Then
            ' A WindowState of 1 is FormWindowState.Minimized.
            If Me.WindowState = 1 Then
                SysTrayIcon.Visible = True
                Me.Hide()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shared list of transfer records; a slot is appended for each transfer started, and only its
    ''' profile name is set here.
    ''' </summary>
    Public Shared arUdtSynch() As udtSynch

    ''' <summary>
    ''' Decides whether the form may close and, if so, tears down threads, registration prompts,
    ''' file managers and the tray icon; any exception during teardown is swallowed.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As ComponentModel.CancelEventArgs)
        Try
            Dim iAns As MsgBoxResult
            Dim vbRet As Boolean
            Dim objRegCmd As RegCmd
            ' The registration check comes first; if it refuses, the close is cancelled before
            ' anything is deleted or stopped.
            vbRet = RegCanClose(Me)
            If Not vbRet Then
                'not be closed
                e.Cancel = True
                Exit Sub
            End If
            Try
                ' Deletes the temp folder under the startup path with its contents; failures are
                ' ignored so a locked file cannot block closing.
                If System.IO.Directory.Exists(Application.StartupPath + "\" + "temp") Then System.IO.Directory.Delete(Application.StartupPath + "\" + "temp", True)
            Catch ex As Exception
            End Try

            ' The menu shows "Disable Scheduler" only while the scheduler is on, so this branch
            ' runs when scheduled tasks could still fire.
            If Me.mnuToolsEnableScheduler.Text = "Disable Scheduler" Then
                iAns = CheckAnyTaskPresentAndMinimize()
                ' Yes keeps the app alive in the tray: minimize-to-tray is switched on if needed,
                ' minimizing then triggers frmMain_Resize to hide the window, and the close is
                ' cancelled. Cancel simply cancels; any other answer falls through to shutdown.
                If iAns = vbYes Then
                    If Me.mnuToolsMinimize.Checked = False Then
                        Me.mnuToolsMinimize_Click(mnuToolsMinimize, New System.EventArgs())
                    End If
                    Me.WindowState = FormWindowState.Minimized
                    e.Cancel = True
                    Exit Sub
                ElseIf iAns = vbCancel Then
                    e.Cancel = True : Exit Sub
                End If
            End If

            '--------------------------------------------------------------
            ' We've got to abort the apps only thread. To do that we first
            ' check if this thread is still running, and if it is -
            ' we warn the user, and if he won't change his mind - we simply
            ' abort it
            '--------------------------------------------------------------
            If Not (oCleanupThread Is Nothing) Then
                ' Only a running cleanup thread needs confirmation; No cancels the close,
                ' otherwise the thread is aborted and the loop spins until its state leaves
                ' Running.
                If oCleanupThread.ThreadState = ThreadState.Running Then
                    If ShowMsgBox(AFM_Messages.INT_CLEANUP_IS_RUNNING, Me) = MsgBoxResult.No Then
                        e.Cancel = True
                        Exit Sub
                    Else
                        oCleanupThread.Abort()
                        Do While oCleanupThread.ThreadState = ThreadState.Running
                            '* do nothing
                        Loop
                    End If
                End If
            End If
            'Terminate all threads
            oThreading.Dispose()
            ' Unregistered copies show the promotional registration dialog on exit, passing the
            ' form's window handle.
            If gRegStatus <> Registration.Registered Then
                objRegCmd = RegCmd.RC_PROMOTIONAL
                RegDoReg(Me.Handle.ToInt32, objRegCmd)
            End If

            If Not oFMControls Is Nothing Then
                'Close the all opened file managers
                oFMControls.Dispose()
                oFMControls = Nothing
            End If

            ' The tray icon is hidden before it is disposed so it does not linger in the
            ' notification area after exit.
            SysTrayIcon.Visible = False
            SysTrayIcon.Dispose()

            Me.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches toolbar clicks by button index: 0 new profile, 1 quick connect, 2 start automated
    ''' transfer, 3 file manager, 4 stop, 5 compare files, 6 site backup, 8 delete profile, 9
    ''' profile properties; other indices do nothing.
    ''' </summary>
    Private Sub toolbar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim iIndex As Integer
        Dim objRegStatus As Integer
        Try
            Select Case ToolBar1.Buttons.IndexOf(e.Button())
                Case 0
                    'AFMTT U8:Btn - New Profile Button
                    mnuFileNewProfile_Click(mnuFileNewProfile, New System.EventArgs())

                Case 1
                    AddQuickConnectProfile()
                Case 9
                    cMnuProfProps_Click(cMnuProfProps, New System.EventArgs())
                Case 8
                    cMnuDelProf_Click(cMnuDelProf, New System.EventArgs())
                Case 2
                    ' bIsSynchComplete acts as a re-entry guard. It is set while a start request
                    ' is processed and reset on every way out, including the outer Catch, so a
                    ' second click during that time is ignored.
                    If bIsSynchComplete = True Then Return
                    bIsSynchComplete = True
                    ' When no further operation is allowed, registered users get the file-limit
                    ' message; CheckForLimit then runs, and the handler exits either way.
                    If (IsNextOperationAllowed()) = False Then
                        objRegStatus = 0
                        If RegDoReg(objRegStatus, RegCmd.RC_CHECKONLY) = RegStatus.DR_REGISTERED Then
                            ShowMsgBoxWithOneString(AFM_Messages.FILE_LIMIT_REACHED, (10).ToString().Trim(), Me)
                        End If
                        bIsSynchComplete = False
                        If CheckForLimit() = True Then
                            bIsSynchComplete = False
                            Exit Sub
                        End If

                        Exit Sub
                    End If

                    ' Nodes(1) is the automated-transfer root. Selecting it with no children
                    ' offers to create a profile; otherwise the user is asked to pick one below
                    ' it.
                    If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Then
                        If trvProfiles.Nodes(1).GetNodeCount(False) = 0 Then
                            If ShowMsgBoxWithOneString(AFM_Messages.PROFILE_CREATE_AUTO_TRANSFER_PROMPT, vbCrLf, Me) = MsgBoxResult.Yes Then
                                AddAutomatedTransferProfile(False)
                                bIsSynchComplete = False
                                Exit Sub
                            Else
                                bIsSynchComplete = False
                                Exit Sub
                            End If
                        End If

                        ShowMsgBoxWithOneString(AFM_Messages.PROFILE_SELECT_AUTO_TRANSFER, "Automated Transfer".ToLower(), Me)
                        bIsSynchComplete = False
                        Exit Sub
                    End If
                    If CheckForLimit() = True Then
                        bIsSynchComplete = False
                        Exit Sub
                    End If
                    ' The root nodes and an empty selection carry no profile, so they are rejected
                    ' here.
                    If trvProfiles.SelectedNode Is Nothing Or trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                        ShowMsgBoxWithOneString(AFM_Messages.PROFILE_SELECT_AUTO_TRANSFER, "Automated Transfer".ToLower(), Me)
                        bIsSynchComplete = False
                        Exit Sub
                    End If

                    ' Check and clear if the preview synch is running

                    Dim strProfilename As String

                    ' Tree text is a profile description. GetProfileNameForDesc maps it to the
                    ' profile name the transfer engine uses, while descriptions are used for tab
                    ' titles and tab lookups.
                    strProfilename = GetProfileNameForDesc(trvProfiles.SelectedNode.Text)
                    ' oSynchMutex serializes transfer starts; it is released on the No branch
                    ' below, in the Catch before rethrowing, and after the block, so each way out
                    ' of the block releases it once.
                    oSynchMutex.WaitOne()
                    Try
                    Me.Cursor = Cursors.WaitCursor
                    If objMainSynchThread.checkConflictingProfile(strProfilename) Then
                        Me.Cursor = Cursors.Arrow
                        ShowMsgBoxWithOneString(AFM_Messages.ANOTHER_SYNCH_IS_RUNNING, GetProfileDescForName(strProfilename), Me)
                    Else
                        ' An open File Manager on the same profile must be closed first. Its tab
                        ' is selected because _filler_ClosePressed closes the selected tab;
                        ' declining releases the mutex and abandons the start.
                        iIndex = checkSpecificEarlierFMTab(GetProfileDescForName(strProfilename))
                        If iIndex <> -1 Then
                            _filler.TabPages(iIndex).Selected() = True
                            Me.Cursor = Cursors.Arrow
                            If ShowMsgBox(AFM_Messages.PROFILE_OPERATION_IN_PROGRESS_PREVIEW, Me) = MsgBoxResult.Yes Then
                                _filler_ClosePressed(_filler, New System.EventArgs())
                            Else
                                oSynchMutex.ReleaseMutex()
                                bIsSynchComplete = False
                                Exit Sub
                            End If
                        End If
                        ' An open preview tab for the profile is closed without asking.
                        iIndex = checkSpecificEarlierPreviewSynchTab(GetProfileDescForName(strProfilename))
                        If iIndex <> -1 Then
                            _filler.TabPages(iIndex).Selected() = True
                            Me.Cursor = Cursors.Arrow
                            _filler_ClosePressed(_filler, New System.EventArgs())
                        End If

                        Me.Cursor = Cursors.Arrow
                        iIndex = checkAnyEarlierSynchTab(GetProfileDescForName(strProfilename), False)
                        Dim tpTabPage As Crownwood.Magic.Controls.TabPage
                        ' With no existing transfer tab, a slot is appended, a tab titled
                        ' "<description> [Automated Transfer]" is added, and the new controls
                        ' object builds its contents. Example: description "Site A" gives "Site A
                        ' [Automated Transfer]", which _filler_ClosePressed later splits back at "
                        ' [".
                        If iIndex = -1 Then
                            If arSynchControls Is Nothing Then
                                ReDim arSynchControls(0)
                            Else
                                ReDim Preserve arSynchControls(UBound(arSynchControls) + 1)
                            End If
                            strProfilename = GetProfileDescForName(strProfilename)
                            tpTabPage = New Crownwood.Magic.Controls.TabPage(strProfilename + " [Automated Transfer]") 'Profile Name  (Protocol)
                            _filler.TabPages.Add(tpTabPage)
                            strProfilename = GetProfileNameForDesc(strProfilename)

                            ' 1 + UBound - 1 equals UBound, the slot just added; with three slots,
                            ' that is index 2.
                            arSynchControls(1 + UBound(arSynchControls) - 1) = New cSynchControls(strProfilename, tpTabPage, False)
                            tpTabPage = arSynchControls(1 + UBound(arSynchControls) - 1).AddSynchTab(strProfilename, False)
                        Else
                            ' Reusing an existing transfer tab clears its queued items so the
                            ' profile is not reported as already queued.
                            tpTabPage = _filler.TabPages(iIndex)

                            'delete the queued items from queue list
                            'if we recieve command from scheduler to again
                            'start an already queued profile, then again we give msg "profile is already in queue" 
                            ClearSynchQueue(GetProfileDescForName(strProfilename))
                        End If
                        _filler.SelectedTab = tpTabPage
                        Me.Cursor = Cursors.WaitCursor
                        If arUdtSynch Is Nothing Then
                            ReDim arUdtSynch(0)
                        Else
                            ReDim Preserve arUdtSynch(UBound(arUdtSynch) + 1)
                        End If
                        ' Lets the UI repaint the selected tab and wait cursor before the transfer
                        ' begins.
                        System.Windows.Forms.Application.DoEvents()
                        arUdtSynch(UBound(arUdtSynch)).szSynchProfile = strProfilename

                        ' Marks the profile as busy with a synchronization, which the
                        ' file-manager, compare and backup buttons check before starting.
                        AddToExplicitActivatedProfiles(strProfilename, Operations.OPER_SYN)
                        addCommentToProfileList(strProfilename, "Examining remote contents...", 1, "0 KBps", "", 0)
                        iSynchProcess = iSynchProcess + 1

                        'If synchonizing
                        objMainSynchThread.m_bIsPreview = False
                        bIsSynchComplete = False
                        ' m_bIsPreview is cleared first so Main runs a real transfer rather than a
                        ' preview.
                        objMainSynchThread.Main(strProfilename, -1)
                        Me.Cursor = Cursors.Arrow
                    End If
                    Catch
                        Me.Cursor = Cursors.Arrow
                        oSynchMutex.ReleaseMutex()
                        Throw
                    End Try
                    oSynchMutex.ReleaseMutex()
                    bIsSynchComplete = False
                    Case 3
                        ' Root nodes are handled as for transfers, but the prompts lead to
                        ' creating a list profile (Nodes(1)) or a quick-connect profile
                        ' (Nodes(0)); both paths exit.
                        If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Then
                            If trvProfiles.Nodes(1).GetNodeCount(False) = 0 Then
                                If ShowMsgBoxWithOneString(AFM_Messages.FM_PROFILE_CREATE_AUTO_TRANSFER_PROMPT, vbCrLf, Me) = MsgBoxResult.Yes Then
                                    cMnuNewProf_Click(cMnuNewProf, New System.EventArgs())
                                    Exit Sub
                                Else
                                    Exit Sub
                                End If
                            End If
                            If ShowMsgBoxWithOneString(AFM_Messages.SELECT_LIST_PROFILE_FOR_FILE_MANAGER, vbCrLf, Me) = MsgBoxResult.Yes Then
                                cMnuNewProf_Click(cMnuNewProf, New System.EventArgs())
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        ElseIf trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                            If trvProfiles.Nodes(0).GetNodeCount(False) = 0 Then
                                If ShowMsgBoxWithOneString(AFM_Messages.PROFILE_CREATE_QUICK_CONNECT_PROMPT, vbCrLf, Me) = MsgBoxResult.Yes Then
                                    mnuFileQuickConnect_Click(mnuFileQuickConnect, New System.EventArgs())
                                    Exit Sub
                                Else
                                    Exit Sub
                                End If
                            End If
                            If ShowMsgBoxWithOneString(AFM_Messages.QCK_SELECT_LIST_PROFILE_FOR_FILE_MANAGER, vbCrLf, Me) = MsgBoxResult.Yes Then
                                mnuFileQuickConnect_Click(mnuFileQuickConnect, New System.EventArgs())
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        End If
                        If CheckForLimit() = True Then
                            Exit Sub
                        End If
                        If trvProfiles.SelectedNode Is Nothing Or trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                            ShowMsgBox(AFM_Messages.PROFILE_BROWSING_LOG, Me)
                            Exit Sub
                        End If
                        Dim strProfilename As String
                        strProfilename = GetProfileNameForDesc(trvProfiles.SelectedNode.Text)
                        Me.Cursor = Cursors.WaitCursor
                        ' An automated-transfer tab for the profile is closed before a File
                        ' Manager opens; a File Manager tab already open for it is simply brought
                        ' to the front.
                        iIndex = checkSpecificEarlierSynchTab(GetProfileDescForName(strProfilename))
                        If iIndex <> -1 Then
                            Me.Cursor = Cursors.Arrow
                            _filler.TabPages(iIndex).Selected() = True
                            _filler_ClosePressed(_filler, New System.EventArgs())
                        End If
                        Me.Cursor = Cursors.WaitCursor
                        iIndex = checkSpecificEarlierFMTab(GetProfileDescForName(strProfilename))
                        If iIndex <> -1 Then
                            _filler.SelectedIndex = iIndex
                            Me.Cursor = Cursors.Arrow
                            Exit Sub
                        End If
                        'If File Manager showing on a profiles list is been previewed or sync is running then avoid
                        'creating File Manager on same profile list until the File Manager of that list is closed 
                        If IsExplicitlyActivatedProfile(strProfilename) Then
                            Me.Cursor = Cursors.Arrow
                            ShowMsgBox(AFM_Messages.FM_CANNOT_BE_STARTED, Me)
                            Exit Sub
                        Else
                            Me.Cursor = Cursors.Arrow
                            Dim tpTabPage As Crownwood.Magic.Controls.TabPage = Nothing
                            strProfilename = GetProfileDescForName(strProfilename)

                            tpTabPage = New Crownwood.Magic.Controls.TabPage(strProfilename + " [File Manager]") 'Profile Name  (Protocol)
                            _filler.TabPages.Add(tpTabPage)
                            setActiveProfileIcon(strProfilename)
                            strProfilename = GetProfileNameForDesc(strProfilename)
                            ' GetFMsLengthAfterAdd grows m_oFMs, so its length minus one is the
                            ' new slot; oFMControls also points at the new object.
                            m_iActiveFMIndex = GetFMsLengthAfterAdd() - 1
                            m_oFMs(m_iActiveFMIndex) = New cFMControls(strProfilename, tpTabPage, False)
                            oFMControls = m_oFMs(m_iActiveFMIndex)
                            tpTabPage = m_oFMs(m_iActiveFMIndex).AddFMTab(strProfilename)
                            _filler.SelectedTab = tpTabPage
                            'To set Active icon while preview is going on
                            AddToExplicitActivatedProfiles(strProfilename, Operations.OPER_FILESPREVIEW)
                            ' If the preview fails to start, the just-added tab is selected and
                            ' closed and the busy mark removed, so no half-open File Manager is
                            ' left.
                            If m_oFMs(m_iActiveFMIndex).startFilesPreview(strProfilename, lstProfile) = False Then
                                _filler.SelectedTab = tpTabPage
                                _filler_ClosePressed(_filler, New System.EventArgs())
                                'To remove Active icon if preview fails to start
                                RemoveFromExplicitActivatedProfiles(strProfilename)

                                Me.Cursor = Cursors.Arrow
                            Else
                                Me.Cursor = Cursors.Arrow
                            End If
                        End If
                    Case 5
                        If trvProfiles.SelectedNode Is Nothing Or trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                            ShowMsgBox(AFM_Messages.PROFILE_BROWSING_LOG, Me)
                            Exit Sub
                        End If
                        Dim strProfilename As String
                        strProfilename = GetProfileNameForDesc(trvProfiles.SelectedNode.Text)
                        If CheckForLimit() = True Then
                            Exit Sub
                        End If
                        If IsExplicitlyActivatedProfile(strProfilename) = True Then
                            ShowMsgBox(AFM_Messages.FM_CANNOT_BE_STARTED, Me)
                            Exit Sub
                        End If

                        ' Releases the button's pressed state before the modal dialog opens.
                        e.Button.Pushed() = False
                        setActiveProfileIcon(GetProfileDescForName(strProfilename))
                        Dim CompareFilesfrm As FrmFilesComparator = New FrmFilesComparator(strProfilename)
                        ' The busy mark brackets the modal ShowDialog, so the profile stays locked
                        ' exactly while the compare window is open.
                        AddToExplicitActivatedProfiles(strProfilename, Operations.OPER_FILESCOMPARE)
                        CompareFilesfrm.ShowDialog(CType(Me, System.Windows.Forms.Control))
                        RemoveFromExplicitActivatedProfiles(strProfilename)
                        setInActiveProfileIcon(GetProfileDescForName(strProfilename))
                    Case 4
                        If trvProfiles.SelectedNode Is Nothing Then
                            ShowMsgBox(AFM_Messages.PROFILE_BROWSING_LOG, Me)
                        Else
                            ' Stop acts on any selected node, including the roots, passing its
                            ' mapped profile name.
                            objMainSynchThread.stopSynchronization(GetProfileNameForDesc(trvProfiles.SelectedNode.Text), False)
                        End If
                    Case 6
                        ' Same operation-limit check as for transfers, but there is no re-entry
                        ' flag to reset here.
                        If (IsNextOperationAllowed()) = False Then
                            objRegStatus = 0
                            If RegDoReg(objRegStatus, RegCmd.RC_CHECKONLY) = RegStatus.DR_REGISTERED Then
                                ShowMsgBoxWithOneString(AFM_Messages.FILE_LIMIT_REACHED, (10).ToString().Trim(), Me)
                            End If
                            Exit Sub
                        End If
                        If trvProfiles.SelectedNode Is Nothing Or trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                            ShowMsgBox(AFM_Messages.PROFILE_BROWSING_LOG, Me)
                            Exit Sub
                        End If
                        If CheckForLimit() = True Then
                            Exit Sub
                        End If
                        If IsExplicitlyActivatedProfile(GetProfileNameForDesc(trvProfiles.SelectedNode.Text)) = True Then
                            ShowMsgBox(AFM_Messages.FM_CANNOT_BE_STARTED, Me)
                            Exit Sub
                        End If
                        ' The profile is marked busy for the length of the modal backup dialog,
                        ' then released; SetForegroundWindow brings the main window back
                        ' afterwards.
                        AddToExplicitActivatedProfiles(GetProfileNameForDesc(trvProfiles.SelectedNode.Text), Operations.OPER_BACKUP)

                        Dim oBackupfrm As New frmSiteBackUp(GetProfileNameForDesc(trvProfiles.SelectedNode.Text))
                        oBackupfrm.ShowDialog()
                        RemoveFromExplicitActivatedProfiles(GetProfileNameForDesc(trvProfiles.SelectedNode.Text))
                        SetForegroundWindow(Me.Handle)
                End Select

            Catch ex As Exception
                ' Only the transfer button sets the re-entry flag, so only that button resets it
                ' before the error report is shown.
                If ToolBar1.Buttons.IndexOf(e.Button()) = 2 Then
                    bIsSynchComplete = False
                End If
                Dim ofrmSendError As New frmSendError()
                With ofrmSendError
                    .FormNameForBug = "frmMain"
                    .SubroutineNameForBug = "toolbar1_ButtonClick : " + ToolBar1.Buttons.IndexOf(e.Button()).ToString
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                ofrmSendError.ShowDialog(Me)
            End Try

        End Sub

#Region "setting the close button of"
        ''' <summary>
        ''' Closes the selected tab, so callers must select the target tab first. Transfer tabs stay
        ''' open while their profile is still running; file-manager tabs release their profile and
        ''' status bar before the tab is removed.
        ''' </summary>
        Private Sub _filler_ClosePressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _filler.ClosePressed
            Try
                Dim bFMAborted As Boolean = False
                If _filler.SelectedTab Is Nothing Then Exit Sub

                'if the file manager is getting closed by the user tehn istated of being aborted then we have to remove the init jouranl file entry
                'so that user does not reminded next time for a file transfer has been aborted.
                Dim iProfileIndex As Integer
                Dim strProfileName As String 'contains profilename of current tab
                Try
                    ' The description is the title text before " ["; a title without " [" makes
                    ' Substring throw, and the close is silently skipped. Example: "Site A [File
                    ' Manager]" yields "Site A".
                    strProfileName = _filler.SelectedTab.Title.Substring(0, _filler.SelectedTab.Title.IndexOf(" ["))
                Catch ex As Exception
                    Exit Sub
                End Try
                If _filler.SelectedTab.Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 Then
                    strProfileName = GetProfileNameForDesc(strProfileName)
                    ' Raises the toolbar handler with tbStop as the button, so it runs whichever
                    ' case that button's index selects, before checking whether the profile is
                    ' still busy.
                    ToolBar1_ButtonClick(tbStop, New System.Windows.Forms.ToolBarButtonClickEventArgs(tbStop))
                    ' If the transfer engine or any live worker thread still holds this profile,
                    ' the tab stays open.
                    If objMainSynchThread.isProfileOpearting(strProfileName) Then
                        Exit Sub
                    End If
                    If Not oThreading Is Nothing Then
                        If Not oThreading.oThreadInfos Is Nothing Then
                            If oThreading.oThreadInfos.Length > 0 Then
                                For iProfileIndex = 0 To oThreading.oThreadInfos.Length - 1
                                    If oThreading.oThreadInfos(iProfileIndex).m_sProfileName = strProfileName Then
                                        If oThreading.thdTasks(iProfileIndex).IsAlive Then Exit Sub
                                    End If
                                Next
                            End If
                        End If
                    End If


                    Dim objProfileSynchControls As modControlsDecl.udtSynchControls
                    Dim profileIndex As Integer = getProfileControlsIndex(strProfileName)
                    If profileIndex <> -1 Then
                        With objProfileSynchControls
                            ' Takes the tab's controls before deleting its temp files; if the
                            ' queue still has items, the user may save the log before the tab
                            ' goes.
                            objProfileSynchControls = arSynchControls(profileIndex).GetProfileSynchControls()
                            arSynchControls(profileIndex).DeleteTempFiles()
                            If _filler.SelectedTab.Title.ToLower.IndexOf("preview") <> -1 Then
                                If .m_olstSynchQueue.Items.Count > 0 Then
                                    If ShowMsgBoxWithOneString(AFM_Messages.PREVIEW_IS_GOING_ON_STILL_CLOSE_THIS_FM, GetProfileDescForName(strProfileName), Me) = MsgBoxResult.Yes Then
                                        'save log function will come here
                                        mnuFileProfActionsSaveLog_Click(mnuFileProfActionsSaveLog, New System.EventArgs())
                                    End If
                                End If
                            Else
                                If .m_olstSynchQueue.Items.Count > 0 Then
                                    If ShowMsgBoxWithOneString(AFM_Messages.PROFILE_BROWSING_LOG_SAVE, GetProfileDescForName(strProfileName), Me) = MsgBoxResult.Yes Then
                                        'save log function will come here
                                        mnuFileProfActionsSaveLog_Click(mnuFileProfActionsSaveLog, New System.EventArgs())
                                    End If
                                End If
                            End If
                            ' The slot keeps its object until it is disposed, but its name is
                            ' overwritten with "-1" so it no longer carries this profile's name.
                            arSynchControls(profileIndex).profilename = "-1"
                            arSynchControls(profileIndex).Dispose()
                        End With
                    End If
                ElseIf _filler.SelectedTab.Title.ToLower.IndexOf("file manager") <> -1 Then
                    'Do nothing special for closin FM tab: fall through to default behaviour
                End If
                ' This check is case-sensitive, unlike the lower-cased test above, and runs
                ' independently of it.
                If _filler.SelectedTab.Title.IndexOf("File Manager") > -1 Then


                    gfrm_main._statusBar.Panels.Item(1).Text = ""
                    gfrm_main._statusBar.Panels.Item(2).Text = ""


                    strProfileName = GetProfileNameForDesc(strProfileName)

                    'Active profilename removed
                    RemoveFromExplicitActivatedProfiles(strProfileName)

                    'we need to chnage the status to abort  otherwise user won't able to deleted profiles
                    'even if there is no transfer going on in FM
                    oFMControls.bIsFMAborted = True


                    oFMControls = GetFMOfProfile(GetProfileOfFMTab(_filler.SelectedTab.Title))

                    'delete the opened file manager object from the cfmcontrol array
                    GetFMsLengthAfterRemove(strProfileName)

                    'FM window should not get locked if internet connection is broken	
                    bFMAborted = True
                    ' Overwrites the file manager's profile name with the current date and time as
                    ' text, so it no longer matches the closed profile.
                    oFMControls.setProfileName(VB.Format(VB.Now, "MM/dd/yyyy hh:mm:ss tt"))
                    setInActiveProfileIcon(GetProfileDescForName(strProfileName))

                End If

                'closing the tab
                '-----------------------
                Me._filler.Invoke(New InvokeCloseFMTabDel(AddressOf InvokeCloseFMTab), New Object() {(_filler.SelectedTab)})
            Catch ex As Exception
                ' A ThreadAbortException is left out of the error report; any other exception
                ' opens the error form.
                If Not ex.GetType().Equals(GetType(Threading.ThreadAbortException)) Then
                    Dim ofrmSendError As New frmSendError()
                    With ofrmSendError
                        .FormNameForBug = "frmMain"
                        .SubroutineNameForBug = "_filler_ClosePressed"
                        .ErrDescriptionForBug = ex.Message
                        .Errn = -1
                        .ErrStacktrace = ex.StackTrace
                        .Errp = ex.Source
                    End With
                    ofrmSendError.ShowDialog(Me)
                End If
            End Try

        End Sub
#End Region
        ''' <summary>
        ''' Cancels every context menu the manager raises, so none is shown.
        ''' </summary>
        Private Sub _manager_ContextMenu(ByVal pm As Crownwood.Magic.Menus.PopupMenu, ByVal cea As System.ComponentModel.CancelEventArgs) Handles _manager.ContextMenu
            cea.Cancel = True
        End Sub
#Region "*************Component Designer*****************"
#End Region
    End Class
End Namespace
