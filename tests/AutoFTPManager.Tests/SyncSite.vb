Imports System.IO
Imports System.Threading
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile

' A local and a remote folder that differ, and the automated transfer profile that joins them. The
' unregistered copy lets only the first automated transfer profile of the tree run, so the site
' takes that profile (it writes it as modProfile does when there is none) and points its record at
' its own folders, keeping the profile's description.
Public Class SyncSite
    Public ReadOnly Local As String
    Public ReadOnly RemotePath As String
    Public ReadOnly Remote As String
    Public Profile As udtProfileRec
    Public ProfileName As String
    Public ProfileDesc As String

    Public Sub New(ByVal sName As String)
        Local = ProgramHost.LocalFolder("j-sync-" & sName)
        RemotePath = ProgramHost.RemoteFolder("j-sync-" & sName)
        Remote = ProgramHost.FtpRoot & RemotePath
        ' The wizard's defaults: upload and download what is missing on the other side, and
        ' replace the older copy by the newer one.
        Profile.m_sHostName = ProgramHost.FtpHost
        Profile.m_sUserName = ProgramHost.FtpUser
        Profile.m_sPassWord = ProgramHost.FtpPassword
        Profile.m_sLocalFolder = Local
        Profile.m_sRemoteFolder = RemotePath
        Profile.m_oIgnoreList = New cIgnoreList
        Profile.m_oIncludeList = New cIncludeList
        Profile.m_iServerPort = ProgramHost.FtpPort
        Profile.m_iOperTimeout = 60
        Profile.m_iDataTimeout = 60
        Profile.m_iLoginRetries = 1
        Profile.m_iRfnp = 1
        Profile.m_iLfnp = 3
        Profile.m_iRfoldernp = 15
        Profile.m_iLfoldernp = 11
        Profile.m_bInclSubFol = True
        Profile.m_iCacheExpiry = -1
        Profile.m_actionrule = eActionRules.TIME_STAMP
        Profile.m_iLfNewer = 1
        Profile.m_iRfNewer = 3
        Profile.m_iTimeZonetype = -1
    End Sub

    ' An entry of the profile's ignore or include list, as the profile forms make it: a file by
    ' its full path on its side (on this side the local folder and "\" and the name, as the forms'
    ' local tree joins them), an extension by its name.
    Public Shared Function ListEntry(ByVal sName As String, ByVal eType As IgnoreType, ByVal sPathOrDesc As String, ByVal bLocal As Boolean) As udtIgnoreRec
        Dim oEntry As udtIgnoreRec
        oEntry.m_sName = sName
        oEntry.m_iType = eType
        oEntry.m_sPathOrDesc = sPathOrDesc
        oEntry.m_bIsLocal = bLocal
        Return oEntry
    End Function

    ' A file of the given text on one side, last written the given days before the start of the
    ' current hour (a whole minute, so that two sides written alike compare equal).
    Public Sub LocalFile(ByVal sRelative As String, ByVal sText As String, Optional ByVal dDaysAgo As Double = 0)
        WriteFile(Path.Combine(Local, sRelative), sText, dDaysAgo)
    End Sub

    Public Sub RemoteFile(ByVal sRelative As String, ByVal sText As String, Optional ByVal dDaysAgo As Double = 0)
        WriteFile(Path.Combine(Remote, sRelative), sText, dDaysAgo)
        Process.Start("chmod", "-R a+rwX """ & Remote & """").WaitForExit()
    End Sub

    Private Shared Sub WriteFile(ByVal sFile As String, ByVal sText As String, ByVal dDaysAgo As Double)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllText(sFile, sText)
        Dim dtNow As Date = Date.UtcNow
        File.SetLastWriteTimeUtc(sFile, New Date(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, 0, 0, DateTimeKind.Utc).AddDays(-dDaysAgo))
    End Sub

    Public Function LocalText(ByVal sRelative As String) As String
        Dim sFile As String = Path.Combine(Local, sRelative)
        Return If(File.Exists(sFile), File.ReadAllText(sFile), Nothing)
    End Function

    Public Function RemoteText(ByVal sRelative As String) As String
        Dim sFile As String = Path.Combine(Remote, sRelative)
        Return If(File.Exists(sFile), File.ReadAllText(sFile), Nothing)
    End Function

    ' Writes the profile as modProfile writes a new one and puts it into the Profiles pane as the
    ' main window puts a profile that the New Profile wizard wrote. The unregistered copy runs the
    ' first automated transfer profile only (frmMain.CheckForLimit), so its node goes first; it is
    ' selected.
    Public Sub Save()
        ProgramHost.Start()
        ProgramHost.UI(Sub()
                           Dim oMain As frmMain = ModuleMain.gfrm_main
                           Profile.m_sProfileDesc = "j-sync " & RemotePath.Substring(1)
                           ProfileDesc = ProfileWrite(Profile)
                           oMain.trvProfiles.Nodes(1).Nodes.Insert(0, New TreeNode(ProfileDesc, 2, 2))
                           ProgramHost.CallPrivate(oMain, "AddSubItemsToProfileLV", ProfileList().Items.Add(ProfileDesc, 0))
                           BuildProfRedirectHash()
                           ProfileName = GetProfileNameForDesc(ProfileDesc)
                           oMain.trvProfiles.SelectedNode = oMain.trvProfiles.Nodes(1).Nodes(0)
                       End Sub)
    End Sub

    ' Starts a command of the main window (a menu item's click, a handler) the way the message loop
    ' starts it, so that the test can answer its modal windows; the event is set when it returned.
    Public Shared Function Begin(ByVal oCommand As Action) As ManualResetEvent
        Dim oDone As New ManualResetEvent(False)
        ProgramHost.UI(Sub() ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub()
                                                                                     Try
                                                                                         oCommand()
                                                                                     Finally
                                                                                         oDone.Set()
                                                                                     End Try
                                                                                 End Sub)))
        Return oDone
    End Function

    Public Shared Sub Run(ByVal oCommand As Action)
        If Not Begin(oCommand).WaitOne(120000) Then Throw New TimeoutException("The command did not end: " & ProgramHost.TakeErrors())
    End Sub

    ' Clicks a button of the main window's toolbar.
    Public Shared Sub ClickToolbar(ByVal oButton As Func(Of frmMain, ToolBarButton))
        Run(Sub() ProgramHost.CallPrivate(ModuleMain.gfrm_main, "toolbar1_ButtonClick", ModuleMain.gfrm_main.ToolBar1, New ToolBarButtonClickEventArgs(oButton(ModuleMain.gfrm_main))))
    End Sub

    ' Answers the next message of the program (frmAutoSizeMessage) with its Yes or No button.
    Public Shared Sub Answer(ByVal bYes As Boolean)
        ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(f) DirectCast(If(bYes, f.btnYes, f.btnNo), Button).PerformClick())
    End Sub

    ' Waits until the condition holds.
    Public Shared Sub WaitUntil(ByVal oCondition As Func(Of Boolean), ByVal sWhat As String, Optional ByVal iSeconds As Integer = 60)
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do Until oCondition()
            If Date.Now > dtEnd Then Throw New TimeoutException(sWhat & vbLf & ProgramHost.TakeErrors())
            Thread.Sleep(50)
        Loop
    End Sub

    ' The tab's Continue File Transfer button.
    Public Sub [Continue]()
        Run(Sub() ProgramHost.CallPrivate(Controls(), "btnsynch_Click", Nothing, EventArgs.Empty))
    End Sub

    ' Waits for the scan of the profile's tab to end with something to transfer: its Continue
    ' button is enabled.
    Public Sub WaitScanned()
        WaitUntil(Function() ProgramHost.UI(Function() TabButton("btnsynch").Enabled), "The scan did not end: " & Comment())
    End Sub

    ' Writes the profile, starts its automated transfer from the toolbar and returns the tab's
    ' queue once the scan has ended.
    Public Function Scan() As List(Of String())
        Save()
        ClickToolbar(Function(f) f.tbSynchronize)
        WaitEnded()
        Return Queue()
    End Function

    ' Continues the scanned transfer and returns the comment it ended with.
    Public Function Transfer() As String
        [Continue]()
        Return WaitEnded()
    End Function

    ' A private field of the program's object (a WithEvents one is kept in "_" & its name).
    Public Shared Function Field(ByVal oOwner As Object, ByVal sName As String) As Object
        Dim oFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim oField As Reflection.FieldInfo = If(oOwner.GetType().GetField(sName, oFlags), oOwner.GetType().GetField("_" & sName, oFlags))
        Return oField.GetValue(oOwner)
    End Function

    Public Shared Function Field(ByVal sName As String) As Object
        Return Field(ModuleMain.gfrm_main, sName)
    End Function

    Public Shared Function ProfileList() As ListView
        Return DirectCast(Field("lstProfile"), ListView)
    End Function

    ' The profile's "[Automated Transfer]" or "[Preview Synchronization]" tab controls.
    Public Function Controls() As cSynchControls
        Return ProgramHost.UI(Function()
                                  Dim arControls() As cSynchControls = DirectCast(Field("arSynchControls"), cSynchControls())
                                  Return arControls(ModuleMain.gfrm_main.getProfileControlsIndex(ProfileName))
                              End Function)
    End Function

    ' A button of the profile's tab: btnsynch (Continue File Transfer) or btnStopSynch.
    Public Function TabButton(ByVal sName As String) As Button
        Return ProgramHost.UI(Function() DirectCast(Field(Controls(), sName), Button))
    End Function

    ' The rows of the tab's queue: file, reason, action, status.
    Public Function Queue() As List(Of String())
        Return ProgramHost.UI(Function()
                                  Dim oRows As New List(Of String())
                                  For Each oItem As ListViewItem In Controls().GetProfileSynchControls().m_olstSynchQueue.Items
                                      oRows.Add(oItem.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
                                  Next
                                  Return oRows
                              End Function)
    End Function

    ' The titles of the main window's tabs.
    Public Shared Function AllTabs() As List(Of String)
        Return ProgramHost.UI(Function()
                                  Dim oTitles As New List(Of String)
                                  Dim oPages As Crownwood.Magic.Controls.TabPageCollection = ModuleMain.gfrm_main._filler.TabPages
                                  For i As Integer = 0 To oPages.Count - 1
                                      oTitles.Add(oPages(i).Title)
                                  Next
                                  Return oTitles
                              End Function)
    End Function

    ' The titles of the main window's tabs that belong to the profile.
    Public Function Tabs() As List(Of String)
        Return AllTabs().FindAll(Function(t) t.StartsWith(ProfileDesc & " ["))
    End Function

    ' The comment column of the profile's row in the main window's profile list.
    Public Function Comment() As String
        Return ProgramHost.UI(Function()
                                  For Each oItem As ListViewItem In ProfileList().Items
                                      If oItem.Text = ProfileDesc Then Return oItem.SubItems(3).Text
                                  Next
                                  Return Nothing
                              End Function)
    End Function

    ' Waits until the profile's run has ended (its thread slot is gone) and returns the comment.
    Public Function WaitEnded(Optional ByVal iSeconds As Integer = 60) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            Thread.Sleep(200)
            If Not ProgramHost.UI(Function() ModuleMain.gfrm_main.objMainSynchThread.isProfileOpearting(ProfileName)) Then Return Comment()
        Loop Until Date.Now > dtEnd
        Throw New TimeoutException("The automated transfer did not end: " & Comment())
    End Function
End Class
