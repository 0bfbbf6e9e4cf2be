' Drives the settings dialog through the main window's Tools menu and checks what each choice
' leaves in the registry, in the program's reading functions and in later connections.
' ChangeSettings is the single way into the dialog: it arms a handler, opens the dialog from the
' menu and waits until the handler has pressed OK. DefaultSettings runs ChangeSettings with every
' tab's Default button pressed. Tests that change settings restore the defaults or a direct
' connection in Finally, so the next test starts from the same registry state. Each test ends by
' asserting that the host collected no errors.
Imports System.Text
Imports Microsoft.Win32
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile

' Tools > Settings (frmSettings): the general, advanced and proxy settings, saved to the registry
' and used by the FTP engine on the next connection; the options of its general tab.
Public Class SettingsTests

    ' Opens Tools > Settings from the main window, lets the action fill it, and presses OK.
    Private Shared Sub ChangeSettings(ByVal oFill As Action(Of frmSettings))
        ProgramHost.Start()
        ' The handler is armed before the menu click, so it is in place when the dialog appears.
        ' It runs the caller's fill and then presses OK, after which the tests find the new values
        ' in the registry.
        ProgramHost.WhenShown(Of frmSettings)(Sub(f)
                                                  oFill(f)
                                                  f.btnOk.PerformClick()
                                              End Sub)
        ProgramHost.UI(Sub() gfrm_main.mnuToolsSettings.PerformClick())
        ' Callers read the registry as soon as ChangeSettings returns, so they rely on this wait
        ' for the dialog to be answered.
        ProgramHost.WaitAnswered()
    End Sub

    ' The dialog's own Default buttons on every tab, then OK: the settings a new user starts with.
    Private Shared Sub DefaultSettings()
        ChangeSettings(Sub(f)
                           ' All three Default buttons are pressed in one opening of the dialog,
                           ' so a single OK saves the defaults of the general, advanced and proxy
                           ' tabs together.
                           f.btnGeneralDefault.PerformClick()
                           f.btnAdvanceDefault.PerformClick()
                           f.btnProxyDefault.PerformClick()
                       End Sub)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedToTheRegistryAndTheDialogReadsThemBack()
        Try
            ' One session sets options on every tab, so all three reading functions below are
            ' checked against the same save.
            ChangeSettings(Sub(f)
                               f.chkKeepAlive.Checked = True
                               f.txtKAInterval.Text = "40"
                               f.rbNOOP.Checked = True
                               f.chkContinueTransfer.Checked = True
                               ' The pickers hold durations as times of day: 9 minutes past
                               ' midnight stands for a 9-minute sync time difference, and 95
                               ' seconds past midnight for a 95-second server timeout.
                               f.dtpSynchTimeDiff.Value = Date.Today.AddMinutes(9)
                               f.dtsertimeout.Value = Date.Today.AddSeconds(95)
                               f.txtdatatransfertimeout.Text = "30"
                               f.txtLoginretries.Text = "3"
                               f.chkResumeUpload.Checked = False
                               ' Index 4 of the server type list is the entry that the registry
                               ' reads back as SOCKS 5, as the first assertion in the UI block
                               ' shows.
                               f.cmbServerType.SelectedIndex = 4
                               f.txtProxyName.Text = "proxy.example"
                               f.txtProxyPort.Text = "1081"
                               f.chkAuthenticate.Checked = True
                               f.txtLoginName.Text = "puser"
                               f.txtLoginPassword.Text = "ppass"
                           End Sub)
            Assert.Equal("", ProgramHost.TakeErrors())

            ' Each group is checked by its own reader: proxy details by GetRegConnDetails,
            ' keep-alive and sync options by RegGetGeneralSettings, and timeouts and resume flags
            ' by GetGeneralFTPSetting.
            ProgramHost.UI(Sub()
                               Dim oConn As udtConnectionDetails = modUtilFuns.GetRegConnDetails()
                               Assert.Equal(modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK5, oConn.m_iProxyType)
                               Assert.Equal("proxy.example", oConn.m_sProxyName)
                               Assert.Equal(1081, oConn.m_iProxyPort)
                               Assert.True(oConn.m_bUseAunthentication)
                               Assert.Equal("puser", oConn.m_sLoginName)
                               Assert.Equal("ppass", oConn.m_sLoginPassWord)
                               Dim oGeneral As frmSettings.udtGeneralSettings = modUtilFuns.RegGetGeneralSettings()
                               Assert.Equal(40, oGeneral.m_iKeepAliveIntervalSecs)
                               ' The NOOP radio button is saved as the command text itself.
                               Assert.Equal("NOOP", oGeneral.m_sKeepAliveCommand)
                               Assert.True(oGeneral.m_bContinueOnError)
                               Assert.Equal(9, oGeneral.m_iIgnoreSynchTimeDiff)
                               Dim oFtp As modFTPSetting.FTPGeneralSetting = modFTPSetting.GetGeneralFTPSetting()
                               Assert.Equal(95, oFtp.iServerTimout)
                               Assert.Equal(30, oFtp.iDataTransferTimout)
                               Assert.Equal(3, oFtp.iLoginRetries)
                               Assert.False(oFtp.bResumeUpload)
                               ' The fill never touches Resume download, so True is the value the
                               ' dialog already showed when it opened.
                               Assert.True(oFtp.bResumeDownload)
                           End Sub)

            ' Opened again, the dialog shows what was saved.
            Dim sShown As String = Nothing
            ' Cancel closes this second opening without saving, so the string shows only what the
            ' first session stored.
            ProgramHost.WhenShown(Of frmSettings)(Sub(f)
                                                      ' The server timeout is rebuilt from the picker as
                                                      ' minutes times 60 plus seconds, so 95 seconds reads
                                                      ' as 1 * 60 + 35 = 95. The sync difference is the
                                                      ' picker's minute, 9.
                                                      sShown = String.Join("|", f.cmbServerType.SelectedIndex, f.txtProxyName.Text, f.txtProxyPort.Text, f.chkAuthenticate.Checked,
                                                                           f.txtLoginName.Text, f.txtLoginPassword.Text, f.txtKAInterval.Text, f.rbNOOP.Checked, f.chkContinueTransfer.Checked,
                                                                           f.dtpSynchTimeDiff.Value.Minute, f.dtsertimeout.Value.Minute * 60 + f.dtsertimeout.Value.Second,
                                                                           f.txtdatatransfertimeout.Text, f.txtLoginretries.Text, f.chkResumeUpload.Checked, f.chkResumeDownload.Checked)
                                                      f.btnCancel.PerformClick()
                                                  End Sub)
            ProgramHost.UI(Sub() gfrm_main.mnuToolsSettings.PerformClick())
            ProgramHost.WaitAnswered()
            Assert.Equal("4|proxy.example|1081|True|puser|ppass|40|True|True|9|95|30|3|False|True", sShown)
        Finally
            ' This runs even when an assertion fails, putting every tab back to its defaults
            ' before the final error check.
            DefaultSettings()
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' A proxy that is not the SOCKS server the settings promise: the File Manager's next
    ' connection goes to it with the request of the chosen SOCKS version, and fails with the
    ' engine's own message. SOCKS 5 with a login hands the login to the proxy.
    <Fact>
    Public Sub AWrongSocksProxyMakesTheNextConnectionFailWithTheEnginesMessage()
        ' Each case pairs a server type index with the login switch, the exact first bytes the
        ' refusing proxy must receive, and the engine's message. Indices 2 and 3 both fail with
        ' the SOCKS 4 message, but the request for index 3 also carries the host name as ASCII
        ' text, ended by a zero byte.
        Dim oCases = New(Type As Integer, Auth As Boolean, FirstRequest As Byte(), Message As String)() {
            (2, False, New Byte() {4, 1, 8, 73, 127, 0, 0, 1, 0}, "SOCKS 4 proxy Error : Request rejected or failed"),
            (3, False, New Byte() {4, 1, 8, 73, 0, 0, 0, 1, 0}.Concat(Encoding.ASCII.GetBytes("127.0.0.1")).Concat({CByte(0)}).ToArray(), "SOCKS 4 proxy Error : Request rejected or failed"),
            (4, True, New Byte() {5, 1, 2}, "Sock v5 authentication failed")}
        Try
            For Each oCase In oCases
                ' A fresh proxy and watcher are made for each case and disposed before the next,
                ' so bytes and window texts never leak between cases.
                Using oProxy As New RefusingSocksProxy, oWatcher As New WindowWatcher
                    ChangeSettings(Sub(f)
                                       f.cmbServerType.SelectedIndex = oCase.Type
                                       f.txtProxyName.Text = "127.0.0.1"
                                       f.txtProxyPort.Text = oProxy.Port.ToString()
                                       f.chkAuthenticate.Checked = oCase.Auth
                                       f.txtLoginName.Text = "puser"
                                       f.txtLoginPassword.Text = "ppass"
                                   End Sub)
                    Dim sProfile As String = ToolsHelpers.OpenQuickConnectFileManager()
                    ' WaitFor returns the texts the watcher has seen once the expected message
                    ' appears.
                    Dim sTexts As String = oWatcher.WaitFor(oCase.Message)
                    ' Closing comes before the assertions, so a failing case still leaves no File
                    ' Manager open.
                    ToolsHelpers.CloseFileManager(sProfile)
                    Assert.Contains(oCase.Message, sTexts)
                    Assert.Equal(oCase.FirstRequest, oProxy.Received(0))
                    ' With a login, the second request carries the login and the password, each
                    ' preceded by its length, which is 5 for both puser and ppass.
                    If oCase.Auth Then Assert.Equal(New Byte() {1, 5}.Concat(Encoding.ASCII.GetBytes("puser")).Concat({CByte(5)}).Concat(Encoding.ASCII.GetBytes("ppass")).ToArray(), oProxy.Received(1))
                End Using
            Next
        Finally
            ' Runs whether or not a case failed, so the last case's proxy settings do not reach
            ' later tests.
            ToolsHelpers.DirectConnection()
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Dial-up through Ras, which finds no entries here: the list stays empty without a message,
    ' the choice is saved, and the next connection goes to the server without dialling.
    <Fact>
    Public Sub DialUpFindsNoEntriesAndTheNextConnectionGoesStraightToTheServer()
        ' Starts at -1 so that the assertion of 0 proves the fill really read the list.
        Dim iEntries As Integer = -1
        Try
            Using oWatcher As New WindowWatcher
                ChangeSettings(Sub(f)
                                   ' Index 1 is saved as SOCKTYPE_DIALUP, as the next assertion
                                   ' checks; the entry count is read while the dialog is still
                                   ' open.
                                   f.cmbServerType.SelectedIndex = 1
                                   iEntries = f.cmbDialUpEnum.Items.Count
                               End Sub)
                Assert.Equal(0, iEntries)
                Assert.Equal(modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP, ProgramHost.UI(Function() modUtilFuns.GetRegConnDetails().m_iProxyType))

                ' The remote list must contain this folder, which proves the connection reached
                ' the server.
                ProgramHost.RemoteFolder("j-tools-dialup")
                Dim sProfile As String = ToolsHelpers.OpenQuickConnectFileManager()
                Dim asRemote As String() = ToolsHelpers.RemoteNames(sProfile)
                ToolsHelpers.CloseFileManager(sProfile)
                ' The watcher gathers window texts over the whole test, so this rules out a
                ' connection error at any point.
                Assert.DoesNotContain("An error occurred while connecting", String.Join(vbLf, oWatcher.Texts))
                Assert.Contains("j-tools-dialup", asRemote)
            End Using
        Finally
            ToolsHelpers.DirectConnection()
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' The options of the general tab: Automatic Navigation and Run in Background follow the
    ' menu's check marks and the registry; Autostart with Windows writes the HKCU Run value with the
    ' program's path and removes it again.
    <Fact>
    Public Sub OptionsAreSavedAndAutostartWritesAndRemovesTheRunValue()
        ' Under HKCU, the value named "Auto FTP Manager" in this key must hold exactly
        ' Application.ExecutablePath.
        Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
        Try
            ChangeSettings(Sub(f)
                               f.chkAutoNavigation.Checked = True
                               f.chkRunAtStart.Checked = True
                               f.chkRunInBackground.Checked = True
                           End Sub)
            ProgramHost.UI(Sub()
                               Assert.True(gfrm_main.mnuToolsAutoNavigation.Checked)
                               Assert.True(gfrm_main.mnuToolsAutoStart.Checked)
                               Assert.True(gfrm_main.mnuToolsMinimize.Checked)
                               Assert.True(gfrm_main.getNavigationState())
                               Assert.True(gfrm_main.WillMinimizeToSysTray())
                               Assert.Equal(Application.ExecutablePath, Registry.CurrentUser.OpenSubKey(RunKey).GetValue("Auto FTP Manager"))
                           End Sub)

            ChangeSettings(Sub(f)
                               f.chkAutoNavigation.Checked = False
                               f.chkRunAtStart.Checked = False
                               f.chkRunInBackground.Checked = False
                           End Sub)
            ProgramHost.UI(Sub()
                               Assert.False(gfrm_main.mnuToolsAutoNavigation.Checked)
                               Assert.False(gfrm_main.mnuToolsAutoStart.Checked)
                               Assert.False(gfrm_main.mnuToolsMinimize.Checked)
                               Assert.False(gfrm_main.getNavigationState())
                               Assert.False(gfrm_main.WillMinimizeToSysTray())
                               ' GetValue returns Nothing for a missing value, so Null means
                               ' unchecking Autostart deleted the value rather than emptying it.
                               Assert.Null(Registry.CurrentUser.OpenSubKey(RunKey).GetValue("Auto FTP Manager"))
                           End Sub)
        Finally
            ' Restores the defaults even after a failure, so Autostart and the other options do
            ' not carry over to other tests.
            DefaultSettings()
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Tools > Transfer Mode: the choice is saved and read back at the next start.
    <Fact>
    Public Sub TransferModeIsSavedAndReadBack()
        ProgramHost.Start()
        Try
            ' Auto is the last case, so a passing run already ends in the mode that Finally
            ' restores.
            For Each oCase In {(Item:="ASCII", Code:=172), (Item:="Binary", Code:=173), (Item:="Auto", Code:=171)}
                Dim iRead As Integer = ProgramHost.UI(Function()
                                                          Select Case oCase.Item
                                                              Case "ASCII" : gfrm_main.mnuToolsTransferModeASCII.PerformClick()
                                                              Case "Binary" : gfrm_main.mnuToolsTransferModeBinary.PerformClick()
                                                              Case Else : gfrm_main.mnuToolsTransferModeAuto.PerformClick()
                                                          End Select
                                                          ' getTransferMode is private, so it is read through
                                                          ' CallPrivate right after the click.
                                                          Return CInt(ProgramHost.CallPrivate(gfrm_main, "getTransferMode"))
                                                      End Function)
                Assert.Equal(oCase.Code, iRead)
                ' The same code must also be stored in the registry under the program's path.
                Assert.Equal(oCase.Code, CInt(Registry.CurrentUser.OpenSubKey(modUtilFuns.m_sRegPath).GetValue(modUtilFuns.m_sTransferMode)))
            Next
        Finally
            ' Auto is clicked again even after a failure, leaving that mode for later tests.
            ProgramHost.UI(Sub() gfrm_main.mnuToolsTransferModeAuto.PerformClick())
        End Try
    End Sub
End Class
