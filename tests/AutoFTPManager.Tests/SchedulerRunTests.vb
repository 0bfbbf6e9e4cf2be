Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' The scheduler's jobs that start with the program: tasks falling due while it runs, the
' unregistered copy's rule at its start, and Schedule > Add Task with no profile; each in a program
' of its own, started as a new user starts it over profiles, tasks and backups written beforehand.
Public Class SchedulerRunTests

    ' A minute at least 40 seconds ahead (the schedule is first checked a minute after the start);
    ' a task falls due when less than two seconds are left to it.
    Private Shared Function DueMinute() As Date
        Dim dt As Date = Now.AddSeconds(40)
        Return New Date(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, 0).AddMinutes(1)
    End Function

    ' A "once at" task line as the task dialog writes it.
    Private Shared Function OnceTask(ByVal iTask As Integer, ByVal sName As String, ByVal iOperation As Integer, ByVal dtAt As Date) As String
        Dim sAt As String = Format(dtAt, "MM/dd/yyyy") & "?" & SchedulerHost.TaskTime(dtAt)
        Return iTask & "?" & sName & "?" & iOperation & "?1?1?" & sAt & "?NA?" & sAt & "?0"
    End Function

    ' The run's time from a previous-launch stamp "MM/dd/yyyy*hh:mm:ssAM".
    Private Shared Function Stamp(ByVal s As String) As Date
        Return Date.ParseExact(s, "MM/dd/yyyy*hh:mm:sstt", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub ADueTransferTaskRunsAndTheTaskRecordsTheRun()
        Dim sLocal As String = ProgramHost.LocalFolder("j-sched-due")
        File.WriteAllText(Path.Combine(sLocal, "due.txt"), "due")
        Dim dtDue As Date = DueMinute()
        Using oProgram As New SeededProgram({SchedulerHost.ProfileRecord("j-sched due", sLocal, ProgramHost.RemoteFolder("j-sched-due"))},
                                            {OnceTask(1, "j-sched due", 1, dtDue)})
            Assert.NotNull(oProgram.WaitForWindow("^Auto FTP Manager - UNREGISTERED$"))
            Dim sTask() As String = oProgram.WaitForTask(1, Function(s) s(12) <> "0" AndAlso s(12) <> "1", 150)
            Assert.Equal({"1", "j-sched due", "1", "1", "1"}, sTask.Take(5))
            Assert.InRange(Stamp(sTask(8)), dtDue.AddSeconds(-2), dtDue.AddSeconds(75))
            Assert.Equal({"NoLaunch", "NoLaunch", "NoLaunch", "2"}, sTask.Skip(9))
            Assert.Contains("Start of log for automated transfer operations", File.ReadAllText(Path.Combine(oProgram.Folder, "ErrorLog", "j-sched due error.log")))
            Assert.Null(oProgram.WaitForWindow("Error Report", 1))
        End Using
    End Sub

    <Fact>
    Public Sub ADueBackupTaskBacksUpTheProfilesRemoteFilesIntoANewFolder()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-sched-bak")
        File.WriteAllText(Path.Combine(ProgramHost.FtpRoot, "j-sched-bak", "bak.txt"), "backed up")
        Dim sDest As String = ProgramHost.LocalFolder("j-sched-bak")
        Dim udtProfile As modProfile.udtProfileRec = SchedulerHost.ProfileRecord("j-sched bak", ProgramHost.LocalFolder("j-sched-bak-local"), sRemote)
        ' The record as the backup wizard writes it: a new folder for every backup (overwrite flag).
        Dim sBackup() As String = {"jsbak", ProgramHost.FtpUser & "@" & ProgramHost.FtpHost, "", Now.ToString(), "False", sDest, "False", "Completed", "True",
                                   "1", "*" & sDest & "/jsbak/bak.txt*9", "True"}
        Dim dtDue As Date = DueMinute()
        Using oProgram As New SeededProgram({udtProfile}, {OnceTask(1, "jsbak", 2, dtDue)}, sBackup)
            Assert.NotNull(oProgram.WaitForWindow("^Auto FTP Manager - UNREGISTERED$"))
            Dim sTask() As String = oProgram.WaitForTask(1, Function(s) s(12) <> "0" AndAlso s(12) <> "1", 150)
            Assert.Equal({"1", "jsbak", "2", "1", "1"}, sTask.Take(5))
            Assert.InRange(Stamp(sTask(8)), dtDue.AddSeconds(-2), dtDue.AddSeconds(75))
            Assert.Equal({"NoLaunch", "NoLaunch", "NoLaunch", "2"}, sTask.Skip(9))
            Dim sLines() As String = File.ReadAllLines(Path.Combine(oProgram.Folder, "backupinfo.bkf"))
            Assert.Equal(sBackup.Length * 2, sLines.Length)
            Dim sNewLabel As String = sLines(sBackup.Length)
            Assert.StartsWith("jsbak_", sNewLabel)
            Assert.Equal("backed up", File.ReadAllText(Path.Combine(sDest, sNewLabel, "bak.txt")))
            Assert.Null(oProgram.WaitForWindow("Error Report", 1))
        End Using
    End Sub

    <Fact>
    Public Sub AtItsStartTheUnregisteredCopyDisablesTheTasksOfProfilesPastItsLimit()
        Dim dtAt As Date = Now.AddDays(1)
        Dim udtFirst As modProfile.udtProfileRec = SchedulerHost.ProfileRecord("j-sched first", ProgramHost.LocalFolder("j-sched-first"), "/j-sched-first")
        Dim udtSecond As modProfile.udtProfileRec = SchedulerHost.ProfileRecord("j-sched second", ProgramHost.LocalFolder("j-sched-second"), "/j-sched-second")
        Dim sBackups() As String = {"first", "ftptest@127.0.0.1", "", "", "False", "/tmp", "False", "Completed", "True", "0", "False",
                                    "second", "ftptest@127.0.0.1(1)", "", "", "False", "/tmp", "False", "Completed", "True", "0", "False"}
        Using oProgram As New SeededProgram({udtFirst, udtSecond},
                                            {OnceTask(1, "j-sched first", 1, dtAt), OnceTask(2, "j-sched second", 1, dtAt),
                                             OnceTask(3, "first", 2, dtAt.AddHours(1)), OnceTask(4, "second", 2, dtAt.AddHours(1))}, sBackups)
            Assert.NotNull(oProgram.WaitForWindow("^Auto FTP Manager - UNREGISTERED$"))
            Dim sEnabled() As String = SchedulerHost.TaskLines(oProgram.TaskFile).Skip(1).Select(Function(s) s.Split("?"c)(1) & ":" & s.Split("?"c)(3)).ToArray()
            Assert.Equal({"j-sched first:1", "j-sched second:0", "first:1", "second:0"}, sEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub AddTaskWithNoProfileOffersToCreateOne()
        Using oProgram As New SeededProgram({}, {})
            Dim sMain As String = oProgram.WaitForWindow("^Auto FTP Manager - UNREGISTERED$")
            Assert.NotNull(sMain)
            ' A new user's Quick Start comes at the first paint, as a modal dialog, and is closed
            ' first: a menu opened just before it would take no click.
            Assert.NotNull(oProgram.WaitForWindow("^Quick Start$"))
            oProgram.Click(oProgram.WaitForWindow("^&Cancel$"), 5, 5)
            ' The Schedule menu; a click that comes before the new window takes input is given again.
            Dim sMenu As String = Nothing
            For iTry As Integer = 1 To 5
                Desktop.XDoTool("mousemove --window " & sMain & " 161 8 click 1")
                sMenu = oProgram.WaitForWindow("^Menu PopUp$", 10)
                If sMenu IsNot Nothing Then Exit For
            Next
            Assert.NotNull(sMenu)
            Desktop.XDoTool("mousemove --window " & sMenu & " 20 10 click 1")
            Assert.NotNull(oProgram.WaitForWindow("^A task needs an automated transfer profile", 30))
            Desktop.XDoTool("mousemove --window " & oProgram.WaitForWindow("^&No$", 10) & " 5 5 click 1")
            Assert.Null(oProgram.WaitForWindow("^A task needs an automated transfer profile", 2))
            Assert.Equal({"0"}, SchedulerHost.TaskLines(oProgram.TaskFile))
        End Using
    End Sub
End Class
