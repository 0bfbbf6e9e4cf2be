Imports System.IO
Imports System.Threading
Imports AutoFTPManager

' The automated transfer jobs of the main window, each through the program's own menu
' items, toolbar buttons and handlers, against the FTP server of tests/ftpserver.sh.
Public Class SyncTests

    ' A local and a remote folder that differ in several files and a sub-folder each.
    Private Shared Function DifferingSite(ByVal sName As String) As SyncSite
        Dim oSite As New SyncSite(sName)
        oSite.LocalFile("same.txt", "same", 2)
        oSite.RemoteFile("same.txt", "same", 2)
        oSite.LocalFile("up.txt", "local only")
        oSite.LocalFile("lsub/inner.txt", "local sub-folder")
        oSite.RemoteFile("down.txt", "remote only")
        oSite.RemoteFile("rsub/deep.txt", "remote sub-folder")
        oSite.LocalFile("localnewer.txt", "local newer")
        oSite.RemoteFile("localnewer.txt", "remote older", 3)
        oSite.LocalFile("remotenewer.txt", "local older", 3)
        oSite.RemoteFile("remotenewer.txt", "remote newer")
        Return oSite
    End Function

    <Fact>
    Public Sub AutomatedTransferFromToolbarMovesTheMissingAndOlderFilesBothWays()
        Dim oSite As SyncSite = DifferingSite("toolbar")
        oSite.Save()

        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        Dim oQueue As List(Of String()) = oSite.Queue()
        Assert.Equal(6, oQueue.Count)
        Assert.Contains(oQueue, Function(r) r(0).EndsWith("up.txt") AndAlso r(2) = "Upload")
        Assert.Contains(oQueue, Function(r) r(0).EndsWith("down.txt") AndAlso r(2) = "Download")

        oSite.Continue()
        Assert.Equal("Automated Transfer Completed ", oSite.WaitEnded())

        Assert.Equal("local only", oSite.RemoteText("up.txt"))
        Assert.Equal("local sub-folder", oSite.RemoteText("lsub/inner.txt"))
        Assert.Equal("remote only", oSite.LocalText("down.txt"))
        Assert.Equal("remote sub-folder", oSite.LocalText("rsub/deep.txt"))
        Assert.Equal("local newer", oSite.RemoteText("localnewer.txt"))
        Assert.Equal("remote newer", oSite.LocalText("remotenewer.txt"))
        Assert.All(oSite.Queue(), Sub(r) Assert.EndsWith("completed", r(3)))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub AutomatedTransferOfALocalFolderTypedWithATrailingSlashKeepsTheNames()
        Dim oSite As New SyncSite("slash")
        oSite.LocalFile("sub/x.txt", "in sub")
        ' The wizard and the properties keep the local folder as typed.
        oSite.Profile.m_sLocalFolder = oSite.Local & "/"
        oSite.Scan()
        oSite.Transfer()
        Assert.Equal("in sub", oSite.RemoteText("sub/x.txt"))
    End Sub

    <Fact>
    Public Sub AutomatedTransferAgainFromTheProfileMenuClosesTheEarlierTabAndScansAfresh()
        Dim oSite As SyncSite = DifferingSite("again")
        ' Uploaded copies take the time of their upload, so newer files are left alone here.
        oSite.Profile.m_iLfNewer = 0
        oSite.Profile.m_iRfNewer = 0
        oSite.Save()
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSynch.PerformClick())
        oSite.WaitScanned()
        oSite.Continue()
        oSite.WaitEnded()
        oSite.LocalFile("second.txt", "second run")

        ' The earlier tab is closed (and no other); its transfer log would be lost, so the user may
        ' save it first.
        Dim oOthers As List(Of String) = SyncSite.AllTabs().FindAll(Function(t) Not oSite.Tabs().Contains(t))
        SyncSite.Answer(False)
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSynch.PerformClick())
        ProgramHost.WaitAnswered()
        oSite.WaitScanned()
        Dim oQueue As List(Of String()) = oSite.Queue()
        Assert.Single(oQueue)
        Assert.EndsWith("second.txt", oQueue(0)(0))
        Assert.Equal({oSite.ProfileDesc & " [Automated Transfer]"}, oSite.Tabs())
        Assert.Equal(oOthers, SyncSite.AllTabs().FindAll(Function(t) Not oSite.Tabs().Contains(t)))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub PreviewSynchronizationListsTheTransfersAndMovesNothing()
        Dim oSite As SyncSite = DifferingSite("preview")
        oSite.Save()

        ' The Profile menu's Preview Synchronization item (hidden in this version's menus).
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSynchPreview.PerformClick())
        Assert.Equal({oSite.ProfileDesc & " [Preview Automated Transfer]"}, oSite.Tabs())
        Assert.Equal("Preview of automated transfer completed", oSite.WaitEnded())
        Dim oQueue As List(Of String()) = oSite.Queue()
        Assert.Equal(6, oQueue.Count)
        Assert.Contains(oQueue, Function(r) r(0).EndsWith("rsub/deep.txt") AndAlso r(1) = "File not found on Local")
        Assert.Contains(oQueue, Function(r) r(0).EndsWith("localnewer.txt") AndAlso r(1) = "File found, Remote file is older than Local file")

        Assert.Null(oSite.RemoteText("up.txt"))
        Assert.Null(oSite.LocalText("down.txt"))
        Assert.Equal("remote older", oSite.RemoteText("localnewer.txt"))

        ' A second preview replaces the first one's tab.
        oSite.LocalFile("second.txt", "second")
        SyncSite.Answer(False)
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSynchPreview.PerformClick())
        ProgramHost.WaitAnswered()
        oSite.WaitEnded()
        Assert.Equal({oSite.ProfileDesc & " [Preview Automated Transfer]"}, oSite.Tabs())
        Assert.Equal(7, oSite.Queue().Count)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' A file big enough that a transfer of it can be stopped halfway (noise, the given MB).
    Private Shared Sub BigFile(ByVal sFile As String, ByVal iMB As Integer)
        Dim abBlock(1024 * 1024 - 1) As Byte
        Dim oRandom As New Random(8)
        Using oFile As FileStream = File.Create(sFile)
            For i As Integer = 1 To iMB
                oRandom.NextBytes(abBlock)
                oFile.Write(abBlock, 0, abBlock.Length)
            Next
        End Using
    End Sub

    ' Puts a mark into the first byte of a part sent so far; returns the part's length.
    Private Shared Function MarkPart(ByVal sPart As String) As Long
        Using oFile As FileStream = File.Open(sPart, FileMode.Open)
            Dim iFirst As Integer = oFile.ReadByte()
            oFile.Position = 0
            oFile.WriteByte(CByte(iFirst Xor 255))
            Return oFile.Length
        End Using
    End Function

    ' True when the copy holds the original's bytes, but for a marked first byte: the part sent
    ' before the stop was kept, and only the rest was sent after it.
    Private Shared Function IsResumedCopy(ByVal sOriginal As String, ByVal sCopy As String) As Boolean
        Dim abOriginal(65535) As Byte, abCopy(65535) As Byte
        Using oOriginal As FileStream = File.OpenRead(sOriginal), oCopy As FileStream = File.OpenRead(sCopy)
            If oOriginal.Length <> oCopy.Length OrElse oOriginal.ReadByte() = oCopy.ReadByte() Then Return False
            Do
                Dim iRead As Integer = oOriginal.Read(abOriginal, 0, abOriginal.Length)
                If iRead = 0 Then Return True
                If oCopy.Read(abCopy, 0, iRead) <> iRead OrElse Not abOriginal.Take(iRead).SequenceEqual(abCopy.Take(iRead)) Then Return False
            Loop
        End Using
    End Function

    <Fact>
    Public Sub StopFromTheEditMenuEndsTheUploadAndTheNextRunResumesIt()
        Dim oSite As New SyncSite("stopup")
        Dim sFile As String = Path.Combine(oSite.Local, "big.bin")
        BigFile(sFile, 64)
        oSite.Save()
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        oSite.Continue()
        ' Safe transfer (on by default) sends the file under a passing name first.
        Dim sPart As String = Path.Combine(oSite.Remote, "big.bin$SafeTransfer$")
        SyncSite.WaitUntil(Function() File.Exists(sPart) AndAlso New FileInfo(sPart).Length > 0, "The upload did not start")

        SyncSite.Answer(True)
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsStop.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.Equal("Operation Stopped", oSite.WaitEnded())
        Assert.InRange(MarkPart(sPart), 1, New FileInfo(sFile).Length - 1)

        SyncSite.Answer(False)
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        oSite.Continue()
        Assert.Equal("Automated Transfer Completed ", oSite.WaitEnded())
        Assert.True(IsResumedCopy(sFile, Path.Combine(oSite.Remote, "big.bin")))
        Assert.False(File.Exists(sPart))
        Assert.Equal("", ProgramHost.TakeErrors())
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub StopOnTheTabEndsTheDownloadAndTheNextRunResumesIt()
        Dim oSite As New SyncSite("stopdown")
        Dim sFile As String = Path.Combine(oSite.Remote, "big.bin")
        BigFile(sFile, 64)
        ' The part left by the stop is newer than the remote file, so it is the size rule (the
        ' larger remote file replaces the smaller local one) that brings the download back.
        oSite.Profile.m_actionrule = AFMProfileFunctions.modProfile.eActionRules.SIZE
        oSite.Profile.m_irsize = 3
        oSite.Save()
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        oSite.Continue()
        Dim sPart As String = Path.Combine(oSite.Local, "big.bin")
        SyncSite.WaitUntil(Function() File.Exists(sPart) AndAlso New FileInfo(sPart).Length > 0, "The download did not start")

        SyncSite.Answer(True)
        SyncSite.Run(Sub() ProgramHost.CallPrivate(oSite.Controls(), "btnStopSynch_Click", Nothing, EventArgs.Empty))
        ProgramHost.WaitAnswered()
        Assert.Equal("Operation Stopped", oSite.WaitEnded())
        Assert.InRange(MarkPart(sPart), 1, New FileInfo(sFile).Length - 1)

        SyncSite.Answer(False)
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        oSite.Continue()
        Assert.Equal("Automated Transfer Completed ", oSite.WaitEnded())
        Assert.True(IsResumedCopy(sFile, sPart))
        Assert.Equal("", ProgramHost.TakeErrors())
        File.Delete(sFile)
        File.Delete(sPart)
    End Sub

    <Fact>
    Public Sub StopTwiceOnAnEndedTransferSaysSoAndLeavesTheLockFree()
        ProgramHost.Start()
        Dim tEnded As New Thread(Sub() Return)
        tEnded.Start()
        tEnded.Join()
        ' The slot of a transfer whose thread has ended and whose end was not handled yet.
        ProgramHost.UI(Sub() frmMain.arUdtSynch = {New udtSynch With {.szSynchProfile = "j-sync ended", .threadSynch = tEnded,
                                                   .picProgress = New PictureBox, .lblProgress = New Label, .lblTextProgress = New Label}})
        For iStop As Integer = 1 To 2
            ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(f) f.btnOk.PerformClick())
            ProgramHost.UI(Sub() ModuleMain.gfrm_main.objMainSynchThread.stopSynchronization("j-sync ended"))
        Next
        Assert.True(Tasks.Task.Run(Function()
                                       If Not frmMain.oSynchMutex.WaitOne(5000) Then Return False
                                       frmMain.oSynchMutex.ReleaseMutex()
                                       Return True
                                   End Function).Result)
        ProgramHost.UI(Sub() frmMain.arUdtSynch = Nothing)
    End Sub

    <Fact>
    Public Sub AContinueThatFindsNoTabOfItsProfileLeavesLaterTransfersFree()
        ' With " [" in its description, Continue File Transfer finds no tab of the profile.
        Dim oBracket As New SyncSite("bracket [1]")
        oBracket.LocalFile("a.txt", "a")
        oBracket.Scan()
        oBracket.Continue()

        ' Another profile's automated transfer still starts, and its bytes still arrive.
        Dim oSite As New SyncSite("afterbracket")
        oSite.LocalFile("b.txt", "b")
        oSite.Scan()
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Equal("b", oSite.RemoteText("b.txt"))
    End Sub

    <Fact>
    Public Sub WithUploadResumeOffTheNextRunSendsAStoppedUploadAfresh()
        Dim oSite As New SyncSite("freshup")
        oSite.LocalFile("part.txt", "the whole local file")
        ' What a stopped upload leaves: the part sent under the passing name, and its record.
        oSite.RemoteFile("part.txt$SafeTransfer$", "stale")
        oSite.Save()
        ProgramHost.UI(Sub()
                           modSynchAborted.modFnwriteAbortedFilesInfo(oSite.ProfileName, oSite.RemotePath & "/part.txt", "")
                           modFTPSetting.g_FTPSetting.bResumeUpload = False
                       End Sub)
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Equal("the whole local file", oSite.RemoteText("part.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Rows of a list of the Compare Files window: name, folder, and "icon" when the row shows a
    ' file's icon (a folder's is the first image).
    Private Shared Function Rows(ByVal oForm As FrmFilesComparator, ByVal sList As String) As List(Of String)
        Return ProgramHost.UI(Function()
                                  Dim oRows As New List(Of String)
                                  For Each oItem As ListViewItem In DirectCast(SyncSite.Field(oForm, sList), ListView).Items
                                      oRows.Add(oItem.Text & "|" & oItem.SubItems(1).Text.Trim() & If(oItem.ImageIndex > 0, "|icon", ""))
                                  Next
                                  oRows.Sort()
                                  Return oRows
                              End Function)
    End Function

    <Fact>
    Public Sub CompareFilesShowsWhatIsOnOneSideOnlyAndWhatDiffers()
        Dim oSite As SyncSite = DifferingSite("compare")
        oSite.LocalFile("size.txt", "short", 2)
        oSite.RemoteFile("size.txt", "longer text", 2)
        ' A profile without sub-folders (the comparison walks them all the same).
        oSite.Profile.m_bInclSubFol = False
        oSite.Save()

        ' Tools' Compare Files (Ctrl+M; the item is hidden in this version's menus).
        Dim oForm As FrmFilesComparator = Nothing
        ProgramHost.WhenShown(Of FrmFilesComparator)(Sub(f) oForm = f)
        Dim oDone As ManualResetEvent = SyncSite.Begin(Sub() ModuleMain.gfrm_main.mnuToolsComparator.PerformClick())
        ProgramHost.WaitAnswered()
        SyncSite.WaitUntil(Function() ProgramHost.UI(Function() Not oForm.Label1.Visible), "The comparison did not end")

        Assert.Equal({"lsub|" & oSite.Local, "up.txt|" & oSite.Local & "|icon"}, Rows(oForm, "LvLName"))
        Assert.Equal({"down.txt|" & oSite.RemotePath & "|icon", "rsub|" & oSite.RemotePath}, Rows(oForm, "lvRname"))
        Assert.Contains(Path.Combine(oSite.Local, "size.txt") & "|5|icon", Rows(oForm, "lvLsize"))
        Assert.Contains(oSite.RemotePath & "/size.txt|11|icon", Rows(oForm, "lvRsize"))
        Assert.Equal({"localnewer.txt", "remotenewer.txt"}, Rows(oForm, "lvLdate").Select(Function(r) Path.GetFileName(r.Substring(0, r.IndexOf("|")))))

        ProgramHost.UI(Sub() oForm.btnok.PerformClick())
        Assert.True(oDone.WaitOne(30000))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub ShowLogRunsNotepadOnTheProfilesLogAndClearLogAndClearAllLogsDeleteIt()
        Dim oSite As New SyncSite("logs")
        oSite.LocalFile("a.txt", "a")
        oSite.Save()
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSynchPreview.PerformClick())
        oSite.WaitEnded()
        Dim sLog As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrorLog", oSite.ProfileDesc & " error.log")
        Assert.Contains("Preview of automated transfer operations completed", File.ReadAllText(sLog))

        ' Profile > Show Log runs notepad on the log; a notepad of the test's notes what it is given.
        Dim sBin As String = ProgramHost.LocalFolder("notepad")
        File.WriteAllText(Path.Combine(sBin, "notepad"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & sBin & "/file""" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(sBin, "notepad") & """").WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Try
            SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuViewErrorLog.PerformClick())
            SyncSite.WaitUntil(Function() File.Exists(Path.Combine(sBin, "file")), "notepad did not run")
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
        Assert.Equal(sLog, File.ReadAllText(Path.Combine(sBin, "file")).Replace("\", "/"))

        ' Profile > Clear Log.
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsErrorLogClear.PerformClick())
        Assert.False(File.Exists(sLog))

        ' Edit > Clear All Logs, once the user agrees.
        SyncSite.Answer(False)
        SyncSite.Run(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSynchPreview.PerformClick())
        ProgramHost.WaitAnswered()
        oSite.WaitEnded()
        Assert.True(File.Exists(sLog))
        SyncSite.Answer(True)
        SyncSite.Run(Sub() ModuleMain.gfrm_main.MenuItem35.PerformClick())
        ProgramHost.WaitAnswered()
        Assert.False(File.Exists(sLog))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' Answers the open Save As window (Mono's file dialog) with the given file: its file name box
    ' (the box that holds the proposed name) takes it, and its Save button is pressed.
    Private Shared Sub SaveAs(ByVal sFile As String)
        SyncSite.WaitUntil(Function() ProgramHost.UI(Function()
                                                For Each oForm As Form In Application.OpenForms
                                                    If oForm.Visible AndAlso oForm.Text = "Save As" Then
                                                        Dim oControls As New List(Of Control)
                                                        Dim oAll As Action(Of Control) = Nothing
                                                        oAll = Sub(c)
                                                                   oControls.Add(c)
                                                                   For Each oChild As Control In c.Controls
                                                                       oAll(oChild)
                                                                   Next
                                                               End Sub
                                                        oAll(oForm)
                                                        oControls.OfType(Of ComboBox).First(Function(c) c.Text.EndsWith(".html")).Text = sFile
                                                        oControls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                                                        Return True
                                                    End If
                                                Next
                                                Return False
                                            End Function), "The Save As window did not open")
    End Sub

    <Fact>
    Public Sub SaveAutomatedTransferLogWritesTheTransferredItemsToAnHtmlFile()
        Dim oSite As New SyncSite("savelog")
        oSite.LocalFile("sent.txt", "up")
        oSite.RemoteFile("fetched.txt", "down")
        oSite.Save()
        SyncSite.ClickToolbar(Function(f) f.tbSynchronize)
        oSite.WaitScanned()
        oSite.Continue()
        oSite.WaitEnded()

        ' File > Save Automated Transfer Log, with the profile's tab in front.
        Dim sHtml As String = Path.Combine(ProgramHost.LocalFolder("savelog-html"), "log.html")
        Dim oDone As ManualResetEvent = SyncSite.Begin(Sub() ModuleMain.gfrm_main.mnuFileProfActionsSaveLog.PerformClick())
        SaveAs(sHtml)
        Assert.True(oDone.WaitOne(30000))
        Dim sLog As String = File.ReadAllText(sHtml)
        Assert.Contains(oSite.ProfileDesc, sLog)
        Assert.Contains("sent.txt", sLog)
        Assert.Contains(oSite.RemotePath & "/fetched.txt", sLog)
        Assert.Contains("Upload completed", sLog)
        Assert.Contains("Download completed", sLog)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
