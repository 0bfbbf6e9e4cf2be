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
    ' The windows that were there before the program started (those of a program that the tests
    ' run in their own process): Mono's windows carry no process id to tell them apart.
    Private ReadOnly m_sOtherWindows As String()

    Public Sub New()
        m_sOtherWindows = XDoTool("search --name "".*""").Split(ControlChars.Lf)
        Folder = Path.Combine(Path.GetTempPath(), "afm-" & Guid.NewGuid().ToString("N"))
        CopyFolder(AppDomain.CurrentDomain.BaseDirectory, Folder)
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

    ' What the program (also the one that the tests run in their own process) writes beside its exe
    ' and the tests' home: left out, so that the program starts as a new user's.
    Private Shared ReadOnly m_sProgramData As String() = {"Data", "ErrorLog", "SynchFile", "backupinfo.bkf", "home"}

    Private Shared Sub CopyFolder(ByVal sFrom As String, ByVal sTo As String)
        Directory.CreateDirectory(sTo)
        For Each sFile As String In Directory.GetFiles(sFrom)
            If Array.IndexOf(m_sProgramData, Path.GetFileName(sFile)) >= 0 Then Continue For
            File.Copy(sFile, Path.Combine(sTo, Path.GetFileName(sFile)))
        Next
        For Each sDir As String In Directory.GetDirectories(sFrom)
            If Array.IndexOf(m_sProgramData, Path.GetFileName(sDir)) >= 0 Then Continue For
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

    ' The first window whose name matches the pattern, waited for up to the given seconds.
    Public Function WaitForWindow(ByVal sNamePattern As String, Optional ByVal iSeconds As Integer = 60) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            Dim sFound As String = XDoTool("search --onlyvisible --name """ & sNamePattern & """")
            For Each sWindow As String In sFound.Split(ControlChars.Lf)
                If sWindow <> "" AndAlso Array.IndexOf(m_sOtherWindows, sWindow) < 0 Then Return sWindow
            Next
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

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
        Program.Dispose()
    End Sub
End Class
