' These tests drive the program's backup features end to end through its own forms: the backup
' wizard, profile deletion and the limit dialog for unregistered copies. Each test first builds
' remote files and a profile with the BackupHost and ProgramHost helpers. It registers a WhenShown
' callback that clicks through the form by way of BackupHost.Later. It then calls
' BackupHost.Answer once for each message box it expects, starts the command with Run and waits
' with WaitAnswered. Finally it checks that no errors were collected and inspects the messages,
' the copied files and the backup records, read on the UI thread through clsBackupFileHandling,
' which is closed again each time.
Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile

Public Class BackupTests
    ' Profile > Backup And Restore, Backup Wizard: the chosen remote file and folder (not the rest
    ' of the site) land under <destination>\<label>\, and the record is written.
    <Fact>
    Public Sub BackupOfChosenFilesAndFoldersFromTheProfileMenu()
        ' The site holds three files, but only a.txt and the folder sub get chosen, so c.txt is
        ' left to prove that nothing beyond the choice is copied.
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site1")
        BackupHost.RemoteFile(sRemote & "/a.txt", "alpha")
        BackupHost.RemoteFile(sRemote & "/c.txt", "gamma")
        BackupHost.RemoteFile(sRemote & "/sub/b.txt", "beta")
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest1")
        ' NewProfile returns the profile's description; GetProfileNameForDesc maps it to the
        ' profile name that the backup record stores, as checked below.
        Dim sDesc As String = BackupHost.NewProfile("j-backup site one", ProgramHost.LocalFolder("j-backup-prof1"), sRemote)

        BackupHost.OpenFromSiteBackUp()
        ' The whole page walk sits in the callback handed to Later for the shown wizard, and it is
        ' registered before Run, so it is in place when the menu command opens the wizard.
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()   ' welcome -> what to back up
                                                                                w.optSpecific.Checked = True
                                                                                w.btnNext.PerformClick()   ' -> the site's files
                                                                                ' Setting Selected raises no Click, so the Click
                                                                                ' handler is invoked directly before btnSelectSource
                                                                                ' adds the item. Each item is deselected again so
                                                                                ' that the next pick adds only that item.
                                                                                For Each oItem As ListViewItem In w.lstRemote.Items
                                                                                    ' Matches the file a.txt and the folder sub; c.txt
                                                                                    ' never passes this test.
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
                                                                                Desktop.XDoTool("windowfocus --sync " & w.Handle.ToString())   ' the wizard has the focus, as the user's click gives it
                                                                                w.btnNext.PerformClick()   ' Finish
                                                                            End Sub))
        ' One answer for the single completion message read at the end.
        BackupHost.Answer()
        BackupHost.Run(Sub() gfrm_main.mnuToolsBackup.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        ' The progress form must be gone once the backup finishes.
        Assert.Empty(ProgramHost.UI(Function() Application.OpenForms.OfType(Of frmBackupProgress)().ToList()))
        Assert.Equal("The backup has been completed.", BackupHost.TakeMessages())
        ' Files land under the destination in a folder named after the label "first", keeping
        ' their remote layout: sub/b.txt becomes first\sub\b.txt.
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(sDest, "first", "a.txt")))
        Assert.Equal("beta", File.ReadAllText(Path.Combine(sDest, "first", "sub", "b.txt")))
        Assert.False(File.Exists(Path.Combine(sDest, "first", "c.txt")))
        ' The record is looked up by its label on the UI thread and the file is closed before
        ' returning, as every record access in these tests does.
        Dim oRecord As structBackupInfo = ProgramHost.UI(Function()
                                                             Dim oFile As New clsBackupFileHandling
                                                             Dim oRead As structBackupInfo = oFile.getBackupInformation("first")
                                                             oFile.closeBackupFile()
                                                             Return oRead
                                                         End Function)
        Assert.Equal(GetProfileNameForDesc(sDesc), oRecord.szProfileName)
        Assert.Equal("a and sub", oRecord.szDescription)
        Assert.Equal(sDest, oRecord.szDestination)
        ' The count is 2, which matches the two items chosen (a.txt and sub) and also the two
        ' files copied (a.txt and sub/b.txt); c.txt adds nothing either way.
        Assert.Equal(2, oRecord.infoFiles.iNoOfFiles)
    End Sub

    ' The wizard's checks: nothing chosen, no label, a destination that does not exist, a label that
    ' a backup has already; each shows its message and keeps the page.
    <Fact>
    Public Sub TheBackupWizardRefusesMissingItemsLabelAndDestinationAndATakenLabel()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site2")
        BackupHost.RemoteFile(sRemote & "/a.txt", "alpha")
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest2")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site two", ProgramHost.LocalFolder("j-backup-prof2"), sRemote)
        ' A record with the label "taken" is written for this profile beforehand, so that the
        ' wizard's label check has an existing backup to collide with.
        ProgramHost.UI(Sub()
                           Dim oRecord As New structBackupInfo
                           oRecord.szBackupLabel = "taken"
                           oRecord.szProfileName = GetProfileNameForDesc(sDesc)
                           oRecord.szDestination = sDest
                           Dim oFile As New clsBackupFileHandling
                           oFile.writeBackupRecord(oRecord)
                           oFile.closeBackupFile()
                       End Sub)
        ' Records which panel is visible after each refused Next: first "source", then
        ' "destination".
        Dim sPages As New List(Of String)

        BackupHost.OpenFromSiteBackUp()
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()
                                                                                w.optSpecific.Checked = True
                                                                                w.btnNext.PerformClick()
                                                                                ' Next with nothing chosen is refused with the first
                                                                                ' message and stays on the source page.
                                                                                w.btnNext.PerformClick()   ' nothing chosen
                                                                                sPages.Add(If(w.panelSelectSource.Visible, "source", "?"))
                                                                                ' Going back and picking the whole site skips the
                                                                                ' choice page, so the next Next reaches the
                                                                                ' destination page.
                                                                                w.btnBack.PerformClick()
                                                                                w.optWholeSite.Checked = True
                                                                                w.btnNext.PerformClick()   ' -> destination
                                                                                w.txtDestination.Text = sDest
                                                                                ' A label of a single space must count as no label,
                                                                                ' since the second expected message is "Please enter
                                                                                ' a label".
                                                                                w.txtIdentifier.Text = " "
                                                                                w.btnNext.PerformClick()   ' no label
                                                                                w.txtIdentifier.Text = "new"
                                                                                ' The label is now acceptable but the folder is
                                                                                ' missing, so the third message names the full
                                                                                ' missing path.
                                                                                w.txtDestination.Text = Path.Combine(sDest, "missing")
                                                                                w.btnNext.PerformClick()   ' no such folder
                                                                                w.txtDestination.Text = sDest
                                                                                ' "Taken" differs only in case from the stored
                                                                                ' "taken", yet the refusal is expected, so labels
                                                                                ' must match regardless of case.
                                                                                w.txtIdentifier.Text = "Taken"
                                                                                w.btnNext.PerformClick()   ' taken label
                                                                                sPages.Add(If(w.panelSelectDestination.Visible, "destination", "?"))
                                                                                w.btnCancel.PerformClick()
                                                                            End Sub))
        ' Four answers, one for each refusal message, in the order the steps above raise them.
        For i As Integer = 1 To 4
            BackupHost.Answer()
        Next
        ' Starts the wizard from the toolbar button instead of the Tools menu.
        BackupHost.Run(Sub() BackupHost.ClickToolbar(gfrm_main.tbBackup))
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        ' The messages arrive joined by vbLf, in the order they were shown.
        Assert.Equal("Please select the remote files and folders to back up." & vbLf &
                     "Please enter a label for the backup." & vbLf &
                     "The folder " & Path.Combine(sDest, "missing") & " does not exist." & vbLf &
                     "A backup with the label ""Taken"" already exists. Please enter another label.", BackupHost.TakeMessages())
        Assert.Equal({"source", "destination"}, sPages)
        ' No folder was made for the label "new": the refusals and the Cancel leave the
        ' destination untouched.
        Assert.False(Directory.Exists(Path.Combine(sDest, "new")))
    End Sub

    ' This version has no list of backups in frmSiteBackUp to delete one from: the records of a
    ' profile go when the profile is deleted (Profile > Delete Profile), and the others stay.
    <Fact>
    Public Sub DeletingAProfileDeletesItsBackupRecordsOnly()
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest5")
        Dim sOther As String = BackupHost.NewProfile("j-backup site kept", ProgramHost.LocalFolder("j-backup-prof5a"), ProgramHost.RemoteFolder("j-backup-site5a"))
        ' Two profiles get backup records: one label for the profile that stays and two for the
        ' one to be deleted.
        BackupHost.NewBackup(sOther, sDest, "kept", "a.txt")
        Dim sDesc As String = BackupHost.NewProfile("j-backup site gone", ProgramHost.LocalFolder("j-backup-prof5b"), ProgramHost.RemoteFolder("j-backup-site5b"))
        BackupHost.NewBackup(sDesc, sDest, "gone1", "a.txt")
        BackupHost.NewBackup(sDesc, sDest, "gone2", "a.txt")

        ' One answer for the confirmation question checked below. The test expects the records of
        ' "gone", so it relies on the last profile made being the selected one.
        BackupHost.Answer()
        BackupHost.Run(Sub() gfrm_main.mnuEditProfDel.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("Do you want to delete the selected profile?", BackupHost.TakeMessages())
        Dim sLabels As List(Of String) = ProgramHost.UI(Function()
                                                            Dim oFile As New clsBackupFileHandling
                                                            Dim oLabels As New List(Of String)
                                                            ' Records are read one after another until one comes
                                                            ' back with no label, which the loop takes as the
                                                            ' end of the file.
                                                            Do
                                                                Dim oRecord As structBackupInfo = oFile.readBackupRecord()
                                                                If oRecord.szBackupLabel Is Nothing Then Exit Do
                                                                oLabels.Add(oRecord.szBackupLabel)
                                                            Loop
                                                            oFile.closeBackupFile()
                                                            Return oLabels
                                                        End Function)
        ' Only the other profile's label survives; both labels of the deleted profile are gone.
        Assert.Contains("kept", sLabels)
        Assert.DoesNotContain("gone1", sLabels)
        Assert.DoesNotContain("gone2", sLabels)
    End Sub

    ' The unregistered copy allows one automated profile: a second one (here a duplicate) shows the
    ' limit dialog, whose Register Now leaves the copy unregistered, and no profile is added.
    <Fact>
    Public Sub TheUnregisteredCopyShowsTheLimitDialogForASecondAutomatedProfile()
        ' Makes the one automated profile that an unregistered copy allows, so duplicating it
        ' would make a second.
        BackupHost.NewProfile("j-backup site six", ProgramHost.LocalFolder("j-backup-prof6"), ProgramHost.RemoteFolder("j-backup-site6"))
        ' The node count, taken including all subtrees, is compared after the attempt to show that
        ' no profile was added.
        Dim iProfiles As Integer = ProgramHost.UI(Function() gfrm_main.trvProfiles.GetNodeCount(True))
        Dim bLimitText As Boolean
        ' Label5's visibility is taken as the sign that the limit text showed. Register is clicked
        ' first, then Continue closes the dialog.
        ProgramHost.WhenShown(Of frmBackUpExceed)(Sub(f) BackupHost.Later(f, Sub()
                                                                                bLimitText = f.Label5.Visible
                                                                                f.btnRegister.PerformClick()
                                                                                f.btnContinue.PerformClick()
                                                                            End Sub))
        BackupHost.Run(Sub() gfrm_main.Mnuduplicateprofile.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.True(bLimitText)
        ' The title still says UNREGISTERED, so Register Now did not register the copy.
        Assert.Equal("Auto FTP Manager - UNREGISTERED", ProgramHost.UI(Function() gfrm_main.Text))
        Assert.Equal(iProfiles, ProgramHost.UI(Function() gfrm_main.trvProfiles.GetNodeCount(True)))
    End Sub

    ' A server that refuses the log-on: the message says so, the wizard closes, and no backup
    ' folder or record is left.
    <Fact>
    Public Sub ABackupThatCannotLogOnSaysSoAndLeavesNothing()
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest9")
        ' Per the test's heading, the extra "wrong" argument makes the server refuse the log-on.
        BackupHost.NewProfile("j-backup site nine", ProgramHost.LocalFolder("j-backup-prof9"), ProgramHost.RemoteFolder("j-backup-site9"), "wrong")
        BackupHost.OpenFromSiteBackUp()
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()
                                                                                ' No option is set here, yet the second Next reaches
                                                                                ' the destination page without any file choice.
                                                                                w.btnNext.PerformClick()
                                                                                w.txtDestination.Text = sDest
                                                                                w.txtIdentifier.Text = "ninth"
                                                                                w.btnNext.PerformClick()
                                                                                w.btnNext.PerformClick()   ' Finish
                                                                            End Sub))
        ' One answer for the connection failure message.
        BackupHost.Answer()
        BackupHost.Run(Sub() gfrm_main.mnuToolsBackup.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.StartsWith("Could not connect to the FTP server:", BackupHost.TakeMessages())
        ' The destination stays empty: no folder was created for the label "ninth".
        Assert.Empty(Directory.GetFileSystemEntries(sDest))
        Assert.False(ProgramHost.UI(Function()
                                        Dim oFile As New clsBackupFileHandling
                                        ' checkForExistance must not find "ninth", so no record
                                        ' was written for the failed backup.
                                        Dim bFound As Boolean = oFile.checkForExistance("ninth")
                                        oFile.closeBackupFile()
                                        Return bFound
                                    End Function))
    End Sub

    ' Leaving a folder through the folder box: a visited sub-folder's rows keep the check of its own
    ' row (here checked), not that of a later row (here an unchecked file).
    <Fact>
    Public Sub TheFolderBoxKeepsTheCheckOfAVisitedSubFolder()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site10")
        BackupHost.RemoteFile(sRemote & "/a/f.txt", "f")
        BackupHost.RemoteFile(sRemote & "/z.txt", "z")
        BackupHost.NewProfile("j-backup site ten", ProgramHost.LocalFolder("j-backup-prof10"), sRemote)
        ' Starts at -1 so that an unset value fails the check for 1 below.
        Dim iState As Integer = -1
        Dim bUsable As Boolean
        BackupHost.OpenFromSiteBackUp()
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()
                                                                                w.optSpecific.Checked = True
                                                                                w.btnNext.PerformClick()   ' -> the site's files
                                                                                ' Double-clicking "a" enters it and Up comes back,
                                                                                ' so "a" has been visited before it is checked.
                                                                                w.lstRemote.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "a").Selected = True
                                                                                ProgramHost.CallPrivate(w, "lstRemote_DoubleClick", w.lstRemote, EventArgs.Empty)   ' into a
                                                                                w.btnUpRemote.PerformClick()
                                                                                ' Looks the row up again, since leaving and
                                                                                ' re-entering the folder refills the list.
                                                                                w.lstRemote.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "a").Selected = True
                                                                                ProgramHost.CallPrivate(w, "lstRemote_Click", w.lstRemote, EventArgs.Empty)
                                                                                w.btnSelectSource.PerformClick()   ' a checked, z.txt not
                                                                                ' Jumps back into "a" through the folder box. Its
                                                                                ' first row, f.txt, should show state 1, taken from
                                                                                ' a's checked row and not from the unchecked z.txt.
                                                                                w.comboRemote.SelectedItem = sRemote & "/a"
                                                                                iState = w.lstRemote.Items(0).StateImageIndex
                                                                                ' A folder that the server no longer has is refused,
                                                                                ' and the folder box stays usable.
                                                                                w.comboRemote.SelectedItem = sRemote
                                                                                ' Deletes "a" directly under the FTP root on disk,
                                                                                ' so that choosing it again in the box makes the
                                                                                ' server reply with 550.
                                                                                Directory.Delete(ProgramHost.FtpRoot & sRemote & "/a", True)
                                                                                w.comboRemote.SelectedItem = sRemote & "/a"
                                                                                ' Usable means the box is enabled and the wait label
                                                                                ' is hidden again after the refusal.
                                                                                bUsable = w.comboRemote.Enabled AndAlso Not w.lblWait.Visible
                                                                                w.btnCancel.PerformClick()
                                                                            End Sub))
        ' One answer for the server's refusal, whose message must contain "550".
        BackupHost.Answer()
        BackupHost.Run(Sub() BackupHost.ClickToolbar(gfrm_main.tbBackup))
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal(1, iState)
        Assert.Contains("550", BackupHost.TakeMessages())
        Assert.True(bUsable)
    End Sub

    ' Checking a folder by its box keeps a chosen file whose name begins with the folder's name.
    <Fact>
    Public Sub CheckingAFolderKeepsAChosenFileWhoseNameBeginsWithIt()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-backup-site11")
        ' The folder "ab" and the file "abc.txt" share the prefix "ab", which this test turns on.
        BackupHost.RemoteFile(sRemote & "/ab/x.txt", "x")
        BackupHost.RemoteFile(sRemote & "/abc.txt", "abc")
        Dim sDest As String = ProgramHost.LocalFolder("j-backup-dest11")
        BackupHost.NewProfile("j-backup site eleven", ProgramHost.LocalFolder("j-backup-prof11"), sRemote)
        BackupHost.OpenFromSiteBackUp()
        ProgramHost.WhenShown(Of frmBackupWizard)(Sub(w) BackupHost.Later(w, Sub()
                                                                                w.btnNext.PerformClick()
                                                                                w.optSpecific.Checked = True
                                                                                w.btnNext.PerformClick()   ' -> the site's files
                                                                                w.lstRemote.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "abc.txt").Selected = True
                                                                                ProgramHost.CallPrivate(w, "lstRemote_Click", w.lstRemote, EventArgs.Empty)
                                                                                w.btnSelectSource.PerformClick()   ' abc.txt chosen
                                                                                Dim oFolder As ListViewItem = w.lstRemote.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "ab")
                                                                                ' A left click 5 pixels right of and 2 pixels below
                                                                                ' the row's top-left corner lands on its box, so the
                                                                                ' MouseDown and MouseUp handlers check the folder.
                                                                                Dim oClick As New MouseEventArgs(MouseButtons.Left, 1, oFolder.Bounds.Left + 5, oFolder.Bounds.Top + 2, 0)
                                                                                ProgramHost.CallPrivate(w, "lstRemote_MouseDown", w.lstRemote, oClick)
                                                                                ProgramHost.CallPrivate(w, "lstRemote_MouseUp", w.lstRemote, oClick)   ' ab checked by its box
                                                                                w.btnNext.PerformClick()   ' -> destination
                                                                                w.txtDestination.Text = sDest
                                                                                w.txtIdentifier.Text = "prefix"
                                                                                w.txtDescription.Text = "ab and abc.txt"
                                                                                w.btnNext.PerformClick()   ' -> summary
                                                                                Desktop.XDoTool("windowfocus --sync " & w.Handle.ToString())
                                                                                w.btnNext.PerformClick()   ' Finish
                                                                            End Sub))
        BackupHost.Answer()
        BackupHost.Run(Sub() gfrm_main.mnuToolsBackup.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("", ProgramHost.TakeErrors())
        Assert.Equal("The backup has been completed.", BackupHost.TakeMessages())
        ' Both are copied: checking the folder ab kept abc.txt in the choice, although its name
        ' begins with "ab".
        Assert.Equal("x", File.ReadAllText(Path.Combine(sDest, "prefix", "ab", "x.txt")))
        Assert.Equal("abc", File.ReadAllText(Path.Combine(sDest, "prefix", "abc.txt")))
    End Sub
End Class
