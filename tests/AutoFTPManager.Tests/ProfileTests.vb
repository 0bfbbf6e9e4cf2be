Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' The profile jobs of the main window, against the local FTP server: new automated transfer
' profile, quick connect, test connection, edit properties, duplicate, convert, delete, remote
' folder, ignore and include lists, time zone, Quick Start; then the rules they rest on.
Public Class ProfileTests
    Public Sub New()
        ProgramHost.Start()
    End Sub

    <Fact>
    Public Sub FileNewProfileWritesAnAutomatedProfileShownInTheTree()
        Dim sLocal As String = ProgramHost.LocalFolder("new")
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-new")
        Dim oNode As TreeNode = NewAutomatedProfile("jp new", sLocal, sRemote)

        Assert.NotNull(oNode)
        Dim p As modProfile.udtProfileRec = StoredProfile("jp new")
        Assert.Equal(ProgramHost.FtpHost, p.m_sHostName)
        Assert.Equal(ProgramHost.FtpUser, p.m_sUserName)
        Assert.Equal(sLocal, p.m_sLocalFolder)
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        Assert.Equal(ProgramHost.FtpPort, p.m_iServerPort)
        Assert.Equal(120, p.m_iOperTimeout)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub FileQuickConnectWritesAQuickConnectProfile()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-quick")
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        Assert.True(ProgramHost.UI(Function() w.OptQuickConnect.Checked))
        FillServerPage(w, "jp quick", ProgramHost.LocalFolder("quick"), sRemote)
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(0, "jp quick"))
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
        Assert.Equal("Test Connection succeeded ", CloseMsgBox())

        ProgramHost.UI(Sub() w.txtPassword.Text = "wrong")
        Dim sRefusal As Func(Of String) = Answer()
        Post(Sub() w.btntestconnection.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Contains("530", sRefusal())
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub RemoteFolderBrowseListsTheServersFoldersAndReturnsTheChosenOne()
        ProgramHost.RemoteFolder("j-profiles-browse")
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        FillServerPage(w, "jp browse", ProgramHost.LocalFolder("browse"), "")
        Dim oBrowsed As Threading.ManualResetEvent = Post(Sub() w.cmdRemoteBrowse.PerformClick())
        Dim r As frmRemoteFolder = WaitShown(Of frmRemoteFolder)()
        Dim oFolder As TreeNode = Nothing
        Dim dtEnd As Date = Date.Now.AddSeconds(30)
        While oFolder Is Nothing AndAlso Date.Now < dtEnd
            Threading.Thread.Sleep(200)
            oFolder = ProgramHost.UI(Function() If(r.trvRemote.Nodes.Count = 0, Nothing, r.trvRemote.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "j-profiles-browse")))
        End While
        Assert.NotNull(oFolder)
        ProgramHost.UI(Sub() r.trvRemote.SelectedNode = oFolder)
        ProgramHost.UI(Sub() r.cmdOK.PerformClick())
        WaitDone(oBrowsed)
        Assert.Equal("/j-profiles-browse", ProgramHost.UI(Function() w.txtRemoteFolder.Text))
        ProgramHost.UI(Sub() w.btnCancel.PerformClick())
        WaitDone(oDone)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub QuickStartOffersTheNewQuickConnectWizard()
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
        Dim oNode As TreeNode = NewAutomatedProfile("jp edit", ProgramHost.LocalFolder("edit"), "/")
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = oNode)
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuEditProfProps.PerformClick())
        Dim e As frmEditProfileProperties = WaitShown(Of frmEditProfileProperties)()
        Assert.Equal("jp edit", ProgramHost.UI(Function() e.txtProfileDesc.Text))
        ProgramHost.UI(Sub()
                           e.txtProfileDesc.Text = "jp edited"
                           e.txtRemoteFolder.Text = sRemote
                           e.cmbTransferMode.SelectedIndex = 1
                           e.txtDataTimeout.Text = "77"
                           e.cmbRfnp.SelectedIndex = 1
                           e.cmbLfnp.SelectedIndex = 3
                       End Sub)
        ' The changed name and folder ask whether the profile's tasks may go; after the save, the
        ' main window offers to open the file manager.
        Answer(DialogResult.Yes)
        Answer(DialogResult.No)
        ProgramHost.UI(Sub() e.BeginInvoke(Sub() e.cmdFinish.PerformClick()))
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(1, "jp edited"))
        Dim p As modProfile.udtProfileRec = StoredProfile("jp edited")
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        Assert.True(p.m_bActive)
        Assert.Equal(77, p.m_iDataTimeout)
        Assert.Equal(5, p.m_iRfnp)
        Assert.Equal(17, p.m_iLfnp)
        Assert.Equal(ProgramHost.FtpPort, p.m_iServerPort)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DuplicateProfileCopiesAQuickConnectProfileIntoANewOne()
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-dup")
        NewQuickConnectProfile("jp dup", ProgramHost.LocalFolder("dup"), sRemote)
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(0, "jp dup"))
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.Mnuduplicateprofile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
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
        DeleteProfiles(1)
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = ProfileNode(0, "jp conv"))
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.MnuConvertAutomationProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        Assert.True(ProgramHost.UI(Function() w.OptAutomation.Checked))
        Assert.Equal(sLocal, ProgramHost.UI(Function() w.txtLocalFolder.Text))
        ProgramHost.UI(Sub() w.txtProfileDesc.Text = "jp conv auto")
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)

        Assert.NotNull(ProfileNode(1, "jp conv auto"))
        Dim p As modProfile.udtProfileRec = StoredProfile("jp conv auto")
        Assert.Equal(sRemote, p.m_sRemoteFolder)
        Assert.Equal(ProgramHost.FtpPassword, p.m_sPassWord)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub DeleteProfileRemovesTheProfileItsBackupEntriesAndCache()
        Dim oNode As TreeNode = NewAutomatedProfile("jp del", ProgramHost.LocalFolder("del"), "/")
        Dim sName As String = ProgramHost.UI(Function() modProfile.GetProfileNameForDesc("jp del"))
        Dim sCache As String = Path.Combine(Application.StartupPath, sName & ".cache")
        File.WriteAllText(sCache, "")
        ProgramHost.UI(Sub()
                           Dim oBackups As New clsBackupFileHandling
                           oBackups.writeBackupRecord(New structBackupInfo With {.szBackupLabel = "jp del backup", .szProfileName = sName,
                               .szDescription = "", .szDate = Date.Now.ToString(), .szDestination = "/tmp", .szStatus = "Success"})
                           oBackups.closeBackupFile()
                       End Sub)
        Assert.Equal(sName, ProgramHost.UI(Function() New clsBackupFileHandling().getProfileName("jp del backup")))

        DeleteProfile(oNode)

        Assert.Null(ProfileNode(1, "jp del"))
        Assert.DoesNotContain("jp del", ProgramHost.UI(Function() modProfile.GetProfileDescList()))
        Assert.False(File.Exists(sCache))
        Assert.DoesNotContain("jp del backup", ProgramHost.UI(Function() New clsBackupFileHandling().getBackupList()).Cast(Of String))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub IgnoreListTakesLocalRemoteAndTypeEntriesIntoTheProfile()
        Dim sLocal As String = ProgramHost.LocalFolder("ign")
        File.WriteAllText(Path.Combine(sLocal, "a.txt"), "a")
        Dim sRemote As String = ProgramHost.RemoteFolder("j-profiles-ign")
        File.WriteAllText(Path.Combine(ProgramHost.FtpRoot, "j-profiles-ign", "r.txt"), "r")
        ProgramHost.Start()
        DeleteProfiles(1)
        Dim oDone As Threading.ManualResetEvent = Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ProgramHost.UI(Sub() w.OptAutomation.Checked = True)
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        FillServerPage(w, "jp ign", sLocal, sRemote)
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        Dim oListed As Threading.ManualResetEvent = Post(Sub() w.cmdIgnoringList.PerformClick())
        Dim f As frmIgnore = WaitShown(Of frmIgnore)()

        ' Each view: tick an entry that is not selected (a click on its check box), then Add.
        CheckAndAdd(f, Function() f.trvLocalList.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "a.txt"))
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
        ProgramHost.UI(Sub() e.tbEditProfileProperties.SelectedTab = e.tbActionRules)
        ProgramHost.UI(Sub() e.rbInclude.Checked = True)
        Dim oListed As Threading.ManualResetEvent = Post(Sub() e.btnIncludeList.PerformClick())
        Dim f As frmInclude = WaitShown(Of frmInclude)()
        ClickToolBar(f, f.tlbIgnoreType, 1)
        CheckAndAdd(f, Function() f.trvLocalList.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "b.txt"))
        ClickToolBar(f, f.tlbIgnoreType, 2)
        ProgramHost.UI(Sub() f.lstExtension.Items.Cast(Of ListViewItem).First(Function(i) i.Text = ".htm").Checked = True)
        ClickToolBar(f, f.tlbOperation, 0)
        ProgramHost.UI(Sub() f.cmdOK.PerformClick())
        WaitDone(oListed)
        Answer(DialogResult.No)
        ProgramHost.UI(Sub() e.BeginInvoke(Sub() e.cmdFinish.PerformClick()))
        WaitDone(oDone)

        Dim p As modProfile.udtProfileRec = StoredProfile("jp inc")
        Assert.Null(p.m_oIgnoreList)
        Assert.Equal({sLocal & "\b.txt"}, p.m_oIncludeList.GetLocalFileIncludeList())
        Assert.Equal({".htm"}, p.m_oIncludeList.GetExtensionIncludeList())
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
