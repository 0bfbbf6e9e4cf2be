' Runs the scheduler that fires saved FTP tasks from a timer and shows their progress in the main
' form's profile list. On each tick, oTimer_Elapsed calls CheckForSchedule once per task entry.
' CheckForSchedule reads the earliest pending task from sFirstTask and checks it for conflicts and
' operation limits. It then starts the task or records why it did not start, rebuilds the schedule
' stack and re-arms oTimer. SetStatusByScheduler and UpdateProfileLVbySched pad and fill the
' status columns of lstProfile, and InitSchedulerMenu decides at startup whether the timer runs at
' all.
Option Strict Off
Option Explicit On

Imports AutoFTPManager.AFMSchedulerFunctions
Imports AutoFTPManager.AFMProfileFunctions
Imports System.Threading
Imports AutoFTPManager.AFMFTPFunctions


Namespace AutoFTPManager
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Re-entrancy guard for the timer handler, which only does work while this is True. It is
    ''' cleared for the duration of a tick and set again afterwards, so an Elapsed event that
    ''' arrives mid-tick is dropped.
    ''' </summary>
    Private bTimerProcOver As Boolean
    ''' <summary>
    ''' When True, oTimer_Elapsed ignores every tick, so the scheduler never dispatches tasks.
    ''' </summary>
    Private m_bIsWin98 As Boolean
