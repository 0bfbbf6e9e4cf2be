' Tests restoring backups through the program's Restore Wizard. Each test builds a profile and its
' backups, or writes a backup record by hand, and queues an answer for the wizard with
' ProgramHost.WhenShown before the toolbar click opens it. It then waits with WaitAnswered and
' checks the caught error reports, the program's messages and the restored files. Restore drives
' the wizard page by page and hands back, through the caller's list, every label the backup combo
' offered.
Imports System.IO
Imports AutoFTPManager

Public Class RestoreTests
    ' Opens the Restore Wizard from the toolbar's Backup window, picks the backup, sets the
    ' destination and clicks Finish.
    Private Shared Sub Restore(ByVal sLabel As String, ByVal bRemote As Boolean, ByVal sTo As String, ByVal sBackups As List(Of String))
        BackupHost.OpenFromSiteBackUp(True)
        ' The handler is queued before the toolbar click so that it is already in the list when an
        ' AnswerWindows tick first finds the wizard visible.
        ProgramHost.WhenShown(Of frmRestorationWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                     w.btnRestoreNext.PerformClick()   ' welcome -> the backups
                                                                                     ' The offered labels are copied before one is
                                                                                     ' picked, so a test can check which backups are
                                                                                     ' listed and in what order.
                                                                                     For Each o As Object In w.comboSelectBackup.Items
                                                                                         sBackups.Add(CStr(o))
                                                                                     Next
                                                                                     w.comboSelectBackup.SelectedItem = sLabel
                                                                                     w.btnRestoreNext.PerformClick()   ' -> destination
                                                                                     If bRemote Then
                                                                                         ' For a remote restore sTo is not used, which is why
                                                                                         ' the remote test passes Nothing.
                                                                                         w.optRestoreRemotely.PerformClick()   ' the profile's remote folder
                                                                                     Else
                                                                                         w.txtRestoreDest.Text = sTo
                                                                                     End If
                                                                                     w.btnRestoreNext.PerformClick()   ' -> summary
                                                                                     Desktop.XDoTool("windowfocus --sync " & w.Handle.ToString())   ' the wizard has the focus, as the user's click gives it
                                                                                     w.btnRestoreNext.PerformClick()   ' Finish
                                                                                 End Sub))
        BackupHost.Answer()
        BackupHost.Run(Sub() BackupHost.ClickToolbar(gfrm_main.tbBackup))
        ' This returns once the wizard's handler has matched a visible wizard and been removed,
        ' and it throws TimeoutException after 60 seconds if none opens.
        ProgramHost.WaitAnswered()
        ' OpenForms is read on the UI thread, which owns the forms; no progress window may still
        ' be open.
        Assert.Empty(ProgramHost.UI(Function() Application.OpenForms.OfType(Of frmBackupProgress)().ToList()))
    End Sub

    <Fact>
    Public Sub RestoreOfABackupToALocalFolder()
        ' Both backups go to one destination: "older" holds only x.txt and "third" holds a.txt and
        ' sub/b.txt, and each file's text is its relative name.
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest3")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site three", ProgramHost.LocalFolder("j-backup-prof3"), ProgramHost.RemoteFolder("j-backup-site3"))
        BackupHost.NewBackup(sDesc, sDest, "older", "x.txt")
        BackupHost.NewBackup(sDesc, sDest, "third", "a.txt", "sub/b.txt")
        Dim sTo As String = ProgramHost.LocalFolder("j-backup-to3")
        Dim sBackups As New List(Of String)

        Restore("third", False, sTo, sBackups)
        ' TakeErrors is "" when no frmSendError report was caught, and the call also clears the
        ' list for the next test.
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("The restoration has been completed.", BackupHost.TakeMessages())
        Assert.Equal({"older", "third"}, sBackups)
        Assert.Equal("a.txt", File.ReadAllText(Path.Combine(sTo, "a.txt")))
        Assert.Equal("sub/b.txt", File.ReadAllText(Path.Combine(sTo, "sub", "b.txt")))
        ' Restoring "third" must bring only its own files, with the subfolder kept, and nothing
        ' from "older".
        Assert.False(File.Exists(Path.Combine(sTo, "x.txt")))
    End Sub

    <Fact>
    Public Sub RestoreOfABackupToTheRemoteSite()
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest4")
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site4")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site four", ProgramHost.LocalFolder("j-backup-prof4"), sRemote)
        BackupHost.NewBackup(sDesc, sDest, "fourth", "a.txt", "sub/b.txt")
        Dim sBackups As New List(Of String)

        Restore("fourth", True, Nothing, sBackups)
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("The restoration has been completed.", BackupHost.TakeMessages())
        ' RemoteFolder returns "/" plus the name, so this reads /tmp/ftptest/j-backup-site4/a.txt,
        ' the server's folder seen through the local disk.
        Assert.Equal("a.txt", File.ReadAllText(ProgramHost.FtpRoot & sRemote & "/a.txt"))
        Assert.Equal("sub/b.txt", File.ReadAllText(ProgramHost.FtpRoot & sRemote & "/sub/b.txt"))
    End Sub

    ' A backup kept on the server is first downloaded under the program's folder; a name in its
    ' record that leads out of the backup folder is not downloaded.
    <Fact>
    Public Sub RestoreOfABackupKeptOnTheServerStaysInsideItsFolder()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site7")
        ' x.txt sits one level above the backup folder "seventh", where the record's "../" entry
        ' would reach.
        BackupHost.RemoteFile(sRemote & "/seventh/a.txt", "alpha")
        BackupHost.RemoteFile(sRemote & "/x.txt", "outside")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site seven", ProgramHost.LocalFolder("j-backup-prof7"), sRemote)
        ProgramHost.UI(Sub()
                           Dim oRecord As New structBackupInfo
                           oRecord.szBackupLabel = "seventh"
                           oRecord.szProfileName = AFMProfileFunctions.modProfile.GetProfileNameForDesc(sDesc)
                           oRecord.szDestination = sRemote
                           oRecord.bRemoteBackup = True
                           oRecord.bFolder = True
                           oRecord.infoFiles.iNoOfFiles = 2
                           ' The sizes 5 and 7 are the lengths of "alpha" and "outside"; the
                           ' second entry climbs out of seventh through "..".
                           oRecord.infoFiles.arLstFileNames = New ArrayList From {"*" & sRemote & "/seventh/a.txt*5", "*" & sRemote & "/seventh/../x.txt*7"}
                           Dim oFile As New clsBackupFileHandling
                           ' The record is written on the UI thread and the file closed before the
                           ' wizard lists the backups.
                           oFile.writeBackupRecord(oRecord)
                           oFile.closeBackupFile()
                       End Sub)
        Dim sTo As String = ProgramHost.LocalFolder("j-backup-to7")

        Restore("seventh", False, sTo, New List(Of String))
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("The restoration has been completed.", BackupHost.TakeMessages())
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(sTo, "a.txt")))
        Assert.False(File.Exists(Path.Combine(sTo, "x.txt")))
        ' x.txt must appear neither in the destination nor beside the program in
        ' Application.StartupPath.
        Assert.False(File.Exists(Path.Combine(Application.StartupPath, "x.txt")))
    End Sub

    ' Cancel closes the wizard, restores nothing and shows no completion.
    <Fact>
    Public Sub TheRestoreWizardsCancelClosesIt()
        BackupHost.NewProfile("j-backup site eight", ProgramHost.LocalFolder("j-backup-prof8"), ProgramHost.RemoteFolder("j-backup-site8"))
        Dim oWizard As frmRestorationWizard = Nothing
        BackupHost.OpenFromSiteBackUp(True)
        ' The wizard is kept in oWizard so that its state can be read after it has closed.
        ProgramHost.WhenShown(Of frmRestorationWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                     oWizard = w
                                                                                     ' A single Next leaves the welcome page, so Cancel
                                                                                     ' is clicked on the backup choice.
                                                                                     w.btnRestoreNext.PerformClick()
                                                                                     w.btnRestoreCancel.PerformClick()
                                                                                 End Sub))
        BackupHost.Run(Sub() BackupHost.ClickToolbar(gfrm_main.tbBackup), 60)
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        ' An empty TakeMessages means no completion message was shown.
        Assert.Equal("", BackupHost.TakeMessages())
        ' Visible is read on the UI thread, which owns the wizard.
        Assert.False(ProgramHost.UI(Function() oWizard.Visible))
        Assert.False(oWizard.m_bCompleted)
    End Sub
End Class

