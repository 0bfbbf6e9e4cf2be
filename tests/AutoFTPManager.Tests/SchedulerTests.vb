' Drives the scheduler through the running program's main window and task dialog, then checks the
' task file and the Schedules pane. Tasks are added through SchedulerHost.AddTask and read back
' with TaskCount and TaskFields: the file's first line holds the count, and the line after it for
' task n holds that task. Row and Node reach the matching entries at index n - 1. A dialog test
' registers its WhenShown handler before the menu action that opens the modal dialog, since that
' handler is what answers it, and WaitAnswered then waits for it. Most tests note the next task
' number first and delete from it in a Finally, leaving earlier tasks in place.
Imports System.IO
Imports System.Threading.Tasks
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' The scheduler's jobs from the main window (Schedule menu, Schedules pane, Tools menu) in the
' running program, then the rules they rest on. Each test removes the tasks that it added.
Public Class SchedulerTests

    Private Shared Function TaskCount() As Integer
        ' The task file's first line is its task count.
        Return CInt(SchedulerHost.TaskLines()(0))
    End Function

    Private Shared Function TaskFields(ByVal iTask As Integer) As String()
        ' Task n sits on the line after n - 1 others following the count, so its index in the
        ' lines is n; its fields are joined by "?".
        Return SchedulerHost.TaskLines()(iTask).Split("?"c)
    End Function

    Private Shared Sub AddDaily(ByVal sProfile As String, ByVal dtAt As Date, Optional ByVal oAnswers As Action = Nothing)
        ' oAnswers is passed on to AddTask for the dialogs that saving can raise, such as the
        ' conflict list.
        SchedulerHost.AddTask(Sub(f)
                                  f.cmbProfiles.SelectedIndex = f.cmbProfiles.FindStringExact(sProfile)
                                  f.cmbWhen.SelectedIndex = f.cmbWhen.FindStringExact("Daily")
                                  f.DtpTime.Value = dtAt
                              End Sub, oAnswers)
    End Sub

    ' The next time of day of dtAt after now, to the minute.
    Private Shared Function NextDaily(ByVal dtAt As Date) As Date
        ' Only the hour and minute are kept. For example, at 22:00 a dtAt of 01:30 gives 01:30
        ' tomorrow.
        Dim dt As Date = Today.AddHours(dtAt.Hour).AddMinutes(dtAt.Minute)
        Return If(dt > Now, dt, dt.AddDays(1))
    End Function

    Private Shared Function Row(ByVal iTask As Integer) As String()
        ' The list view in the Schedules pane has one row per task in file order, so task n is
        ' item n - 1; the texts of all its columns are returned.
        Return ProgramHost.UI(Function() frmMain.lstSc.Items(iTask - 1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
    End Function

    Private Shared Function Node(ByVal iTask As Integer) As TreeNode
        ' Tasks are the child nodes of the tree's first root node.
        Return ProgramHost.UI(Function() gfrm_main.trvSchedules.Nodes(0).Nodes(iTask - 1))
    End Function

    <Fact>
    Public Sub AddTaskWritesTheTaskFileAndShowsTheTaskInTheSchedulesPane()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Dim dtAt As Date = Now.AddHours(3)
        Try
            AddDaily(sProfile, dtAt)
            Assert.Equal("", ProgramHost.TakeErrors())
            Dim sTask() As String = TaskFields(iTask)
            Dim sAt() As String = SchedulerHost.TaskTime(dtAt).Split("?"c)
            ' Fields 0 to 7 are the number, the profile, operation 1, enabled flag 1, type 3
            ' (daily), the time with its AM/PM, and NA for no previous launch.
            Assert.Equal({CStr(iTask), sProfile, "1", "1", "3", sAt(0), sAt(1), "NA"}, sTask.Take(8))
            ' Fields 8 to 10 hold the next launch, and field 11 holds the run status, which is 0
            ' before any run.
            Assert.Equal(NextDaily(dtAt), SchedulerHost.Launch(sTask(8), sTask(9), sTask(10)))
            Assert.Equal("0", sTask(11))
            Assert.Equal(sProfile, Node(iTask).Text)
            ' The row shows the same state: automated transfer, never invoked, no last run, the
            ' next launch in 24-hour form, and active.
            Assert.Equal({sProfile, "Automated Transfer", "Not invoked", "NA", Format(NextDaily(dtAt), "MM/dd/yyyy HH:mm"), "Active"}, Row(iTask))
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    ' The new-profile wizard's way in: the dialog opens for the new profile alone.
    <Fact>
    Public Sub ANewProfileIsScheduledThroughTheTaskDialogLockedToIt()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Dim sShown As String = Nothing
        Try
            ' Records the caption, the selected profile, whether the profile and operation boxes
            ' can be changed, and whether each profile appears only once; it then sets a time and
            ' presses OK.
            ProgramHost.WhenShown(Of frmTaskScheduler)(Sub(f)
                                                           sShown = f.Text & "|" & f.cmbProfiles.Text & "|" & f.cmbProfiles.Enabled & "|" & f.cmbOperation.Enabled &
                                                                    "|" & (f.cmbProfiles.Items.Cast(Of Object).Distinct().Count() = f.cmbProfiles.Items.Count)
                                                           f.DtpTime.Value = Now.AddHours(3)
                                                           SchedulerHost.ClickLater(f, "cmdOK_Click", f.cmdOK)
                                                       End Sub)
            ' AddTaskForProfile is private, so it is reached through CallPrivate, and its result
            ' must be True.
            Assert.True(ProgramHost.UI(Function()
                                           gfrm_main.trvProfiles.SelectedNode = gfrm_main.trvProfiles.Nodes(1).Nodes(0)
                                           Return CBool(ProgramHost.CallPrivate(gfrm_main, "AddTaskForProfile", sProfile))
                                       End Function))
            ' Locked means both the profile and operation boxes are disabled, and the profile list
            ' holds no duplicates.
            Assert.Equal("New Scheduled Task|" & sProfile & "|False|False|True", sShown)
            ' The saved task has the profile, operation 1, enabled flag 1 and the daily type.
            Assert.Equal({sProfile, "1", "1", "3"}, TaskFields(iTask).Skip(1).Take(4))
            Assert.Equal(sProfile, Node(iTask).Text)
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    ' A profile that is not an automated one gets the task dialog for any profile.
    <Fact>
    Public Sub AProfileOutsideTheAutomatedOnesIsScheduledThroughTheOpenTaskDialog()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim sShown As String = Nothing
        ProgramHost.WhenShown(Of frmTaskScheduler)(Sub(f)
                                                       sShown = f.Text & "|" & f.cmbProfiles.Enabled
                                                       f.DialogResult = DialogResult.Cancel
                                                   End Sub)
        ' False because the dialog was cancelled; the recorded caption and enabled profile box
        ' show that the open dialog was the one used.
        Assert.False(ProgramHost.UI(Function() New frmScheduleManager().AddProfileToSchedule(sProfile, False)))
        Assert.Equal("New Scheduled Task|True", sShown)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' With another task enabled, so that the conflict check runs too.
    <Fact>
    Public Sub AddTaskWarnsOfATimeInThePastAndNoLeavesWithoutSaving()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Dim dtAt As Date = Now.AddDays(-1)
        Try
            AddDaily(sProfile, Now.AddHours(3))
            ' The warning comes as a modal message box during AddTask, so its answer is set up
            ' first on another task, whose result is the message text.
            Dim oAnswer As Task(Of String) = Task.Run(Function() SchedulerHost.AnswerMsgBox("No"))
            SchedulerHost.AddTask(Sub(f)
                                      f.cmbProfiles.SelectedIndex = f.cmbProfiles.FindStringExact(sProfile)
                                      f.cmbWhen.SelectedIndex = f.cmbWhen.FindStringExact("Once at")
                                      ' Both the date and the time are a day back, so the once
                                      ' launch lies in the past.
                                      f.dtpOnce.Value = dtAt
                                      f.DtpTime.Value = dtAt
                                  End Sub)
            Assert.Contains("older than the current date or time", oAnswer.Result)
            ' Only the earlier daily task was saved, because No dropped the new one.
            Assert.Equal(iTask, TaskCount())
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    <Fact>
    Public Sub EditTaskShowsTheStoredScheduleAndWritesTheChange()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Dim dtAt As Date = Now.AddHours(3), dtNew As Date = Now.AddHours(5)
        Dim sShown As String = Nothing
        Try
            AddDaily(sProfile, dtAt)
            ' Registered before the menu click: it records what the edit dialog shows, moves the
            ' time to two hours later, and presses OK.
            ProgramHost.WhenShown(Of frmTaskScheduler)(Sub(f)
                                                           sShown = f.Text & "|" & f.cmbProfiles.Text & "|" & f.cmbWhen.Text & "|" & f.DtpTime.Value.ToString("HH:mm")
                                                           f.DtpTime.Value = dtNew
                                                           SchedulerHost.ClickLater(f, "cmdOK_Click", f.cmdOK)
                                                       End Sub)
            ' The node index is the task number minus one.
            SchedulerHost.OnTask(iTask - 1, Function() gfrm_main.MnuEditTask)
            ProgramHost.WaitAnswered()
            Assert.Equal("", ProgramHost.TakeErrors())
            Assert.Equal("Modify Scheduled Task|" & sProfile & "|Daily|" & dtAt.ToString("HH:mm"), sShown)
            Dim sTask() As String = TaskFields(iTask)
            ' Fields 5 and 6 hold the edited time and its AM/PM; the next launch and the pane row
            ' follow the change.
            Assert.Equal(SchedulerHost.TaskTime(dtNew), sTask(5) & "?" & sTask(6))
            Assert.Equal(NextDaily(dtNew), SchedulerHost.Launch(sTask(8), sTask(9), sTask(10)))
            Assert.Equal(Format(NextDaily(dtNew), "MM/dd/yyyy HH:mm"), Row(iTask)(4))
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    ' A monthly task on day 28 and a once task on March 15 keep their day when the edit switches
    ' them to Yearly and February.
    <Fact>
    Public Sub EditTaskSwitchedToYearlyKeepsTheStoredDay()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        ' Next year, so the once time is still ahead when saved; day 15 and the monthly day 28
        ' both exist in February.
        Dim dtOnce As New Date(Today.Year + 1, 3, 15, 10, 0, 0)
        Dim sDays As New List(Of String)
        Try
            SchedulerHost.AddTask(Sub(f)
                                      f.cmbProfiles.SelectedIndex = f.cmbProfiles.FindStringExact(sProfile)
                                      f.cmbWhen.SelectedIndex = f.cmbWhen.FindStringExact("Monthly")
                                      ' Index 27 is day 28.
                                      f.cmbMonthly.SelectedIndex = 27
                                  End Sub)
            SchedulerHost.AddTask(Sub(f)
                                      f.cmbProfiles.SelectedIndex = f.cmbProfiles.FindStringExact(sProfile)
                                      f.cmbWhen.SelectedIndex = f.cmbWhen.FindStringExact("Once at")
                                      f.dtpOnce.Value = dtOnce
                                      f.DtpTime.Value = dtOnce
                                  End Sub)
            For Each iEdit As Integer In {iTask, iTask + 1}
                ' The switch is queued with BeginInvoke, so it runs from the message loop after
                ' the shown handler has returned. The private Cancel handler then closes the
                ' dialog.
                ProgramHost.WhenShown(Of frmTaskScheduler)(Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                     f.cmbWhen.SelectedIndex = f.cmbWhen.FindStringExact("Yearly")
                                                                                                     f.cmbYearlyMonth.SelectedIndex = f.cmbYearlyMonth.FindStringExact("Feb")
                                                                                                     sDays.Add(f.cmbYearlyDay.Text)
                                                                                                     ProgramHost.CallPrivate(f, "cmdCancel_Click", f.cmdCancel, EventArgs.Empty)
                                                                                                 End Sub)))
                SchedulerHost.OnTask(iEdit - 1, Function() gfrm_main.MnuEditTask)
                ProgramHost.WaitAnswered()
            Next
            ' The yearly day shown is the stored one: 28 from the monthly task and 15 from the
            ' once task.
            Assert.Equal({"28", "15"}, sDays)
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    <Fact>
    Public Sub DisableTaskAndEnableTaskSwitchTheTask()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Try
            AddDaily(sProfile, Now.AddHours(3))
            ' The same menu item toggles the task: the first click disables it and the second
            ' enables it again.
            SchedulerHost.OnTask(iTask - 1, Function() gfrm_main.MnuDisable)
            Assert.Equal("Disable Task", ProgramHost.UI(Function() gfrm_main.MnuDisable.Text))
            Assert.Equal("0", TaskFields(iTask)(3))
            Assert.Equal("Disabled", Row(iTask)(5))
            ' A disabled task's tree node uses image index 2, and an active one uses 1.
            Assert.Equal(2, Node(iTask).ImageIndex)
            SchedulerHost.OnTask(iTask - 1, Function() gfrm_main.MnuDisable)
            Assert.Equal("Enable Task", ProgramHost.UI(Function() gfrm_main.MnuDisable.Text))
            Assert.Equal("1", TaskFields(iTask)(3))
            Assert.Equal("Active", Row(iTask)(5))
            Assert.Equal(1, Node(iTask).ImageIndex)
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteTaskRemovesItAndNumbersTheLaterTasksDown()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Dim dtLater As Date = Now.AddHours(4)
        Try
            AddDaily(sProfile, Now.AddHours(3))
            AddDaily(sProfile, dtLater)
            ' The deletion asks for confirmation in an auto-sized message, which the handler
            ' answers with Yes.
            ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(m) m.btnYes.PerformClick())
            SchedulerHost.OnTask(iTask - 1, Function() gfrm_main.MnuDeletetask)
            ProgramHost.WaitAnswered()
            ' One of the two tasks is gone, and the later one now carries number iTask along with
            ' its later time.
            Assert.Equal(iTask, TaskCount())
            Assert.Equal({CStr(iTask), sProfile}, TaskFields(iTask).Take(2))
            Assert.Equal(SchedulerHost.TaskTime(dtLater), TaskFields(iTask)(5) & "?" & TaskFields(iTask)(6))
            ' The tree and the list each have one entry per remaining task.
            Assert.Equal(iTask, ProgramHost.UI(Function() gfrm_main.trvSchedules.Nodes(0).Nodes.Count))
            Assert.Equal(iTask, ProgramHost.UI(Function() frmMain.lstSc.Items.Count))
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAllTasksEmptiesTheTaskFileAndTheSchedulesPane()
        AddDaily(SchedulerHost.AllowedProfile(), Now.AddHours(3))
        ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(m) m.btnYes.PerformClick())
        ProgramHost.UI(Sub()
                           ' With the root node selected, the menu's Popup handler is called
                           ' directly in place of opening the menu, and then Delete All is
                           ' clicked.
                           gfrm_main.trvSchedules.SelectedNode = gfrm_main.trvSchedules.Nodes(0)
                           ProgramHost.CallPrivate(gfrm_main, "MnuSchedule_Popup", gfrm_main.MnuSchedule, EventArgs.Empty)
                           gfrm_main.MnuDeleteAll.PerformClick()
                       End Sub)
        ProgramHost.WaitAnswered()
        ' Only the count line, 0, remains.
        Assert.Equal({"0"}, SchedulerHost.TaskLines())
        Assert.Equal(0, ProgramHost.UI(Function() gfrm_main.trvSchedules.Nodes(0).Nodes.Count))
        Assert.Equal(0, ProgramHost.UI(Function() frmMain.lstSc.Items.Count))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub ToolsDisableSchedulerAndEnableSchedulerAreStoredInTheRegistry()
        ProgramHost.Start()
        Try
            ProgramHost.UI(Sub()
                               ' If the scheduler is off, a first click turns it on, so the next
                               ' click always disables it.
                               If gfrm_main.mnuToolsEnableScheduler.Text = "Enable Scheduler" Then gfrm_main.mnuToolsEnableScheduler.PerformClick()
                               gfrm_main.mnuToolsEnableScheduler.PerformClick()
                           End Sub)
            Assert.Equal("Enable Scheduler", ProgramHost.UI(Function() gfrm_main.mnuToolsEnableScheduler.Text))
            ' Disabling stores 0 under the scheduler key and stops the timer.
            Assert.Equal(0, CInt(ProgramHost.UI(Function() modUtilFuns.GetAppKeyValue(modUtilFuns.AFMRegData.ENABLE_SCHEDULER))))
            Assert.False(ProgramHost.UI(Function() gfrm_main.oTimer.Enabled))
            Assert.False(ProgramHost.UI(Function() modUtilFuns.ShouldStartScheduler()))
        Finally
            ' The click in Finally turns the scheduler back on whatever the assertions did, and
            ' the checks after it expect 1 to be stored.
            ProgramHost.UI(Sub() gfrm_main.mnuToolsEnableScheduler.PerformClick())
        End Try
        Assert.Equal("Disable Scheduler", ProgramHost.UI(Function() gfrm_main.mnuToolsEnableScheduler.Text))
        Assert.Equal(1, CInt(ProgramHost.UI(Function() modUtilFuns.GetAppKeyValue(modUtilFuns.AFMRegData.ENABLE_SCHEDULER))))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub ATaskAtTheSameTimeAsAnotherOfTheSameFoldersIsReportedAndNoDropsIt()
        Dim sProfile As String = SchedulerHost.AllowedProfile()
        Dim iTask As Integer = TaskCount() + 1
        Dim dtAt As Date = Now.AddHours(3)
        Dim sListed() As String = Nothing
        Try
            ' Two daily tasks for one profile at the same minute share every folder, so saving the
            ' second one shows the conflict list.
            AddDaily(sProfile, dtAt)
            AddDaily(sProfile, dtAt, Sub() ProgramHost.WhenShown(Of frmConflictTaskList)(Sub(c)
                                                                                           sListed = c.lstConflictTask.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToArray()
                                                                                           c.btnNo.PerformClick()
                                                                                       End Sub))
            ' The list names the existing task and its operation. No leaves the new task unsaved,
            ' so the count stays at the first task's number.
            Assert.Equal({sProfile & "|Automated Transfer"}, sListed)
            Assert.Equal(iTask, TaskCount())
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub

    <Fact>
    Public Sub UnregisteredCopySavesTheTaskOfAProfilePastItsLimitDisabledAndKeepsItSo()
        ' The result is unused; the call comes first so that the profile created next is the one
        ' past the unregistered limit.
        SchedulerHost.AllowedProfile()
        Dim sOther As String = SchedulerHost.NewProfile("j-sched other", ProgramHost.LocalFolder("j-sched-other"), ProgramHost.RemoteFolder("j-sched-other"))
        Dim iTask As Integer = TaskCount() + 1
        Try
            AddDaily(sOther, Now.AddHours(3))
            ' The task is saved with operation 1 but with enabled flag 0.
            Assert.Equal({sOther, "1", "0"}, TaskFields(iTask).Skip(1).Take(3))
            Assert.Equal("Disabled", Row(iTask)(5))
            ' Trying to enable it through the toggle leaves the flag at 0.
            SchedulerHost.OnTask(iTask - 1, Function() gfrm_main.MnuDisable)
            Assert.Equal("0", TaskFields(iTask)(3))
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            SchedulerHost.DeleteTasksFrom(iTask)
        End Try
    End Sub
End Class
