Imports System.Diagnostics
Imports System.IO
Imports System.Threading

' The program as a new user starts it: a copy of the build output in a throw-away folder, a fresh
' home (so a fresh Mono registry), run by mono on the X display; its windows are found and clicked
' with xdotool, as a user would.
Public Class Desktop
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Program As Process
    ' The windows on the display before the start (those of the in-process program among them).
    Private ReadOnly m_oOtherWindows As Dictionary(Of String, String)

    ' oSeed, when given, writes into the copy's folder before the program starts.
    Public Sub New(Optional ByVal oSeed As Action(Of String) = Nothing)
        Folder = Path.Combine(Path.GetTempPath(), "afm-" & Guid.NewGuid().ToString("N"))
        CopyFolder(AppDomain.CurrentDomain.BaseDirectory, Folder)
        If oSeed IsNot Nothing Then oSeed(Folder)
        m_oOtherWindows = SetOtherWindowsAside()
        Dim oStart As New ProcessStartInfo("mono", "AutoFTPManager.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False,
            .RedirectStandardOutput = True, .RedirectStandardError = True}
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        oStart.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Folder, "registry")
        oStart.EnvironmentVariables("HOME") = Path.Combine(Folder, "home")
        Directory.CreateDirectory(Path.Combine(Folder, "home"))
        Program = Process.Start(oStart)
        Program.BeginOutputReadLine()
        Program.BeginErrorReadLine()
    End Sub

    ' What the in-process program (ProgramHost) writes beside the build output: its data, logs,
    ' backup records, and the test run's home. A new user's copy leaves them out.
    Public Shared ReadOnly ProgramWrites As New HashSet(Of String)({"Data", "ErrorLog", "SynchFile", "backupinfo.bkf", "home"})

    Private Shared Sub CopyFolder(ByVal sFrom As String, ByVal sTo As String)
        Directory.CreateDirectory(sTo)
        For Each sFile As String In Directory.GetFiles(sFrom)
            If ProgramWrites.Contains(Path.GetFileName(sFile)) Then Continue For
            File.Copy(sFile, Path.Combine(sTo, Path.GetFileName(sFile)))
        Next
        For Each sDir As String In Directory.GetDirectories(sFrom)
            If ProgramWrites.Contains(Path.GetFileName(sDir)) Then Continue For
            CopyFolder(sDir, Path.Combine(sTo, Path.GetFileName(sDir)))
        Next
    End Sub

    Public Shared Function XDoTool(ByVal sArgs As String) As String
        Dim oRun As New ProcessStartInfo("xdotool", sArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(oRun)
            Dim sOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return sOut.Trim()
        End Using
    End Function

    ' The first window of this program whose name matches the pattern, waited for up to the given
    ' seconds.
    Public Function WaitForWindow(ByVal sNamePattern As String, Optional ByVal iSeconds As Integer = 60) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            Dim sFound As String = XDoTool("search --onlyvisible --name """ & sNamePattern & """").Split(ControlChars.Lf).FirstOrDefault(Function(s) s <> "" AndAlso Not m_oOtherWindows.ContainsKey(s))
            If sFound IsNot Nothing Then Return sFound
            If Program.HasExited OrElse Date.Now > dtEnd Then Return Nothing
            Thread.Sleep(250)
        Loop
    End Function

    Public Sub Click(ByVal sWindow As String, ByVal x As Integer, ByVal y As Integer)
        XDoTool("mousemove --window " & sWindow & " " & x & " " & y & " click 1")
        Thread.Sleep(500)
    End Sub

    ' Height of a window, from xdotool's geometry.
    Public Function WindowHeight(ByVal sWindow As String) As Integer
        Dim sGeometry As String = XDoTool("getwindowgeometry " & sWindow)
        Return CInt(sGeometry.Substring(sGeometry.LastIndexOf("x"c) + 1))
    End Function

    ' The windows on the display, with the position of those shown at the top (the in-process
    ' program's main window), which are moved off the screen: with no window manager, they could
    ' cover the windows of a program started now.
    Public Shared Function SetOtherWindowsAside() As Dictionary(Of String, String)
        Dim oWindows As New Dictionary(Of String, String)
        For Each sWindow As String In XDoTool("search --name .").Split(ControlChars.Lf)
            oWindows(sWindow) = Nothing
        Next
        For Each sWindow As String In XDoTool("search --onlyvisible --maxdepth 1 --name .").Split(ControlChars.Lf).Where(Function(s) s <> "")
            Dim sGeometry() As String = XDoTool("getwindowgeometry --shell " & sWindow).Split(ControlChars.Lf)
            oWindows(sWindow) = sGeometry(1).Substring(2) & " " & sGeometry(2).Substring(2)
            XDoTool("windowmove " & sWindow & " 4000 0")
        Next
        Return oWindows
    End Function

    Public Shared Sub PutOtherWindowsBack(ByVal oWindows As Dictionary(Of String, String))
        For Each oWindow As KeyValuePair(Of String, String) In oWindows.Where(Function(w) w.Value IsNot Nothing)
            XDoTool("windowmove " & oWindow.Key & " " & oWindow.Value)
        Next
    End Sub

    ' The program's end is waited for: the X server gives a new program's windows the ids of an
    ' ended one's, which would be taken for other windows while the old ones still stood.
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
        Program.WaitForExit()
        Program.Dispose()
        PutOtherWindowsBack(m_oOtherWindows)
    End Sub
End Class
