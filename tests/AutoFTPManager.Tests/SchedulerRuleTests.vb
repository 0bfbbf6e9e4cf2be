' Checks the scheduler's rules directly through the program's own forms and modules, run on its UI
' thread through ProgramHost. The next-launch tests fill frmTaskScheduler, read the three-part
' launch it computes, and compare it with a date rebuilt here from Now, so each expectation
' depends on the clock at the moment of the run. Tests that write tasks either add them through
' the dialog and delete them from their first number in a Finally, or swap in a temporary task
' file through WithTaskFile, which restores the real file and rebuilds the schedule afterwards.
' The threading and backup tests bound every wait with a timeout, so a hang fails instead of
' stalling.
Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' The rules that the scheduler's jobs rest on: the next launch that the task dialog computes for
' each schedule type, the task line written and read back, the recomputation after a run, the
' due-task pick of BuildScheduleStack, conflict detection, and the backup record lookup.
Public Class SchedulerRuleTests

    ' The next launch that the task dialog computes (as it writes it) for the schedule oSet gives.
    Private Shared Function NextLaunch(ByVal sWhen As String, ByVal dtAt As Date, Optional ByVal oSet As Action(Of frmTaskScheduler) = Nothing) As Date
        ' The dialog is built, shown and filled on the UI thread: the schedule type is chosen by
        ' its displayed text, then the time, and oSet runs last so it can set the type's own
        ' controls. GetFollowedUpLaunch gives date, time and AM/PM joined by "?", which Launch
        ' turns into one Date; the Using block disposes the form before the parts leave the
        ' lambda.
        Dim s() As String = ProgramHost.UI(Function()
                                               Using f As New frmTaskScheduler
                                                   f.Show()
                                                   f.cmbWhen.SelectedIndex = f.cmbWhen.FindStringExact(sWhen)
                                                   f.DtpTime.Value = dtAt
                                                   If oSet IsNot Nothing Then oSet(f)
                                                   Return f.GetFollowedUpLaunch().Split("?"c)
                                               End Using
                                           End Function)
        Return SchedulerHost.Launch(s(0), s(1), s(2))
    End Function

    ' dt without its seconds.
    Private Shared Function ToMinute(ByVal dt As Date) As Date
        ' Launch times are kept to the minute, so expectations drop seconds; milliseconds go too,
        ' because the new Date is built from its parts.
        Return New Date(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, 0)
    End Function

    ' The first of the candidate times, each a step after the one before, that is after now.
    Private Shared Function FirstAfterNow(ByVal dtFirst As Date, ByVal oStep As Func(Of Date, Date)) As Date
        ' The step can run zero times, so a first candidate that is already after now comes back
        ' unchanged. For example, at 10:00 a candidate of 08:15 today with a one-day step gives
        ' 08:15 tomorrow.
        Dim dt As Date = dtFirst
        While dt <= Now
            dt = oStep(dt)
        End While
        Return dt
    End Function

    <Fact>
    Public Sub NextLaunchOfOnceIsItsTimeAndNoneWhenItIsPast()
        ProgramHost.Start()
        Dim dtAt As Date = Now.AddDays(2)
        ' A once task two days ahead launches at its own date and time, to the minute.
        Assert.Equal(ToMinute(dtAt), NextLaunch("Once at", dtAt, Sub(f) f.dtpOnce.Value = dtAt))
        ' Type 1 with yesterday's date has nothing left ahead, so all three launch parts come back
        ' as NoLaunch.
        Dim sPast As String = ProgramHost.UI(Function() modScheduler.CalcLaunches(1, Format(Now.AddDays(-1), "dd/MM/yyyy"), SchedulerHost.TaskTime(Now)))
        Assert.Equal("NoLaunch?NoLaunch?NoLaunch", sPast)
    End Sub

    <Fact>
    Public Sub NextLaunchOfHourlyAndDailyIsTheNextTimeOfDay()
        ProgramHost.Start()
        ' Two hours back and two hours ahead cover both branches: a time already past today moves
        ' to tomorrow, and one still ahead stays today. Hourly is expected to give the same next
        ' occurrence of the time of day as daily.
        For Each iHours As Integer In {-2, 2}
            Dim dtAt As Date = Now.AddHours(iHours)
            ' Starting from today at the chosen time also covers a shift across midnight: at
            ' 23:00, plus two hours gives 01:00, today's 01:00 is past, and FirstAfterNow yields
            ' 01:00 tomorrow.
            Dim dtExpected As Date = FirstAfterNow(Today.Add(ToMinute(dtAt).TimeOfDay), Function(d) d.AddDays(1))
            Assert.Equal(dtExpected, NextLaunch("Hourly", dtAt))
            Assert.Equal(dtExpected, NextLaunch("Daily", dtAt))
        Next
    End Sub

    <Fact>
    Public Sub NextLaunchOfWeeklyIsTheNextChosenWeekday()
        ProgramHost.Start()
        Dim dtAt As Date = Now.AddHours(2)
        ' iDay runs from Sunday to Saturday, which matches both the DayOfWeek numbering and the
        ' order of the radio buttons below.
        For iDay As Integer = 0 To 6
            ' Copied so that the lambda below captures this iteration's value rather than the loop
            ' variable.
            Dim iChosen As Integer = iDay
            Dim dtExpected As Date = FirstAfterNow(Today.Add(ToMinute(dtAt).TimeOfDay), Function(d) d.AddDays(1))
            ' Starting from the next occurrence of the time, days are added until the weekday
            ' matches; if that occurrence already falls on the chosen day, it is kept.
            While dtExpected.DayOfWeek <> iDay
                dtExpected = dtExpected.AddDays(1)
            End While
            Assert.Equal(dtExpected, NextLaunch("Weekly", dtAt, Sub(f)
                                                                    Dim oDays() As RadioButton = {f.OptSun, f.OptMon, f.OptTue, f.OptWed, f.OptThu, f.OptFri, f.OptSat}
                                                                    oDays(iChosen).Checked = True
                                                                End Sub))
        Next
    End Sub

    <Fact>
    Public Sub NextLaunchOfMonthlyAndYearlyIsTheNextChosenDay()
        ProgramHost.Start()
        Dim dtAt As Date = Now.AddHours(-2)
        ' Yesterday's day of the month is pulled below 29 so that it exists in every month: day 31
        ' becomes 28 and day 29 becomes 26. Being yesterday or earlier, it is usually already
        ' behind in this month, which exercises the monthly step.
        Dim dtDay As Date = Today.AddDays(-1)
        If dtDay.Day > 28 Then dtDay = dtDay.AddDays(-3)
        ' The chosen day in the current month, at dtAt's time; the combo index is the day minus
        ' one.
        Dim dtFirst As Date = New Date(Today.Year, Today.Month, dtDay.Day).Add(ToMinute(dtAt).TimeOfDay)
        Assert.Equal(FirstAfterNow(dtFirst, Function(d) d.AddMonths(1)), NextLaunch("Monthly", dtAt, Sub(f) f.cmbMonthly.SelectedIndex = dtDay.Day - 1))
        ' For yearly, the month also comes from dtDay, so the candidate can lie earlier this year
        ' and then move on by a whole year.
        dtFirst = New Date(Today.Year, dtDay.Month, dtDay.Day).Add(ToMinute(dtAt).TimeOfDay)
        Assert.Equal(FirstAfterNow(dtFirst, Function(d) d.AddYears(1)), NextLaunch("Yearly", dtAt, Sub(f)
                                                                                                        f.cmbYearlyMonth.SelectedIndex = dtDay.Month - 1
                                                                                                        f.cmbYearlyDay.SelectedIndex = dtDay.Day - 1
                                                                                                    End Sub))
    End Sub

    <Fact>
    Public Sub NextLaunchOfCustomIsTheStartOrOneIntervalAfterIt()
        ProgramHost.Start()
        ' -10 puts the start behind now but within one 30-minute interval, so start plus 30 is
        ' expected; 10 and 130 put the start ahead, so the start itself is expected.
        For Each iMinutes As Integer In {-10, 10, 130}
            Dim dtAt As Date = Now.AddMinutes(iMinutes)
            Dim dtStart As Date = Today.Add(ToMinute(dtAt).TimeOfDay)
            ' The expected launch is the start if it is still ahead today, else one interval later
            ' if that is ahead, else the start on the next day; the last case happens when the
            ' minutes cross midnight.
            Dim dtExpected As Date = If(dtStart > Now, dtStart, If(dtStart.AddMinutes(30) > Now, dtStart.AddMinutes(30), dtStart.AddDays(1)))
            Assert.Equal(dtExpected, NextLaunch("Custom", dtAt, Sub(f)
                                                                    ' The expectation counts the unit at index 0 of
                                                                    ' cmbCustom in minutes.
                                                                    f.cmbCustom.SelectedIndex = 0
                                                                    f.txtCustom.Text = "30"
                                                                End Sub))
        Next
    End Sub

    ' Each schedule type written by the task dialog, read back by the dialog for editing, and
    ' written again unchanged. At 23:51 to 23:57, so that the custom repeat's start is still ahead
    ' today: one that has passed is kept at its next run, which the dialog shows and saves anew.
    <Fact>
    Public Sub EachScheduleTypeIsWrittenAndReadBackUnchanged()
        ' AllowedProfile gives a profile that tasks can be added for. The first new task's number
        ' is one past the count kept on the task file's first line.
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iFirst As Integer = CInt(SchedulerHost.TaskLines()(0)) + 1
        Dim sShown As New List(Of String)
        Try
            For i As Integer = 0 To 6
                Dim iWhen As Integer = i
                SchedulerHost.AddTask(Sub(f)
                                          f.cmbProfiles.SelectedIndex = f.cmbProfiles.FindStringExact(sProfile)
                                          f.cmbWhen.SelectedIndex = iWhen
                                          ' Each type gets its own minute from 23:51 on, so the
                                          ' time read back also shows which task was opened.
                                          f.DtpTime.Value = Today.AddHours(23).AddMinutes(iWhen + 51)
                                          f.dtpOnce.Value = Today.AddDays(3)
                                          ' Each type's own value is one that a default dialog
                                          ' would not show: Friday, day index 12 shown as 13,
                                          ' April (index 3) on the 21st, and 25 of the unit at
                                          ' index 1.
                                          If iWhen = 3 Then f.OptFri.Checked = True
                                          If iWhen = 4 Then f.cmbMonthly.SelectedIndex = 12
                                          If iWhen = 5 Then f.cmbYearlyMonth.SelectedIndex = 3 : f.cmbYearlyDay.SelectedIndex = 20
                                          If iWhen = 6 Then f.cmbCustom.SelectedIndex = 1 : f.txtCustom.Text = "25"
                                      End Sub)
            Next
            ' The lines as written are kept, so the test can check that opening and saving each
            ' task again leaves every line unchanged.
            Dim sWritten() As String = SchedulerHost.TaskLines()
            For i As Integer = 0 To 6
                ' The handler records what the edit dialog shows for the task, then presses OK
                ' through ClickLater, so each task is saved again without changes.
                ProgramHost.WhenShown(Of frmTaskScheduler)(Sub(f)
                                                               Dim sShow As String = f.cmbWhen.Text & "|" & f.DtpTime.Value.ToString("HH:mm")
                                                               Select Case f.cmbWhen.Text
                                                                   Case "Once at" : sShow &= "|" & f.dtpOnce.Value.ToString("MM/dd/yyyy")
                                                                   Case "Weekly" : sShow &= "|" & f.OptFri.Checked
                                                                   Case "Monthly" : sShow &= "|" & f.cmbMonthly.Text
                                                                   Case "Yearly" : sShow &= "|" & f.cmbYearlyMonth.Text & "|" & f.cmbYearlyDay.Text
                                                                   Case "Custom" : sShow &= "|" & f.cmbCustom.Text & "|" & f.txtCustom.Text
                                                               End Select
                                                               sShown.Add(sShow)
                                                               SchedulerHost.ClickLater(f, "cmdOK_Click", f.cmdOK)
                                                           End Sub)
                ' Nodes in the Schedules pane are zero-based, so task n is node n - 1. The handler
                ' must already be registered when the menu item opens the modal dialog.
                SchedulerHost.OnTask(iFirst - 1 + i, Function() gfrm_main.MnuEditTask)
                ProgramHost.WaitAnswered()
            Next
            Assert.Equal("", ProgramHost.TakeErrors())
            Assert.Equal({"Once at|23:51|" & Today.AddDays(3).ToString("MM/dd/yyyy"), "Hourly|23:52", "Daily|23:53", "Weekly|23:54|True",
                          "Monthly|23:55|13", "Yearly|23:56|Apr|21", "Custom|23:57|Hour(s)|25"}, sShown)
            Assert.Equal(sWritten, SchedulerHost.TaskLines())
            ' Field 4 is the schedule type, 1 to 7 in the order of cmbWhen. The field count
            ' differs by type: a once task stores date, time and AM/PM for its time, 13 fields in
            ' all, while an hourly task has only 10.
            Dim sTypes() As String = sWritten.Skip(iFirst).Select(Function(s) s.Split("?"c)(4) & ":" & s.Split("?"c).Length).ToArray()
            Assert.Equal({"1:13", "2:10", "3:12", "4:11", "5:11", "6:12", "7:12"}, sTypes)
        Finally
            ' Deleting from the first added number leaves the tasks that were there before.
            SchedulerHost.DeleteTasksFrom(iFirst)
        End Try
    End Sub

    ' Runs the action on the UI thread with the program's task file replaced by one holding the
    ' given task lines (the schedule timer stopped meanwhile); returns that file's lines after it.
    Private Shared Function WithTaskFile(ByVal sTasks() As String, ByVal oAction As Action) As String()
        ProgramHost.Start()
        ' The replacement is a temporary file, written before the UI call so that the action reads
        ' these lines.
        Dim sFile As String = Path.GetTempFileName()
        SchedulerHost.WriteTasks(sFile, sTasks)
        ProgramHost.UI(Sub()
                           Dim sSaved As String = modScheduler.g_sTaskFileName
                           ' The timer is stopped before the file name changes, so no scheduled
                           ' check runs against the replacement.
                           gfrm_main.oTimer.Stop()
                           modScheduler.g_sTaskFileName = sFile
                           Try
                               oAction()
                           Finally
                               ' Restoring in Finally returns the program to its own task file
                               ' even if the action fails. The schedule stack is then rebuilt from
                               ' that file, the interval is reset, and the timer is stopped again
                               ' if the scheduler should not run.
                               modScheduler.g_sTaskFileName = sSaved
                               modScheduler.BuildScheduleStack(gfrm_main.oTimer)
                               gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
                               If Not modUtilFuns.ShouldStartScheduler() Then gfrm_main.oTimer.Stop()
                           End Try
                       End Sub)
        ' Read after the swap is undone, so the result is what the action left in the replacement.
        Return SchedulerHost.TaskLines(sFile)
    End Function

    <Fact>
    Public Sub BuildScheduleStackPicksTheEarliestEnabledTaskThatHasANextLaunch()
        ' In these task lines, field 1 is the name, field 3 the enabled flag and field 4 the type;
        ' the three fields before the last one are the next launch.
        Dim sDay1 As String = Format(Today.AddDays(1), "MM/dd/yyyy"), sDay2 As String = Format(Today.AddDays(2), "MM/dd/yyyy")
        Dim sFirst() As String = Nothing
        Dim iEntries As Integer
        ' All tasks but one are ruled out. Day 1's task is disabled and the once task has
        ' NoLaunch; of the three left on day 2, 11 AM comes before 9 PM and 10 PM.
        WithTaskFile({"1?later?1?1?3?10:00:00?AM?NA?" & sDay2 & "?10:00:00?PM?0",
                      "2?disabled?1?0?3?10:00:00?AM?NA?" & sDay1 & "?10:00:00?AM?0",
                      "3?done?1?1?1?" & sDay1 & "?09:00:00?AM?NA?NoLaunch?NoLaunch?NoLaunch?2",
                      "4?first?2?1?4?3?NA?" & sDay2 & "?11:00:00?AM?0",
                      "5?evening?1?1?2?NA?" & sDay2 & "?09:00:00?PM?0"},
                     Sub()
                         ' A fresh Timer is passed, so the pick leaves the program's own timer
                         ' alone.
                         modScheduler.BuildScheduleStack(New System.Timers.Timer)
                         sFirst = CType(modScheduler.sFirstTask.Clone(), String())
                         iEntries = gfrm_main.g_iTaskEntries
                     End Sub)
        ' sFirstTask holds the name, the operation (2 for the task named first), the next launch,
        ' and the task number as " 4". The entry count covers every line, including disabled and
        ' finished tasks.
        Assert.Equal({"first", "2", sDay2 & "?11:00:00?AM", " 4"}, sFirst)
        Assert.Equal(5, iEntries)

        ' 12 AM is midnight, before the morning of the same day.
        WithTaskFile({"1?morning?1?1?2?NA?" & sDay1 & "?11:00:00?AM?0",
                      "2?midnight?1?1?2?NA?" & sDay1 & "?12:30:00?AM?0"},
                     Sub()
                         ' A plain comparison of the clock text would put 11:00 first; the pick
                         ' has to read 12:30 AM as half past midnight.
                         modScheduler.BuildScheduleStack(New System.Timers.Timer)
                         sFirst = CType(modScheduler.sFirstTask.Clone(), String())
                     End Sub)
        Assert.Equal({"midnight", "1", sDay1 & "?12:30:00?AM", " 2"}, sFirst)
    End Sub

    ' Each schedule type due this minute, run now: the previous launch is the run, the next launch
    ' moves on by the type's step (hourly, weekly, monthly and yearly from the run's time).
    <Fact>
    Public Sub UpdateTaskAfterInvokeStampsTheRunAndMovesTheNextLaunchOn()
        ' The current minute, so every task below is due now; TaskTime gives its time in the task
        ' line's own time-and-AM/PM form.
        Dim dtDue As Date = ToMinute(Now)
        Dim sDue As String = Format(dtDue, "MM/dd/yyyy") & "?" & SchedulerHost.TaskTime(dtDue)
        Dim dtRun As Date
        ' Each line has NA in the previous-launch slot, the due time as its next launch, and 0 as
        ' its last field.
        Dim sInput() As String = {"1?once?1?1?1?" & sDue & "?NA?" & sDue & "?0",
                                  "2?hourly?1?1?2?NA?" & sDue & "?0",
                                  "3?daily?1?1?3?" & SchedulerHost.TaskTime(dtDue) & "?NA?" & sDue & "?0",
                                  "4?weekly?1?1?4?" & Weekday(dtDue) & "?NA?" & sDue & "?0",
                                  "5?monthly?1?1?5?" & Format(dtDue, "dd") & "?NA?" & sDue & "?0",
                                  "6?yearly?1?1?6?" & Format(dtDue, "MM?dd") & "?NA?" & sDue & "?0",
                                  "7?custom?1?1?7?1?30?NA?" & sDue & "?0"}
        Dim sLines() As String = WithTaskFile(sInput,
                                              Sub()
                                                  ' Taken just before the runs, so each stamp is
                                                  ' expected from one second before to two seconds
                                                  ' after it.
                                                  dtRun = Now
                                                  For i As Short = 1 To 7
                                                      ' Each task is updated with "1", which the test
                                                      ' expects as its last field; the once task is then
                                                      ' updated again with "2", which it keeps.
                                                      modScheduler.UpdateTaskAfterInvoke(False, i, "1", False)
                                                  Next
                                                  modScheduler.UpdateTaskAfterInvoke(False, 1, "2", True)
                                              End Sub)
        Dim sTasks()() As String = sLines.Skip(1).Select(Function(s) s.Split("?"c)).ToArray()
        ' The index of the previous-launch field for each type, which is the NA slot after the
        ' type's own schedule fields: for example 8 for once (date, time, AM/PM) and 5 for hourly,
        ' which has none.
        Dim iPrevious() As Integer = {8, 5, 7, 6, 6, 7, 7}
        For i As Integer = 0 To 6
            ' Every field before the stamp is unchanged.
            Assert.Equal(sInput(i).Substring(0, sInput(i).IndexOf("?NA?")), String.Join("?", sTasks(i).Take(iPrevious(i))))
            ' The stamp joins date and time with "*" and uses a 12-hour clock with AM/PM.
            Assert.InRange(Date.ParseExact(sTasks(i)(iPrevious(i)), "MM/dd/yyyy*hh:mm:sstt", Globalization.CultureInfo.InvariantCulture), dtRun.AddSeconds(-1), dtRun.AddSeconds(2))
            Assert.Equal(If(i = 0, "2", "1"), sTasks(i).Last())
        Next
        ' A once task that has run has no further launch.
        Assert.Equal({"NoLaunch", "NoLaunch", "NoLaunch"}, sTasks(0).Skip(9).Take(3))
        Dim oNext As Func(Of Integer, Date) = Function(i) SchedulerHost.Launch(sTasks(i)(iPrevious(i) + 1), sTasks(i)(iPrevious(i) + 2), sTasks(i)(iPrevious(i) + 3))
        ' Hourly, weekly, monthly and yearly tasks move on from the run's time, so each is matched
        ' to within a second of dtRun plus its step.
        Assert.InRange(oNext(1), dtRun.AddHours(1).AddSeconds(-1), dtRun.AddHours(1).AddSeconds(1))
        ' Daily is matched exactly: the next occurrence of the due time of day, which is the same
        ' minute tomorrow.
        Assert.Equal(FirstAfterNow(dtDue, Function(d) d.AddDays(1)), oNext(2))
        Assert.InRange(oNext(3), dtRun.AddDays(7).AddSeconds(-1), dtRun.AddDays(7).AddSeconds(1))
        Assert.InRange(oNext(4), dtRun.AddMonths(1).AddSeconds(-1), dtRun.AddMonths(1).AddSeconds(1))
        Assert.InRange(oNext(5), dtRun.AddYears(1).AddSeconds(-1), dtRun.AddYears(1).AddSeconds(1))
        ' Custom moves on by one 30-minute interval from the due time, not from the run.
        Assert.Equal(dtDue.AddMinutes(30), oNext(6))
    End Sub

    <Fact>
    Public Sub TwoProfilesConflictOnNestedLocalFoldersOrTheSameRemoteFolderOfOneServerAndUser()
        ProgramHost.Start()
        ' Until the last step, only the folders of the two records differ.
        Dim a As modProfile.udtProfileRec = SchedulerHost.ProfileRecord("a", "C:\Data\Site", "/www")
        Dim b As modProfile.udtProfileRec = SchedulerHost.ProfileRecord("b", "C:\Data\Site\img", "/other")
        ' C:\Data\Site\img lies inside C:\Data\Site, so the two conflict even though their remote
        ' folders differ.
        Assert.True(modProfileTaskList.IsTwoProfileConflicting(a, b))
        b.m_sLocalFolder = "C:\Data\Site2"
        ' C:\Data\Site2 only begins like C:\Data\Site; a folder beside it is not nested in it.
        Assert.False(modProfileTaskList.IsTwoProfileConflicting(a, b))
        b.m_sRemoteFolder = "/www"
        ' The same remote folder conflicts even though the local folders are apart.
        Assert.True(modProfileTaskList.IsTwoProfileConflicting(a, b))
        b.m_sUserName = "someone"
        ' With another user, the remote folder is no longer shared.
        Assert.False(modProfileTaskList.IsTwoProfileConflicting(a, b))
    End Sub

    <Fact>
    Public Sub ARunningTaskConflictsWithATaskOfTheSameFolders()
        Dim sLocal As String = ProgramHost.LocalFolder("j-sched-run-conflict")
        Dim sRunning As String = modProfile.GetProfileNameForDesc(SchedulerHost.NewProfile("j-sched running", sLocal, "/j-sched-rc"))
        Dim sSame As String = modProfile.GetProfileNameForDesc(SchedulerHost.NewProfile("j-sched same", sLocal, "/j-sched-rc2"))
        Dim sOther As String = modProfile.GetProfileNameForDesc(SchedulerHost.NewProfile("j-sched apart", ProgramHost.LocalFolder("j-sched-apart"), "/j-sched-apart"))
        Dim oThreading As New cThreading
        ' A single thread record marks sRunning as running, and CheckForConflicts compares the
        ' candidate against it.
        oThreading.oThreadInfos = {New cThreading.udtThreadInfo With {.m_sProfileName = sRunning, .m_iOperation = 1, .m_iTaskNumber = 1}}
        ' The profile with the same local folder conflicts, the one with separate folders does
        ' not, and the running profile also conflicts with itself.
        Assert.True(ProgramHost.UI(Function() oThreading.CheckForConflicts(sSame, {sRunning})))
        Assert.False(ProgramHost.UI(Function() oThreading.CheckForConflicts(sOther, {sRunning})))
        Assert.True(ProgramHost.UI(Function() oThreading.CheckForConflicts(sRunning, {sRunning})))
    End Sub

    ' The <ALL> task's check of every stored pair goes on past a pair whose remote folder only
    ' begins like the other one's.
    <Fact>
    Public Sub AllProfilesConflictOnALaterPairOfNestedRemoteFolders()
        ProgramHost.Start()
        ProgramHost.UI(Sub()
                           ' Counting down means each index deleted is the last one left, so
                           ' removing it cannot shift the indexes still to come.
                           For i As Integer = modProfile.GetProfilesCount() To 1 Step -1
                               modProfile.DeleteProfile(CShort(i))
                           Next
                       End Sub)
        ' /j-all and /j-all2 are the pair that only begin alike; /j-all3/in inside /j-all3 is the
        ' later nested pair that must still be found.
        SchedulerHost.NewProfile("j-all a", ProgramHost.LocalFolder("j-all-a"), "/j-all")
        SchedulerHost.NewProfile("j-all b", ProgramHost.LocalFolder("j-all-b"), "/j-all2")
        SchedulerHost.NewProfile("j-all c", ProgramHost.LocalFolder("j-all-c"), "/j-all3/in")
        SchedulerHost.NewProfile("j-all d", ProgramHost.LocalFolder("j-all-d"), "/j-all3")
        Assert.True(ProgramHost.UI(Function() New cThreading().CheckForConflicts("<ALL>")))
    End Sub

    <Fact>
    Public Sub ReArrangeLeavesTheTasksItKeepsRunningASleepingOneAndTheFinishingCaller()
        Dim oThreading As New cThreading
        ' The sleeping thread is still asleep when the caller calls ReArrange 200 ms in.
        Dim tSleeping As New System.Threading.Thread(Sub() System.Threading.Thread.Sleep(1000))
        Dim tCaller As New System.Threading.Thread(Sub()
                                                       System.Threading.Thread.Sleep(200)
                                                       oThreading.ReArrange()
                                                   End Sub)
        oThreading.thdTasks = {tSleeping, tCaller}
        tSleeping.Start()
        tCaller.Start()
        ' The bounded joins turn a hang into a failed assertion; both threads have to end on their
        ' own.
        Assert.True(tCaller.Join(10000))
        Assert.True(tSleeping.Join(10000))
    End Sub

    <Fact>
    Public Sub AStopOfAProfileThatIsNotRunningLeavesTheNextTaskFreeToStop()
        Dim oThreading As New cThreading
        ' The task thread carries the name its record gives, and when it runs it stops its own
        ' profile.
        Dim tTask As New System.Threading.Thread(Sub() oThreading.StopThread("j-sched running", "0", False)) With {.Name = "j-sched task"}
        oThreading.oThreadInfos = {New cThreading.udtThreadInfo With {.m_sProfileName = "j-sched running", .m_sThreadName = "j-sched task", .m_iTaskNumber = -1}}
        oThreading.thdTasks = {tTask}
        ' The stop for a profile that has no record comes first, on the UI thread, and the later
        ' stop by the task thread must still go through.
        ProgramHost.UI(Sub() oThreading.StopThread("j-sched not running", "Aborted", True))
        tTask.Start()
        Assert.True(tTask.Join(10000))
        ' Once the only record's thread has stopped itself, the record list ends up as Nothing.
        Assert.Null(oThreading.oThreadInfos)
    End Sub

    <Fact>
    Public Sub GetBackUpRecordOfAMissingLabelEndsAndLeavesTheBackupFileFree()
        ProgramHost.Start()
        ' The backup record file in the program's start folder.
        Dim sFile As String = ProgramHost.UI(Function() Path.Combine(Application.StartupPath, "backupinfo.bkf"))
        ' The lookup runs on a pool thread, so the wait below can time out if it never returns for
        ' a label that does not exist.
        Dim oLookup As System.Threading.Tasks.Task(Of String) = System.Threading.Tasks.Task.Run(Function() ProgramHost.UI(Function() ModuleMain.GetBackUpRecord("j-sched no such backup")))
        Assert.True(oLookup.Wait(20000))
        ' A missing label gives Nothing.
        Assert.Null(oLookup.Result)
        ' Opening the file for append while allowing only readers succeeds only if the lookup
        ' holds no conflicting handle; otherwise the FileStream constructor throws.
        Using New FileStream(sFile, FileMode.Append, FileAccess.Write, FileShare.Read)
        End Using
    End Sub
End Class
