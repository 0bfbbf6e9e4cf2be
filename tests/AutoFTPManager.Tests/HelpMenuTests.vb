Imports System.IO
Imports AutoFTPManager

' The Help menu: the help file and the tutorial (not shipped), the web links (run through
' explorer), and the registration commands (the registration DLL's stand-in, which never
' registers).
Public Class HelpMenuTests

    ' The help file and the tutorial player are not shipped: Help leaves it to the help viewer,
    ' which says that it cannot show the file, and Tutorial's failed start is ignored by its code.
    <Fact>
    Public Sub HelpAndTutorialDoWhatTheirCodeDoesWithoutTheirFiles()
        ProgramHost.Start()
        Using oWatcher As New WindowWatcher
            ProgramHost.UI(Sub() gfrm_main.mnuHelpHelpSection.PerformClick())
            Dim asHelp As String() = oWatcher.Texts
            ProgramHost.UI(Sub() gfrm_main.mnuHelpTutorial.PerformClick())
            Threading.Thread.Sleep(1000)
            Assert.Single(asHelp)
            Assert.Contains("The help viewer could not load", asHelp(0))
            Assert.Contains("Help/Auto FTP Manager.chm", asHelp(0))
            Assert.Equal(asHelp, oWatcher.Texts)
        End Using
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Online Resources, Support Forums and Contact Technical Support run explorer with their link
    ' (here a recording explorer put first on the PATH in place of stubs/bin's).
    <Fact>
    Public Sub WebLinksRunExplorerWithTheirLink()
        ProgramHost.Start()
        Dim sBin As String = ProgramHost.LocalFolder("j-tools-explorer")
        Dim sLog As String = Path.Combine(sBin, "explorer.log")
        File.WriteAllText(Path.Combine(sBin, "explorer"), "#!/bin/sh" & vbLf & "echo ""$*"" >> """ & sLog & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(sBin, "explorer") & """").WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Try
            ProgramHost.UI(Sub()
                               gfrm_main.mnuOnlineR.PerformClick()
                               gfrm_main.mnuHelpSupportForums.PerformClick()
                               gfrm_main.mnucontacttechsupport.PerformClick()
                           End Sub)
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
        Dim asLinks As String() = File.ReadAllLines(sLog)
        Assert.Equal(3, asLinks.Length)
        Assert.Matches("^http://[^ ]+/resources/resources\.aspx$", asLinks(0))
        Assert.Matches("^http://[^ ]+/forums/default\.aspx$", asLinks(1))
        Assert.Matches("^http://[^ ]+/email_technical_support\.aspx$", asLinks(2))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Every registration command goes to the registration DLL, whose stand-in answers "not
    ' registered, trial not expired" and shows nothing: the title keeps UNREGISTERED and the
    ' Register and Enter Serial Number items stay.
    <Fact>
    Public Sub RegistrationCommandsLeaveTheCopyUnregistered()
        ProgramHost.Start()
        Dim asBefore As String() = ProgramHost.UI(Function() OpenWindows())
        For Each oItem As MenuItem In {gfrm_main.mnuHelpRegister, gfrm_main.mnuHelpEnterSerial, gfrm_main.mnuHelpNewsLetter, gfrm_main.mnuHelpNewVersion, gfrm_main.mnuHelpAbout}
            ProgramHost.UI(Sub()
                               oItem.PerformClick()
                               Assert.Equal("Auto FTP Manager - UNREGISTERED", gfrm_main.Text)
                               Assert.True(gfrm_main.mnuHelpRegister.Visible)
                               Assert.True(gfrm_main.mnuHelpEnterSerial.Visible)
                               Assert.Equal(ModuleMain.registration.Unregisterd, gRegStatus)
                               Assert.Equal(asBefore, OpenWindows())
                           End Sub)
        Next
        Assert.Equal(moduleReg.RegStatus.DR_NOTREGISTERED_NOTEXPIRED, ProgramHost.UI(Function() moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_CHECKONLY)))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    Private Shared Function OpenWindows() As String()
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).Select(Function(f) f.GetType().Name).ToArray()
    End Function
End Class
