Imports System.IO
Imports System.Threading.Tasks
Imports AutoFTPManager

Public Class CleanupTests
    ' Profile > Cleanup lists what the remote site holds and the local folder lacks (a folder with
    ' all that it holds, and files in a folder that both have), and Delete removes the checked
    ' ones from the server.
    <Fact>
    Public Sub CleanupListsWhatIsAbsentLocallyAndDeletesItFromTheServer()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-clean1")
        BackupHost.RemoteFile(sRemote & "/a.txt", "kept")
        BackupHost.RemoteFile(sRemote & "/old.txt", "stale")
        BackupHost.RemoteFile(sRemote & "/gone/inner.txt", "stale")
        BackupHost.RemoteFile(sRemote & "/keep/stale.txt", "stale")
        BackupHost.RemoteFile(sRemote & "/keep/b.txt", "kept")
        Dim sLocal As String = ProgramHost.LocalFolder("j-backup-clean1")
        File.WriteAllText(Path.Combine(sLocal, "A.TXT"), "kept")
        Directory.CreateDirectory(Path.Combine(sLocal, "keep"))
        File.WriteAllText(Path.Combine(sLocal, "keep", "b.txt"), "kept")
        BackupHost.NewProfile("j-backup clean one", sLocal, sRemote)
        Dim oForm As frmRemoteCleanUp = Nothing
        ProgramHost.WhenShown(Of frmRemoteCleanUp)(Sub(f) oForm = f)

        Dim oDone = BackupHost.Begin(Sub() gfrm_main.mnuToolsCleanup.PerformClick())
        ProgramHost.WaitAnswered()
        BackupHost.WaitUntil(Function() oForm.btnDelete.Enabled)
        Dim sListed As String = ProgramHost.UI(Function() String.Join(" ", oForm.lstCleanUp.Items.Cast(Of ListViewItem).Select(Function(o) o.Text & ":" & o.SubItems(1).Text).OrderBy(Function(s) s)))
        Assert.Equal(String.Format("{0}/gone/inner.txt:File {0}/gone:Folder {0}/keep/stale.txt:File {0}/old.txt:File", sRemote), sListed)
        ProgramHost.UI(Sub() oForm.btnDelete.PerformClick())
        BackupHost.WaitUntil(Function() oForm.btnCancel.Text = "&Close")
        ProgramHost.UI(Sub() oForm.btnCancel.PerformClick())
        BackupHost.WaitFor(oDone)

        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal({"a.txt", "keep"}, Directory.GetFileSystemEntries(ProgramHost.FtpRoot & sRemote).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
        Assert.Equal({"b.txt"}, Directory.GetFileSystemEntries(ProgramHost.FtpRoot & sRemote & "/keep").Select(Function(s) Path.GetFileName(s)))
    End Sub

    ' The scheduled cleanup deletes a folder that only the server has, with all that it holds, and
    ' reports no failure for what went with it.
    <Fact>
    Public Sub TheScheduledCleanupDeletesAServerOnlyFolderWithoutFailures()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-clean5")
        BackupHost.RemoteFile(sRemote & "/gone/inner.txt", "stale")
        BackupHost.RemoteFile(sRemote & "/gone/deep/deep.txt", "stale")
        Dim sDesc As String = BackupHost.NewProfile("j-backup clean five", ProgramHost.LocalFolder("j-backup-clean5"), sRemote)
        Dim oCleanUp As New cCleanUpCache(AFMProfileFunctions.modProfile.GetProfileNameForDesc(sDesc))
        Dim oFailed As New List(Of String)
        AddHandler oCleanUp.eDeletionFailed, Sub(sName As String, bIsDirectory As Boolean, sError As String) oFailed.Add(sName)

        Assert.Null(oCleanUp.CleanUpForScheduler())
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Empty(oFailed)
        Assert.Empty(Directory.GetFileSystemEntries(ProgramHost.FtpRoot & sRemote))
    End Sub

    ' The notice shows while the server is asked; Cancel then stops the cleanup midway (here while
    ' a server that never answers keeps it waiting) and frees the profile for the next operation.
    <Fact>
    Public Sub TheCleanupShowsItsNoticeWhileItWorksAndCancelStopsItMidway()
        Dim oSilent As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oSilent.Start()
        Dim sLocal As String = ProgramHost.LocalFolder("j-backup-clean2")
        ' The profile's server: one that takes the connection and never answers.
        Dim sDesc As String = BackupHost.NewProfile("j-backup clean two", ProgramHost.LocalFolder("j-backup-clean2"), "/j-backup-clean2", , CType(oSilent.LocalEndpoint, Net.IPEndPoint).Port)
        Dim oForm As frmRemoteCleanUp = Nothing
        Dim sNotice As String = Nothing
        ProgramHost.WhenShown(Of frmRemoteCleanUp)(Sub(f) oForm = f)
        ProgramHost.WhenShown(Of frmNotify)(Sub(n) sNotice = n.lblNotify.Text)

        Dim oDone = BackupHost.Begin(Sub() gfrm_main.mnuToolsCleanup.PerformClick())
        ProgramHost.WaitAnswered()
        Dim oClient As Task(Of Net.Sockets.TcpClient) = oSilent.AcceptTcpClientAsync()
        Assert.True(oClient.Wait(30000))
        ProgramHost.UI(Sub() oForm.btnCancel.PerformClick())
        BackupHost.WaitFor(oDone)
        BackupHost.WaitUntil(Function() Not modThreading.IsExplicitlyActivatedProfile(AFMProfileFunctions.modProfile.GetProfileNameForDesc(sDesc)))
        oClient.Result.Close()
        oSilent.Stop()

        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("Searching the remote site for files and folders that are not present locally. Please wait...", sNotice)
        Assert.False(ProgramHost.UI(Function() gfrm_main.oCleanupThread.IsAlive))
        Assert.False(ProgramHost.UI(Function() Application.OpenForms.OfType(Of frmNotify).Any()))
    End Sub

    ' A server that refuses the log-on: the message says so and the cleanup window closes.
    <Fact>
    Public Sub TheCleanupReportsARefusedLogOnAndCloses()
        Dim sDesc As String = BackupHost.NewProfile("j-backup clean three", ProgramHost.LocalFolder("j-backup-clean3"), ProgramHost.RemoteFolder("j-backup-clean3"), "wrong")
        BackupHost.Answer()
        BackupHost.Run(Sub() gfrm_main.mnuToolsCleanup.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.StartsWith("The cleanup could not log on to the FTP server:", BackupHost.TakeMessages())
        BackupHost.WaitUntil(Function() Not modThreading.IsExplicitlyActivatedProfile(AFMProfileFunctions.modProfile.GetProfileNameForDesc(sDesc)))
    End Sub

    ' Cancel while the list waits for the choice stops the cleanup thread, deletes nothing and frees
    ' the profile, each time.
    <Fact>
    Public Sub CancelWhileTheListWaitsDeletesNothing()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-clean4")
        BackupHost.RemoteFile(sRemote & "/old.txt", "stale")
        Dim sDesc As String = BackupHost.NewProfile("j-backup clean four", ProgramHost.LocalFolder("j-backup-clean4"), sRemote)
        For i As Integer = 1 To 3
            Dim oForm As frmRemoteCleanUp = Nothing
            ProgramHost.WhenShown(Of frmRemoteCleanUp)(Sub(f) oForm = f)
            Dim oDone = BackupHost.Begin(Sub() gfrm_main.mnuToolsCleanup.PerformClick())
            ProgramHost.WaitAnswered()
            BackupHost.WaitUntil(Function() oForm.btnDelete.Enabled)
            ' The stop returns once the thread has ended, so the two resets never overlap.
            Assert.False(ProgramHost.UI(Function()
                                            oForm.btnCancel.PerformClick()
                                            Return gfrm_main.oCleanupThread.IsAlive
                                        End Function))
            BackupHost.WaitFor(oDone)
            Assert.False(modThreading.IsExplicitlyActivatedProfile(AFMProfileFunctions.modProfile.GetProfileNameForDesc(sDesc)))
            Assert.Equal("", ProgramHost.TakeErrors())
        Next
        Assert.True(File.Exists(ProgramHost.FtpRoot & sRemote & "/old.txt"))
    End Sub
End Class

