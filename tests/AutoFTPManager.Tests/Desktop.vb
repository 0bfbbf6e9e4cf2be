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

    ' An X window id carries its client's number above bit 21: the clients that had windows before
    ' the program started (the program that the in-process tests show on the same display) are
    ' not this program.
    Private ReadOnly m_oOtherClients As New HashSet(Of Long)

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "afm-" & Guid.NewGuid().ToString("N"))
        CopyFolder(AppDomain.CurrentDomain.BaseDirectory, Folder)
        Dim oStart As New ProcessStartInfo("mono", "AutoFTPManager.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False,
            .RedirectStandardOutput = True, .RedirectStandardError = True}
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        oStart.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Folder, "registry")
        oStart.EnvironmentVariables("HOME") = Path.Combine(Folder, "home")
        ' The copy holds the test run's own home (where the in-process program keeps its settings).
        If Directory.Exists(Path.Combine(Folder, "home")) Then Directory.Delete(Path.Combine(Folder, "home"), True)
        Directory.CreateDirectory(Path.Combine(Folder, "home"))
        For Each sWindow As String In XDoTool("search --name """"").Split(ControlChars.Lf)
            If sWindow <> "" Then m_oOtherClients.Add(CLng(sWindow) >> 21)
        Next
        Program = Process.Start(oStart)
        Program.BeginOutputReadLine()
        Program.BeginErrorReadLine()
    End Sub

    Private Shared Sub CopyFolder(ByVal sFrom As String, ByVal sTo As String)
        Directory.CreateDirectory(sTo)
        For Each sFile As String In Directory.GetFiles(sFrom)
            File.Copy(sFile, Path.Combine(sTo, Path.GetFileName(sFile)))
        Next
        For Each sDir As String In Directory.GetDirectories(sFrom)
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
            Dim sFound As String = XDoTool("search --onlyvisible --name """ & sNamePattern & """").Split(ControlChars.Lf).FirstOrDefault(
                Function(s) s <> "" AndAlso Not m_oOtherClients.Contains(CLng(s) >> 21))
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

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
        Program.Dispose()
    End Sub
End Class