#Region "Scheduler Functions"
    ''' <summary>
    ''' Number of times each tick calls CheckForSchedule. Each call rebuilds the schedule stack
    ''' after handling a due task, so several due tasks can be handled in one tick.
    ''' </summary>
    Public g_iTaskEntries As Integer
    ''' <summary>
    ''' Handles the single task currently at the head of the schedule. sFirstTask(2) is its start
    ''' time, sFirstTask(0) its profile or backup label, sFirstTask(1) its operation code and
    ''' sFirstTask(3) the value passed to UpdateTaskAfterInvoke. The timer is stopped while a due
    ''' task is handled and restarted at the end only if ShouldStartScheduler still allows it.
    ''' </summary>
    Public Sub CheckForSchedule()
        Try
            If ShouldStartScheduler() = False Then
                oTimer.Stop()
                Exit Sub
            End If
            Dim iFTSHour, iFTSMinute, iFTSSecond, iFTSMonth, iFTSDay, iFTSYear As Integer

            ' An empty time means no task is pending. The guard is released so later ticks keep
            ' polling.
            If sFirstTask(2) = "" Then
                bTimerProcOver = True
                Exit Sub
            End If
            ' The time string is read by fixed positions in the layout "MM/DD/YYYY hh:mm:ss AM".
            ' Month is chars 1-2, day is 4-5, year is 7-10, hour 12-13, minute 15-16, second 18-19
            ' and the AM/PM marker is 21-22.
            iFTSYear = Val(Mid(sFirstTask(2), 7, 4))
            iFTSMonth = Val(Mid(sFirstTask(2), 1, 2))
            iFTSDay = Val(Mid(sFirstTask(2), 4, 2))

            ' Converts 12-hour time to 24-hour time. "12 AM" gives 12 Mod 12 = 0, and other AM
            ' hours are unchanged. For PM, "02" gives 14, while "12" would give 24 and is held at
            ' 12.
            If Mid(sFirstTask(2), 21, 2) = "AM" Then
                iFTSHour = Val(Mid(sFirstTask(2), 12, 2)) Mod 12
                iFTSMinute = Val(Mid(sFirstTask(2), 15, 2))
                iFTSSecond = Val(Mid(sFirstTask(2), 18, 2))
            Else
                If Val(Mid(sFirstTask(2), 12, 2)) + 12 = 24 Then
                    iFTSHour = 12
                Else
                    iFTSHour = Val(Mid(sFirstTask(2), 12, 2)) + 12
                End If
                iFTSMinute = Val(Mid(sFirstTask(2), 15, 2))
                iFTSSecond = Val(Mid(sFirstTask(2), 18, 2))
            End If

            Dim dtFirstTaskTime, dtNOW As Date
            dtFirstTaskTime = New Date(iFTSYear, iFTSMonth, iFTSDay, iFTSHour, iFTSMinute, iFTSSecond)

            dtNOW = Now
            ' A difference above -1 seconds means the start time has been reached or passed.
            If DateDiff(DateInterval.Second, dtFirstTaskTime, dtNOW) > -1 Then
                oTimer.Stop()

                ' Collects the profile names of the running threads for the conflict check. With
                ' no threads, the array has one empty slot instead of being Nothing.
                Dim sTemp() As String, i As Short
                If Not oThreading.oThreadInfos Is Nothing Then
                    ReDim sTemp(UBound(oThreading.oThreadInfos))
                    For i = 0 To UBound(oThreading.oThreadInfos)
                        sTemp(i) = oThreading.oThreadInfos(i).m_sProfileName
                    Next i
                Else
                    ReDim sTemp(0)
                End If
                Dim l_sProfileName, l_sProfileDesc As String, l_bAllProf As Boolean
                ' Operation code "2" refers to a backup entry. Its label is resolved to a profile
                ' name through the backup file, and the file is closed straight away. Other tasks
                ' store a description, which is mapped back to a profile name unless it is the
                ' "<ALL>" marker.
                If sFirstTask(1) = "2" Then
                    l_sProfileName = GetRealBackUpLabel(sFirstTask(0))
                    Dim clBackup As New clsBackupFileHandling
                    l_sProfileName = clBackup.getProfileName(l_sProfileName)
                    clBackup.closeBackupFile()
                    l_sProfileDesc = l_sProfileName
                Else
                    l_sProfileName = sFirstTask(0)
                    If l_sProfileName <> "<ALL>" Then
                        l_sProfileName = GetProfileNameForDesc(l_sProfileName)
                    End If
                End If

                If l_sProfileName = "<ALL>" Then
                    l_bAllProf = True
                Else
                    l_bAllProf = False
                End If

                Dim bTaskOverDue As Boolean
                bTaskOverDue = False

                ' A task found one minute or more after its start time counts as overdue. Overdue
                ' tasks are recorded as not invoked and are never run.
                If DateDiff(DateInterval.Minute, dtFirstTaskTime, dtNOW) >= 1 Then
                    bTaskOverDue = True
                End If


                ' The task may run only if all four tests pass: the operation limit allows another
                ' run, no running thread conflicts, the main sync thread does not conflict, and
                ' the profile was not started by hand. "And" does not short-circuit, so all four
                ' calls are always made.
                If IsNextOperationAllowed() And (Not oThreading.CheckForConflicts(l_sProfileName, sTemp)) _
                        And (Not objMainSynchThread.isConflicting(l_sProfileName, l_bAllProf)) And (Not IsExplicitlyActivatedProfile(l_sProfileName)) Then

                    ' An "<ALL>" task cannot start while any profile is active. It is marked
                    ' conflicted, and the schedule is rebuilt and re-armed here because this path
                    ' exits early.
                    If String.Compare(l_sProfileName, "<ALL>") = 0 Then
                        If GetActiveCount() > 0 Then
                            UpdateTaskAfterInvoke(True, Val(sFirstTask(3)), Trim(Str(SchedulerStates.CONFLICTED)), False)
                            frmScheduleManager.SharedFillTaskList()
                            BuildScheduleStack(oTimer)
                            oTimer.Interval = SetTimerInterval()
                            If ShouldStartScheduler() = True Then
                                oTimer.AutoReset = True
                                oTimer.Start()
                            End If
                            Exit Sub
                        End If
                    End If
                    ' Shows the scheduled-run status in the profile row before the task is
                    ' recorded. The task record gets INVOKED when on time and NOTINVOKED when
                    ' overdue.
                    mnuFileProfActionsStop.Enabled = True
                    If l_bAllProf = False Then
                        SetStatusByScheduler(bTaskOverDue, l_sProfileName, Val(sFirstTask(1)))
                        UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.INVOKED)), Val(sFirstTask(1)), False)
                        'If this task is over due
                        If bTaskOverDue = False Then
                            UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.INVOKED)), False)
                        Else
                            UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.NOTINVOKED)), False)
                        End If
                    Else
                        ' An "<ALL>" task with no profiles has nothing to do, so its row and task
                        ' record are marked completed straight away.
                        If GetProfilesCount() = 0 Then
                            SetStatusByScheduler(bTaskOverDue, l_sProfileName, Val(sFirstTask(1)))
                            UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.COMPLETED)), Val(sFirstTask(1)), False)
                            UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.COMPLETED)), False)
                        Else
                            SetStatusByScheduler(bTaskOverDue, l_sProfileName, Val(sFirstTask(1)))
                            UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.INVOKED)), Val(sFirstTask(1)), False)
                            'If this task is over due
                            If bTaskOverDue = False Then
                                UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.INVOKED)), False)
                            Else
                                UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.NOTINVOKED)), False)
                            End If
                        End If
                    End If
                    frmScheduleManager.SharedFillTaskList()
                    ' The form reference is published before InvokeTask is called, and only a task
                    ' that is not overdue is actually started.
                    g_oFrmMain = Me
                    If bTaskOverDue = False Then
                        InvokeTask(oThreading, Val(sFirstTask(1)), sFirstTask(0), Val(sFirstTask(3)), Me)
                    End If
                Else
                    Debug.Write(sFirstTask(0) & "Conflicted " & Val(sFirstTask(1)) & " at " & Now & vbCrLf)
                    Dim bConflictCatched As Boolean
                    bConflictCatched = False
                    ' For "<ALL>", the conflict is recorded directly when more than one thread
                    ' name was collected. This also covers the case where there are no threads,
                    ' because sTemp then has one slot and this path is skipped.
                    If l_sProfileName = "<ALL>" Then
                        If Not sTemp Is Nothing Then
                            If sTemp.Length > 1 Then
                                UpdateTaskAfterInvoke(True, Val(sFirstTask(3)), Trim(Str(SchedulerStates.CONFLICTED)), False)
                                frmScheduleManager.SharedFillTaskList()
                                bConflictCatched = True
                            End If
                        End If
                    End If
                    ' The recorded reason depends on the cause. It is LIMITOPERATION when the run
                    ' limit blocked the task and CONFLICTED otherwise, and either one is replaced
                    ' by NOTINVOKED when the task is overdue.
                    If bConflictCatched = False Then
                        If IsNextOperationAllowed() = False Then
                            If bTaskOverDue = False Then
                                UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.LIMITOPERATION)), Val(sFirstTask(1)), False)
                                UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.LIMITOPERATION)), False)
                            Else
                                UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.NOTINVOKED)), Val(sFirstTask(1)), False)
                                UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.NOTINVOKED)), False)
                            End If
                            frmScheduleManager.SharedFillTaskList()
                        Else
                            If bTaskOverDue = False Then
                                UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.CONFLICTED)), Val(sFirstTask(1)), False)
                                UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.CONFLICTED)), False)
                            Else
                                UpdateProfileLVbySched(bTaskOverDue, l_sProfileName, Trim(Str(SchedulerStates.NOTINVOKED)), Val(sFirstTask(1)), False)
                                UpdateTaskAfterInvoke(bTaskOverDue, Val(sFirstTask(3)), Trim(Str(SchedulerStates.NOTINVOKED)), False)
                            End If
                            frmScheduleManager.SharedFillTaskList()
                        End If
                    End If
                End If
                ' After a due task is handled, the stack is rebuilt so sFirstTask points to the
                ' next task. The timer interval is then recomputed from it.
                BuildScheduleStack(oTimer)
                oTimer.Interval = SetTimerInterval()
            Else
                ' When the task is not yet due, only the wait time is recomputed.
                oTimer.Interval = SetTimerInterval()
            End If

            If ShouldStartScheduler() = True Then
                oTimer.AutoReset = True
                oTimer.Start()
            End If

        Catch ex As Exception
            Dim l_Error As String
            ' The task details are gathered inside their own Try, so a failure while reading
            ' sFirstTask cannot hide the original exception in the error dialog.
            Try
                l_Error = " (Custom message) : " & _
                "The time variables for first task are : " & sFirstTask(0) & " " & sFirstTask(1) & " " & sFirstTask(2) & " " & sFirstTask(3)
            Catch
            End Try
            Dim err As New frmSendError
            With err
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "checkforSchedule"
                .ErrDescriptionForBug = ex.Message & l_Error
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            err.ShowDialog(Me)
        End Try

    End Sub
    ''' <summary>
    ''' Timer tick handler. It runs CheckForSchedule g_iTaskEntries times while holding the
    ''' bTimerProcOver guard. If an exception escapes, the guard stays False.
    ''' </summary>
    Public Sub oTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTimer.Elapsed
        Dim i As Integer
        Try
            If bTimerProcOver = False Or m_bIsWin98 = True Then
                Exit Sub
            End If
            bTimerProcOver = False
            For i = 0 To g_iTaskEntries - 1
                CheckForSchedule()
            Next i
            bTimerProcOver = True
        Catch ex As Exception
            Dim err As New frmSendError
            With err
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "oTimer_Elapsed"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            err.ShowDialog(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a scheduler state into the status columns of one profile row, or of every row for
    ''' "&lt;ALL&gt;". Column 1 gets the status text, column 2 is reset to "0 KBps" and column 3
    ''' gets a detail line. It does nothing for overdue tasks, and it also does nothing when the
    ''' named profile has no row.
    ''' </summary>
    Public Function UpdateProfileLVbySched(ByVal bTaskOverDue As Boolean, ByVal sProfileName As String, _
                                    ByVal sStateString As String, _
                                    Optional ByVal oOperation As Operations = Operations.OPER_NO, _
                                    Optional ByVal bIsOperComplete As Boolean = False)
        If bTaskOverDue = True Then Exit Function
        Try
            Dim l_intcount, l_intIndex As Integer
            Dim l_sProfStatus As String
            Dim sOperation As String
            ' Callers pass profile names, but rows are keyed by description, so the name is mapped
            ' before the search.
            If sProfileName <> "<ALL>" Then
                sProfileName = GetProfileDescForName(sProfileName)
            End If
            Select Case oOperation
                Case Operations.OPER_BACKUP
                    sOperation = "Taking backup of remote side"
                Case Operations.OPER_CLEANUP
                    sOperation = "Cleaningup remote side"
                Case Operations.OPER_SYN
                    sOperation = "Automated Transfer between local and remote folders(Invoked by scheduler)"
            End Select
            ' Val reads only the leading number, so a state string may carry text after the code.
            ' An unknown code shows the raw string as the status.
            Select Case Val(sStateString)
                Case SchedulerStates.NOTINVOKED
                    l_sProfStatus = "Not invoked"
                Case SchedulerStates.INVOKED
                    l_sProfStatus = sOperation
                Case SchedulerStates.COMPLETED
                    l_sProfStatus = "Completed"
                Case SchedulerStates.ABORTEDBYUSER
                    l_sProfStatus = "Stopped by user"
                Case SchedulerStates.CONFLICTED
                    l_sProfStatus = "Operation was stopped because one or more profiles conflicted"
                Case SchedulerStates.APPLICATIONCLOSED
                    l_sProfStatus = "Program closed abnormally"
                Case SchedulerStates.LIMITOPERATION
                    l_sProfStatus = GetStringForOperation()
                ' Error states arrive as "<code><message". The text after the first '<' becomes
                ' the message, so any later '<' and the text after it are dropped.
                Case SchedulerStates.OTHEREXCEPTION
                    Dim arrStrErr() As String
                    arrStrErr = sStateString.Split(New Char() {"<"c})
                    l_sProfStatus = "Error : " & arrStrErr(1)
                Case Else
                    l_sProfStatus = sStateString
            End Select
            If sProfileName = "<ALL>" Then
                For l_intIndex = 0 To lstProfile.Items.Count - 1
                    ' A fully built row has seven sub-items. Shorter rows get blank sub-items
                    ' added so that indexes 1 to 3 exist before they are written.
                    If lstProfile.Items(l_intIndex).SubItems.Count = 7 Then
                        Select Case oOperation
                            Case Operations.OPER_SYN
                                lstProfile.Items(l_intIndex).SubItems(1).Text = l_sProfStatus
                                lstProfile.Items(l_intIndex).SubItems(2).Text = "0 KBps"
                                ' For a sync run, a conflict leaves the detail column blank. Any
                                ' other state shows the remote examination step.
                                If CDbl(sStateString) = SchedulerStates.CONFLICTED Then
                                    lstProfile.Items(l_intIndex).SubItems(3).Text = ""
                                Else
                                    lstProfile.Items(l_intIndex).SubItems(3).Text = "Examining remote contents"
                                End If
                            Case Else
                                lstProfile.Items(l_intIndex).SubItems(1).Text = l_sProfStatus
                                lstProfile.Items(l_intIndex).SubItems(2).Text = "0 KBps"
                                If String.Compare(l_sProfStatus, _
                                    "Operation was stopped because one or more profiles conflicted") = 0 Then
                                    lstProfile.Items(l_intIndex).SubItems(3).Text = ""
                                Else
                                    lstProfile.Items(l_intIndex).SubItems(3).Text = "Invoked by scheduler"
                                End If
                        End Select
                    Else
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        Select Case oOperation
                            Case Operations.OPER_SYN
                                lstProfile.Items(l_intIndex).SubItems(1).Text = l_sProfStatus
                                lstProfile.Items(l_intIndex).SubItems(2).Text = "0 KBps"
                                If CDbl(sStateString) = SchedulerStates.CONFLICTED Then
                                    lstProfile.Items(l_intIndex).SubItems(3).Text = ""
                                Else
                                    lstProfile.Items(l_intIndex).SubItems(3).Text = "Examining remote contents"
                                End If
                            Case Else
                                lstProfile.Items(l_intIndex).SubItems(1).Text = l_sProfStatus
                                lstProfile.Items(l_intIndex).SubItems(2).Text = "0 KBps"
                                lstProfile.Items(l_intIndex).SubItems(3).Text = "Invoked by scheduler"
                        End Select
                    End If
                Next

                Exit Function
            End If
            ' Finds the row whose text equals the description. If the loop ends without a match,
            ' the index equals the item count and the method exits.
            For l_intIndex = 0 To lstProfile.Items.Count - 1
                If lstProfile.Items.Item(l_intIndex).Text = sProfileName Then
                    l_intcount = l_intIndex
                    Exit For
                End If
            Next
            If l_intIndex >= lstProfile.Items.Count Then Exit Function

            If lstProfile.Items(l_intcount).SubItems.Count = 7 Then
                Select Case oOperation
                    Case Operations.OPER_SYN
                        lstProfile.Items(l_intcount).SubItems(1).Text = l_sProfStatus
                        lstProfile.Items(l_intcount).SubItems(2).Text = "0 KBps"
                        ' Conflicted and limit-blocked states clear the detail column, because no
                        ' work has started.
                        If String.Compare(l_sProfStatus, "Operation was stopped because one or more profiles conflicted") = 0 _
                            Or Val(sStateString) = SchedulerStates.LIMITOPERATION Then
                            lstProfile.Items(l_intcount).SubItems(3).Text = ""
                        Else
                            lstProfile.Items(l_intcount).SubItems(3).Text = "Examining remote contents"
                        End If
                    Case Else
                        lstProfile.Items(l_intcount).SubItems(1).Text = l_sProfStatus
                        lstProfile.Items(l_intcount).SubItems(2).Text = "0 KBps"
                        If String.Compare(l_sProfStatus, "Operation was stopped because one or more profiles conflicted") = 0 _
                            Or Val(sStateString) = SchedulerStates.LIMITOPERATION Then
                            lstProfile.Items(l_intcount).SubItems(3).Text = ""
                        Else
                            lstProfile.Items(l_intcount).SubItems(3).Text = "Invoked by scheduler"
                        End If
                End Select
            Else
                ' Adds three blank sub-items so that indexes 1 to 3 can be written safely.
                lstProfile.Items(l_intcount).SubItems.Add("")
                lstProfile.Items(l_intcount).SubItems.Add("")
                lstProfile.Items(l_intcount).SubItems.Add("")
                lstProfile.Items.Item(l_intcount).SubItems(1).Text = l_sProfStatus
                Select Case oOperation
                    Case Operations.OPER_SYN
                        lstProfile.Items(l_intcount).SubItems(1).Text = l_sProfStatus
                        lstProfile.Items(l_intcount).SubItems(2).Text = "0 KBps"
                        If String.Compare(l_sProfStatus, "Operation was stopped because one or more profiles conflicted") = 0 _
                            Or Val(sStateString) = SchedulerStates.LIMITOPERATION Then
                            lstProfile.Items(l_intcount).SubItems(3).Text = ""
                        Else
                            lstProfile.Items(l_intcount).SubItems(3).Text = "Examining remote contents"
                        End If
                    Case Else
                        lstProfile.Items(l_intcount).SubItems(1).Text = l_sProfStatus
                        lstProfile.Items(l_intcount).SubItems(2).Text = "0 KBps"
                        If String.Compare(l_sProfStatus, "Operation was stopped because one or more profiles conflicted") = 0 _
                            Or Val(sStateString) = SchedulerStates.LIMITOPERATION Then
                            lstProfile.Items(l_intcount).SubItems(3).Text = ""
                        Else
                            lstProfile.Items(l_intcount).SubItems(3).Text = "Invoked by scheduler"
                        End If
                End Select
            End If
        Catch ex As Exception
            Dim err As New frmSendError
            With err
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "UpdateProfileLVbySched"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            err.ShowDialog(Me)
        End Try
    End Function
    ''' <summary>
    ''' Prepares profile rows for a scheduled run by padding them with blank sub-items, so
    ''' UpdateProfileLVbySched can write columns 1 to 3. It skips overdue tasks and an empty list.
    ''' </summary>
    Public Sub SetStatusByScheduler(ByVal bTaskOverDue As Boolean, ByVal sProfileName As String, ByVal oOperation As Operations)
        If bTaskOverDue = True Then Exit Sub
        Try
            If lstProfile.Items.Count = 0 Then
                Exit Sub
            End If
            Dim l_intIndex, l_intCount As Integer
            ' With "<ALL>", every row that does not yet have seven sub-items is padded with four
            ' blanks.
            If sProfileName = "<ALL>" Then
                For l_intIndex = 0 To lstP.Items.Count - 1
                    If lstProfile.Items(l_intIndex).SubItems.Count <> 7 Then
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                        lstProfile.Items(l_intIndex).SubItems.Add("")
                    End If
                Next
            Else
                ' Otherwise only the row matching the description is padded. l_intCount starts at
                ' 0, so the first row is used when no row matches.
                For l_intIndex = 0 To lstProfile.Items.Count - 1
                    If lstProfile.Items(l_intIndex).Text = sProfileName Then
                        l_intCount = l_intIndex
                        Exit For
                    End If
                Next
                If lstProfile.Items(l_intCount).SubItems.Count <> 7 Then
                    lstProfile.Items(l_intCount).SubItems.Add("")
                    lstProfile.Items(l_intCount).SubItems.Add("")
                    lstProfile.Items(l_intCount).SubItems.Add("")
                End If
            End If
        Catch ex As Exception
            Dim err As New frmSendError
            With err
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "SetStatusByScheduler"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            err.ShowDialog(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the menu caption and the timer state from the stored scheduler flag. The caption names
    ''' the action the user can take next, so an enabled scheduler shows "Disable Scheduler".
    ''' </summary>
    Private Sub InitSchedulerMenu()

        Try
            Select Case GetAppKeyValue(AFMRegData.ENABLE_SCHEDULER)
                Case 1
                    ' An expired registration turns the scheduler off, and the flag is stored as 0
                    ' so it stays off on the next start.
                    If gRegStatus = registration.Expired Then
                        SetAppKeyValue(AFMRegData.ENABLE_SCHEDULER, 0)
                        mnuToolsEnableScheduler.Text = "Enable Scheduler"
                        oTimer.Stop()
                    Else
                        mnuToolsEnableScheduler.Text = "Disable Scheduler"
                        If ShouldStartScheduler() = True Then
                            oTimer.AutoReset = True
                            oTimer.Start()
                        End If
                    End If
                Case Else
                    mnuToolsEnableScheduler.Text = "Enable Scheduler"
                    oTimer.Stop()
            End Select
        Catch ex1 As System.Security.SecurityException
            ShowMsgBox(AFM_Message.AFM_Messages.NO_SECURITY_PERMISSION, Me)
            If gRegStatus = registration.Expired Then
                mnuToolsEnableScheduler.Text = "Enable Scheduler"
                oTimer.Stop()
            Else
                mnuToolsEnableScheduler.Text = "Disable Scheduler"
                If ShouldStartScheduler() = True Then
                    oTimer.AutoReset = True
                    oTimer.Start()
                End If
            End If
        Catch ex As Exception
            Dim err As New frmSendError
            With err
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "InitSchedulerMenu"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            err.ShowDialog(Me)
        End Try

    End Sub
#End Region
End Class
End Namespace
