' Checks how an automated transfer decides what to do with each file, using a separate SyncSite
' per test as a profile with its own local and remote folders. A test writes files on each side
' and sets profile fields. It then either scans for the planned queue, or saves the profile and
' starts Synchronize from the toolbar. Rows turns a queue into sorted "file|reason|action" strings
' so plans compare as plain lists. Transfer runs the queue and returns the status text, after
' which files are read back from both sides.
Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile

' The rules that an automated transfer follows: the profile's action table, its ignore
' and include lists, its time zone offset and the unregistered copy's limits; each through a
' transfer started from the main window's toolbar.
Public Class SyncRuleTests

    ' The queue's rows as "file|reason|action" with the file relative to its side's folder.
    Private Shared Function Rows(ByVal oSite As SyncSite, ByVal oQueue As List(Of String())) As List(Of String)
        ' The local folder may use forward slashes, so it is converted to backslashes with a
        ' trailing one before being stripped.
        Dim sLocal As String = oSite.Local.Replace("/", "\") & "\"
        ' Each file loses the local folder in either slash form and the remote path with its
        ' slash; with Local "C:\s", "C:\s\keep.txt" becomes "keep.txt", while remote subfolders
        ' stay as in "rfolder/in.txt". Sorting removes any dependence on queue order.
        Return oQueue.Select(Function(r) r(0).Replace(sLocal, "").Replace(oSite.Local & "/", "").Replace(oSite.RemotePath & "/", "") & "|" & r(1) & "|" & r(2)).OrderBy(Function(r) r).ToList()
    End Function

    <Fact>
    Public Sub SizeRuleReplacesTheSmallerCopyAndLeavesEqualSizesAlone()
        Dim oSite As New SyncSite("size")
        ' Under the SIZE rule the rows give size, not age, as the reason; with these side codes
        ' the larger copy replaces the smaller.
        oSite.Profile.m_actionrule = eActionRules.SIZE
        oSite.Profile.m_ilsize = 1
        oSite.Profile.m_irsize = 3
        oSite.LocalFile("localbig.txt", "larger local copy", 3)
        oSite.RemoteFile("localbig.txt", "remote")
        oSite.LocalFile("remotebig.txt", "local")
        oSite.RemoteFile("remotebig.txt", "larger remote copy", 3)
        ' "aaaa" and "bbbb" are both four characters, so equal sizes keep this file out of the
        ' queue even though the contents differ.
        oSite.LocalFile("samesize.txt", "aaaa", 3)
        oSite.RemoteFile("samesize.txt", "bbbb")

        Assert.Equal({"localbig.txt|File found, Local file is larger than remote file|Upload",
                      "remotebig.txt|File found, Remote file is larger than Local file|Download"}, Rows(oSite, oSite.Scan()))
        ' The trailing space is part of the status text that Transfer returns.
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Equal("larger local copy", oSite.RemoteText("localbig.txt"))
        Assert.Equal("larger remote copy", oSite.LocalText("remotebig.txt"))
        Assert.Equal("aaaa", oSite.LocalText("samesize.txt"))
        Assert.Equal("bbbb", oSite.RemoteText("samesize.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub FilesOnOneSideOnlyAreDeletedThereWhenTheRulesSaySo()
        Dim oSite As New SyncSite("delete")
        ' With these codes, a file that exists only on one side is deleted there, as the rows
        ' below expect.
        oSite.Profile.m_iRfnp = 5
        oSite.Profile.m_iLfnp = 7
        oSite.LocalFile("lonely.txt", "local only")
        oSite.LocalFile("lfolder/in.txt", "local folder")
        oSite.RemoteFile("alone.txt", "remote only")
        oSite.RemoteFile("rfolder/in.txt", "remote folder")
        ' Same content and the same time argument on both sides, so this file is neither queued
        ' nor deleted.
        oSite.LocalFile("both.txt", "both", 2)
        oSite.RemoteFile("both.txt", "both", 2)

        Dim oRows As List(Of String) = Rows(oSite, oSite.Scan())
        Assert.Contains("lonely.txt|File not found on Remote|Delete local file", oRows)
        Assert.Contains("alone.txt|File not found on Local|Delete remote file", oRows)
        Assert.Contains("rfolder/in.txt|File not found on Local|Delete remote file", oRows)
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Null(oSite.LocalText("lonely.txt"))
        Assert.Null(oSite.RemoteText("alone.txt"))
        ' The deleted files must not have been copied across first, so each is checked as absent
        ' on the other side too.
        Assert.Null(oSite.RemoteText("lonely.txt"))
        Assert.Null(oSite.LocalText("alone.txt"))
        ' The folders that held only such files go with them.
        Assert.False(Directory.Exists(Path.Combine(oSite.Local, "lfolder")))
        Assert.False(Directory.Exists(Path.Combine(oSite.Remote, "rfolder")))
        ' The other side is checked as well, so neither folder was created across.
        Assert.False(Directory.Exists(Path.Combine(oSite.Remote, "lfolder")))
        Assert.False(Directory.Exists(Path.Combine(oSite.Local, "rfolder")))
        Assert.Equal("both", oSite.LocalText("both.txt"))
        Assert.Equal("both", oSite.RemoteText("both.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub UploadAndDeleteAndDownloadAndDeleteMoveTheFilesOnlyOnOneSide()
        Dim oSite As New SyncSite("move")
        ' With these codes a one-side file moves: it is copied across and then deleted from its
        ' source.
        oSite.Profile.m_iRfnp = 18
        oSite.Profile.m_iLfnp = 17
        oSite.LocalFile("moveup.txt", "to the server")
        oSite.RemoteFile("movedown.txt", "to this machine")

        Assert.Equal({"movedown.txt|File not found on Local|Download and delete remote file",
                      "moveup.txt|File not found on Remote|Upload and delete local file"}, Rows(oSite, oSite.Scan()))
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Equal("to the server", oSite.RemoteText("moveup.txt"))
        Assert.Null(oSite.LocalText("moveup.txt"))
        Assert.Equal("to this machine", oSite.LocalText("movedown.txt"))
        Assert.Null(oSite.RemoteText("movedown.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub IgnoreListKeepsItsFilesAndExtensionsOutOfTheTransfer()
        Dim oSite As New SyncSite("ignore")
        oSite.LocalFile("secret.txt", "local, ignored")
        oSite.LocalFile("keep.txt", "local")
        oSite.LocalFile("scratch.tmp", "local, ignored by extension")
        oSite.RemoteFile("private.txt", "remote, ignored")
        oSite.RemoteFile("fetch.txt", "remote")
        oSite.RemoteFile("cache.tmp", "remote, ignored by extension")
        ' A file entry names the full path on its own side, with backslashes under the local
        ' folder and a slash under the remote path.
        oSite.Profile.m_oIgnoreList.Add(SyncSite.ListEntry("secret.txt", IgnoreType.FILE, oSite.Local & "\secret.txt", True))
        oSite.Profile.m_oIgnoreList.Add(SyncSite.ListEntry("private.txt", IgnoreType.FILE, oSite.RemotePath & "/private.txt", False))
        ' The extension entry applies to both sides, so scratch.tmp and cache.tmp both stay out.
        oSite.Profile.m_oIgnoreList.Add(SyncSite.ListEntry(".tmp", IgnoreType.EXTENSION, "TMP File", True))

        ' Only the two files that no entry matches remain, each queued for copying to the side
        ' that lacks it.
        Assert.Equal({"fetch.txt|File not found on Local|Download", "keep.txt|File not found on Remote|Upload"}, Rows(oSite, oSite.Scan()))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub IncludeListOfExtensionsTransfersOnlyThoseAndTheFilesNamedInIt()
        Dim oSite As New SyncSite("include")
        oSite.LocalFile("page.htm", "local")
        oSite.LocalFile("notes.txt", "local, not included")
        oSite.LocalFile("named.txt", "local, named in the list")
        oSite.RemoteFile("index.htm", "remote")
        oSite.RemoteFile("readme.txt", "remote, not included")
        oSite.Profile.m_oIncludeList.Add(SyncSite.ListEntry(".htm", IgnoreType.EXTENSION, "HTML Document", True))
        oSite.Profile.m_oIncludeList.Add(SyncSite.ListEntry("named.txt", IgnoreType.FILE, oSite.Local & "\named.txt", True))

        Dim oRows As List(Of String) = Rows(oSite, oSite.Scan())
        Assert.Contains("page.htm|File not found on Remote|Upload", oRows)
        Assert.Contains("index.htm|File not found on Local|Download", oRows)
        Assert.Contains("named.txt|File not found on Remote|Upload", oRows)
        ' Files matched by neither entry must be absent, whatever reason the scan would otherwise
        ' have given them.
        Assert.DoesNotContain(oRows, Function(r) r.StartsWith("notes.txt") OrElse r.StartsWith("readme.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub TimeZoneOffsetOfTheProfileIsAllowedForWhenComparingTimes()
        Dim oSite As New SyncSite("timezone")
        ' The server's clock runs two hours ahead: its copy written at the same moment reads two
        ' hours later.
        oSite.LocalFile("same.txt", "same", 1)
        ' 2/24 is two hours of a day, exactly the 120-minute offset set below, so same.txt counts
        ' as unchanged and is not queued.
        oSite.RemoteFile("same.txt", "same", 1 - 2 / 24)
        oSite.LocalFile("older.txt", "older here", 1)
        ' Three hours is one more than the offset, so after allowing for it the remote copy is
        ' still an hour newer and is downloaded.
        oSite.RemoteFile("older.txt", "newer there", 1 - 3 / 24)
        oSite.Profile.m_bChangeModificationTimeAfterUpload = True
        oSite.Profile.m_iTimeZonetype = TimeZonetype.User
        oSite.Profile.m_iTimeZoneDifference = 120

        Assert.Equal({"older.txt|File found, Remote file is newer than Local file|Download"}, Rows(oSite, oSite.Scan()))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Answers the per-item question of the transfer (frmCustomMsgbox, shown by the transfer's
    ' thread, one window asked again for each item) about the given item.
    Private Shared Sub AnswerItem(ByVal sItem As String, ByVal bYes As Boolean)
        ' WaitUntil retries this search until a matching question has been answered, and fails
        ' with the item's name if none appears.
        SyncSite.WaitUntil(Function() ProgramHost.UI(Function()
                                                         For Each oForm As Form In Application.OpenForms
                                                             Dim oAsk As frmCustomMsgbox = TryCast(oForm, frmCustomMsgbox)
                                                             ' Matching on lblItem makes sure the answer goes to
                                                             ' the question about this item and no other.
                                                             If oAsk IsNot Nothing AndAlso oAsk.Visible AndAlso oAsk.lblItem.Text = sItem Then
                                                                 DirectCast(If(bYes, oAsk.btnYes, oAsk.btnNo), Button).PerformClick()
                                                                 Return True
                                                             End If
                                                         Next
                                                         Return False
                                                     End Function), "Not asked about " & sItem)
    End Sub

    <Fact>
    Public Sub ReplaceWithConfirmationAsksForEachFileAndLeavesOutTheRefusedOnes()
        Dim oSite As New SyncSite("confirm")
        ' Code 2 of the action table: replace the older remote copy once the user agrees (a
        ' profile record can hold it; the profile forms offer the codes that do not ask).
        oSite.Profile.m_iLfNewer = 2
        ' A local time argument of 0 against a remote one of 3 makes the local copy the newer, the
        ' case that m_iLfNewer covers.
        oSite.LocalFile("first.txt", "local newer", 0)
        oSite.RemoteFile("first.txt", "remote older", 3)
        oSite.LocalFile("second.txt", "local newer", 0)
        oSite.RemoteFile("second.txt", "remote older", 3)
        ' The profile is saved before the toolbar click, so the run started there uses these
        ' settings.
        oSite.Save()

        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        ' The first item is refused and the second accepted, in the order the transfer asks about
        ' them.
        AnswerItem(oSite.RemotePath & "/first.txt", False)
        AnswerItem(oSite.RemotePath & "/second.txt", True)
        oSite.WaitEnded()
        ' Once the run ends, only the accepted file is left in the queue.
        Assert.Equal({"second.txt|File found, Remote file is older than Local file|Upload"}, Rows(oSite, oSite.Queue()))
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Equal("remote older", oSite.RemoteText("first.txt"))
        Assert.Equal("local newer", oSite.RemoteText("second.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub UnregisteredCopyRunsTheFirstAutomatedTransferProfileOnly()
        Dim oSecond As New SyncSite("second")
        oSecond.LocalFile("waits.txt", "not sent")
        ' Both profiles are saved, but the second one is selected before Synchronize is clicked.
        oSecond.Save()
        Dim oFirst As New SyncSite("first")
        oFirst.Save()

        ' The second profile of the pane is chosen: Synchronize does nothing for it.
        ProgramHost.UI(Sub() ModuleMain.gfrm_main.trvProfiles.SelectedNode = ModuleMain.gfrm_main.trvProfiles.Nodes(1).Nodes(1))
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        ' No tab, no running profile and no upload together show that the transfer never started
        ' for this profile.
        Assert.Empty(oSecond.Tabs())
        Assert.False(ProgramHost.UI(Function() ModuleMain.gfrm_main.objMainSynchThread.isProfileOpearting(oSecond.ProfileName)))
        Assert.Null(oSecond.RemoteText("waits.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub AProfileOnTheFolderOfALaterRunningProfileIsTakenAsConflicting()
        ' Running: one on a remote folder whose name only begins like the new one's, then one on
        ' the new one's remote folder.
        Dim oNameBegins As New SyncSite("pre")
        oNameBegins.Save()
        Dim oNew As New SyncSite("prefix")
        Dim oSameFolder As New SyncSite("samefolder")
        ' This profile shares the new profile's remote folder, while "pre" only has a folder name
        ' that begins the same way.
        oSameFolder.Profile.m_sRemoteFolder = oNew.RemotePath
        oSameFolder.Save()
        oNew.Save()
        ' The running profiles are set directly, with the prefix-only one first, so the check has
        ' to look past it to the later entry.
        ProgramHost.UI(Sub() frmMain.arUdtSynch = {New udtSynch With {.szSynchProfile = oNameBegins.ProfileName}, New udtSynch With {.szSynchProfile = oSameFolder.ProfileName}})
        Try
            Assert.True(ProgramHost.UI(Function() ModuleMain.gfrm_main.objMainSynchThread.checkConflictingProfile(oNew.ProfileName)))
        Finally
            ' The list is cleared in Finally so no later test sees these profiles as running.
            ProgramHost.UI(Sub() frmMain.arUdtSynch = Nothing)
        End Try
    End Sub
End Class
