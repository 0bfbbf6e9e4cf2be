Imports System.IO
Imports System.Threading
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMProfileFunctions.modProfile

' What the backup, restore and cleanup tests share: a profile written through the program's own
' profile code (modProfile.ProfileWrite) and put into the Profiles pane as the main window puts a
' profile that the New Profile wizard wrote, the main window's commands started as a user starts
' them, and the program's messages answered and kept.
Public NotInheritable Class BackupHost

    ' Writes the profile and returns its description (the text shown in the Profiles pane). The
    ' unregistered copy lets backup and cleanup run on the first automated profile only
    ' (frmMain.CheckForLimit), so the node goes first among the automated profiles.
    Public Shared Function NewProfile(ByVal sDesc As String, ByVal sLocal As String, ByVal sRemote As String, Optional ByVal sPassword As String = ProgramHost.FtpPassword, Optional ByVal iPort As Integer = ProgramHost.FtpPort) As String
        ProgramHost.Start()
        Return ProgramHost.UI(Function()
                                  Dim oRec As New udtProfileRec
                                  oRec.m_sProfileDesc = sDesc
                                  oRec.m_sHostName = ProgramHost.FtpHost
                                  oRec.m_iServerPort = iPort
                                  oRec.m_sUserName = ProgramHost.FtpUser
                                  oRec.m_sPassWord = sPassword
                                  oRec.m_sLocalFolder = sLocal
                                  oRec.m_sRemoteFolder = sRemote
                                  oRec.m_bInclSubFol = True
                                  oRec.m_iOperTimeout = 60
                                  oRec.m_iDataTimeout = 60
                                  oRec.m_iLoginRetries = 1
                                  oRec.m_oIgnoreList = New cIgnoreList
                                  oRec.m_oIncludeList = New cIncludeList
                                  Dim sName As String = ProfileWrite(oRec)
                                  gfrm_main.trvProfiles.Nodes.Item(1).Nodes.Insert(0, New TreeNode(sName, 2, 2))
                                  ProgramHost.CallPrivate(gfrm_main, "AddSubItemsToProfileLV", ProfileList().Items.Add(sName, 0))
                                  BuildProfRedirectHash()
                                  gfrm_main.trvProfiles.SelectedNode = gfrm_main.trvProfiles.Nodes.Item(1).Nodes.Item(0)
                                  Return sName
                              End Function)
    End Function

    Public Shared Function ProfileList() As ListView
        ' A WithEvents field is a property.
        Return DirectCast(GetType(frmMain).GetProperty("lstProfile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(gfrm_main, Nothing), ListView)
    End Function

    ' Starts a command of the main window (a menu item's or a toolbar button's click) the way the
    ' message loop starts it; the event is set when the command has returned (its modal windows
    ' closed).
    Public Shared Function Begin(ByVal oCommand As Action) As ManualResetEvent
        Dim oDone As New ManualResetEvent(False)
        ProgramHost.UI(Sub() gfrm_main.BeginInvoke(New MethodInvoker(Sub()
                                                                          Try
                                                                              oCommand()
                                                                          Finally
                                                                              oDone.Set()
                                                                          End Try
                                                                      End Sub)))
        Return oDone
    End Function

    Public Shared Sub Run(ByVal oCommand As Action, Optional ByVal iSeconds As Integer = 120)
        WaitFor(Begin(oCommand), iSeconds)
    End Sub

    Public Shared Sub WaitFor(ByVal oDone As WaitHandle, Optional ByVal iSeconds As Integer = 120)
        If Not oDone.WaitOne(iSeconds * 1000) Then Throw New TimeoutException("The command did not end")
    End Sub

    ' Waits until the condition (asked on the UI thread) holds.
    Public Shared Sub WaitUntil(ByVal oCondition As Func(Of Boolean), Optional ByVal iSeconds As Integer = 60)
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do Until ProgramHost.UI(oCondition)
            If Date.Now > dtEnd Then Throw New TimeoutException("The program did not get there")
            Thread.Sleep(100)
        Loop
    End Sub

    ' Clicks the toolbar button as the toolbar does.
    Public Shared Sub ClickToolbar(ByVal oButton As ToolBarButton)
        ProgramHost.CallPrivate(gfrm_main, "toolbar1_ButtonClick", gfrm_main.ToolBar1, New ToolBarButtonClickEventArgs(oButton))
    End Sub

    ' Runs the action on the form after the handler that showed it has returned, as a click does.
    Public Shared Sub Later(ByVal f As Form, ByVal oAction As Action)
        f.BeginInvoke(oAction)
    End Sub

    ' When the site's Backup and Restore dialog shows: presses its Backup button (or Restore) and
    ' closes it, which opens that wizard.
    Public Shared Sub OpenFromSiteBackUp(Optional ByVal bRestore As Boolean = False)
        ProgramHost.WhenShown(Of frmSiteBackUp)(Sub(f) Later(f, Sub()
                                                                If bRestore Then f.btnRestore.PerformClick() Else f.btnBackup.PerformClick()
                                                                f.Close()
                                                            End Sub))
    End Sub

    ' The texts of the program's messages (frmAutoSizeMessage) answered by Answer.
    Public Shared Messages As New List(Of String)

    ' The next message gets its first button (OK, or Yes); its text goes to Messages.
    Public Shared Sub Answer(Optional ByVal bNo As Boolean = False)
        ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(m)
                                                         SyncLock Messages
                                                             Messages.Add(m.lblResizeTest.Text)
                                                         End SyncLock
                                                         If bNo Then
                                                             m.DialogResult = DialogResult.No
                                                         ElseIf m.btnYes.Visible Then
                                                             m.DialogResult = DialogResult.Yes
                                                         Else
                                                             m.DialogResult = DialogResult.OK
                                                         End If
                                                     End Sub)
    End Sub

    Public Shared Function TakeMessages() As String
        SyncLock Messages
            Dim s As String = String.Join(vbLf, Messages)
            Messages.Clear()
            Return s
        End SyncLock
    End Function

    ' A file of the FTP server's folder (its local path), with the given text.
    Public Shared Sub RemoteFile(ByVal sRemotePath As String, ByVal sText As String)
        Dim sLocal As String = ProgramHost.FtpRoot & sRemotePath
        Directory.CreateDirectory(Path.GetDirectoryName(sLocal))
        File.WriteAllText(sLocal, sText)
        Process.Start("chmod", "-R 777 """ & ProgramHost.FtpRoot & sRemotePath.Substring(0, sRemotePath.IndexOf("/"c, 1)) & """").WaitForExit()
    End Sub

    ' A backup as the Backup Wizard leaves it: the folder <destination>\<label> with the files
    ' and the record that lists them (a file as "*path*size", a folder as its path).
    Public Shared Sub NewBackup(ByVal sDesc As String, ByVal sDest As String, ByVal sLabel As String, ByVal ParamArray sFiles() As String)
        Dim oNames As New ArrayList
        For Each sFile As String In sFiles
            Dim sPath As String = Path.Combine(sDest, sLabel, sFile)
            Directory.CreateDirectory(Path.GetDirectoryName(sPath))
            File.WriteAllText(sPath, sFile)
            If sFile.Contains("/") Then
                If Not oNames.Contains(Path.Combine(sDest, sLabel, sFile.Split("/"c)(0))) Then oNames.Add(Path.Combine(sDest, sLabel, sFile.Split("/"c)(0)))
            Else
                oNames.Add("*" & sPath & "*" & sFile.Length)
            End If
        Next
        ProgramHost.UI(Sub()
                           Dim oRecord As New structBackupInfo
                           oRecord.szBackupLabel = sLabel
                           oRecord.szProfileName = GetProfileNameForDesc(sDesc)
                           oRecord.szDescription = "made by the test"
                           oRecord.szDate = Now.ToString()
                           oRecord.szDestination = sDest
                           oRecord.szStatus = "Completed"
                           oRecord.bFolder = True
                           oRecord.infoFiles.iNoOfFiles = oNames.Count
                           oRecord.infoFiles.arLstFileNames = oNames
                           Dim oFile As New clsBackupFileHandling
                           oFile.writeBackupRecord(oRecord)
                           oFile.closeBackupFile()
                       End Sub)
    End Sub

    ' The backup records file beside the program.
    Public Shared ReadOnly Property BackupFile As String
        Get
            Return Path.Combine(Application.StartupPath, "backupinfo.bkf")
        End Get
    End Property
End Class
