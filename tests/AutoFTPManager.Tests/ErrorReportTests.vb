Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports AutoFTPManager

' The program's error reports (frmSendError): opened by an exception in a job with the error's
' text and stack, kept in the error log (log.vce beside the program), and sent through the
' InternetExplorer.Application stand-in, which opens and sends nothing.
Public Class ErrorReportTests

    Private Shared ReadOnly LogFile As String = Path.Combine(Application.StartupPath, "log.vce")
    Private Shared ReadOnly PageFile As String = Path.Combine(Application.StartupPath, "log.htm")

    ' A setting that is not a number (Login Retries) makes Tools > Settings fail to read the
    ' advanced settings: the error report opens with the exception's text and stack.
    <Fact>
    Public Sub AnExceptionInAJobOpensTheErrorReportWithItsTextAndStack()
        ProgramHost.Start()
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(modFTPSetting.FTP_REGISTRY_PATH)
        Dim oRetries As Object = oKey.GetValue("Login Retries")
        oKey.SetValue("Login Retries", "many")
        Try
            ProgramHost.WhenShown(Of frmSettings)(Sub(f) f.btnCancel.PerformClick())
            ProgramHost.UI(Sub() gfrm_main.mnuToolsSettings.PerformClick())
            ProgramHost.WaitAnswered()
        Finally
            If oRetries Is Nothing Then oKey.DeleteValue("Login Retries") Else oKey.SetValue("Login Retries", oRetries)
            oKey.Close()
        End Try
        Dim sErrors As String = ProgramHost.TakeErrors()
        Assert.StartsWith("modFTPSetting.GetGeneralFTPSetting: ", sErrors)
        Assert.Contains("""many""", sErrors.Split(ControlChars.Lf)(0))
        Assert.Contains("at AutoFTPManager.modFTPSetting.GetGeneralFTPSetting", sErrors)
    End Sub

    ' Don't Send keeps the report in the error log; Send writes the page that posts every kept
    ' report, hands it to the browser (the stand-in) and, once it is done, empties the log.
    <Fact>
    Public Sub DontSendKeepsTheReportInTheLogAndSendHandsItToTheBrowser()
        ProgramHost.Start()
        File.Delete(LogFile)
        File.Delete(PageFile)
        Dim Report = Function(sDescription As String)
                         Dim oReport As New frmSendError
                         With oReport
                             .FormNameForBug = "j-tools"
                             .SubroutineNameForBug = "Report"
                             .ErrDescriptionForBug = sDescription
                             .Errn = -1
                             .ErrStacktrace = "  at j-tools.Report () in /home/o'neil/Report.vb"
                             .Errp = "tests"
                         End With
                         Return oReport
                     End Function

        ProgramHost.UI(Sub() ProgramHost.CallPrivate(Report("First failure"), "cmddontsend_Click", Nothing, EventArgs.Empty))
        Dim sLog As String = File.ReadAllText(LogFile)
        Assert.Contains(" <br>Function : Report", sLog)
        Assert.Contains(" <br>Module : j-tools", sLog)
        Assert.Contains(" <br>Description : First failure", sLog)
        Assert.Contains(" <br>Stack Trace :   at j-tools.Report ()", sLog)
        Assert.False(File.Exists(PageFile))

        ' The memory figures: available and total physical memory, as the system counts them.
        Dim oMemory As Match = Regex.Match(sLog, "Mem Status : (\d+)/(\d+), (\d+)/(\d+)")
        Dim lTotalKB As Long = CLng(Regex.Match(File.ReadAllText("/proc/meminfo"), "MemTotal:\s+(\d+) kB").Groups(1).Value)
        Assert.Equal(lTotalKB * 1024, CLng(oMemory.Groups(2).Value))
        Assert.InRange(CLng(oMemory.Groups(1).Value), 1L, lTotalKB * 1024)

        ProgramHost.UI(Sub() ProgramHost.CallPrivate(Report("Second failure"), "cmdsendreport_Click", Nothing, EventArgs.Empty))
        Dim sPage As String = File.ReadAllText(PageFile)
        Assert.Contains("<form name=frmlogin action='" & frmSendError.LINK_ERRMAIL & "' method=post>", sPage)
        ' The posted value is the whole log, apostrophes included.
        Dim sValue As String = System.Net.WebUtility.HtmlDecode(Regex.Match(sPage, "value='([^']*)'>").Groups(1).Value)
        Assert.Matches("^PID : 15 <br>.*Description : First failure.* <br>PID : 15 <br>.*Description : Second failure.*o'neil/Report\.vb $", sValue)
        Assert.False(File.Exists(LogFile))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
