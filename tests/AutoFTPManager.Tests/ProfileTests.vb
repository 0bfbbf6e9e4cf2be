' Drives the main window's profile menus against a local FTP server and checks what each job
' leaves in the tree, the profile file, the quick connect list and the backup records. Most tests
' post a menu click, wait for the dialog it opens, set that dialog's controls through
' ProgramHost.UI, queue answers for the message boxes to come, and then wait for the posted click
' to return. xUnit builds a new instance for each test and disposes it afterwards. The constructor
' starts the host, and Dispose closes windows and removes the test's "jp " profiles, so tests
' share the data files but not their profiles. The last tests call the record writer, the host
' check, the time bias detector and the scheduler's list reader directly.
Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' The profile jobs of the main window, against the local FTP server: new automated transfer
' profile, quick connect, test connection, edit properties, duplicate, convert, delete, remote
' folder, ignore and include lists, time zone, Quick Start; then the rules they rest on.
Public Class ProfileTests
    Implements IDisposable

    ''' <summary>
    ''' Runs before every test, because xUnit creates a new instance of the class for each one.
    ''' </summary>
    Public Sub New()
        ProgramHost.Start()
    End Sub

    ' Each test leaves no window open and none of its profiles (their names begin with "jp ").
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseWindows()
        ' Root 0 holds the quick connect profiles and root 1 holds the automated ones, as
        ' ProfileNode(0, ...) and ProfileNode(1, ...) are used throughout.
        For Each iRoot As Integer In {0, 1}
            ' The matching nodes are read on the window's thread and copied into an array first,
            ' so deleting them does not change the node collection while it is being walked.
            For Each oNode As TreeNode In ProgramHost.UI(Function() gfrm_main.trvProfiles.Nodes(iRoot).Nodes.Cast(Of TreeNode).Where(Function(n) n.Text.StartsWith("jp ")).ToArray())
                DeleteProfile(oNode)
            Next
        Next
    End Sub

    <Fact>
    Public Sub FileNewProfileWritesAnAutomatedProfileShownInTheTree()
        Dim sLocal As String = ProgramHost.LocalFolder("new")
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-new")
        ' The helper returns the new tree node; a null result would mean the profile never reached
        ' the automated root.
        Assert.NotNull(NewAutomatedProfile("jp new", sLocal, sRemote))

        ' After a restart the tree is filled from the file again.
        ProgramHost.UI(Sub() ReloadProfiles())
        ' Root 1 is the automated root; finding the node again after the reload shows the profile
        ' was written to the file, not only added to the tree.
        Assert.NotNull(ProfileNode(1, "jp new"))
        Dim p As modProfile.udtProfileRec = StoredProfile("jp new")
        Assert.Equal(ProgramHost.FtpHost, p.m_sHostName)
        Assert.Equal(ProgramHost.FtpUser, p.m_sUserName)
        Assert.Equal(sLocal, p.m_sLocalFolder)
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        Assert.Equal(ProgramHost.FtpPort, p.m_iServerPort)
        ' An automated profile gets an operation timeout of 120, while the quick connect profile
        ' in the next test gets 90.
        Assert.Equal(120, p.m_iOperTimeout)
        ' Every test ends this way: an empty result means the program logged no error while the
        ' steps ran.
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub FileQuickConnectWritesAQuickConnectProfile()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-quick")
        ' The click is posted because its handler does not return while the wizard is open. The
        ' returned event is set when it does return, and WaitDone waits on that event.
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ' Opened from Quick Connect, the wizard starts with the quick connect type already chosen.
        Assert.True(ProgramHost.UI(Function() w.OptQuickConnect.Checked))
        FillServerPage(w, "jp quick", ProgramHost.LocalFolder("quick"), sRemote)
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(0, "jp quick"))
        ' Besides the profile file, a quick connect profile's name is also written as a line of
        ' QuickConnect.WUM in the Data folder.
        Assert.Contains("jp quick", File.ReadAllLines(Path.Combine(Application.StartupPath, "Data", "QuickConnect.WUM")))
        Dim p As modProfile.udtProfileRec = StoredProfile("jp quick")
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        Assert.Equal(90, p.m_iOperTimeout)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub TestConnectionInTheWizardSucceedsAndReportsTheServersRefusal()
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        FillServerPage(w, "jp test", ProgramHost.LocalFolder("test"), "/")
        Post(Sub() w.btntestconnection.PerformClick())
        ' CloseMsgBox gives the text of the box it closes. The expected text ends in a space,
        ' exactly as the program shows it.
        Assert.Equal("Test Connection succeeded ", CloseMsgBox())

        ProgramHost.UI(Sub() w.txtPassword.Text = "wrong")
        ' Answer is called before the click so that the coming box is replied to and its text
        ' captured. The returned function reads that text once WaitAnswered has seen the box.
        Dim sRefusal As Func(Of String) = Answer()
        Post(Sub() w.btntestconnection.PerformClick())
        ProgramHost.WaitAnswered()
        ' 530 is the FTP reply for a login that was not accepted, so the server's own refusal
        ' reaches the user.
        Assert.Contains("530", sRefusal())
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub RemoteFolderBrowseListsTheServersFoldersAndReturnsTheChosenOne()
        ProgramHost.RemoteFolder("j-profiles-browse")
        ' A sub-folder inside the remote folder gives the expanded node a real child to replace
        ' its placeholder.
        Directory.CreateDirectory(Path.Combine(ProgramHost.FtpRoot, "j-profiles-browse", "inner"))
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        FillServerPage(w, "jp browse", ProgramHost.LocalFolder("browse"), "")
        ' As under a debugger, a control touched from another thread than its own throws.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            Dim oBrowsed As Threading.ManualResetEvent = Post(Sub() w.cmdRemoteBrowse.PerformClick())
            Dim r As frmRemoteFolder = WaitShown(Of frmRemoteFolder)()
            Dim oFolder As TreeNode = FirstListedFolder(r, "j-profiles-browse")
            Assert.NotNull(oFolder)
            ' Expanding the folder lists its sub-folder in place of the placeholder.
            ProgramHost.UI(Sub() oFolder.Expand())
            Dim dtEnd As Date = Date.Now.AddSeconds(30)
            ' Polls for up to 30 seconds until the expansion has listed "inner" and OK is enabled
            ' again, because the listing finishes in the background.
            While ProgramHost.UI(Function() oFolder.Nodes.Count = 0 OrElse oFolder.Nodes(0).Text <> "inner" OrElse Not r.cmdOK.Enabled) AndAlso Date.Now < dtEnd
                Threading.Thread.Sleep(200)
            End While
            ' Exactly one child is expected, which shows the placeholder was removed and not
            ' merely followed by the real entry.
            Assert.Equal({"inner"}, ProgramHost.UI(Function() oFolder.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()))
            ProgramHost.UI(Sub() r.trvRemote.SelectedNode = oFolder)
            ProgramHost.UI(Sub() r.cmdOK.PerformClick())
            WaitDone(oBrowsed)
            ' A refused login is reported and the dialog closes, on its own thread.
            ProgramHost.UI(Sub() w.txtPassword.Text = "wrong")
            Dim sRefusal As Func(Of String) = Answer()
            ' After the refused login no folder window stays open, so the posted click can be
            ' awaited directly.
            WaitDone(Post(Sub() w.cmdRemoteBrowse.PerformClick()))
            Assert.Contains("530", sRefusal())
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        ' The failed second browse leaves the folder chosen the first time in the wizard's remote
        ' folder box.
        Assert.Equal("/j-profiles-browse", ProgramHost.UI(Function() w.txtRemoteFolder.Text))
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub QuickStartOffersTheNewQuickConnectWizard()
        ' Quick Start shows its own chooser first, and the profile wizard opens only after OK.
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.MnuQuickStart.PerformClick())
        Dim q As frmquickwizard = WaitShown(Of frmquickwizard)()
        ProgramHost.UI(Sub() q.Optnewquickconnect.Checked = True)
        ProgramHost.UI(Sub() q.CmdOk.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        Assert.True(ProgramHost.UI(Function() w.OptQuickConnect.Checked))
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub EditPropertiesSavesTheChangedFields()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-edit")
        ' The profile starts with "/" as its remote folder, so saving with sRemote is one of the
        ' changes checked below.
        Dim oNode As TreeNode = NewAutomatedProfile("jp edit", ProgramHost.LocalFolder("edit"), "/")
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = oNode)
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuEditProfProps.PerformClick())
        Dim e As frmEditProfileProperties = WaitShown(Of frmEditProfileProperties)()
        Assert.Equal("jp edit", ProgramHost.UI(Function() e.txtProfileDesc.Text))
        ' Test Connection in the properties gives the same reply text as the wizard's button.
        Post(Sub() e.btntestftp.PerformClick())
        Assert.Equal("Test Connection succeeded ", CloseMsgBox())
        ProgramHost.UI(Sub()
                           e.txtProfileDesc.Text = "jp edited"
                           e.txtRemoteFolder.Text = sRemote
                           ' The combo indexes are not the stored values. Transfer mode index 1 is
                           ' saved as m_bActive True, remote name index 1 as m_iRfnp 5, and local
                           ' name index 3 as m_iLfnp 17, as the asserts below show.
                           e.cmbTransferMode.SelectedIndex = 1
                           e.txtDataTimeout.Text = "77"
                           e.cmbRfnp.SelectedIndex = 1
                           e.cmbLfnp.SelectedIndex = 3
                           e.chkMDTM.Checked = False
                           e.txtUserName.Text = "anonymous"
                           e.chkSubFolder.Checked = False
                       End Sub)
        ' Without MDTM there is no time zone to set; the anonymous user name ticks the box.
        Assert.False(ProgramHost.UI(Function() e.btntimezonesetting.Enabled))
        Assert.True(ProgramHost.UI(Function() e.chkanonymous.Checked AndAlso Not e.txtPassword.Enabled))
        ' The changed name and folder ask whether the profile's tasks may go; after the save, the
        ' main window offers to open the file manager.
        Answer(DialogResult.Yes)
        Answer(DialogResult.No)
        ' Finish is queued with BeginInvoke so that the UI call returns before Finish shows its
        ' questions. The two answers queued above then reply to those questions in order.
        ProgramHost.UI(Sub() e.BeginInvoke(Sub() e.cmdFinish.PerformClick()))
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(1, "jp edited"))
        Dim p As modProfile.udtProfileRec = StoredProfile("jp edited")
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        Assert.True(p.m_bActive)
        Assert.Equal(77, p.m_iDataTimeout)
        Assert.Equal(5, p.m_iRfnp)
        Assert.Equal(17, p.m_iLfnp)
        ' The port was not touched in the form, so it must come back unchanged from the saved
        ' record.
        Assert.Equal(ProgramHost.FtpPort, p.m_iServerPort)
        Assert.False(p.m_bChangeModificationTimeAfterUpload)
        Assert.Equal("anonymous", p.m_sUserName)
        ' The password is kept as it was, even though the anonymous box disables its field.
        Assert.Equal(ProgramHost.FtpPassword, p.m_sPassWord)
        Assert.False(p.m_bInclSubFol)

        ' Opened again, the properties keep sub-folders off.
        oDone = Post(Sub() gfrm_main.mnuEditProfProps.PerformClick())
        e = WaitShown(Of frmEditProfileProperties)()
        Assert.False(ProgramHost.UI(Function() e.chkSubFolder.Checked))
        ' A local folder on a network share keeps its leading double backslash.
        ProgramHost.UI(Sub() e.txtLocalFolder.Text = "\\jpshare\\in")
        ' GetProfile builds a record from the form without saving it. The text "\\jpshare\\in"
        ' comes back as "\\jpshare\in", keeping the leading pair and collapsing the later doubled
        ' backslash.
        Assert.Equal("\\jpshare\in", ProgramHost.UI(Function() CType(ProgramHost.CallPrivate(e, "GetProfile"), modProfile.udtProfileRec).m_sLocalFolder))
        ProgramHost.UI(Sub() e.cmdCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DuplicateProfileCopiesAQuickConnectProfileIntoANewOne()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-dup")
        NewQuickConnectProfile("jp dup", ProgramHost.LocalFolder("dup"), sRemote)
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(0, "jp dup"))
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.Mnuduplicateprofile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ' Duplicate opens the wizard filled from the selected profile, so only the name needs
        ' changing before Finish.
        Assert.Equal(sRemote, ProgramHost.UI(Function() w.txtRemoteFolder.Text))
        Assert.Equal(ProgramHost.FtpUser, ProgramHost.UI(Function() w.txtUserName.Text))
        ProgramHost.UI(Sub() w.txtProfileDesc.Text = "jp dup copy")
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(0, "jp dup copy"))
        Assert.Equal(sRemote, StoredProfile("jp dup copy").m_sRemoteFolder)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub ConvertQuickConnectMakesAnAutomatedProfileFromIt()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-conv")
        Dim sLocal As String = ProgramHost.LocalFolder("conv")
        NewQuickConnectProfile("jp conv", sLocal, sRemote)
        ' The automated root is emptied first, because the unregistered copy refuses a second
        ' automated profile and would block the conversion.
        DeleteProfiles(1)
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(0, "jp conv"))
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.MnuConvertAutomationProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ' Convert opens the wizard with the automation type chosen and the quick connect profile's
        ' local folder carried over.
        Assert.True(ProgramHost.UI(Function() w.OptAutomation.Checked))
        Assert.Equal(sLocal, ProgramHost.UI(Function() w.txtLocalFolder.Text))
        ProgramHost.UI(Sub() w.txtProfileDesc.Text = "jp conv auto")
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(1, "jp conv auto"))
        Dim p As modProfile.udtProfileRec = StoredProfile("jp conv auto")
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        ' The password is carried into the new automated profile as well.
        Assert.Equal(ProgramHost.FtpPassword, p.m_sPassWord)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DeleteProfileRemovesTheProfileItsBackupEntriesAndCache()
        Dim oNode As TreeNode = NewAutomatedProfile("jp del", ProgramHost.LocalFolder("del"), "/")
        Dim sName As String = ProgramHost.UI(Function() modProfile.GetProfileNameForDesc("jp del"))
        ' The cache file is named after the profile's internal name, not its description, and sits
        ' in the startup folder. It is created empty so the delete can be seen to remove it.
        Dim sCache As String = Path.Combine(Application.StartupPath, sName & ".cache")
        File.WriteAllText(sCache, "")
        ProgramHost.UI(Sub()
                           Dim oBackups As New clsBackupFileHandling
                           ' A backup record is tied to the profile by its internal name, through
                           ' szProfileName.
                           oBackups.writeBackupRecord(New structBackupInfo With {.szBackupLabel = "jp del backup", .szProfileName = sName,
                               .szDescription = "", .szDate = Date.Now.ToString(), .szDestination = "/tmp", .szStatus = "Success"})
                           oBackups.closeBackupFile()
                       End Sub)
        ' Confirms the backup record is linked to the profile before the delete, so its absence
        ' afterwards proves the delete removed it.
        Assert.Equal(sName, ProgramHost.UI(Function() New clsBackupFileHandling().getProfileName("jp del backup")))

        DeleteProfile(oNode)

        Assert.Null(ProfileNode(1, "jp del"))
        Assert.DoesNotContain("jp del", ProgramHost.UI(Function() modProfile.GetProfileDescList()))
        ' The same delete also removes the profile's cache file.
        Assert.False(File.Exists(sCache))
        ' The delete also drops the backup entries that belong to the profile.
        Assert.DoesNotContain("jp del backup", ProgramHost.UI(Function() New clsBackupFileHandling().getBackupList()).Cast(Of String))

        ' A quick connect profile also leaves the quick connect list.
        DeleteProfile(NewQuickConnectProfile("jp delq", ProgramHost.LocalFolder("delq"), "/"))
        Assert.Null(ProfileNode(0, "jp delq"))
        Assert.DoesNotContain("jp delq", File.ReadAllLines(Path.Combine(Application.StartupPath, "Data", "QuickConnect.WUM")))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub IgnoreListTakesLocalRemoteAndTypeEntriesIntoTheProfile()
        Dim sLocal As String = ProgramHost.LocalFolder("ign")
        ' Two local files are created: a.txt is added by its check box, while b.txt is only
        ' right-clicked, and the test checks that b.txt is not added.
        File.WriteAllText(Path.Combine(sLocal, "a.txt"), "a")
        File.WriteAllText(Path.Combine(sLocal, "b.txt"), "b")
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-ign")
        File.WriteAllText(Path.Combine(ProgramHost.FtpRoot, "j-profiles-ign", "r.txt"), "r")
        ProgramHost.Start()
        ' Removes any automated profile so that the wizard's automation path is not stopped by the
        ' one-profile limit.
        DeleteProfiles(1)
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ProgramHost.UI(Sub() w.OptAutomation.Checked = True)
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        FillServerPage(w, "jp ign", sLocal, sRemote)
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        ' A type added to the empty list and then cancelled is not kept.
        Dim oCancelled As Threading.ManualResetEvent = Post(Sub() w.cmdIgnoringList.PerformClick())
        Dim c As frmIgnore = WaitShown(Of frmIgnore)()
        ' In frmIgnore, tool bar button 2 shows the type list and button 0 of tlbOperation adds
        ' the ticked entries. Cancelling afterwards must throw the added ".htm" away.
        ClickToolBar(c, c.tlbIgnoreType, 2)
        ProgramHost.UI(Sub() c.lstExtension.Items.Cast(Of ListViewItem).First(Function(i) i.Text = ".htm").Checked = True)
        ClickToolBar(c, c.tlbOperation, 0)
        ProgramHost.UI(Sub() c.cmdCancel.PerformClick())
        WaitDone(oCancelled)
        Dim oListed As Threading.ManualResetEvent = Post(Sub() w.cmdIgnoringList.PerformClick())
        Dim f As frmIgnore = WaitShown(Of frmIgnore)()

        ' Each view: tick an entry that is not selected (a click on its check box), then Add.
        CheckAndAdd(f, Function() f.trvLocalList.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "a.txt"))
        ' A right click on b.txt, then Refresh: Add Selected finds no selection and adds nothing.
        ProgramHost.UI(Sub()
                           Dim oNode As TreeNode = f.trvLocalList.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "b.txt")
                           ' The private MouseDown handler is called with a right click one pixel
                           ' inside the node's bounds, which is how the form marks the node under
                           ' the mouse.
                           ProgramHost.CallPrivate(f, "trvLocalList_MouseDown", f.trvLocalList, New MouseEventArgs(MouseButtons.Right, 1, oNode.Bounds.X + 1, oNode.Bounds.Y + 1, 0))
                       End Sub)
        ClickToolBar(f, f.tlbIgnoreType, 3)
        ProgramHost.UI(Sub() f.mnuAddSel.PerformClick())
        ' Button 0 shows the remote tree. Its root may not be listed yet, so the finder returns
        ' Nothing until it is.
        ClickToolBar(f, f.tlbIgnoreType, 0)
        CheckAndAdd(f, Function() If(f.trvList.Nodes.Count = 0, Nothing, f.trvList.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "r.txt")))
        ClickToolBar(f, f.tlbIgnoreType, 2)
        ProgramHost.UI(Sub() f.lstExtension.Items.Cast(Of ListViewItem).First(Function(i) i.Text = ".jpg").Checked = True)
        ClickToolBar(f, f.tlbOperation, 0)
        ProgramHost.UI(Sub() f.cmdOK.PerformClick())
        WaitDone(oListed)
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        ' The lists as the automated transfer reads them: local paths as it maps them from the
        ' remote ones, remote paths, and types.
        Dim sName As String = ProgramHost.UI(Function() modProfile.GetProfileNameForDesc("jp ign"))
        ' The local entry is the file's full path with a backslash under the local folder, while
        ' the remote entry is joined to the remote folder with a slash.
        Assert.Equal({sLocal & "\a.txt"}, ProgramHost.UI(Function() GlbGetLocalIgnoreList(sName)))
        Assert.Equal({sRemote & "/r.txt"}, ProgramHost.UI(Function() GlbGetRemoteIgnoreList(sName)))
        Assert.Equal({".jpg"}, ProgramHost.UI(Function() GlbGetExtensionIgnoreList(sName)))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub IncludeListOfThePropertiesTakesAFileAndAType()
        Dim sLocal As String = ProgramHost.LocalFolder("inc")
        File.WriteAllText(Path.Combine(sLocal, "b.txt"), "b")
        Dim oNode As TreeNode = NewAutomatedProfile("jp inc", sLocal, "/")
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = oNode)
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuEditProfProps.PerformClick())
        Dim e As frmEditProfileProperties = WaitShown(Of frmEditProfileProperties)()
        ' The include list button sits on the action rules tab, which must be selected first.
        ProgramHost.UI(Sub() e.tbEditProfileProperties.SelectedTab = e.tbActionRules)
        ProgramHost.UI(Sub() e.rbInclude.Checked = True)
        Dim oListed As Threading.ManualResetEvent = Post(Sub() e.btnIncludeList.PerformClick())
        Dim f As frmInclude = WaitShown(Of frmInclude)()
        ' In frmInclude the local tree is shown by button 1, and button 2 shows the types, unlike
        ' the ignore form's numbering.
        ClickToolBar(f, f.tlbIgnoreType, 1)
        CheckAndAdd(f, Function() f.trvLocalList.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "b.txt"))
        ClickToolBar(f, f.tlbIgnoreType, 2)
        ProgramHost.UI(Sub() f.lstExtension.Items.Cast(Of ListViewItem).First(Function(i) i.Text = ".htm").Checked = True)
        ClickToolBar(f, f.tlbOperation, 0)
        ProgramHost.UI(Sub() f.cmdOK.PerformClick())
        WaitDone(oListed)
        ' Only one question follows Finish here, so only one answer is queued.
        Answer(DialogResult.No)
        ProgramHost.UI(Sub() e.BeginInvoke(Sub() e.cmdFinish.PerformClick()))
        WaitDone(oDone)

        Dim p As modProfile.udtProfileRec = StoredProfile("jp inc")
        ' With the include rule chosen, the saved profile has no ignore list at all, only the
        ' include list.
        Assert.Null(p.m_oIgnoreList)
        Assert.Equal({sLocal & "\b.txt"}, p.m_oIncludeList.GetLocalFileIncludeList())
        Assert.Equal({".htm"}, p.m_oIncludeList.GetExtensionIncludeList())
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub TimeZoneSetByHandIsSavedInTheProfile()
        ProgramHost.Start()
        DeleteProfiles(1)
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ProgramHost.UI(Sub() w.OptAutomation.Checked = True)
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        FillServerPage(w, "jp tz", ProgramHost.LocalFolder("tz"), "/")
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        Dim oSet As Threading.ManualResetEvent = Post(Sub() w.btntimezonesetting.PerformClick())
        Dim t As frmtimeZoneSetting = WaitShown(Of frmtimeZoneSetting)()
        ProgramHost.UI(Sub()
                           t.chkTimeZone.Checked = True
                           t.optmanually.Checked = True
                           t.opttzmore.Checked = True
                           ' Only the time of day counts: 2 hours 30 minutes is stored as a
                           ' difference of 150 minutes.
                           t.dtTimeZoneMore.Value = Date.Today.AddHours(2).AddMinutes(30)
                           t.btnok.PerformClick()
                       End Sub)
        WaitDone(oSet)
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        Dim p As modProfile.udtProfileRec = StoredProfile("jp tz")
        ' The hand-set choice is stored as the Manual time zone type, converted to Integer to
        ' compare with the record field.
        Assert.Equal(CInt(TimeZonetype.Manual), p.m_iTimeZonetype)
        Assert.Equal(150, p.m_iTimeZoneDifference)

        ' The properties show it again, and take the automatic detection instead.
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(1, "jp tz"))
        oDone = Post(Sub() gfrm_main.mnuEditProfProps.PerformClick())
        Dim e As frmEditProfileProperties = WaitShown(Of frmEditProfileProperties)()
        ProgramHost.UI(Sub() e.tbEditProfileProperties.SelectedTab = e.tbActionRules)
        oSet = Post(Sub() e.btntimezonesetting.PerformClick())
        t = WaitShown(Of frmtimeZoneSetting)()
        Assert.True(ProgramHost.UI(Function() t.opttzmore.Checked))
        ' Reopened, the dialog rebuilds 150 minutes as a time of day of 02:30.
        Assert.Equal(New TimeSpan(2, 30, 0), ProgramHost.UI(Function() t.dtTimeZoneMore.Value.TimeOfDay))
        ProgramHost.UI(Sub()
                           t.optauto.Checked = True
                           t.btnok.PerformClick()
                       End Sub)
        WaitDone(oSet)
        Answer(DialogResult.No)
        ProgramHost.UI(Sub() e.BeginInvoke(Sub() e.cmdFinish.PerformClick()))
        WaitDone(oDone)
        ' Switching to automatic detection is stored as the Remote time zone type.
        Assert.Equal(CInt(TimeZonetype.Remote), StoredProfile("jp tz").m_iTimeZonetype)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub TimeZoneDetectionUploadsASmallFileAndMeasuresTheServersOffset()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-detect")
        ' The record is only built in memory, to connect with; it is never written to the profile
        ' file.
        Dim oRec As New modProfile.udtProfileRec With {.m_sProfileName = "jp detect", .m_sHostName = ProgramHost.FtpHost,
            .m_sUserName = ProgramHost.FtpUser, .m_sPassWord = ProgramHost.FtpPassword, .m_iServerPort = ProgramHost.FtpPort,
            .m_iOperTimeout = 60, .m_iDataTimeout = 60}
        Dim oDetector As New clsTimeBiasDetector
        Dim sError As String = ProgramHost.UI(
            Function()
                ' The connection, detection and disconnect all run in one call on the window's
                ' thread, and the detector's text result is returned out of it.
                Dim oFTP As CSocksFTPEngine = AFMGetRemoteDirectory.modConnectForProfile.ConnectToFTPServer(oRec)
                oFTP.FTPChangeDirectory(sRemote)
                Dim s As String = oDetector.getRemoteTimeBias(oFTP, Nothing, "jp detect")
                oFTP.FTPDisconnect()
                Return s
            End Function)

        ' A Nothing result means the detection reported no error.
        Assert.Null(sError)
        Assert.True(oDetector.m_bTimeBiasDetected)
        ' The server lists its files in UTC.
        Dim iExpected As Integer = CInt(-TimeZoneInfo.Local.GetUtcOffset(Date.Now).TotalMinutes)
        Assert.InRange(oDetector.getTimeBiasCalculated(), iExpected - 1, iExpected + 1)
        ' The detection's uploaded file is removed again from the remote folder.
        Assert.Empty(Directory.GetFiles(Path.Combine(ProgramHost.FtpRoot, "j-profiles-detect")))
        Assert.False(File.Exists(Path.Combine(Application.StartupPath, "jpdetect.AFM")))
    End Sub

    ' The record format: one "?"-separated line a profile (encrypted), the record number, then
    ' fields 1 to 39 in the order of modProfile's description, read back field by field.
    <Fact>
    Public Sub ProfileRecordIsWrittenAndReadBackFieldByField()
        Dim oIgnore As New cIgnoreList
        oIgnore.Add(New modProfile.udtIgnoreRec With {.m_sName = "x.txt", .m_iType = modProfile.IgnoreType.FILE, .m_sPathOrDesc = "/r/x.txt", .m_bIsLocal = False})
        oIgnore.Add(New modProfile.udtIgnoreRec With {.m_sName = ".tmp", .m_iType = modProfile.IgnoreType.EXTENSION, .m_sPathOrDesc = "Temp", .m_bIsLocal = True})
        Dim oInclude As New cIncludeList
        oInclude.Add(New modProfile.udtIgnoreRec With {.m_sName = "y.txt", .m_iType = modProfile.IgnoreType.FILE, .m_sPathOrDesc = "/l\y.txt", .m_bIsLocal = True})
        Dim r As New modProfile.udtProfileRec With {.m_sHostName = "record.example", .m_sUserName = "ruser", .m_sPassWord = "rpass",
            .m_sLocalFolder = "/l", .m_sRemoteFolder = "/r", .m_oIgnoreList = oIgnore, .m_sProxyName = "proxy", .m_iProxyPort = 1081,
            .m_iServerPort = 2100, .m_iOperTimeout = 95, .m_iDataTimeout = 40, .m_iLoginRetries = 2, .m_bResumeDownload = True,
            .m_bResumeUpload = False, .m_bSafeTransfer = True, .m_iRfnp = 18, .m_iLfnp = 17, .m_iLfoldernp = 11, .m_iRfoldernp = 15,
            .m_bInclSubFol = True, .m_bActive = True, .m_bRemoteCache = False, .m_iCacheExpiry = -1, .m_sProfileDesc = "jp record",
            .m_oIncludeList = oInclude, .m_iLfNewer = 1, .m_iRfNewer = 3, .m_bChangeModificationTimeAfterUpload = True,
            .m_ilsize = 5, .m_irsize = 7, .m_actionrule = 1, .m_iTimeZonetype = 2, .m_iTimeZoneDifference = -90}
        Dim sDesc As String = ProgramHost.UI(Function()
                                                 ' Cleared so that ProfileWrite adds a new record
                                                 ' rather than changing one, since the checks below
                                                 ' expect it to be the last line.
                                                 modProfile.g_bModifyProfile = False
                                                 Return modProfile.ProfileWrite(r)
                                             End Function)
        Assert.Equal("jp record", sDesc)

        Dim sLines() As String = File.ReadAllLines(Path.Combine(Application.StartupPath, "Data", "Profiles.WUM"))
        Dim iCount As Integer = sLines.Length - 1
        ' The decrypted header is the record count followed by "?v2.0".
        Assert.Equal(iCount & "?v2.0", ProgramHost.UI(Function() CryptString(sLines(0), False)))
        Dim sFields() As String = ProgramHost.UI(Function() CryptString(sLines(iCount), False)).Split("?"c)
        ' Positive numbers carry a leading blank where a sign would go, so 2100 becomes " 2100",
        ' while -1 and -90 have none. Booleans are written as "1" or "0". List entries are
        ' name<type<path<local flag, joined by ">", with FILE as 1 and EXTENSION as 3. A trailing
        ' separator leaves a final empty field.
        Assert.Equal({iCount.ToString(), "record.example", "ruser", "rpass", "/l", "/r", "x.txt<1</r/x.txt<0>.tmp<3<Temp<1",
                      " 0", "proxy", " 1081", "0", "", "", "", "0", " 2100", " 95", " 40", " 2", "1", "0", "1", " 18", " 17", " 11", " 15",
                      "1", "1", "0", "-1", "jp record", "y.txt<1</l\y.txt<1", " 1", " 3", "1", " 5", " 7", " 1", " 2", "-90", ""}, sFields)

        ' ProfileRead takes the same number that is written in the record's first field.
        Dim p As modProfile.udtProfileRec = ProgramHost.UI(Function() modProfile.ProfileRead(iCount))
        ' The profile list shows each record as user@host.
        Assert.Equal("ruser@record.example", ProgramHost.UI(Function() modProfile.GetProfileList()(iCount)))
        Assert.Equal({"record.example", "ruser", "rpass", "/l", "/r", "jp record"},
                     {p.m_sHostName, p.m_sUserName, p.m_sPassWord, p.m_sLocalFolder, p.m_sRemoteFolder, p.m_sProfileDesc})
        Assert.Equal({2100, 95, 40, 2, 18, 17, 11, 15, -1, 1, 3, 5, 7, 1, 2, -90},
                     {p.m_iServerPort, p.m_iOperTimeout, p.m_iDataTimeout, p.m_iLoginRetries, p.m_iRfnp, p.m_iLfnp, p.m_iLfoldernp,
                      p.m_iRfoldernp, p.m_iCacheExpiry, p.m_iLfNewer, p.m_iRfNewer, p.m_ilsize, p.m_irsize, p.m_actionrule,
                      p.m_iTimeZonetype, p.m_iTimeZoneDifference})
        Assert.Equal({True, False, True, True, True, False, True},
                     {p.m_bResumeDownload, p.m_bResumeUpload, p.m_bSafeTransfer, p.m_bInclSubFol, p.m_bActive, p.m_bRemoteCache,
                      p.m_bChangeModificationTimeAfterUpload})
        Assert.Equal({"/r/x.txt"}, p.m_oIgnoreList.GetRemoteIgnoreList())
        Assert.Equal({".tmp"}, p.m_oIgnoreList.GetExtensionIgnoreList())
        Assert.Equal({"/l\y.txt"}, p.m_oIncludeList.GetLocalFileIncludeList())
        ' The bulk reader reads the same fields.
        Dim a As modProfile.udtProfileRec = ProgramHost.UI(Function() modProfile.GetAllProfileRecords()(iCount - 1))
        Assert.Equal({"jp record", "1", "3", "True"}, {a.m_sProfileDesc, CStr(a.m_iLfNewer), CStr(a.m_iRfNewer), CStr(a.m_bChangeModificationTimeAfterUpload)})
        Assert.Equal({"/l\y.txt"}, a.m_oIncludeList?.GetLocalFileIncludeList())
        Assert.Equal("", ProgramHost.TakeErrors())
        ' The record is removed by its number, because it never had a tree node for Dispose to
        ' find.
        ProgramHost.UI(Sub() modProfile.DeleteProfile(CShort(iCount)))
    End Sub

    ' The server page's checks show their message and keep the wizard open on the page.
    <Fact>
    Public Sub WizardRefusesAnEmptyOrTakenNameAnEmptyHostAndMissingFolders()
        NewQuickConnectProfile("jp taken", ProgramHost.LocalFolder("taken"), "/")
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        Dim sLocal As String = ProgramHost.LocalFolder("val")
        ' Each case breaks a single field and pairs it with the message expected. "JP Taken"
        ' differs from the existing name only in case, so the name check ignores case. A single
        ' blank counts as no host, and "pub" lacks the leading slash.
        Dim oCases As New List(Of Tuple(Of Action, AFM_Message.AFM_Messages)) From {
            Tuple.Create(Of Action, AFM_Message.AFM_Messages)(Sub() w.txtProfileDesc.Text = "", AFM_Message.AFM_Messages.AlertEnterProfileDesc),
            Tuple.Create(Of Action, AFM_Message.AFM_Messages)(Sub() w.txtProfileDesc.Text = "JP Taken", AFM_Message.AFM_Messages.AlertProfileExists),
            Tuple.Create(Of Action, AFM_Message.AFM_Messages)(Sub() w.txtHostName.Text = " ", AFM_Message.AFM_Messages.AlertEnterHostName),
            Tuple.Create(Of Action, AFM_Message.AFM_Messages)(Sub() w.txtLocalFolder.Text = sLocal & "-missing", AFM_Message.AFM_Messages.AlertEnterFolderPath),
            Tuple.Create(Of Action, AFM_Message.AFM_Messages)(Sub() w.txtRemoteFolder.Text = "pub", AFM_Message.AFM_Messages.EnterRemoteFolderPath)}
        For Each oCase In oCases
            ' The page is filled validly again each round, so each case carries only its own
            ' fault.
            FillServerPage(w, "jp valid", sLocal, "/")
            ProgramHost.UI(oCase.Item1)
            Dim sMessage As Func(Of String) = Answer()
            Post(Sub() w.btnFinish.PerformClick())
            ProgramHost.WaitAnswered()
            Assert.Equal(MessageText(oCase.Item2), sMessage())
            ' After the message the wizard is still open and still on the server page.
            Assert.True(ProgramHost.UI(Function() w.Visible AndAlso w.pnlFTPServer.Visible))
        Next
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Null(ProfileNode(0, "jp valid"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' The unregistered copy keeps one automated transfer profile: a second one is refused with
    ' the limit window, and the wizard turns to a quick connect profile.
    <Fact>
    Public Sub UnregisteredCopyRefusesASecondAutomatedProfile()
        NewAutomatedProfile("jp only", ProgramHost.LocalFolder("only"), "/")
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ProgramHost.UI(Sub() w.OptAutomation.Checked = True)
        Dim oLimit As frmBackUpExceed = Nothing
        ' The handler is registered before Next because Next shows the limit window at once. It
        ' keeps the window for the assert and presses Continue.
        ProgramHost.WhenShown(Of frmBackUpExceed)(Sub(f)
                                                     oLimit = f
                                                     f.btnContinue.PerformClick()
                                                 End Sub)
        Post(Sub() w.btnNext.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.NotNull(oLimit)
        ' After Continue, the wizard switches to quick connect and goes back to its welcome page.
        Assert.True(ProgramHost.UI(Function() w.OptQuickConnect.Checked AndAlso w.pnlWelcome.Visible))
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal(1, ProgramHost.UI(Function() gfrm_main.trvProfiles.Nodes(1).Nodes.Count))

        ' Duplicating it, or converting a quick connect profile, is refused as well.
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(1, "jp only"))
        oLimit = Nothing
        ProgramHost.WhenShown(Of frmBackUpExceed)(Sub(f)
                                                     oLimit = f
                                                     f.btnContinue.PerformClick()
                                                 End Sub)
        ' Duplicating the one automated profile shows the same limit window, and the click returns
        ' without opening the wizard.
        WaitDone(Post(Sub() gfrm_main.Mnuduplicateprofile.PerformClick()))
        Assert.NotNull(oLimit)

        NewQuickConnectProfile("jp noconv", ProgramHost.LocalFolder("noconv"), "/")
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(0, "jp noconv"))
        oLimit = Nothing
        ProgramHost.WhenShown(Of frmBackUpExceed)(Sub(f)
                                                     oLimit = f
                                                     f.btnContinue.PerformClick()
                                                 End Sub)
        WaitDone(Post(Sub() gfrm_main.MnuConvertAutomationProfile.PerformClick()))
        Assert.NotNull(oLimit)
        ' After both refusals the automated root still holds just the one profile.
        Assert.Equal(1, ProgramHost.UI(Function() gfrm_main.trvProfiles.Nodes(1).Nodes.Count))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' The server page's host check: a name may end in a digit; text of digits and dots only must
    ' be a full IP address.
    <Fact>
    Public Sub HostCheckTakesANameEndingInADigit()
        Assert.True(ProgramHost.UI(Function() ModFunction.CheckHostNameForRegularExpression("server1")))
        Assert.True(ProgramHost.UI(Function() ModFunction.CheckHostNameForRegularExpression("127.0.0.1")))
        ' Only three parts of digits and dots are not a full IP address, so the check fails.
        Assert.False(ProgramHost.UI(Function() ModFunction.CheckHostNameForRegularExpression("192.168.1")))
    End Sub

    ' Profiles written from two threads at once: every record is kept.
    <Fact>
    Public Sub ProfilesWrittenFromTwoThreadsAtOnceAreAllKept()
        Dim iBefore As Integer = ProgramHost.UI(Function() modProfile.GetProfilesCount())
        modProfile.g_bModifyProfile = False
        ' Two threads each write ten records outside the window's thread, so 20 records are
        ' expected in all.
        Dim oWriters() As Threading.Thread = Enumerable.Range(0, 2).Select(Function(t) New Threading.Thread(
            Sub()
                For i As Integer = 1 To 10
                    modProfile.ProfileWrite(New modProfile.udtProfileRec With {.m_sHostName = "race" & t & "x" & i & ".example",
                        .m_sUserName = "u", .m_sPassWord = "p", .m_sLocalFolder = "/", .m_sRemoteFolder = "/", .m_sProfileDesc = "jp race " & t & " " & i})
                Next
            End Sub)).ToArray()
        Array.ForEach(oWriters, Sub(o) o.Start())
        Array.ForEach(oWriters, Sub(o) o.Join())
        Try
            Assert.Equal(iBefore + 20, ProgramHost.UI(Function() CInt(modProfile.GetProfilesCount())))
        Finally
            ProgramHost.UI(Sub()
                               ' Counting down from the last record to iBefore + 1 removes exactly
                               ' the records this test added; with 5 before and 25 after, it
                               ' deletes 25 down to 6.
                               For i As Integer = modProfile.GetProfilesCount() To iBefore + 1 Step -1
                                   modProfile.DeleteProfile(CShort(i))
                               Next
                           End Sub)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Fifty profiles are the most the program keeps: File > New Profile then shows the limit.
    <Fact>
    Public Sub FiftyProfilesAreTheLimit()
        Dim iBefore As Integer = ProgramHost.UI(Function() modProfile.GetProfilesCount())
        ' The node count includes the two roots, so 2 is subtracted to get the number of profiles,
        ' and the loop tops it up to 50.
        Dim iNodes As Integer = ProgramHost.UI(Function() gfrm_main.trvProfiles.GetNodeCount(True) - 2)
        ProgramHost.UI(Sub()
                           modProfile.g_bModifyProfile = False
                           For i As Integer = iNodes + 1 To 50
                               modProfile.ProfileWrite(New modProfile.udtProfileRec With {.m_sHostName = "limit" & i & ".example",
                                   .m_sUserName = "u", .m_sPassWord = "p", .m_sLocalFolder = "/", .m_sRemoteFolder = "/", .m_sProfileDesc = "jp limit " & i})
                           Next
                           ReloadProfiles()
                       End Sub)
        Try
            Dim sMessage As Func(Of String) = Answer()
            WaitDone(Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick()))
            ' The limit message is filled in with "50" as its argument.
            Assert.Equal(MessageText(AFM_Message.AFM_Messages.AFM_DEMOVERSIONMAXPROFILELIMIT, "50"), sMessage())
        Finally
            ProgramHost.UI(Sub()
                               For i As Integer = modProfile.GetProfilesCount() To iBefore + 1 Step -1
                                   modProfile.DeleteProfile(CShort(i))
                               Next
                               ReloadProfiles()
                           End Sub)
        End Try
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' The wizard keeps a network share's leading double backslash and collapses doubled ones
    ' after it.
    <Fact>
    Public Sub WizardKeepsTheLeadingDoubleBackslashOfANetworkShare()
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ProgramHost.UI(Sub() w.OptAutomation.Checked = True)
        FillServerPage(w, "jp share", "\\jpshare\\in", "/")
        Assert.Equal("\\jpshare\in", ProgramHost.UI(Function() CType(ProgramHost.CallPrivate(w, "GetProfile", 1), modProfile.udtProfileRec).m_sLocalFolder))
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
    End Sub

    ' The scheduler's profile list of a missing profile file is reported, not retried forever; on
    ' the UI thread, as the scheduler window asks for it there.
    <Fact>
    Public Sub AutomationProfileListOfAMissingFileEnds()
        ' oList starts as a string, so the Null assert shows the call returned Nothing rather than
        ' never assigning.
        Dim oList As Object = "not ended"
        ' The call is posted to the window's thread, and WaitDone ends the test if it never
        ' returns.
        WaitDone(Post(Sub() oList = GetAutomationProfileList(Path.Combine(Application.StartupPath, "Data", "jp-missing.WUM"), "?")), 20)
        Assert.Null(oList)
        ' The failure is logged under the reader's name instead of being retried.
        Assert.Contains("GetAutomationProfileList", ProgramHost.TakeErrors())
    End Sub

    ' Stop during an expanded folder's listing ends it; its end touches the controls on their own
    ' thread only.
    <Fact>
    Public Sub RemoteFolderStopEndsAnExpandedFoldersListing()
        ProgramHost.RemoteFolder("j-profiles-stop")
        ' Three thousand sub-folders make the listing long enough to be stopped partway through.
        For i As Integer = 1 To 3000
            Directory.CreateDirectory(Path.Combine(ProgramHost.FtpRoot, "j-profiles-stop", "d" & i))
        Next
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        FillServerPage(w, "jp stop", ProgramHost.LocalFolder("stop"), "")
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            Dim oBrowsed As Threading.ManualResetEvent = Post(Sub() w.cmdRemoteBrowse.PerformClick())
            Dim r As frmRemoteFolder = WaitShown(Of frmRemoteFolder)()
            Dim oFolder As TreeNode = FirstListedFolder(r, "j-profiles-stop")
            ProgramHost.UI(Sub() oFolder.Expand())
            Dim dtEnd As Date = Date.Now.AddSeconds(30)
            ' Waits until the expansion has begun adding entries before pressing Stop.
            While ProgramHost.UI(Function() oFolder.Nodes.Count < 2) AndAlso Date.Now < dtEnd
                Threading.Thread.Sleep(20)
            End While
            ' The Stop button's private handler is called directly on the window's thread.
            ProgramHost.UI(Sub() ProgramHost.CallPrivate(r, "btnWaitCancel_Click", Nothing, EventArgs.Empty))
            ' Between 2 and 2999 entries shows the listing had begun but was cut short before all
            ' 3000 came in.
            Assert.InRange(ProgramHost.UI(Function() oFolder.Nodes.Count), 2, 2999)
            ' Once stopped, the loading label is hidden and OK is enabled again.
            Assert.True(ProgramHost.UI(Function() Not r.lblLoading.Visible AndAlso r.cmdOK.Enabled))
            ProgramHost.UI(Sub() r.cmdCancel.PerformClick())
            WaitDone(oBrowsed)
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
