Imports System.IO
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
End Class
