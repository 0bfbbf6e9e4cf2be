Imports System.IO

Public Class StartTests
    <Fact>
    Public Sub NewUserSeesTheUnregisteredMainWindowAndFileExitEndsTheProgram()
        Using oDesktop As New Desktop
            Dim sMain As String = oDesktop.WaitForWindow("^Auto FTP Manager - UNREGISTERED$")
            Assert.NotNull(sMain)
            Assert.NotNull(oDesktop.WaitForWindow("^Profiles", 5))
            Assert.True(File.Exists(Path.Combine(oDesktop.Folder, "Data", "Profiles.WUM")))
            Assert.True(Directory.Exists(Path.Combine(oDesktop.Folder, "Data", "Cache")))

            ' A new user gets Quick Start over the main window: Cancel closes it.
            oDesktop.Click(oDesktop.WaitForWindow("^&Cancel$"), 5, 5)

            ' File > Exit: Exit is the last item of the File menu.
            oDesktop.Click(sMain, 12, 8)
            Dim sMenu As String = oDesktop.WaitForWindow("^Menu PopUp$", 10)
            oDesktop.Click(sMenu, 20, oDesktop.WindowHeight(sMenu) - 12)

            Assert.True(oDesktop.Program.WaitForExit(30000))
            Assert.Equal(0, oDesktop.Program.ExitCode)
        End Using
    End Sub
End Class
