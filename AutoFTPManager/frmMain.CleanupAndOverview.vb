' Runs the background cleanup of one profile, builds and sizes the Overview tab, switches the
' scheduler timer on and off, and keeps the m_oFMs array of file-manager controls. FnCleanupThread
' connects through oFrmCleanup and then runs its work; a thread abort, a closed form, a cancel or
' an error event each end in CleanupReset, which clears the state that m_sCleanupProfile and
' oFrmCleanup share with lstProfile. StopCleanup aborts oCleanupThread and pumps messages until it
' has ended. Init and the scheduler menu read and write the ENABLE_SCHEDULER app key to drive
' oTimer, and on Windows 98 oTimer is replaced by m_Win98Timer polling every 15 seconds.
Imports Crownwood.Magic.Controls
Imports System.Threading
Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions
Imports System.Security
Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " constants "
    ''' <summary>
    ''' Header of the first lstProfile column, whose cells hold the profile text that CleanupReset
    ''' and StopCleanup match against m_sCleanupProfile.
    ''' </summary>
    Private Const AUTOMATED_TRANSFER_PROFILE_NODE_TEXT As String = "Automated Transfer Profile"

#End Region

#Region " private cleanup "

    ''' <summary>
    ''' Connect returns the logon error text; in VB both Nothing and "" compare equal to
    ''' vbNullString, so either counts as success and lets fnthread do the cleanup work.
    ''' </summary>
    Private Sub FnCleanupThread()
        Dim sLogonError As String
        Try
            sLogonError = oFrmCleanup.Connect()
            If (sLogonError <> vbNullString) Then
                Call ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_ERR_INVALID_LOGON, sLogonError, Me)
                ' Closing the form raises oFrmCleanup.Closed, whose handler runs CleanupReset, so
                ' a failed logon also resets the profile row.
                oFrmCleanup.Close()
            Else
                oFrmCleanup.fnthread()
            End If
        Catch ts As System.Threading.ThreadAbortException
            ' Raised when StopCleanup aborts the thread; the runtime rethrows it at the end of
            ' this block, so only the reset can be done here.
            CleanupReset()
        Catch uae As UnauthorizedAccessException
            MsgBox(uae.Message, MsgBoxStyle.Critical, PROGRAM)
            CleanupReset()
        Catch ex As Exception
            ' The type must match exactly, so subclasses such as ObjectDisposedException do not
            ' take this path and fall through to the checks below.
            If ex.GetType.Equals(GetType(InvalidOperationException)) Then
                '''handled
                CleanupReset()
                Return
            End If
            ' Exceptions that IsGenIOException accepts are reported as a missing security
            ' permission, after the profile state has been reset.
            If IsGenIOException(ex) Then
                CleanupReset()
                Call ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.NO_SECURITY_PERMISSION, ex.Message, Me)
                Return

            End If
            'e.g Cast Exceptions
            Dim oErr As New frmSendError
            ' All other exceptions only open the error-report dialog; this path does not call
            ' CleanupReset.
            With oErr
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "FnCleanupThread"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oErr.ShowDialog(Me)
        End Try

    End Sub

    Private Sub oFrmCleanup_GotCleanupList() Handles oFrmCleanup.GotCleanupList
        Try
        Catch ts As System.Threading.ThreadAbortException
            CleanupReset()
        Catch ex As Exception
            Dim oErr As New frmSendError
            With oErr
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "oFrmCleanup_GotCleanupList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oErr.ShowDialog(Me)
        End Try


    End Sub

    ''' <summary>
    ''' Returns m_sCleanupProfile to its idle look: it is dropped from the explicitly activated
    ''' profiles, its icon is set inactive, and the Completion, Speed and Comment cells (subitems 1
    ''' to 3, as ordered in AddOverViewTab) of its lstProfile row are blanked. It may run more than
    ''' once for one stop, for example from the aborted thread and then again from StopCleanup.
    ''' </summary>
    Private Sub CleanupReset()
        Dim oDisplayLvItem As ListViewItem

        Try
            RemoveFromExplicitActivatedProfiles(m_sCleanupProfile)
            ' oFrmCleanup is the source of the Handles clauses below, so once it is Nothing its
            ' events no longer reach this form.
            oFrmCleanup = Nothing
            setInActiveProfileIcon(GetProfileDescForName(m_sCleanupProfile))
            For Each oDisplayLvItem In lstProfile.Items
                ' Only the first row whose text equals the profile name is blanked; the Return
                ' ends the loop there.
                If oDisplayLvItem.Text = m_sCleanupProfile Then
                    oDisplayLvItem.SubItems(1).Text = ""
                    oDisplayLvItem.SubItems(2).Text = ""
                    oDisplayLvItem.SubItems(3).Text = ""
                    Return
                End If
            Next
        Catch ts As System.Threading.ThreadAbortException
            Return
        Catch ex As Exception
            Dim oErr As New frmSendError
            With oErr
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "CleanupReset"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oErr.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Fires whether the user closed the cleanup form or the code did, as after a failed logon or
    ''' in oFrmCleanup_ErrorInCleanup.
    ''' </summary>
    Private Sub oFrmCleanup_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles oFrmCleanup.Closed
        CleanupReset()
    End Sub

    ''' <summary>
    ''' With no name, each selected lstProfile row whose text equals m_sCleanupProfile is treated as
    ''' the target; with a name, only that name is compared. Nothing is aborted or reset unless the
    ''' profile matches and the thread state is exactly Running or WaitSleepJoin; the whole flag
    ''' value is compared, so a state with another flag such as Background added does not match.
    ''' </summary>
    Public Sub StopCleanup(Optional ByVal sProfileName As String = Nothing)
        Dim oli As ListViewItem
        Try
            ' Both Nothing and "" compare equal to vbNullString here, so either selects the
            ' list-selection branch.
            If sProfileName = vbNullString Then
                If lstProfile.SelectedItems.Count > 0 Then
                    For Each oli In lstProfile.SelectedItems
                        If m_sCleanupProfile = oli.Text Then
                            If oCleanupThread.ThreadState = ThreadState.Running Or oCleanupThread.ThreadState = ThreadState.WaitSleepJoin Then
                                oCleanupThread.Abort()

                                ' Abort only requests the stop, so this pumps messages in 55 ms
                                ' steps until the thread has ended, keeping the form
                                ' responsive meanwhile.
                                While oCleanupThread.IsAlive
                                    Application.DoEvents()
                                    Call Threading.Thread.Sleep(55)
                                End While
                                ' Runs on this thread after the worker has ended, whether or not
                                ' the worker's own abort handler has already reset the row.
                                CleanupReset()

                            End If
                        End If

                    Next
                End If
            Else
                If m_sCleanupProfile = sProfileName Then
                    If oCleanupThread.ThreadState = ThreadState.Running Or oCleanupThread.ThreadState = ThreadState.WaitSleepJoin Then
                        ' Same abort-and-wait sequence as the selection branch, for a name
                        ' supplied by the caller.
                        oCleanupThread.Abort()

                        While oCleanupThread.IsAlive
                            Application.DoEvents()
                            Call Threading.Thread.Sleep(55)
                        End While
                        CleanupReset()
                    End If
                End If
            End If
        Catch ts As System.Threading.ThreadAbortException
            ' If this runs on oCleanupThread itself, Abort raises here at once; the exception is
            ' taken quietly and the runtime rethrows it after the block.
            Return
        Catch ex As Exception
            Dim oErr As New frmSendError
            With oErr
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "StopCleanup"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oErr.ShowDialog(Me)
        End Try

    End Sub

    Private Sub oFrmCleanup_CleanupCancelled(ByVal sProfileName As String) Handles oFrmCleanup.CleanupCancelled

        ' Passing the name limits the stop to that profile rather than to the current list
        ' selection.
        StopCleanup(sProfileName)
    End Sub

    ''' <summary>
    ''' Closing the form raises Closed and with it CleanupReset; the explicit call afterwards also
    ''' covers the case where oFrmCleanup was already Nothing.
    ''' </summary>
    Private Sub oFrmCleanup_ErrorInCleanup(ByVal sErrorString As String) Handles oFrmCleanup.ErrorInCleanup
        If oFrmCleanup IsNot Nothing Then
            oFrmCleanup.Close()
        End If
        CleanupReset()
    End Sub


#End Region

    ''' <summary>
    ''' Both list views fill the same panel, and lstSchedules starts hidden so lstProfile is the one
    ''' shown. Starting widths use integer division of the fixed width 800: seven profile columns of
    ''' 800 \ 7 = 114 and six schedule columns of 800 \ 6 = 133; the resize handler recomputes them
    ''' later.
    ''' </summary>
    Private Sub AddOverViewTab()

        OverViewTabPage = New Crownwood.Magic.Controls.TabPage("Overview")
        OverViewTabPage.Controls.Add(pnlOverViewMain)

        pnlOverViewMain.Dock = DockStyle.Fill
        lstProfile.Width = 800
        lstProfile.Columns.Add(AUTOMATED_TRANSFER_PROFILE_NODE_TEXT, lstProfile.Width \ 7, HorizontalAlignment.Left)
        lstProfile.Columns.Add("Completion", lstProfile.Width \ 7, HorizontalAlignment.Left)
        lstProfile.Columns.Add("Speed (KBps)", lstProfile.Width \ 7, HorizontalAlignment.Left)
        lstProfile.Columns.Add("Comment", lstProfile.Width \ 7, HorizontalAlignment.Left)
        lstProfile.Columns.Add("Task Scheduler Information", lstProfile.Width \ 7, HorizontalAlignment.Left)

        lstProfile.Columns.Add("Local Folder", lstProfile.Width \ 7, HorizontalAlignment.Left)
        lstProfile.Columns.Add("Remote Folder", lstProfile.Width \ 7, HorizontalAlignment.Left)
        ' Columns are only displayed in Details view.
        lstProfile.View = View.Details
        pnlOverViewMain.Controls.Add(lstProfile)
        lstProfile.Dock = DockStyle.Fill

        lstSchedules.Width = 800
        lstSchedules.Columns.Add("Task", lstSchedules.Width \ 6, HorizontalAlignment.Left)
        lstSchedules.Columns.Add("Type", lstSchedules.Width \ 6, HorizontalAlignment.Left)
        lstSchedules.Columns.Add("Last State", lstSchedules.Width \ 6, HorizontalAlignment.Left)
        lstSchedules.Columns.Add("Previous Launch", lstSchedules.Width \ 6, HorizontalAlignment.Left)
        lstSchedules.Columns.Add("Next Launch", lstSchedules.Width \ 6, HorizontalAlignment.Left)
        lstSchedules.Columns.Add("Status", lstSchedules.Width \ 6, HorizontalAlignment.Left)

        lstSchedules.View = View.Details
        pnlOverViewMain.Controls.Add(lstSchedules)
        lstSchedules.Dock = DockStyle.Fill
        ' Because both controls dock Fill in one panel, visibility alone decides which list the
        ' Overview tab shows.
        lstSchedules.Visible = False

        pnlOverViewMain.Show()
        OverViewTabPage.Text = "Overview"
        _filler.TabPages.Add(OverViewTabPage)
        ' The close button starts hidden because the Overview tab is the one added here;
        ' ShowOrHideCloseButton toggles it when the selected tab changes.
        _filler.ShowClose = False

    End Sub
    Private Sub ShowOrHideCloseButton()
        ' The Overview tab is recognised by its TabIndex value 3, not by its title.
        If _filler.SelectedTab.TabIndex = 3 Then 'overview tab
            _filler.ShowClose = False
            mnuFileClose.Enabled = False
        Else
            _filler.ShowClose = True
            mnuFileClose.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Registration status sets the register menus and the window title; the ENABLE_SCHEDULER app
    ''' key then decides whether oTimer runs with a one-minute interval after BuildScheduleStack. If
    ''' reading the key raises a SecurityException, message 32 is shown and registration status
    ''' chooses the scheduler state instead; that path does not call BuildScheduleStack.
    ''' </summary>
    Private Sub Init()
        If gRegStatus = ModuleMain.registration.Registered Then
            mnuRegSep.Visible = False
            mnuHelpRegister.Visible = False
            mnuHelpEnterSerial.Visible = False
            Me.Text = PROGRAM
        Else
            mnuRegSep.Visible = True
            mnuHelpRegister.Visible = True
            mnuHelpEnterSerial.Visible = True
            Me.Text = PROGRAM & " - UNREGISTERED"
        End If

        Try
            If GetAppKeyValue(AFMRegData.ENABLE_SCHEDULER) = 1 Then
                mnuToolsEnableScheduler.Text = "Disable Scheduler"
                If ShouldStartScheduler() Then
                    Call BuildScheduleStack(oTimer)
                    oTimer.Interval = cOneMinute
                    oTimer.AutoReset = True
                    oTimer.Start()
                End If
            Else
                mnuToolsEnableScheduler.Text = "Enable Scheduler"
                oTimer.Stop()
            End If
        Catch ex As SecurityException
            Call ShowMsgBox(CType(32, AFM_Message.AFM_Messages), Me)
            If gRegStatus = ModuleMain.registration.Registered Then
                mnuToolsEnableScheduler.Text = "Enable Scheduler"
                oTimer.Stop()
            Else
                mnuToolsEnableScheduler.Text = "Disable Scheduler"
                If ShouldStartScheduler() Then
                    ' Guards against an interval below one second, raising it to cOneMinute before
                    ' the timer starts.
                    If oTimer.Interval < 1000 Then
                        oTimer.Interval = cOneMinute
                    End If
                    oTimer.AutoReset = True
                    oTimer.Start()
                End If
            End If
        End Try

        If oFrmSplash IsNot Nothing Then
            oFrmSplash.Close()
        End If

        oThreading = New cThreading
        Call ModifyStateString()
        If oTimer.Enabled Then
            oTimer.AutoReset = True
        End If

        ' On Windows 98 oTimer is stopped and m_Win98Timer takes over, firing every 15000 ms, that
        ' is 15 seconds.
        m_bIsWin98 = IsWin98()
        If m_bIsWin98 Then
            oTimer.Stop()
            m_Win98Timer.Interval = 15000
            m_Win98Timer.Start()
        End If

    End Sub



    ''' <summary>
    ''' sProfileName arrives as a profile description and is turned into a name for the controls
    ''' lookup. If no controls exist (-1), arSynchControls grows by one slot, a tab titled with the
    ''' description plus " [Automated Transfer]" is added, and a cSynchControls fills the new last
    ''' slot. Otherwise the existing controls are reused: the tab is retitled, logging is enabled,
    ''' the log, queue and three status panels are cleared, and Stop is enabled.
    ''' </summary>
    Public Sub AddSynchTabBySched(ByVal sProfileName As String)
        Dim iIndex As Short
        Dim udtSynchControls As udtSynchControls
        Dim tpSynchTab As Crownwood.Magic.Controls.TabPage
        Dim iSynchControlsIndex As Integer
        iIndex = getProfileControlsIndex(GetProfileNameForDesc(sProfileName))


        If iIndex = -1 Then
            'dynamically create structure for  synchronisation controls
            If arSynchControls Is Nothing Then
                ' ReDim (0) makes a one-element array, so the new slot is always at UBound.
                ReDim arSynchControls(0)
            Else
                ReDim Preserve arSynchControls(UBound(arSynchControls) + 1)
            End If
            tpSynchTab = New Crownwood.Magic.Controls.TabPage(sProfileName & " [Automated Transfer]")

            ' Invoke runs the add on the thread that owns _filler, so the tab is added there even
            ' when this method is called from another thread.
            _filler.Invoke(New AddSynchTabFunctionDelegate(AddressOf AddSynchTabFunction), New Object() {tpSynchTab})
            sProfileName = GetProfileNameForDesc(sProfileName)

            arSynchControls(UBound(arSynchControls)) = New cSynchControls(sProfileName, tpSynchTab, False)
            ' AddSynchTab returns the tab that is kept in tpSynchTab from here on.
            tpSynchTab = arSynchControls(UBound(arSynchControls)).AddSynchTab(sProfileName, True)
        Else

            ' In this branch sProfileName is still the description, both for this lookup and for
            ' the new tab title.
            iSynchControlsIndex = checkSpecificEarlierPreviewSynchTab(sProfileName)
            If iSynchControlsIndex <> -1 Then
                _filler.TabPages(iSynchControlsIndex).Title = sProfileName & " [Automated Transfer]"
            End If
            arSynchControls(iIndex).EnableSynchLog()

            udtSynchControls = arSynchControls(iIndex).GetProfileSynchControls()
            arSynchControls(iIndex).DisableSynchButtonPanel()
            udtSynchControls.m_olstSynchLog.Items.Clear()
            udtSynchControls.m_olstSynchQueue.Items.Clear()
            udtSynchControls.m_oStatusBar.Panels(0).Text = ""
            udtSynchControls.m_oStatusBar.Panels(1).Text = ""
            udtSynchControls.m_oStatusBar.Panels(2).Text = ""
            EnableStop(True)
        End If


        ' Lets queued UI messages, such as painting the new or cleared tab, run before returning.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Target of the Invoke in AddSynchTabBySched; the tab arrives through the object array passed
    ''' there.
    ''' </summary>
    Private Sub AddSynchTabFunction(ByRef oTabPage As Crownwood.Magic.Controls.TabPage)
        _filler.TabPages.Add(oTabPage)
    End Sub

    ''' <summary>
    ''' Takes the text before " [File Manager]": for "Site A [File Manager]" IndexOf gives 7, minus
    ''' 1 is 6, and Substring(0, 6) is "Site A". Without the marker the length becomes -2, Substring
    ''' throws, and "" is returned.
    ''' </summary>
    Private Function GetProfileOfFMTab(ByVal sTabTitle As String) As String
        Try
            Return sTabTitle.Substring(0, sTabTitle.IndexOf("[File Manager]") - 1)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Division here is floating point and the result is rounded when assigned to the integer
    ''' Width: a width of 800 gives 800 / 7 - 7 = 107.29, so 107. lstSchedules is set back to 800
    ''' each time, so its columns are always 800 / 6 - 6 = 127.33, so 127.
    ''' </summary>
    Private Sub pnlOverViewMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlOverViewMain.Resize
        lstProfile.Columns(0).Width = lstProfile.Width / 7 - 7
        lstProfile.Columns(1).Width = lstProfile.Width / 7 - 7
        lstProfile.Columns(2).Width = lstProfile.Width / 7 - 7
        lstProfile.Columns(3).Width = lstProfile.Width / 7 - 7
        lstProfile.Columns(4).Width = lstProfile.Width / 7 - 7
        lstProfile.Columns(5).Width = lstProfile.Width / 7 - 7
        lstProfile.Columns(6).Width = lstProfile.Width / 7 - 7

        lstSchedules.Width = 800

        lstSchedules.Columns(0).Width = lstSchedules.Width / 6 - 6
        lstSchedules.Columns(1).Width = lstSchedules.Width / 6 - 6
        lstSchedules.Columns(2).Width = lstSchedules.Width / 6 - 6
        lstSchedules.Columns(3).Width = lstSchedules.Width / 6 - 6
        lstSchedules.Columns(4).Width = lstSchedules.Width / 6 - 6
        lstSchedules.Columns(5).Width = lstSchedules.Width / 6 - 6


    End Sub

    ''' <summary>
    ''' The current menu text decides the direction, and the ENABLE_SCHEDULER key is written as 0 or
    ''' 1 to match. Enabling rebuilds the schedule stack and takes its interval from
    ''' SetTimerInterval rather than a fixed minute. The SecurityException fallback chooses by
    ''' registration status as Init does, leaving the interval unchanged.
    ''' </summary>
    Public Sub mnuToolsEnableScheduler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsEnableScheduler.Click
        Try
            If mnuToolsEnableScheduler.Text = "Disable Scheduler" Then
                SetAppKeyValue(AFMRegData.ENABLE_SCHEDULER, 0)
                mnuToolsEnableScheduler.Text = "Enable Scheduler"
                oTimer.Stop()
            Else
                SetAppKeyValue(AFMRegData.ENABLE_SCHEDULER, 1)
                mnuToolsEnableScheduler.Text = "Disable Scheduler"
                If ShouldStartScheduler() Then
                    Call BuildScheduleStack(oTimer)
                    oTimer.Interval = SetTimerInterval()
                    oTimer.AutoReset = True
                    oTimer.Start()
                End If
            End If
        Catch ex As SecurityException
            Call ShowMsgBox(CType(32, AFM_Message.AFM_Messages), Me)
            If gRegStatus = ModuleMain.registration.Registered Then
                mnuToolsEnableScheduler.Text = "Enable Scheduler"
                oTimer.Stop()
            Else
                mnuToolsEnableScheduler.Text = "Disable Scheduler"
                If ShouldStartScheduler() Then
                    oTimer.AutoReset = True
                    oTimer.Start()
                End If
            End If
        Catch exError As Exception
            Dim oErr As New frmSendError
            With oErr
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuToolsEnableScheduler_Click"
                .ErrDescriptionForBug = exError.Message
                .Errn = -1
                .ErrStacktrace = exError.StackTrace
                .Errp = exError.Source
            End With
            oErr.ShowDialog(Me)
        End Try
    End Sub

    Private Sub mnuToolsFileAssocs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsFileAssocs.Click
        Dim oFrmAssmBrowser As New frmAssociationManager
        oFrmAssmBrowser.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' A thread abort is taken without any message; the runtime rethrows it after the block.
    ''' </summary>
    Private Sub mnuToolsSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsSettings.Click
        Try
            Dim oSettingsDlg As New frmSettings
            oSettingsDlg.ShowDialog()
        Catch ts As System.Threading.ThreadAbortException

        Catch ex As Exception
            Dim frmSend As New frmSendError
            With frmSend
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "mnuToolsSettings_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSend.ShowDialog()

        End Try
    End Sub

    Private Sub cMnuNewProf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuNewProf.Click

        Try
            ' Root node 1 adds an automated transfer profile and root node 0 a quick connect
            ' profile; with any other node selected the menu does nothing.
            If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Then
                AddAutomatedTransferProfile(False)
            ElseIf trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
                AddQuickConnectProfile()
            End If
        Catch ex As Exception
            Dim oErr As New frmSendError
            With oErr
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "cMnuFileNewProfile_click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oErr.ShowDialog(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Matches by substring on the text form of the OS version, so any version string containing
    ''' "Windows 98" counts.
    ''' </summary>
    Private Function IsWin98() As Boolean
        If Environment.OSVersion.ToString.IndexOf("Windows 98") > -1 Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' The timer stops itself while the schedule is rebuilt and checked, so a slow check cannot
    ''' overlap the next Elapsed, and oTimer is stopped in case it was started again in the
    ''' meantime.
    ''' </summary>
    Private Sub m_Win98Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_Win98Timer.Elapsed
        m_Win98Timer.Stop()
        If oTimer.Enabled Then
            oTimer.Stop()
        End If
        BuildScheduleStack(m_Win98Timer)
        CheckForSchedule()
        m_Win98Timer.Start()
    End Sub


    ''' <summary>
    ''' Grows m_oFMs by one empty slot and returns the new length; the caller fills index length -
    ''' 1. Nothing gives length 1, UBound 0 gives length 2, UBound 3 gives length 5.
    ''' </summary>
    Private Function GetFMsLengthAfterAdd() As Integer
        If m_oFMs Is Nothing Then
            ReDim m_oFMs(0)
        ElseIf UBound(m_oFMs) = 0 Then
            ReDim Preserve m_oFMs(1)
        Else
            ReDim Preserve m_oFMs(UBound(m_oFMs) + 1)
        End If
        Return m_oFMs.Length
    End Function

    ''' <summary>
    ''' Every entry whose Profilename matches is disposed, but ipos keeps only the last match, so
    ''' only that one slot is taken out. Removing index 1 of three entries copies the other two into
    ''' a new array and returns 2; removing the only entry leaves m_oFMs Nothing and returns 0.
    ''' </summary>
    Private Function GetFMsLengthAfterRemove(ByVal sProfileName As String) As Integer
        Dim i As Integer
        Dim ipos As Integer = -1
        If m_oFMs Is Nothing Then
            Return 0
        Else
            For i = LBound(m_oFMs) To UBound(m_oFMs)

                If m_oFMs(i).Profilename = sProfileName Then
                    m_oFMs(i).Dispose()
                    ipos = i
                End If
            Next
            Dim m_oTempFMs() As cFMControls

            If ipos <> -1 Then
                For i = LBound(m_oFMs) To UBound(m_oFMs)
                    If ipos <> i Then
                        If m_oTempFMs Is Nothing Then
                            ReDim m_oTempFMs(0)
                        ElseIf UBound(m_oTempFMs) = 0 Then
                            ReDim Preserve m_oTempFMs(1)
                        Else
                            ReDim Preserve m_oTempFMs(UBound(m_oTempFMs) + 1)
                        End If
                        m_oTempFMs(UBound(m_oTempFMs)) = m_oFMs(i)
                    End If
                Next
                ' The old array is cleared and dropped before the survivors are copied into a
                ' freshly sized one.
                System.Array.Clear(m_oFMs, 0, m_oFMs.Length)
                m_oFMs = Nothing
                If m_oTempFMs IsNot Nothing Then
                    ReDim m_oFMs(UBound(m_oTempFMs))
                    System.Array.Copy(m_oTempFMs, m_oFMs, m_oTempFMs.Length)
                End If
            End If
            If m_oFMs IsNot Nothing Then
                Return m_oFMs.Length
            Else : Return 0
            End If

        End If
    End Function

    ''' <summary>
    ''' Takes a description, turns it into a profile name, and returns the first cFMControls with
    ''' that name, or Nothing when the array is empty or there is no match.
    ''' </summary>
    Private Function GetFMOfProfile(ByVal sProfileName As String) As cFMControls
        sProfileName = GetProfileNameForDesc(sProfileName)
        Dim i As Integer
        If m_oFMs Is Nothing Then
            Return Nothing
        End If
        For i = LBound(m_oFMs) To UBound(m_oFMs)
            If m_oFMs(i).Profilename = sProfileName Then
                Return m_oFMs(i)
            End If
        Next
        Return Nothing
    End Function

    Private Sub mnuHelpTutorial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTutorial.Click
        Try
            ' The .swf path is wrapped in quotes because it contains a space.
            Dim sTutorialCommand As String = Application.StartupPath & "\" & "Tutorial" & "\" & "SAFlashPlayer.exe " & """" + Application.StartupPath & "\" & "Tutorial" & "\" & "Tutorial AFM.swf" & """"
            ' Any failure to launch, such as a missing player file, is ignored by the empty
            ' handler.
            Shell(sTutorialCommand, AppWinStyle.NormalFocus)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Flips the check mark and stores the new state in the SHOWTUTORIAL app key as 1 for checked
    ''' and 0 for unchecked.
    ''' </summary>
    Private Sub mnuHelpTutAtStartUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpTutAtStartUp.Click
        If mnuHelpTutAtStartUp.Checked = True Then
            SetAppKeyValue(AFMRegData.SHOWTUTORIAL, 0)
            mnuHelpTutAtStartUp.Checked = False
        Else
            SetAppKeyValue(AFMRegData.SHOWTUTORIAL, 1)
            mnuHelpTutAtStartUp.Checked = True
        End If
    End Sub

End Class
End Namespace
