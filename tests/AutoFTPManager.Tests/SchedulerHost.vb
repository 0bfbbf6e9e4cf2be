Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' Helpers of the scheduler tests: profiles written as modProfile writes them (ProfileWrite) and
' shown in the main window as it fills them at its start, the task file read back through the
' program's own CryptString, the task dialog filled as a user fills it, and a program started
' as a new user starts it over data written beforehand (SeededProgram).
Public NotInheritable Class SchedulerHost

    ' An automated transfer profile for the test FTP server, with the new-profile wizard's
    ' defaults (upload new local files, download new remote files, time stamps decide).
    Public Shared Function ProfileRecord(ByVal sDesc As String, ByVal sLocal As String, ByVal sRemote As String) As modProfile.udtProfileRec
        Dim udtProfile As New modProfile.udtProfileRec
        With udtProfile
            .m_sProfileDesc = sDesc
            .m_sHostName = ProgramHost.FtpHost
            .m_sUserName = ProgramHost.FtpUser
            .m_sPassWord = ProgramHost.FtpPassword
            .m_sLocalFolder = sLocal
            .m_sRemoteFolder = sRemote
            .m_oIgnoreList = New cIgnoreList
            .m_oIncludeList = New cIncludeList
            .m_iServerPort = ProgramHost.FtpPort
            .m_iOperTimeout = 60
            .m_iDataTimeout = 60
            .m_iLoginRetries = 1
            .m_bInclSubFol = True
            .m_iRfnp = 1
            .m_iLfnp = 3
            .m_iRfoldernp = 15
            .m_iLfoldernp = 11
            .m_iCacheExpiry = -1
            .m_actionrule = modProfile.eActionRules.TIME_STAMP
            .m_iTimeZonetype = -1
        End With
        Return udtProfile
    End Function

    ' Writes a profile into the running program's profile file and shows it in the main window's
    ' profile tree and list; returns its description.
    Public Shared Function NewProfile(ByVal sDesc As String, ByVal sLocal As String, ByVal sRemote As String) As String
        ProgramHost.Start()
        Dim udtProfile As modProfile.udtProfileRec = ProfileRecord(sDesc, sLocal, sRemote)
        Return ProgramHost.UI(Function()
                                  modProfile.g_bModifyProfile = False
                                  Dim sNew As String = modProfile.ProfileWrite(udtProfile)
                                  RefreshProfiles()
                                  Return sNew
                              End Function)
    End Function

    ' The main window's profile tree and list filled again from the profile file, as at its start.
    Public Shared Sub RefreshProfiles()
        frmMain.lstP.Items.Clear()
        ProgramHost.CallPrivate(gfrm_main, "FillProfileList")
        modProfile.BuildProfRedirectHash()
    End Sub

    ' The profile whose tasks the unregistered copy runs: the first one of the main window's
    ' profile tree (one is made when there is none).
    Public Shared Function AllowedProfile() As String
        ProgramHost.Start()
        Dim sFirst As String = ProgramHost.UI(Function() If(gfrm_main.trvProfiles.Nodes(1).Nodes.Count > 0, gfrm_main.trvProfiles.Nodes(1).Nodes(0).Text, Nothing))
        If sFirst IsNot Nothing Then Return sFirst
        Return NewProfile("j-sched", ProgramHost.LocalFolder("j-sched"), ProgramHost.RemoteFolder("j-sched"))
    End Function

    ' The decrypted lines of a task file (count line first); the running program's by default.
    Public Shared Function TaskLines(Optional ByVal sFile As String = Nothing) As String()
        If sFile Is Nothing Then sFile = ProgramHost.UI(Function() modScheduler.g_sTaskFileName.Replace("\", "/"))
        If Not File.Exists(sFile) Then Return New String() {}
        Return File.ReadAllLines(sFile).Select(Function(s) modUtilFuns.CryptString(s, False)).ToArray()
    End Function

    ' Writes task lines (without the count line) as the task dialog writes them.
    Public Shared Sub WriteTasks(ByVal sFile As String, ByVal sTasks() As String)
        Dim sLines As New List(Of String) From {modUtilFuns.CryptString(CStr(sTasks.Length), True)}
        sLines.AddRange(sTasks.Select(Function(s) modUtilFuns.CryptString(s, True)))
        File.WriteAllLines(sFile, sLines)
    End Sub

    ' Opens Schedule > Add Task, lets oFill fill the task dialog and clicks its OK button; the
    ' actions queued by oAnswers answer what OK brings up.
    Friend Shared Sub AddTask(ByVal oFill As Action(Of frmTaskScheduler), Optional ByVal oAnswers As Action = Nothing)
        ProgramHost.WhenShown(Of frmTaskScheduler)(Sub(f)
                                                       oFill(f)
                                                       If oAnswers IsNot Nothing Then oAnswers()
                                                       ClickLater(f, "cmdOK_Click", f.cmdOK)
                                                   End Sub)
        ProgramHost.UI(Sub() gfrm_main.MnuAddTask.PerformClick())
        ProgramHost.WaitAnswered()
    End Sub

    ' Selects task iTask (0-based) in the Schedules pane and clicks the Schedule menu's item.
    Public Shared Sub OnTask(ByVal iTask As Integer, ByVal oItem As Func(Of MenuItem))
        ProgramHost.UI(Sub()
                           gfrm_main.trvSchedules.SelectedNode = gfrm_main.trvSchedules.Nodes(0).Nodes(iTask)
                           ProgramHost.CallPrivate(gfrm_main, "MnuSchedule_Popup", gfrm_main.MnuSchedule, EventArgs.Empty)
                           oItem().PerformClick()
                       End Sub)
    End Sub

    ' Runs a form's click handler after the window-answering tick has returned, so that the modal
    ' windows it opens are answered too.
    Public Shared Sub ClickLater(ByVal oForm As Form, ByVal sHandler As String, ByVal oButton As Object)
        oForm.BeginInvoke(New MethodInvoker(Sub() ProgramHost.CallPrivate(oForm, sHandler, oButton, EventArgs.Empty)))
    End Sub

    ' Waits for Mono's own message box (VB's MsgBox), returns its text and clicks the button.
    Public Shared Function AnswerMsgBox(ByVal sButton As String) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(30)
        Do
            Dim sText As String = ProgramHost.UI(Function()
                                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                                         If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                                             Dim s As String = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                                             f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
                                                             Return s
                                                         End If
                                                     Next
                                                     Return Nothing
                                                 End Function)
            If sText IsNot Nothing Then Return sText
            If Date.Now > dtEnd Then Throw New TimeoutException("No message box")
            Thread.Sleep(200)
        Loop
    End Function

    ' Deletes the tasks from number iFirst on, as the Schedule menu deletes them, without asking.
    Public Shared Sub DeleteTasksFrom(ByVal iFirst As Integer)
        Dim iCount As Integer = CInt(TaskLines()(0))
        ProgramHost.UI(Sub()
                           For i As Integer = iCount To iFirst Step -1
                               modScheduler.DeleteTask(CShort(i))
                           Next
                           frmScheduleManager.SharedFillTaskList()
                           gfrm_main.ClearTreeView()
                           gfrm_main.AddItemsToTreeView()
                           modScheduler.BuildScheduleStack(gfrm_main.oTimer)
                       End Sub)
    End Sub

    ' A next launch "MM/dd/yyyy", "hh:mm:ss", "AM"/"PM" as a date (12-hour hours 00 and 12 are
    ' both the hour 0 of their half of the day).
    Public Shared Function Launch(ByVal sDate As String, ByVal sTime As String, ByVal sAmPm As String) As Date
        Dim d() As String = sDate.Split("/"c), t() As String = sTime.Split(":"c)
        Return New Date(CInt(d(2)), CInt(d(0)), CInt(d(1)), CInt(t(0)) Mod 12 + If(sAmPm = "PM", 12, 0), CInt(t(1)), CInt(t(2)))
    End Function

    ' A time as the task dialog writes it: "hh:mm:00?AM" with 12-hour hours 00 to 11.
    Public Shared Function TaskTime(ByVal dt As Date) As String
        Return Format(dt.Hour Mod 12, "00") & ":" & Format(dt.Minute, "00") & ":00?" & If(dt.Hour >= 12, "PM", "AM")
    End Function
End Class

' The program started as a new user starts it (as Desktop does), from a copy of the build output
' whose Data folder already holds the given profiles (written by modProfile.ProfileWrite) and
' tasks, and whose backupinfo.bkf holds the given lines.
Public Class SeededProgram
    Inherits Desktop

    Public Sub New(ByVal udtProfiles() As modProfile.udtProfileRec, ByVal sTasks() As String, Optional ByVal sBackupLines() As String = Nothing)
        MyBase.New(Sub(sFolder) Seed(sFolder, udtProfiles, sTasks, sBackupLines))
    End Sub

    Private Shared Sub Seed(ByVal sFolder As String, ByVal udtProfiles() As modProfile.udtProfileRec, ByVal sTasks() As String, ByVal sBackupLines() As String)
        Directory.CreateDirectory(Path.Combine(sFolder, "Data"))
        If udtProfiles.Length > 0 Then
            ProgramHost.UI(Sub()
                               Dim sSaved As String = modProfile.g_sProfileFileName
                               modProfile.g_sProfileFileName = Path.Combine(sFolder, "Data", "Profiles.WUM")
                               Try
                                   ' The file made as the program makes it at its start.
                                   modProfile.CheckProfileFileForChange()
                                   For Each udtProfile As modProfile.udtProfileRec In udtProfiles
                                       modProfile.g_bModifyProfile = False
                                       modProfile.ProfileWrite(udtProfile)
                                   Next
                               Finally
                                   modProfile.g_sProfileFileName = sSaved
                               End Try
                           End Sub)
        End If
        SchedulerHost.WriteTasks(Path.Combine(sFolder, "Data", "Task.WUM"), sTasks)
        If sBackupLines IsNot Nothing Then File.WriteAllLines(Path.Combine(sFolder, "backupinfo.bkf"), sBackupLines)
    End Sub

    Public ReadOnly Property TaskFile As String
        Get
            Return Path.Combine(Folder, "Data", "Task.WUM")
        End Get
    End Property

    ' Waits until the task file's task iTask (1-based) meets the condition; returns its fields.
    Public Function WaitForTask(ByVal iTask As Integer, ByVal oDone As Func(Of String(), Boolean), ByVal iSeconds As Integer) As String()
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Dim sFields() As String = Nothing
        Do
            Try
                Dim sLines() As String = SchedulerHost.TaskLines(TaskFile)
                If sLines.Length > iTask Then sFields = sLines(iTask).Split("?"c)
            Catch ex As IOException
            End Try
            If sFields IsNot Nothing AndAlso oDone(sFields) Then Return sFields
            If Program.HasExited OrElse Date.Now > dtEnd Then Return sFields
            Thread.Sleep(1000)
        Loop
    End Function
End Class
