Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports AutoFTPManager

' The main window as a user sees it: the splash screen at the start, the close box, and Run in
' Background with its tray icon. The tests that run the program in its own process find its
' windows among those that were not there before it started (the test process may show the
' program too).
Public Class WindowTests

    Private Const MainWindow As String = "^Auto FTP Manager - UNREGISTERED$"

    Private Shared Function VisibleWindows(ByVal sNamePattern As String) As String()
        Return Desktop.XDoTool("search --onlyvisible --name """ & sNamePattern & """").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' The first visible window that matches and is not one of asOld, waited for.
    Private Shared Function WaitForNewWindow(ByVal oProgram As Process, ByVal sNamePattern As String, ByVal asOld As String(), Optional ByVal iSeconds As Integer = 60) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            Dim sNew As String = VisibleWindows(sNamePattern).FirstOrDefault(Function(w) Not asOld.Contains(w))
            If sNew IsNot Nothing Then Return sNew
            If oProgram.HasExited OrElse Date.Now > dtEnd Then Return Nothing
            Thread.Sleep(250)
        Loop
    End Function

    Private Shared Function WaitUntilShown(ByVal sWindow As String, ByVal bShown As Boolean, Optional ByVal iSeconds As Integer = 30) As Boolean
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            If VisibleWindows(MainWindow).Contains(sWindow) = bShown Then Return True
            If Date.Now > dtEnd Then Return False
            Thread.Sleep(250)
        Loop
    End Function

    ' The main window of a new start, with Quick Start cancelled as a new user does.
    Private Shared Function MainWindowOf(ByVal oProgram As Process, ByVal asOld As String()) As String
        Dim sMain As String = WaitForNewWindow(oProgram, MainWindow, asOld)
        Assert.NotNull(sMain)
        Dim sCancel As String = WaitForNewWindow(oProgram, "^&Cancel$", asOld, 10)
        If sCancel IsNot Nothing Then Desktop.XDoTool("mousemove --window " & sCancel & " 5 5 click 1")
        Return sMain
    End Function

    <Fact>
    Public Sub TheSplashScreenIsClosedOnceTheMainWindowIsReady()
        ProgramHost.Start()
        Dim oSplash As Form = DirectCast(GetType(frmMain).GetField("oFrmSplash", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(gfrm_main), Form)
        ProgramHost.UI(Sub()
                           Assert.True(gfrm_main.Visible)
                           Assert.True(oSplash.IsDisposed)
                       End Sub)
    End Sub

    <Fact>
    Public Sub TheCloseBoxEndsTheProgram()
        Dim asOld As String() = VisibleWindows(".")
        Using oDesktop As New Desktop, oX As New XDesktop
            Dim sMain As String = MainWindowOf(oDesktop.Program, asOld)
            Thread.Sleep(1000)
            oX.RequestClose(sMain)
            Assert.True(oDesktop.Program.WaitForExit(30000))
            Assert.Equal(0, oDesktop.Program.ExitCode)
        End Using
    End Sub

    ' Tools > Settings > Run in Background; minimized, the window goes to the tray, and the icon's
    ' double-click brings it back. The icon's menu offers Restore and Exit while the window counts
    ' as minimized: Restore brings the window back, Exit ends the program. The next start shows
    ' the notice that the program runs in the background.
    ' Under Mono a window brought back from the tray is hidden again by its own Show (Mono shows it
    ' in the state the window manager left it, minimized, and the Resize handler hides it), then
    ' mapped by WindowState = Maximized: later minimizing docks the icon but leaves the window on
    ' the screen, as with a real window manager (tried with icewm).
    <Fact>
    Public Sub RunInBackgroundMinimizesToTheTrayIconWhichRestoresAndEnds()
        Dim asOld As String() = VisibleWindows(".")
        Using oX As New XDesktop
            oX.StartTray()
            Using oDesktop As New Desktop
                Dim sMain As String = MainWindowOf(oDesktop.Program, asOld)
                ' Tools > Settings from the keyboard (Alt+T, S), again if the window was not ready.
                Dim sBackground As String = Nothing
                For iTry As Integer = 1 To 3
                    Thread.Sleep(1000)
                    Desktop.XDoTool("key --window " & sMain & " alt+t")
                    Thread.Sleep(1000)
                    Desktop.XDoTool("key --window " & sMain & " s")
                    sBackground = WaitForNewWindow(oDesktop.Program, "In &Background$", asOld, 10)
                    If sBackground IsNot Nothing Then Exit For
                    Desktop.XDoTool("key --window " & sMain & " Escape")
                Next
                Assert.NotNull(sBackground)
                oDesktop.Click(sBackground, 5, 5)
                oDesktop.Click(WaitForNewWindow(oDesktop.Program, "^&OK$", asOld), 5, 5)

                ' Minimized: the window hides and the icon docks; a double-click restores it.
                Dim iDocked As Integer = oX.Docked
                oX.Minimize(sMain)
                Assert.True(WaitUntilShown(sMain, False))
                Dim sIcon As String = oX.WaitForIcon(iDocked)
                Assert.NotNull(sIcon)
                Desktop.XDoTool("mousemove --window " & sIcon & " 10 10 click --repeat 2 --delay 100 1")
                Assert.True(WaitUntilShown(sMain, True))
                oX.Restored(sMain)
                Thread.Sleep(1000)

                ' Minimized again: the icon's menu, Restore (its first item).
                iDocked = oX.Docked
                oX.Minimize(sMain)
                sIcon = oX.WaitForIcon(iDocked)
                Assert.NotNull(sIcon)
                Dim asMenus As String() = VisibleWindows("^Menu PopUp$")
                Desktop.XDoTool("mousemove --window " & sIcon & " 10 10 click 3")
                oDesktop.Click(WaitForNewWindow(oDesktop.Program, "^Menu PopUp$", asMenus, 10), 20, 12)
                Assert.True(WaitUntilShown(sMain, True))
                oX.Restored(sMain)
                Thread.Sleep(1000)

                ' Minimized again: the icon's menu, Exit (its last item).
                iDocked = oX.Docked
                oX.Minimize(sMain)
                sIcon = oX.WaitForIcon(iDocked)
                asMenus = VisibleWindows("^Menu PopUp$")
                Desktop.XDoTool("mousemove --window " & sIcon & " 10 10 click 3")
                Dim sMenu As String = WaitForNewWindow(oDesktop.Program, "^Menu PopUp$", asMenus, 10)
                oDesktop.Click(sMenu, 20, oDesktop.WindowHeight(sMenu) - 12)
                Assert.True(oDesktop.Program.WaitForExit(30000))
                Assert.Equal(0, oDesktop.Program.ExitCode)

                ' The next start in the background tells where the program went; "Don't show this
                ' message again" keeps it from showing once more (Mono raises the main window's Load
                ' a second time after OnLoad changed ShowInTaskbar, which recreates the window).
                Dim oStart As New ProcessStartInfo("mono", "AutoFTPManager.exe") With {.WorkingDirectory = oDesktop.Folder, .UseShellExecute = False}
                oStart.EnvironmentVariables("MONO_IOMAP") = "all"
                oStart.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(oDesktop.Folder, "registry")
                oStart.EnvironmentVariables("HOME") = Path.Combine(oDesktop.Folder, "home")
                Using oNext As Process = Process.Start(oStart)
                    Try
                        Assert.NotNull(WaitForNewWindow(oNext, "^Auto FTP Manager is running in background", asOld))
                        Thread.Sleep(1000)
                        ' The main window may have been mapped over the notice.
                        Desktop.XDoTool("windowraise " & WaitForNewWindow(oNext, "^Auto FTP Manager$", asOld))
                        oDesktop.Click(WaitForNewWindow(oNext, "^Don't show this message again$", asOld), 5, 5)
                        oDesktop.Click(WaitForNewWindow(oNext, "^&Ok$", asOld), 5, 5)
                        Dim sNextMain As String = MainWindowOf(oNext, asOld)
                        Thread.Sleep(1000)
                        oX.RequestClose(sNextMain)
                        Assert.True(oNext.WaitForExit(30000))
                        Assert.Equal(0, oNext.ExitCode)
                    Finally
                        If Not oNext.HasExited Then oNext.Kill()
                    End Try
                End Using
            End Using
        End Using
    End Sub

    ' The progress bar of the waiting panels fills the share of its width that Value takes of the
    ' span from Minimum to Maximum; with no span it paints no bar.
    <Fact>
    Public Sub TheProgressBarFillsValuesShareOfItsSpan()
        Using oBar As New cCustProgBar, oBitmap As New Bitmap(200, 10)
            oBar.Size = oBitmap.Size
            oBar.FillColor1 = Color.Black
            oBar.FillColor2 = Color.Black
            oBar.Minimum = 50
            oBar.Maximum = 150
            oBar.Value = 100
            oBar.DrawToBitmap(oBitmap, New Rectangle(Point.Empty, oBitmap.Size))
            Assert.Equal(Color.Black.ToArgb(), oBitmap.GetPixel(95, 5).ToArgb())
            Assert.NotEqual(Color.Black.ToArgb(), oBitmap.GetPixel(105, 5).ToArgb())
            oBar.Minimum = 0
            oBar.Maximum = 0
            oBar.DrawToBitmap(oBitmap, New Rectangle(Point.Empty, oBitmap.Size))
        End Using
    End Sub
End Class
