Imports System.IO
Imports AutoFTPManager
Imports H = FileManagerHost

' The file manager (cFMControls in a tab of the main window, CSocksFTPEngine and cDownLoader behind
' it), each job from the main window's toolbar, menus and the file manager's own handlers, against
' the test FTP server.
Public Class FileManagerTests

    <Fact>
    Public Sub OpeningTheFileManagerListsBothFolders()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("open", sLocal, sRemote)
        Try
            Assert.Equal({"lsub", "a.txt", "b.txt"}, H.Sorted(H.LocalList(oFM)))
            Assert.Equal({"rsub", "r.txt", "s.txt"}, H.Sorted(H.RemoteList(oFM)))
            Assert.Equal(sLocal, H.ComboText(oFM, "cmbLocal"))
            Assert.Equal("/j-filemgr-open", H.ComboText(oFM, "cmbRemote"))
            ' Each row of the local address drop-down shows its own folder.
            Dim iRows As Integer = ProgramHost.UI(Function() DirectCast(H.Field(oFM, "cmbLocal"), ComboBox).Items.Count)
            Assert.Equal(iRows, Enumerable.Range(0, iRows).Select(Function(i) H.LocalComboRow(oFM, i)).Distinct().Count())
            Dim sRow As String = ProgramHost.UI(Function()
                                                    Dim oItem As ListViewItem = H.RemoteList(oFM).Items(1)
                                                    Return oItem.SubItems(1).Text & "|" & oItem.SubItems(4).Text.Substring(0, 1) & "|" & (oItem.ImageIndex >= 0)
                                                End Function)
            Assert.Equal("8|-|True", sRow)
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub FoldersAreEnteredWithEnterAndLeftWithBackForwardAndUp()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("browse", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            H.SelectItems(oFM, oLocal, "lsub")
            H.Key(oFM, oLocal, Keys.Enter)
            Assert.Equal({"c.txt"}, H.Names(oLocal))
            Assert.Equal(Path.Combine(sLocal, "lsub"), H.ComboText(oFM, "cmbLocal").Replace("\", "/"))
            H.ToolBar("tbBack")
            Assert.Equal({"lsub", "a.txt", "b.txt"}, H.Sorted(oLocal))
            H.ToolBar("tbForward")
            Assert.Equal({"c.txt"}, H.Names(oLocal))
            H.ToolBar("tbOneLevelUp")
            Assert.Equal({"lsub", "a.txt", "b.txt"}, H.Sorted(oLocal))

            H.SelectItems(oFM, oRemote, "rsub")
            H.Key(oFM, oRemote, Keys.Enter)
            Assert.Equal({"t.txt"}, H.Names(oRemote))
            Assert.Equal("/j-filemgr-browse/rsub", H.ComboText(oFM, "cmbRemote"))
            H.Menu(gfrm_main, "mnuViewGoBack")
            Assert.Equal({"rsub", "r.txt", "s.txt"}, H.Sorted(oRemote))
            H.Menu(gfrm_main, "mnuViewGoForward")
            Assert.Equal({"t.txt"}, H.Names(oRemote))
            H.Menu(gfrm_main, "mnuViewGoOneLevelUp")
            Assert.Equal({"rsub", "r.txt", "s.txt"}, H.Sorted(oRemote))

            ' Refresh shows what changed on either side.
            File.WriteAllText(Path.Combine(sRemote, "new.txt"), "n")
            H.ToolBar("tbRefresh")
            Assert.Contains("new.txt", H.Names(oRemote))
            File.WriteAllText(Path.Combine(sLocal, "new.txt"), "n")
            H.SelectItems(oFM, oLocal)
            H.Menu(gfrm_main, "mnuViewRefresh")
            Assert.Contains("new.txt", H.Names(oLocal))
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub UploadNowSendsTheSelectedFileAndFolder()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("upload", sLocal, sRemote)
        Try
            H.SelectItems(oFM, H.LocalList(oFM), "a.txt", "lsub")
            H.ToolBar("tbUpload")
            H.WaitTransfer(oFM)
            Assert.Equal("local a", File.ReadAllText(Path.Combine(sRemote, "a.txt")))
            Assert.Equal("local c", File.ReadAllText(Path.Combine(sRemote, "lsub", "c.txt")))
            Assert.Contains("a.txt", H.Names(H.RemoteList(oFM)))
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DownloadNowFetchesTheSelectedFileAndFolder()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("download", sLocal, sRemote)
        Try
            H.SelectItems(oFM, H.RemoteList(oFM), "r.txt", "rsub")
            H.Menu(gfrm_main, "mnuFileDownload")
            H.WaitTransfer(oFM)
            Assert.Equal("remote r", File.ReadAllText(Path.Combine(sLocal, "r.txt")))
            Assert.Equal("remote t", File.ReadAllText(Path.Combine(sLocal, "rsub", "t.txt")))
            Assert.Contains("r.txt", H.Names(H.LocalList(oFM)))
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DeleteNowRemovesFilesAndFoldersOnBothSides()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("delete", sLocal, sRemote)
        Try
            H.SelectItems(oFM, H.LocalList(oFM), "a.txt", "lsub")
            H.AnswerMessage("btnYes")
            H.Menu(oFM, "cmnuDel")
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.False(File.Exists(Path.Combine(sLocal, "a.txt")))
            Assert.False(Directory.Exists(Path.Combine(sLocal, "lsub")))
            Assert.Equal({"b.txt"}, H.Names(H.LocalList(oFM)))

            ' A link in a deleted folder goes itself; the folder it points to stays.
            Dim sKeep As String = ProgramHost.FtpRoot & ProgramHost.RemoteFolder("jkeep")
            File.WriteAllText(Path.Combine(sKeep, "k.txt"), "keep")
            Process.Start("ln", "-s /jkeep """ & Path.Combine(sRemote, "rsub", "jlink") & """").WaitForExit()
            H.SelectItems(oFM, H.RemoteList(oFM), "r.txt", "rsub")
            H.AnswerMessage("btnYes")
            H.Key(oFM, H.RemoteList(oFM), Keys.Delete)
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.False(File.Exists(Path.Combine(sRemote, "r.txt")))
            Assert.False(Directory.Exists(Path.Combine(sRemote, "rsub")))
            Assert.Equal({"s.txt"}, H.Names(H.RemoteList(oFM)))
            Assert.Equal("keep", File.ReadAllText(Path.Combine(sKeep, "k.txt")))
            Directory.Delete(sKeep, True)
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub NewFolderAndRenameWorkInPlaceOnBothSides()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("newfolder", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            H.SelectItems(oFM, oLocal)
            H.Menu(gfrm_main, "mnuFileNewFolder")
            H.TypeLabel(oLocal, "made here")
            Assert.True(Directory.Exists(Path.Combine(sLocal, "made here")))
            H.SelectItems(oFM, oLocal, "a.txt")
            H.Menu(gfrm_main, "mnuFileRename")
            H.TypeLabel(oLocal, "renamed.txt")
            Assert.True(File.Exists(Path.Combine(sLocal, "renamed.txt")))
            Assert.Contains("renamed.txt", H.Names(oLocal))

            H.SelectItems(oFM, oRemote)
            H.Menu(oFM, "CMnuRtClicklvItemRemCreateFolder")
            H.TypeLabel(oRemote, "made there")
            Assert.True(Directory.Exists(Path.Combine(sRemote, "made there")))
            Assert.Contains("made there", H.Names(oRemote))
            H.SelectItems(oFM, oRemote, "r.txt")
            H.Menu(oFM, "CMnuRtClicklvItemRemRename")
            H.TypeLabel(oRemote, "renamed.txt")
            Assert.True(File.Exists(Path.Combine(sRemote, "renamed.txt")))
            Assert.Contains("renamed.txt", H.Names(oRemote))
            Assert.Equal("", ProgramHost.TakeErrors())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub StartTransferRunsTheMarkedActions()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("marks", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            H.SelectItems(oFM, oLocal, "a.txt", "lsub")
            H.ToolBar("tbMarkForUpload")
            H.SelectItems(oFM, oLocal, "b.txt")
            H.ToolBar("tbMarkForDelete")
            H.SelectItems(oFM, oRemote, "r.txt", "rsub")
            H.ToolBar("tbMarkForDownload")
            H.SelectItems(oFM, oRemote, "s.txt")
            H.Menu(oFM, "CMnuRtClicklvItemRemMarkDelete")
            Assert.Equal({"a.txt:0", "b.txt:2", "lsub:0"}, H.States(oLocal).Where(Function(s) Not s.EndsWith(":-1")).OrderBy(Function(s) s).ToArray())
            Assert.Equal({"r.txt:1", "rsub:1", "s.txt:2"}, H.States(oRemote).Where(Function(s) Not s.EndsWith(":-1")).OrderBy(Function(s) s).ToArray())

            H.ToolBar("tbApplyActions")
            H.WaitTransfer(oFM)
            Assert.Equal("local a", File.ReadAllText(Path.Combine(sRemote, "a.txt")))
            Assert.Equal("local c", File.ReadAllText(Path.Combine(sRemote, "lsub", "c.txt")))
            Assert.False(File.Exists(Path.Combine(sLocal, "b.txt")))
            Assert.Equal("remote r", File.ReadAllText(Path.Combine(sLocal, "r.txt")))
            Assert.Equal("remote t", File.ReadAllText(Path.Combine(sLocal, "rsub", "t.txt")))
            Assert.False(File.Exists(Path.Combine(sRemote, "s.txt")))
            ' The panes show the result, without marks.
            Assert.Equal({"lsub", "rsub", "a.txt", "r.txt"}, H.Sorted(oLocal))
            Assert.Equal({"lsub", "rsub", "a.txt", "r.txt"}, H.Sorted(oRemote))
            Assert.All(H.States(oLocal).Concat(H.States(oRemote)), Sub(s) Assert.EndsWith(":-1", s))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' A folder whose every item is marked for download is queued whole when it is left; the marks
    ' made in a sibling folder whose name begins with its name stay queued.
    <Fact>
    Public Sub MarksOfAFullyMarkedFolderLeaveASiblingFoldersMarks()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("sibling", sLocal, sRemote)
        Try
            Dim oRemote As ListView = H.RemoteList(oFM)
            Directory.CreateDirectory(Path.Combine(sRemote, "rsub2"))
            File.WriteAllText(Path.Combine(sRemote, "rsub2", "u.txt"), "remote u")
            Process.Start("chmod", "-R 777 """ & sRemote & """").WaitForExit()
            H.SelectItems(oFM, oRemote)
            H.ToolBar("tbRefresh")
            For Each sFolder As String In {"rsub2", "rsub"}
                H.SelectItems(oFM, oRemote, sFolder)
                H.Key(oFM, oRemote, Keys.Enter)
                H.SelectItems(oFM, oRemote, H.Names(oRemote))
                H.ToolBar("tbMarkForDownload")
                H.Menu(gfrm_main, "mnuViewGoOneLevelUp")
            Next
            H.ToolBar("tbApplyActions")
            H.WaitTransfer(oFM)
            Assert.Equal("remote t", File.ReadAllText(Path.Combine(sLocal, "rsub", "t.txt")))
            Assert.Equal("remote u", File.ReadAllText(Path.Combine(sLocal, "rsub2", "u.txt")))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Marks: an item carries one mark at a time (the toolbar's mark moves it), marks stay through a
    ' new listing of the folder,
    ' Clear Mark takes off the selected items' marks, Clear All Marks every mark, and Start
    ' Transfer with no mark says so.
    <Fact>
    Public Sub MarksAreKeptMovedAndCleared()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("clear", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            Dim Marked = Function(oList As ListView) String.Join(" ", H.States(oList).Where(Function(x) Not x.EndsWith(":-1")).OrderBy(Function(x) x))
            H.SelectItems(oFM, oLocal, "a.txt", "b.txt", "lsub")
            H.ToolBar("tbMarkForUpload")
            H.SelectItems(oFM, oLocal, "b.txt")
            H.ToolBar("tbMarkForDelete")
            H.ToolBar("tbRefresh")
            Assert.Equal("a.txt:0 b.txt:2 lsub:0", Marked(oLocal))
            ' A file marked twice for upload is queued once, so one Clear Mark takes it off.
            H.SelectItems(oFM, oLocal, "a.txt")
            H.ToolBar("tbMarkForUpload")
            H.Menu(oFM, "cmnuclearloc")
            Assert.Equal("b.txt:2 lsub:0", Marked(oLocal))
            H.ToolBar("tbRefresh")
            Assert.Equal("b.txt:2 lsub:0", Marked(oLocal))
            ' Clearing a folder's delete mark clears the delete marks made inside it too.
            File.WriteAllText(Path.Combine(sLocal, "lsub", "d.txt"), "local d")
            H.SelectItems(oFM, oLocal, "lsub")
            H.Menu(oFM, "cmnuclearloc")
            H.Key(oFM, oLocal, Keys.Enter)
            H.SelectItems(oFM, oLocal, "c.txt", "d.txt")
            H.ToolBar("tbMarkForDelete")
            H.ToolBar("tbOneLevelUp")
            H.SelectItems(oFM, oLocal, "lsub")
            H.ToolBar("tbMarkForDelete")
            H.Menu(oFM, "cmnuclearloc")
            H.Key(oFM, oLocal, Keys.Enter)
            Assert.Equal("", Marked(oLocal))
            H.ToolBar("tbOneLevelUp")
            Assert.Equal("b.txt:2", Marked(oLocal))

            H.SelectItems(oFM, oRemote, "r.txt", "rsub")
            H.Menu(oFM, "CMnuRtClicklvItemRemMarkDownLoad")
            H.SelectItems(oFM, oRemote, "r.txt", "s.txt")
            H.ToolBar("tbMarkForDelete")
            Assert.Equal("r.txt:2 rsub:1 s.txt:2", Marked(oRemote))
            H.SelectItems(oFM, oRemote, "rsub")
            H.Menu(oFM, "cMnuclearrem")
            H.ToolBar("tbRefresh")
            Assert.Equal("r.txt:2 s.txt:2", Marked(oRemote))

            H.Menu(gfrm_main, "mnuFileClearAllMarks")
            Assert.Equal("", Marked(oLocal) & Marked(oRemote))
            Dim oTexts As New List(Of String)
            H.AnswerMessage("btnOk", oTexts)
            H.ToolBar("tbApplyActions")
            ProgramHost.WaitAnswered()
            Assert.Equal({"a.txt", "b.txt", "lsub"}, Directory.GetFileSystemEntries(sLocal).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x).ToArray())
            Assert.Equal({"r.txt", "rsub", "s.txt"}, Directory.GetFileSystemEntries(sRemote).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x).ToArray())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub TypedPathsAreOpenedAndAutomaticNavigationFollowsTheOtherSide()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("navigate", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            Directory.CreateDirectory(Path.Combine(sLocal, "same"))
            File.WriteAllText(Path.Combine(sLocal, "same", "l.txt"), "l")
            Directory.CreateDirectory(Path.Combine(sRemote, "same"))
            File.WriteAllText(Path.Combine(sRemote, "same", "x.txt"), "x")
            H.ToolBar("tbRefresh")
            H.SelectItems(oFM, oRemote)
            H.ToolBar("tbRefresh")

            ' Tools > Automatic Navigation: entering a folder or going up on one side does the
            ' same on the other, where a folder of that name is.
            H.Menu(gfrm_main, "mnuToolsAutoNavigation")
            Try
                ' Up from the folders that the file manager opened on (the local address bar holds
                ' the whole path, the remote one that path as its only entry), on the local side...
                H.SelectItems(oFM, oLocal)
                H.ToolBar("tbOneLevelUp")
                Assert.Contains("j-filemgr-navigate", H.Names(oRemote))
                Assert.Contains("j-filemgr-navigate", H.Names(oLocal))

                H.TypePath(oFM, "cmbLocal", Path.Combine(sLocal, "lsub"))
                Assert.Equal({"c.txt"}, H.Names(oLocal))
                H.TypePath(oFM, "cmbRemote", "/j-filemgr-navigate/rsub")
                Assert.Equal({"t.txt"}, H.Names(oRemote))
                H.TypePath(oFM, "cmbLocal", sLocal)
                H.TypePath(oFM, "cmbRemote", "/j-filemgr-navigate")

                H.SelectItems(oFM, oLocal, "same")
                H.Key(oFM, oLocal, Keys.Enter)
                Assert.Equal({"l.txt"}, H.Names(oLocal))
                Assert.Equal({"x.txt"}, H.Names(oRemote))
                H.SelectItems(oFM, oLocal)
                H.ToolBar("tbOneLevelUp")
                Assert.Contains("same", H.Names(oLocal))
                Assert.Contains("same", H.Names(oRemote))
                H.SelectItems(oFM, oRemote, "same")
                H.Key(oFM, oRemote, Keys.Enter)
                Assert.Equal({"x.txt"}, H.Names(oRemote))
                Assert.Equal({"l.txt"}, H.Names(oLocal))
                H.SelectItems(oFM, oRemote)
                H.ToolBar("tbOneLevelUp")
                Assert.Contains("same", H.Names(oRemote))
                Assert.Contains("same", H.Names(oLocal))
                ' ... and on the remote side, in the file manager opened again.
                H.Close(oFM)
                oFM = H.Open("jfm navigate")
                oLocal = H.LocalList(oFM) : oRemote = H.RemoteList(oFM)
                H.SelectItems(oFM, oRemote)
                H.ToolBar("tbOneLevelUp")
                Assert.Contains("j-filemgr-navigate", H.Names(oRemote))
                Assert.Contains("j-filemgr-navigate", H.Names(oLocal))
            Finally
                H.Menu(gfrm_main, "mnuToolsAutoNavigation")
            End Try
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Paths of both sides: marks made in sub-folders reach the same sub-folders on the other side,
    ' and a mark outside the profile's local folder is refused with the one-time notice.
    <Fact>
    Public Sub MarksInSubFoldersMapToTheSameFoldersAndOutsideTheRootAreRefused()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("paths", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            H.SelectItems(oFM, oLocal, "lsub")
            H.Key(oFM, oLocal, Keys.Enter)
            H.SelectItems(oFM, oLocal, "c.txt")
            H.ToolBar("tbMarkForUpload")
            H.SelectItems(oFM, oRemote, "rsub")
            H.Key(oFM, oRemote, Keys.Enter)
            H.SelectItems(oFM, oRemote, "t.txt")
            H.ToolBar("tbMarkForDownload")
            H.ToolBar("tbApplyActions")
            H.WaitTransfer(oFM)
            Assert.Equal("local c", File.ReadAllText(Path.Combine(sRemote, "lsub", "c.txt")))
            Assert.Equal("remote t", File.ReadAllText(Path.Combine(sLocal, "rsub", "t.txt")))

            H.SelectItems(oFM, oLocal)
            H.ToolBar("tbOneLevelUp")
            H.ToolBar("tbOneLevelUp")
            Assert.Contains(Path.GetFileName(sLocal), H.Names(oLocal))
            Dim sNotice As String = Nothing
            ProgramHost.WhenShown(Of frmOneTimeMsg)(Sub(f)
                                                        sNotice = f.lblMessage.Text
                                                        f.optShowAgain.Checked = False
                                                        f.btnOK.PerformClick()
                                                    End Sub)
            H.SelectItems(oFM, oLocal, Path.GetFileName(sLocal))
            H.ToolBar("tbMarkForUpload")
            ProgramHost.WaitAnswered()
            Assert.Contains("inside the local folder of the profile", sNotice)
            Assert.All(H.States(oLocal), Sub(x) Assert.EndsWith(":-1", x))
            Assert.False(ProgramHost.UI(Function() gfrm_main.tbMarkForUpload.Enabled))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Properties of a remote file show its name, folder, size, time and Unix permissions (read
    ' only: the file manager has no permission change); a local item goes to the shell's
    ' properties, which this machine does not have.
    <Fact>
    Public Sub PropertiesShowARemoteFilesDetailsAndPermissions()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("props", sLocal, sRemote)
        Try
            Process.Start("chmod", "640 """ & Path.Combine(sRemote, "r.txt") & """").WaitForExit()
            H.SelectItems(oFM, H.RemoteList(oFM))
            H.ToolBar("tbRefresh")
            Dim sShown As String = Nothing
            ProgramHost.WhenShown(Of frmFileProps)(Sub(f)
                                                       sShown = f.Text & "|" & f.lblRemotePName.Text & "|" & f.lblRemotePLocation.Text & "|" & f.lblRemotePSize.Text & "|" &
                                                           String.Concat({f.chkRemoteOR, f.chkRemoteOW, f.chkRemoteOX, f.chkRemoteGR, f.chkRemoteGW, f.chkRemoteGX, f.chkRemoteOtR, f.chkRemoteOtW, f.chkRemoteOtX}.Select(Function(c) If(c.Checked, "1", "0")))
                                                       f.cmdOK.PerformClick()
                                                   End Sub)
            H.SelectItems(oFM, H.RemoteList(oFM), "r.txt")
            H.Menu(oFM, "cmnupropsrem")
            ProgramHost.WaitAnswered()
            Assert.Equal("r.txt properties|r.txt|/j-filemgr-props|0.01 KB (8 bytes)|110100000", sShown)

            H.SelectItems(oFM, H.LocalList(oFM), "a.txt")
            H.Menu(oFM, "cmnuprops")
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' View modes from the View menu, the toolbar's View button and both lists' context menus;
    ' sorting by a column header; the status bar's count and size of the selection.
    <Fact>
    Public Sub ViewsSortingAndTheStatusBarFollowTheLists()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("views", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            Dim Views = Function() ProgramHost.UI(Function() oLocal.View.ToString() & "|" & oRemote.View.ToString())
            H.SelectItems(oFM, oLocal)
            H.Menu(gfrm_main, "mnuViewLarge")
            Assert.Equal("LargeIcon|Details", Views())
            Assert.True(ProgramHost.UI(Function() gfrm_main.mnuViewLarge.Checked And Not gfrm_main.mnuViewDetails.Checked))
            H.SelectItems(oFM, oRemote)
            H.Menu(gfrm_main, "cmnuFMList")
            Assert.Equal("LargeIcon|List", Views())
            H.Menu(oFM, "cmnusmall")
            Assert.Equal("SmallIcon|List", Views())
            H.Menu(oFM, "CMViewRemLarge")
            Assert.Equal("SmallIcon|LargeIcon", Views())
            H.Menu(oFM, "cmnudetails")
            H.Menu(oFM, "CMViewRemDet")
            Assert.Equal("Details|Details", Views())
            Assert.Equal({"rsub", "r.txt", "s.txt"}, H.Sorted(oRemote))

            File.WriteAllText(Path.Combine(sLocal, "big.txt"), New String("x"c, 3000))
            H.SelectItems(oFM, oLocal)
            H.ToolBar("tbRefresh")
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "lstFMLocal_ColumnClick", oLocal, New ColumnClickEventArgs(0)))
            Assert.Equal({"a.txt", "b.txt", "big.txt", "lsub"}, H.Names(oLocal))
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "lstFMLocal_ColumnClick", oLocal, New ColumnClickEventArgs(0)))
            Assert.Equal({"lsub", "big.txt", "b.txt", "a.txt"}, H.Names(oLocal))
            File.WriteAllText(Path.Combine(sRemote, "big.txt"), New String("x"c, 3000))
            H.SelectItems(oFM, oRemote)
            H.ToolBar("tbRefresh")
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "lstFMRemote_ColumnClick", oRemote, New ColumnClickEventArgs(1)))
            Assert.Equal({"big.txt", "rsub"}, H.Names(oRemote).Skip(2))

            ' A click on the list after choosing items shows their count and size.
            H.SelectItems(oFM, oLocal, "a.txt", "big.txt")
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "lstFMLocal_MouseUp", oLocal, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
            Assert.Equal("2 object(s) selected|2.93 KB|Local Folder", H.StatusBar())
            H.SelectItems(oFM, oRemote, "r.txt")
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "lstFMRemote_MouseUp", oRemote, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
            Assert.Equal("1 object(s) selected|8 bytes|Remote Folder", H.StatusBar())
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Tools > Filter shows the files of one type in the focused list; Edit > Select All and
    ' Invert Selection.
    <Fact>
    Public Sub FilterSelectAllAndInvertSelection()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("filter", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            File.WriteAllText(Path.Combine(sLocal, "d.log"), "l")
            File.WriteAllText(Path.Combine(sRemote, "e.log"), "l")
            H.SelectItems(oFM, oLocal)
            ProgramHost.WhenShown(Of FileMask)(Sub(f)
                                                   f.txtExt.Text = "*.log"
                                                   DirectCast(H.Field(f, "btnOK"), Button).PerformClick()
                                               End Sub)
            H.Menu(gfrm_main, "mnuToolsFilter")
            ProgramHost.WaitAnswered()
            Assert.Equal({"lsub", "d.log"}, H.Sorted(oLocal))
            H.SelectItems(oFM, oRemote)
            H.ToolBar("tbRefresh")
            ProgramHost.WhenShown(Of FileMask)(Sub(f)
                                                   f.txtExt.Text = "*.log"
                                                   DirectCast(H.Field(f, "btnOK"), Button).PerformClick()
                                               End Sub)
            H.Menu(gfrm_main, "mnuToolsFilter")
            ProgramHost.WaitAnswered()
            Assert.Equal({"rsub", "e.log"}, H.Sorted(oRemote))
            ' The remote filter leaves the local one as it was.
            H.SelectItems(oFM, oLocal)
            H.ToolBar("tbRefresh")
            Assert.Equal({"lsub", "d.log"}, H.Sorted(oLocal))

            H.SelectItems(oFM, oLocal, "d.log")
            H.Menu(gfrm_main, "mnuEditInvertSelection")
            Assert.Equal({"lsub"}, H.Selected(oLocal))
            H.SelectItems(oFM, oRemote)
            H.Menu(gfrm_main, "mnuEditSelectAll")
            Assert.Equal({"e.log", "rsub"}, H.Selected(oRemote))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Edit > Copy on one list and Edit > Paste on the other transfers the items.
    <Fact>
    Public Sub CopyAndPasteTransferBetweenThePanes()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("paste", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            ' The right-click menu of a list asks the clipboard what Paste may take, also when
            ' it is empty.
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "CMnuRtClicklvItemRem_Popup", H.Field(oFM, "CMnuRtClicklvItemRem"), EventArgs.Empty))
            H.SelectItems(oFM, oLocal, "a.txt", "lsub")
            H.Menu(gfrm_main, "mnuEditCopy")
            H.SelectItems(oFM, oRemote)
            H.Menu(gfrm_main, "mnuEditPaste")
            ' The paste's transfer may start a moment after the click.
            SyncSite.WaitUntil(Function() File.Exists(Path.Combine(sRemote, "lsub", "c.txt")), "The paste sent nothing")
            H.WaitTransfer(oFM)
            Assert.Equal("local a", File.ReadAllText(Path.Combine(sRemote, "a.txt")))
            Assert.Equal("local c", File.ReadAllText(Path.Combine(sRemote, "lsub", "c.txt")))

            H.SelectItems(oFM, oRemote, "r.txt")
            H.Menu(oFM, "CMnuRtClicklvItemRemCopy")
            H.SelectItems(oFM, oLocal)
            H.Menu(oFM, "CMnuRtClicklvItemLocPaste")
            SyncSite.WaitUntil(Function() File.Exists(Path.Combine(sLocal, "r.txt")), "The paste fetched nothing")
            H.WaitTransfer(oFM)
            Assert.Equal("remote r", File.ReadAllText(Path.Combine(sLocal, "r.txt")))
            Assert.Contains("r.txt", H.Names(oLocal))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Compare Folder selects, on both sides, the files that the other side lacks or has with
    ' another time.
    <Fact>
    Public Sub CompareFolderSelectsTheFilesThatDiffer()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("compare", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            ' Recent times, which the server lists to the minute (older ones to the day). The
            ' server lists UTC and the test machine runs on UTC.
            Dim dtNow As Date = Date.UtcNow
            Dim dtOld As Date = New Date(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, 0, DateTimeKind.Utc).AddDays(-2)
            File.WriteAllText(Path.Combine(sLocal, "same.txt"), "x")
            File.SetLastWriteTimeUtc(Path.Combine(sLocal, "same.txt"), dtOld)
            File.WriteAllText(Path.Combine(sRemote, "same.txt"), "x")
            File.SetLastWriteTimeUtc(Path.Combine(sRemote, "same.txt"), dtOld)
            File.WriteAllText(Path.Combine(sLocal, "older.txt"), "x")
            File.SetLastWriteTimeUtc(Path.Combine(sLocal, "older.txt"), dtOld)
            File.WriteAllText(Path.Combine(sRemote, "older.txt"), "x")
            File.SetLastWriteTimeUtc(Path.Combine(sRemote, "older.txt"), dtOld.AddDays(-3))
            Process.Start("chmod", "-R 777 """ & sRemote & """").WaitForExit()
            H.SelectItems(oFM, oLocal)
            H.ToolBar("tbRefresh")
            H.SelectItems(oFM, oRemote)
            H.ToolBar("tbRefresh")
            Dim oTexts As New List(Of String)
            H.AnswerMessage("btnOk", oTexts)
            H.Menu(oFM, "CMnuRtClickItemremCompDate")
            ProgramHost.WaitAnswered()
            Assert.Equal({"a.txt", "b.txt", "older.txt"}, H.Selected(oLocal))
            Assert.Equal({"older.txt", "r.txt", "s.txt"}, H.Selected(oRemote))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Dragging the local list's selection onto the remote list uploads it; dragging remote items
    ' onto the local list downloads them (the drop handlers with the data that the lists' drags
    ' carry).
    <Fact>
    Public Sub DragAndDropTransfersBetweenThePanes()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("drag", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            H.SelectItems(oFM, oLocal, "a.txt", "lsub")
            ProgramHost.UI(Sub()
                               Dim oData As DataObject = DirectCast(H.CallPrivate(oFM, "collectItemsToDrag"), DataObject)
                               H.CallPrivate(oFM, "lstFMRemote_DragDrop", oRemote, New DragEventArgs(oData, 0, 10, 10, DragDropEffects.All, DragDropEffects.Copy))
                           End Sub)
            H.WaitTransfer(oFM)
            Assert.Equal("local a", File.ReadAllText(Path.Combine(sRemote, "a.txt")))
            Assert.Equal("local c", File.ReadAllText(Path.Combine(sRemote, "lsub", "c.txt")))

            H.SelectItems(oFM, oRemote, "r.txt")
            ProgramHost.UI(Sub() H.CallPrivate(oFM, "lstFMLocal_DragDrop", oLocal, New DragEventArgs(New DataObject("Remote AFM Format", "From Remote"), 0, 10, 10, DragDropEffects.All, DragDropEffects.Copy)))
            H.WaitTransfer(oFM)
            Assert.Equal("remote r", File.ReadAllText(Path.Combine(sLocal, "r.txt")))

            ' A drag of remote items that is let go leaves the remote list taking drops again.
            H.DragAndLetGo(oFM, oRemote)
            Assert.True(ProgramHost.UI(Function() oRemote.AllowDrop))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' The overwrite questions: Skip keeps the server's file, Overwrite replaces it, the answer for
    ' all asks once for the rest, Append Date keeps it and uploads beside it; downloading onto a
    ' folder that exists asks about the folder.
    <Fact>
    Public Sub OverwriteQuestionsTakeTheirAnswers()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("overwrite", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            ' Each question's answer by the file it names ("" for the answer to all); the
            ' questions asked are counted.
            Dim iAsked As Integer
            Dim Upload = Sub(oAnswers As Dictionary(Of String, String))
                             File.WriteAllText(Path.Combine(sRemote, "a.txt"), "old a")
                             File.WriteAllText(Path.Combine(sRemote, "b.txt"), "old b")
                             For Each f As String In Directory.GetFiles(sRemote, "a*.txt").Where(Function(x) Path.GetFileName(x) <> "a.txt")
                                 File.Delete(f)
                             Next
                             Process.Start("chmod", "-R 777 """ & sRemote & """").WaitForExit()
                             H.SelectItems(oFM, oRemote)
                             H.ToolBar("tbRefresh")
                             iAsked = 0
                             For i As Integer = 1 To oAnswers.Count
                                 ProgramHost.WhenShown(Of frmOverWriteFile)(Sub(f)
                                                                                iAsked += 1
                                                                                Dim sName As String = f.lblFileName.Text.Trim("'"c)
                                                                                Dim sButton As String = If(oAnswers.ContainsKey(sName), oAnswers(sName), oAnswers(""))
                                                                                f.chkoverwrite.Checked = oAnswers.ContainsKey("")
                                                                                H.Click(f, sButton)
                                                                            End Sub)
                             Next
                             H.SelectItems(oFM, oLocal, "a.txt", "b.txt")
                             H.ToolBar("tbUpload")
                             ProgramHost.WaitAnswered()
                             H.WaitTransfer(oFM)
                         End Sub
            Dim Remote = Function() File.ReadAllText(Path.Combine(sRemote, "a.txt")) & "|" & File.ReadAllText(Path.Combine(sRemote, "b.txt"))
            Upload(New Dictionary(Of String, String) From {{"a.txt", "btnNo"}, {"b.txt", "btnYes"}})
            Assert.Equal("old a|local b", Remote())
            Upload(New Dictionary(Of String, String) From {{"", "btnYes"}})
            Assert.Equal("local a|local b", Remote())
            Assert.Equal(1, iAsked)
            Upload(New Dictionary(Of String, String) From {{"a.txt", "btnadddatetime"}, {"b.txt", "btnNo"}})
            Assert.Equal("old a|old b", Remote())
            Dim sBeside As String = Directory.GetFiles(sRemote, "a*.txt").Single(Function(x) Path.GetFileName(x) <> "a.txt")
            Assert.Equal("local a", File.ReadAllText(sBeside))
            ' Resume answers for its own file only: the next file's answer, Skip, is kept to.
            File.WriteAllText(Path.Combine(sLocal, "r.txt"), "remote")
            File.WriteAllText(Path.Combine(sLocal, "s.txt"), "local")
            For i As Integer = 1 To 2
                ProgramHost.WhenShown(Of frmOverWriteFile)(Sub(f) H.Click(f, If(f.lblFileName.Text.Trim("'"c) = "r.txt", "btnResume", "btnNo")))
            Next
            H.SelectItems(oFM, oRemote, "r.txt", "s.txt")
            H.ToolBar("tbDownload")
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.Equal("remote r|local", File.ReadAllText(Path.Combine(sLocal, "r.txt")) & "|" & File.ReadAllText(Path.Combine(sLocal, "s.txt")))

            Directory.CreateDirectory(Path.Combine(sLocal, "rsub"))
            For Each sButton As String In {"btnNo", "btnYes"}
                Dim sAnswer As String = sButton
                ProgramHost.WhenShown(Of frmOverWriteFolder)(Sub(f) H.Click(f, sAnswer))
                H.SelectItems(oFM, oRemote, "rsub")
                H.ToolBar("tbDownload")
                ProgramHost.WaitAnswered()
                H.WaitTransfer(oFM)
                Assert.Equal(sAnswer = "btnYes", File.Exists(Path.Combine(sLocal, "rsub", "t.txt")))
            Next
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Open hands a local file to the system (here the program's fallback, Notepad, found on the
    ' PATH) and a remote one after downloading it to the temp folder; Open With goes to the
    ' shell's chooser, which the shell32 stand-in hands to this machine's opener (xdg-open).
    <Fact>
    Public Sub OpenAndOpenWithHandTheFileOn()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim sBin As String = Path.Combine(Path.GetTempPath(), "j-filemgr", "bin-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim sLog As String = Path.Combine(sBin, "opened.log")
        Directory.CreateDirectory(sBin)
        For Each sCommand As String In {"notepad", "xdg-open"}
            File.WriteAllText(Path.Combine(sBin, sCommand), "#!/bin/sh" & vbLf & "echo """ & sCommand & " $*"" >> """ & sLog & """" & vbLf)
            Process.Start("chmod", "+x """ & Path.Combine(sBin, sCommand) & """").WaitForExit()
        Next
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Dim oFM As cFMControls = H.OpenOnNewFolders("openwith", sLocal, sRemote)
        Try
            Dim oLocal As ListView = H.LocalList(oFM), oRemote As ListView = H.RemoteList(oFM)
            Dim Opened = Function(iLines As Integer) As String()
                             Dim dtEnd As Date = Date.Now.AddSeconds(10)
                             Do Until (File.Exists(sLog) AndAlso File.ReadAllLines(sLog).Length >= iLines) OrElse Date.Now > dtEnd
                                 Threading.Thread.Sleep(100)
                             Loop
                             Return If(File.Exists(sLog), File.ReadAllLines(sLog), New String() {})
                         End Function
            H.SelectItems(oFM, oLocal, "a.txt")
            H.Menu(gfrm_main, "mnuFileOpen")
            Assert.Equal("notepad " & Path.Combine(sLocal, "a.txt"), Opened(1).Last())
            H.Menu(oFM, "cmnuLOpenWith")
            Assert.Equal("xdg-open " & Path.Combine(sLocal, "a.txt"), Opened(2).Last())

            H.SelectItems(oFM, oRemote, "r.txt")
            ' A right-click beside the name clears the selection as the download starts; the file
            ' chosen is still the one opened.
            ProgramHost.UI(Sub()
                               DirectCast(H.Field(oFM, "CMnuRtClicklvItemRemOpen"), MenuItem).PerformClick()
                               oRemote.SelectedItems.Clear()
                           End Sub)
            H.WaitTransfer(oFM)
            Dim sTemp As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp", "r.txt")
            Assert.Equal("remote r", File.ReadAllText(sTemp))
            Assert.Equal("notepad " & sTemp, Opened(3).Last())
            ' The download's own connection ends with the open.
            Assert.False(oFM.objOpenFileFTP.IsConnected())
            H.SelectItems(oFM, oRemote, "r.txt")
            H.Menu(oFM, "cmnuROpenWith")
            Assert.Equal("xdg-open ftp://ftptest:ftptest@127.0.0.1/j-filemgr-openwith/r.txt", Opened(4).Last())
        Finally
            H.Close(oFM)
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' A remote file that is gone when it is downloaded, and an upload that the server refuses, are
    ' reported in the error list; its Retransfer button tries them again. A refused upload in a
    ' sub-folder ends the run.
    <Fact>
    Public Sub FailedTransfersAreListedAndRetransferred()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("retransfer", sLocal, sRemote)
        Try
            Dim sRow As String = Nothing
            Dim Retransfer = Sub(oMend As Action)
                                 H.AnswerMessage("btnYes")
                                 ProgramHost.WhenShown(Of frmViewLog)(Sub(f)
                                                                          Dim oRow As ListViewItem = f.lvErrorLog.Items(0)
                                                                          sRow = f.lvErrorLog.Items.Count & "|" & oRow.Text.Replace("\", "/") & "|" & oRow.SubItems(1).Text & "|" & oRow.SubItems(2).Text
                                                                          oMend()
                                                                          H.Click(f, "btnReTransfer")
                                                                      End Sub)
                             End Sub
            Retransfer(Sub()
                           File.WriteAllText(Path.Combine(sRemote, "s.txt"), "remote s again")
                           Process.Start("chmod", "666 """ & Path.Combine(sRemote, "s.txt") & """").WaitForExit()
                       End Sub)
            H.SelectItems(oFM, H.RemoteList(oFM), "r.txt", "s.txt")
            File.Delete(Path.Combine(sRemote, "s.txt"))
            H.Menu(oFM, "cmnudownload")
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.StartsWith("1|/j-filemgr-retransfer/s.txt|Error in download|550", sRow)
            Assert.Equal("remote r", File.ReadAllText(Path.Combine(sLocal, "r.txt")))
            Assert.Equal("remote s again", File.ReadAllText(Path.Combine(sLocal, "s.txt")))

            ' The server's user may not write over a file of another owner.
            File.WriteAllText(Path.Combine(sRemote, "a.txt"), "not theirs")
            Process.Start("chmod", "644 """ & Path.Combine(sRemote, "a.txt") & """").WaitForExit()
            Retransfer(Sub() Process.Start("chmod", "666 """ & Path.Combine(sRemote, "a.txt") & """").WaitForExit())
            H.SelectItems(oFM, H.LocalList(oFM), "a.txt")
            H.Menu(oFM, "cmnuUpload")
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.Equal("1|" & Path.Combine(sLocal, "a.txt") & "|Error in uploading file|553 Could not create file.", sRow)
            Assert.Equal("local a", File.ReadAllText(Path.Combine(sRemote, "a.txt")))

            ' With continue-on-error off (the default), a refused upload in a sub-folder ends the
            ' run: the files of the folders above it are not sent.
            Directory.CreateDirectory(Path.Combine(sLocal, "lsub", "deep"))
            File.WriteAllText(Path.Combine(sLocal, "lsub", "deep", "d.txt"), "local d")
            Directory.CreateDirectory(Path.Combine(sRemote, "lsub", "deep"))
            File.WriteAllText(Path.Combine(sRemote, "lsub", "deep", "d.txt"), "not theirs")
            Process.Start("chmod", "777 """ & Path.Combine(sRemote, "lsub") & """ """ & Path.Combine(sRemote, "lsub", "deep") & """").WaitForExit()
            H.AnswerMessage("btnNo")
            H.SelectItems(oFM, H.LocalList(oFM), "lsub")
            H.Menu(oFM, "cmnuUpload")
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.False(File.Exists(Path.Combine(sRemote, "lsub", "c.txt")))
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' A refused login is reported with the server's answer; the file manager closes and the
    ' profile's properties open to mend it.
    <Fact>
    Public Sub ARefusedLoginIsReported()
        Dim sLocal As String = Path.Combine(Path.GetTempPath(), "j-filemgr", "login-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(sLocal)
        Dim sDesc As String = BackupHost.NewProfile("jfm login", sLocal, ProgramHost.RemoteFolder("j-filemgr-login"), "wrong password")
        Dim oTexts As New List(Of String)
        H.AnswerMessage("btnOk", oTexts)
        Dim bProperties As Boolean
        ProgramHost.WhenShown(Of frmEditProfileProperties)(Sub(f)
                                                               bProperties = True
                                                               f.cmdCancel.PerformClick()
                                                           End Sub)
        H.Open(sDesc)
        ProgramHost.WaitAnswered()
        Assert.Contains("530", oTexts.Single())
        Assert.True(bProperties)
        Assert.Equal(-1, ProgramHost.UI(Function() CInt(ProgramHost.CallPrivate(gfrm_main, "checkSpecificEarlierFMTab", sDesc))))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DeleteOfARemoteFolderThatTheServerKeepsIsListedAsAnError()
        Dim sLocal As String = Nothing, sRemote As String = Nothing
        Dim oFM As cFMControls = H.OpenOnNewFolders("delkept", sLocal, sRemote)
        Try
            ' The server refuses to remove a folder from a folder that the user may not write.
            Process.Start("chmod", "a-w """ & sRemote & """").WaitForExit()
            Dim sRow As String = Nothing
            H.SelectItems(oFM, H.RemoteList(oFM), "rsub")
            H.AnswerMessage("btnYes")
            H.AnswerMessage("btnYes")
            ProgramHost.WhenShown(Of frmViewLog)(Sub(f)
                                                     sRow = f.lvErrorLog.Items.Count & "|" & f.lvErrorLog.Items(0).Text & "|" & f.lvErrorLog.Items(0).SubItems(1).Text
                                                     H.Click(f, "btnClose")
                                                 End Sub)
            H.Key(oFM, H.RemoteList(oFM), Keys.Delete)
            ProgramHost.WaitAnswered()
            H.WaitTransfer(oFM)
            Assert.True(Directory.Exists(Path.Combine(sRemote, "rsub")))
            Assert.Equal("1|/j-filemgr-delkept/rsub|Error in delete", sRow)
        Finally
            H.Close(oFM)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
