Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile

Public Class BackupTests
    ' Profile > Backup And Restore, Backup Wizard: the chosen remote file and folder (not the rest
    ' of the site) land under <destination>\<label>\, and the record is written.
    <Fact>
    Public Sub BackupOfChosenFilesAndFoldersFromTheProfileMenu()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site1")
        BackupHost.RemoteFile(sRemote & "/a.txt", "alpha")
        BackupHost.RemoteFile(sRemote & "/c.txt", "gamma")
        BackupHost.RemoteFile(sRemote & "/sub/b.txt", "beta")
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest1")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site one", ProgramHost.LocalFolder("j-backup-prof1"), sRemote)

        ProgramHost.WhenShown(Of frmSiteBackUp)(Sub(f) BackupHost.Later(f, Sub()
                                                                              f.btnBackup.PerformClick()
                                                                              f.Close()
                                                                          End Sub))
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()   ' welcome -> what to back up
                                                                                w.optSpecific.Checked = True
                                                                                w.btnNext.PerformClick()   ' -> the site's files
                                                                                For Each oItem As ListViewItem In w.lstRemote.Items
                                                                                    If oItem.Text = "a.txt" Or oItem.Text = "sub" Then
                                                                                        oItem.Selected = True
                                                                                        ProgramHost.CallPrivate(w, "lstRemote_Click", w.lstRemote, EventArgs.Empty)
                                                                                        w.btnSelectSource.PerformClick()
                                                                                        oItem.Selected = False
                                                                                    End If
                                                                                Next
                                                                                w.btnNext.PerformClick()   ' -> destination
                                                                                w.txtDestination.Text = sDest
                                                                                w.txtIdentifier.Text = "first"
                                                                                w.txtDescription.Text = "a and sub"
                                                                                w.btnNext.PerformClick()   ' -> summary
                                                                                w.btnNext.PerformClick()   ' Finish
                                                                            End Sub))
        BackupHost.Answer()
        BackupHost.Run(Sub() gfrm_main.mnuToolsBackup.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("The backup has been completed.", BackupHost.TakeMessages())
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(sDest, "first", "a.txt")))
        Assert.Equal("beta", File.ReadAllText(Path.Combine(sDest, "first", "sub", "b.txt")))
        Assert.False(File.Exists(Path.Combine(sDest, "first", "c.txt")))
    End Sub

    ' The wizard's checks: nothing chosen, no label, a destination that does not exist, a label that
    ' a backup has already; each shows its message and keeps the page.
    <Fact>
    Public Sub TheBackupWizardRefusesMissingItemsLabelAndDestinationAndATakenLabel()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site2")
        BackupHost.RemoteFile(sRemote & "/a.txt", "alpha")
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest2")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site two", ProgramHost.LocalFolder("j-backup-prof2"), sRemote)
        ProgramHost.UI(Sub()
                           Dim oRecord As New structBackupInfo
                           oRecord.szBackupLabel = "taken"
                           oRecord.szProfileName = GetProfileNameForDesc(sDesc)
                           oRecord.szDestination = sDest
                           Dim oFile As New clsBackupFileHandling
                           oFile.writeBackupRecord(oRecord)
                           oFile.closeBackupFile()
                       End Sub)
        Dim sPages As New List(Of String)

        ProgramHost.WhenShown(Of frmSiteBackUp)(Sub(f) BackupHost.Later(f, Sub()
                                                                              f.btnBackup.PerformClick()
                                                                              f.Close()
                                                                          End Sub))
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()
                                                                                w.optSpecific.Checked = True
                                                                                w.btnNext.PerformClick()
                                                                                w.btnNext.PerformClick()   ' nothing chosen
                                                                                sPages.Add(If(w.panelSelectSource.Visible, "source", "?"))
                                                                                w.btnBack.PerformClick()
                                                                                w.optWholeSite.Checked = True
                                                                                w.btnNext.PerformClick()   ' -> destination
                                                                                w.txtDestination.Text = sDest
                                                                                w.txtIdentifier.Text = " "
                                                                                w.btnNext.PerformClick()   ' no label
                                                                                w.txtIdentifier.Text = "new"
                                                                                w.txtDestination.Text = Path.Combine(sDest, "missing")
                                                                                w.btnNext.PerformClick()   ' no such folder
                                                                                w.txtDestination.Text = sDest
                                                                                w.txtIdentifier.Text = "Taken"
                                                                                w.btnNext.PerformClick()   ' taken label
                                                                                sPages.Add(If(w.panelSelectDestination.Visible, "destination", "?"))
                                                                                w.btnCancel.PerformClick()
                                                                            End Sub))
        For i As Integer = 1 To 4
            BackupHost.Answer()
        Next
        BackupHost.Run(Sub() BackupHost.ClickToolbar(gfrm_main.tbBackup))
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("Please select the remote files and folders to back up." & vbLf &
                     "Please enter a label for the backup." & vbLf &
                     "The folder " & Path.Combine(sDest, "missing") & " does not exist." & vbLf &
                     "A backup with the label ""Taken"" already exists. Please enter another label.", BackupHost.TakeMessages())
        Assert.Equal({"source", "destination"}, sPages)
        Assert.False(Directory.Exists(Path.Combine(sDest, "new")))
    End Sub
End Class
