' Handles the main form's profile commands and keeps menus, context menus and toolbar buttons in
' line with the kind of profile selected. Quick-connect profiles sit under tree root node 0 and
' automation profiles under root node 1. Duplicating and converting both run the new-profile
' wizard, add the new name to the tree (and, for automation profiles, to the list view), rebuild
' the redirect hash and then run the operation picked in the wizard. RegDoReg registration checks
' and the 50-profile cap in GetTotalProfile gate these commands. The synchronization preview holds
' oSynchMutex while it replaces older tabs for the profile, grows the shared arSynchControls and
' arUdtSynch arrays and starts the main synch thread.
#Region "Imports"
Imports System.IO
Imports System.Math
Imports System.Threading
Imports System.Data.OleDb
Imports System.Runtime.Remoting
Imports System.Globalization.CultureInfo
Imports System.Runtime.InteropServices.Marshal
Imports AutoFTPManager.DataStructures
Imports AutoFTPManager.StructuresDefination
Imports AutoFTPManager.Synchronization.Common
Imports AutoFTPManager.AFMAccessFunctions.modAccess
Imports AutoFTPManager.Synchronization.Structures
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.Synchronization.Declarations
Imports AutoFTPManager.Threading.Declarations.Threads
Imports AutoFTPManager.Threading.Globals.Declarations
Imports AutoFTPManager.Threading.Functions.Granulations
Imports AutoFTPManager.AFMQuickConnectFunctions.modQuickConnect
Imports AutoFTPManager.Threading.Functions.SchedulerProcessing
Imports AutoFTPManager.Threading.Functions.BackgroundProcessing
#End Region

#Region "AFM Namespace"
Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the support page through explorer. Shell is called with Wait set to True, so the
    ''' handler blocks until that explorer process exits. Any failure is reported through
    ''' frmSendError with error number -1.
    ''' </summary>
    Private Sub mnucontacttechsupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnucontacttechsupport.Click

        Try
            ' The address is wrapped in double quotes so explorer receives it as a single
            ' argument.
            Dim sCmdLine As String = "explorer " & """" & "http://www.softwarevendor.example/email_technical_support.aspx" & """"
            Shell(sCmdLine, AppWinStyle.MaximizedFocus, True)
        Catch exp As Exception
            With New frmSendError
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuHelpSupportForums_Click"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
                .ShowDialog(Me)
            End With
        End Try
    End Sub

    ''' <summary>
    ''' GetTotalProfile enforces the overall profile cap first. The registration check applies only
    ''' when the selected profile sits under the automation root (node 1), so an unregistered copy
    ''' shows the limit dialog only for automation profiles.
    ''' </summary>
    Private Sub CMnuDuplicateProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles CMnuDuplicateProfile.Click

        If GetTotalProfile() = False Then
            Exit Sub
        End If
        If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
            Dim pCount As Integer = 0
            If RegDoReg(pCount, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then
                ShowLimitDialog(True)
                Exit Sub
            End If
        End If
        duplicateselectedprofile()
    End Sub
    ''' <summary>
    ''' Copies the selected profile through the wizard in duplicate mode. The copy goes into the
    ''' same branch as its source: an automation copy gets a tree node plus a list view row, and a
    ''' quick-connect copy gets a tree node plus an addQuickConnect entry.
    ''' </summary>
    Private Function duplicateselectedprofile()
        Try

            Dim iOperation As Integer
            If trvProfiles.SelectedNode Is Nothing Then
                Exit Function
            End If
            ' The two root nodes are categories rather than profiles, so selecting either one
            ' shows a message and stops.
            If trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(0) Then
                ShowMsgBox(AFM_Messages.AFM_CONVERTQUICKCONNECT, Me)
                Exit Function
            End If
            ' Lets pending window messages run before the record lookup and the modal wizard.
            Application.DoEvents()
            Dim selProf As TreeNode = trvProfiles.SelectedNode
            Dim iRecordNo As Integer = getIndexOfProfileRecord(selProf.Text)
            ' A value of -1 means no profile record matches the node text, so nothing is
            ' duplicated.
            If iRecordNo = -1 Then
                Exit Function
            End If
            ' The global record number is set before the wizard is created and shown, so anything
            ' the wizard reads from it refers to this profile's record.
            g_iProfileRecordNumber = iRecordNo
            Dim oNewProfFrm As New frmNewProfileWizard(NewProfileFormCallType.CALL_DUPLICATE_PROFILE)

            ' Reads the selection again after the wizard is constructed, so the node restored on
            ' cancel is the current one.
            If trvProfiles.SelectedNode Is Nothing = False Then
                selProf = trvProfiles.SelectedNode
            End If
            g_bModifyProfile = False
            ' On cancel the wizard is disposed and the earlier selection is put back. No tree,
            ' list or hash change has happened at this point.
            If oNewProfFrm.ShowDialog(Me) = DialogResult.Cancel Then
                oNewProfFrm.Dispose()
                GC.Collect()
                If selProf Is Nothing = False Then
                    trvProfiles.SelectedNode = selProf
                End If
                Exit Function
            End If

            ' The chosen first operation is read here while the wizard is still alive. It is
            ' passed on to performFirstOpeartionOnProfile further down.
            iOperation = oNewProfFrm.m_iOperation

            If isQuickConnectProfile(selProf.Text) = False Then
                trvProfiles.Nodes.Item(1).Nodes.Add(New TreeNode(oNewProfFrm.m_sNewProfileName, IMAGE_INACTIVE_PROFILE, IMAGE_INACTIVE_PROFILE))
                ' AddSubItemsToProfileLV fills in the sub-items of the new row. A freshly added
                ' ListViewItem has only its text column, so SubItems(5) and SubItems(6) must exist
                ' before the local and remote folders can be written into them.
                AddSubItemsToProfileLV(lstProfile.Items.Add(oNewProfFrm.m_sNewProfileName, 0))
                Dim iIndexOfRecord As Integer = getIndexOfProfileFromList(oNewProfFrm.m_sNewProfileName.Trim)
                lstProfile.Items.Item(iIndexOfRecord).SubItems.Item(5).Text = oNewProfFrm.txtLocalFolder.Text.Trim
                lstProfile.Items.Item(iIndexOfRecord).SubItems.Item(6).Text = oNewProfFrm.txtRemoteFolder.Text.Trim
                ' Nodes.Add appends, so LastNode is the node just created. Selecting it moves the
                ' focus to the copy.
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).LastNode
            Else
                trvProfiles.Nodes.Item(0).Nodes.Add(New TreeNode(oNewProfFrm.m_sNewProfileName, IMAGE_INACTIVE_PROFILE, IMAGE_INACTIVE_PROFILE))
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(0).LastNode
                addQuickConnect(oNewProfFrm.m_sNewProfileName)
            End If
            ' The redirect hash is rebuilt after both the tree and the list have changed and
            ' before the first operation runs on the new profile.
            BuildProfRedirectHash()
            If isQuickConnectProfile(selProf.Text) = False Then

                ' When performFirstOpeartionOnProfile returns True the schedule tab is brought
                ' forward, otherwise the profile tab. A quick-connect copy is given an empty
                ' profile name and always ends on the profile tab.
                If performFirstOpeartionOnProfile(iOperation, oNewProfFrm.m_sNewProfileName.Trim) = True Then
                    SetScheduleTabAtTop()
                Else
                    SetProfileTabAtTop()
                End If
            Else
                performFirstOpeartionOnProfile(iOperation, "")
                SetProfileTabAtTop()
            End If
            ' Dispose and GC.Collect run only on the success path. An exception jumps straight to
            ' the error dialog.
            oNewProfFrm.Dispose()
            GC.Collect()
        Catch exp As Exception
            With New frmSendError
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "cMnuFileNewProfile_click"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace

                .Errp = exp.Source
                .ShowDialog(Me)
            End With
        End Try

    End Function


    Private Sub Mnuduplicateprofile_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Mnuduplicateprofile.Click
        ' The main-menu item reuses the context-menu handler and passes the context-menu item as
        ' sender, so both entry points apply the same checks.
        CMnuDuplicateProfile_Click(CMnuDuplicateProfile, New System.EventArgs)
    End Sub


    ''' <summary>
    ''' Turns a quick-connect profile into an automation profile through the wizard in convert mode.
    ''' GetNodeCount(False) counts only the direct children of the automation root. An unregistered
    ''' copy may convert only while that root is empty; with one automation profile already present,
    ''' the limit dialog is shown instead.
    ''' </summary>
    Private Sub CMnuconvertquickconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles CMnuconvertquickconnect.Click

        If GetTotalProfile() = False Then
            Exit Sub
        End If
        Dim pCount As Integer = 0
        If RegDoReg(pCount, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then
            If trvProfiles.Nodes.Item(1).GetNodeCount(False) >= 1 Then
                ShowLimitDialog(True)
                Exit Sub
            End If
        End If
        Try
            Dim iOperation As Integer
            If trvProfiles.SelectedNode Is Nothing Then
                Exit Sub
            End If
            If trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(0) Then
                ShowMsgBox(AFM_Messages.AFM_CONVERTQUICKCONNECT, Me)
                Exit Sub

            End If
            Application.DoEvents()

            Dim selProf As TreeNode = trvProfiles.SelectedNode
            Dim iRecordNo As Integer = getIndexOfProfileRecord(selProf.Text)

            If iRecordNo = -1 Then
                Exit Sub
            End If
            ' Only a profile for which isQuickConnectProfile returns True can be converted. Any
            ' other profile gets a plain message box.
            If isQuickConnectProfile(selProf.Text) = True Then
                ' The wizard receives the source profile's name along with the convert call type.
                Dim oNewProfFrm As New frmNewProfileWizard(NewProfileFormCallType.CALL_CONVERT_QUICKCONNECT_PROFILE, selProf.Text)

                If trvProfiles.SelectedNode Is Nothing = False Then
                    selProf = trvProfiles.SelectedNode
                End If
                g_bModifyProfile = False
                If oNewProfFrm.ShowDialog(Me) = DialogResult.Cancel Then
                    oNewProfFrm.Dispose()
                    GC.Collect()
                    If selProf Is Nothing = False Then
                        trvProfiles.SelectedNode = selProf
                    End If
                    Exit Sub
                End If
                iOperation = oNewProfFrm.m_iOperation
                ' The converted profile always lands under the automation root (node 1) and gets a
                ' list view row. Its folders are written to columns 5 and 6, just as in
                ' duplication.
                trvProfiles.Nodes.Item(1).Nodes.Add(New TreeNode(oNewProfFrm.m_sNewProfileName, 2, 2))
                AddSubItemsToProfileLV(lstProfile.Items.Add(oNewProfFrm.m_sNewProfileName, 0))
                ' The row index is looked up by the untrimmed new name, whereas the duplicate path
                ' trims the name first.
                lstProfile.Items(getIndexOfProfileFromList(oNewProfFrm.m_sNewProfileName)).SubItems(5).Text = oNewProfFrm.txtLocalFolder.Text.Trim
                lstProfile.Items(getIndexOfProfileFromList(oNewProfFrm.m_sNewProfileName)).SubItems(6).Text = oNewProfFrm.txtRemoteFolder.Text.Trim
                trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).LastNode
                ' As in duplication, the hash is rebuilt before the first operation is started.
                BuildProfRedirectHash()
                If performFirstOpeartionOnProfile(iOperation, oNewProfFrm.m_sNewProfileName.Trim) = True Then
                    SetScheduleTabAtTop()
                Else
                    SetProfileTabAtTop()
                End If
                oNewProfFrm.Dispose()
                GC.Collect()
            Else : MsgBox("Please select Quick Connect Profile which you want to convert")
            End If
        Catch exp As Exception
            ' A ThreadAbortException skips the error dialog. The runtime raises it again at the
            ' end of the Catch block anyway.
            If exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then Exit Try
            With New frmSendError
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "cMnuProfProps_Click"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
                .ShowDialog(Me)
            End With
        End Try
    End Sub

    Private Sub MnuConvertAutomationProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MnuConvertAutomationProfile.Click
        CMnuconvertquickconnect_Click(CMnuconvertquickconnect, New System.EventArgs)
    End Sub

    Private Sub MnuProfile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MnuProfile.Popup
        ' The main Profile menu runs the tree context menu's popup logic, so both menus show the
        ' same enabled and visible states.
        cMenuProfilesTree_Popup(cMenuProfilesTree, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Shows the quick-start wizard on demand. The startup checkbox is saved as QUICKSTART 1 or 0,
    ''' and frmMain_Paint reads that value to decide whether to show the wizard at launch. The one
    ''' selected option then picks the tutorial, a new automation profile, a new quick connection or
    ''' the user guide.
    ''' </summary>
    Private Sub MnuQuickStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MnuQuickStart.Click
        Dim oQuickStartForm As New frmquickwizard
        If oQuickStartForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            If oQuickStartForm.Chkstartup.Checked = True Then
                SetAppKeyValue(AFMRegData.QUICKSTART, 1)
            Else
                SetAppKeyValue(AFMRegData.QUICKSTART, 0)
            End If
            If oQuickStartForm.Optviewtutorial.Checked = True Then
                Try
                    Dim sTutorialCommand As String
                    ' The command is the player path, left unquoted, followed by the quoted path
                    ' of the tutorial file. Launch failures are swallowed silently.
                    sTutorialCommand = Application.StartupPath + "\Tutorial\SAFlashPlayer.exe " + """" + Application.StartupPath
                    sTutorialCommand = sTutorialCommand + "\Tutorial\Tutorial AFM.swf" + """"
                    Shell(sTutorialCommand, AppWinStyle.NormalFocus)
                Catch ex As Exception

                End Try
            ElseIf oQuickStartForm.Optnewprofile.Checked = True Then
                AddAutomatedTransferProfile(False)
            ElseIf oQuickStartForm.Optnewquickconnect.Checked = True Then
                gfrm_main.mnuFileQuickConnect_Click(gfrm_main.mnuFileQuickConnect, New System.EventArgs)
            ElseIf oQuickStartForm.OptViewuserguide.Checked = True Then
                ' Simulates an F1 keystroke, so whatever help handling the active window has is
                ' triggered.
                SendKeys.Send("{F1}")
            End If
        End If
    End Sub
    ''' <summary>
    ''' GetNodeCount(True) counts every node in the tree, including the two root nodes, so
    ''' subtracting 2 leaves the number of profiles. For example, 50 profiles make 52 nodes; 52 - 2
    ''' = 50 reaches the cap, the limit message shows "50" and the function returns False. With 49
    ''' profiles it returns True.
    ''' </summary>
    Public Function GetTotalProfile() As Boolean
        Dim iTotalProfileNo As Int16 = trvProfiles.GetNodeCount(True)
        If iTotalProfileNo - 2 >= 50 Then
            ShowMsgBoxWithOneString(AFM_Messages.AFM_DEMOVERSIONMAXPROFILELIMIT, CInt(50).ToString.Trim, Me)
            Return False
        End If
        Return True
    End Function

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub ChangeMenuAndToolBarButton()
        ' The selected file-manager tab title is mapped to a profile. An empty result means the
        ' tab belongs to no profile, and nothing changes.
        Dim sProfile As String = GetProfileOfFMTab(_filler.SelectedTab.Title)
        If sProfile = "" Then
            Exit Sub
        End If
        ' Fetches the file-manager controls of that profile. The profile's parent root then
        ' decides whether the mark, clear and separator items are hidden (quick connect) or shown
        ' (automation).
        oFMControls = GetFMOfProfile(GetProfileOfFMTab(_filler.SelectedTab.Title))
        If oFMControls Is Nothing = False Then

            Dim pnode As TreeNode = getProfileNode(sProfile)
            If pnode.Parent Is trvProfiles.Nodes.Item(0) Then
                DisableMenuForQuickConnect()
                oFMControls.CMnuRtClicklvItemLocMarkDelete.Visible = False
                oFMControls.CMnuRtClicklvItemLocMarkUpload.Visible = False
                oFMControls.cmnuclearloc.Visible = False
                oFMControls.MenuItem6.Visible = False
                oFMControls.cmnuNewLocSeparator.Visible = False
                oFMControls.CMnuRtClicklvItemRemMarkDelete.Visible = False
                oFMControls.CMnuRtClicklvItemRemMarkDownLoad.Visible = False
                oFMControls.cMnuclearrem.Visible = False
                oFMControls.cmnuNewSeparator.Visible = False
                oFMControls.MenuItem4.Visible = False
            ElseIf pnode.Parent Is trvProfiles.Nodes.Item(1) Then
                ' For automation profiles the main menus are re-enabled and the start-transfer
                ' button is refreshed through ChangeButtonOFStartDataTransfer.
                EnableMenuForAutomationProfile()

                oFMControls.CMnuRtClicklvItemLocMarkDelete.Visible = True
                oFMControls.CMnuRtClicklvItemLocMarkUpload.Visible = True
                oFMControls.cmnuclearloc.Visible = True
                oFMControls.MenuItem6.Visible = True
                oFMControls.cmnuNewLocSeparator.Visible = True
                oFMControls.CMnuRtClicklvItemRemMarkDelete.Visible = True
                oFMControls.CMnuRtClicklvItemRemMarkDownLoad.Visible = True
                oFMControls.cMnuclearrem.Visible = True
                oFMControls.cmnuNewSeparator.Visible = True
                oFMControls.MenuItem4.Visible = True

                oFMControls.ChangeButtonOFStartDataTransfer()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Acts on the global gfrm_main rather than on Me. It disables the same eleven menu and toolbar
    ''' controls that EnableMenuForAutomationProfile enables, so the two lists must stay identical.
    ''' </summary>
    Private Sub DisableMenuForQuickConnect()
        gfrm_main.mnuFileMDelete.Enabled = False
        gfrm_main.mnuFileMDownload.Enabled = False
        gfrm_main.mnuFileMUpload.Enabled = False
        gfrm_main.mnuFileClearAction.Enabled = False
        gfrm_main.mnuFileClearAllMarks.Enabled = False
        gfrm_main.tbMarkForDelete.Enabled = False
        gfrm_main.tbMarkForDownload.Enabled = False
        gfrm_main.tbMarkForUpload.Enabled = False
        gfrm_main.tbApplyActions.Enabled = False
        gfrm_main.mnuToolsApplyActions.Enabled = False
        gfrm_main.tbClearMark.Enabled = False
    End Sub
    Private Sub EnableMenuForAutomationProfile()
        gfrm_main.mnuFileMDelete.Enabled = True
        gfrm_main.mnuFileMDownload.Enabled = True
        gfrm_main.mnuFileMUpload.Enabled = True
        gfrm_main.mnuFileClearAction.Enabled = True
        gfrm_main.mnuFileClearAllMarks.Enabled = True
        gfrm_main.tbMarkForDelete.Enabled = True
        gfrm_main.tbMarkForDownload.Enabled = True
        gfrm_main.tbMarkForUpload.Enabled = True
        gfrm_main.tbApplyActions.Enabled = True
        gfrm_main.mnuToolsApplyActions.Enabled = True
        gfrm_main.tbClearMark.Enabled = True
    End Sub

#Region "frmmain_Paint"
    ''' <summary>
    ''' The quick-start logic runs once per form: bquickstart is set before anything else, so
    ''' repaints while the wizard is open do not re-enter it. Every exception in this handler is
    ''' swallowed.
    ''' </summary>
    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
            Handles Me.Paint
        Try
            If Not bquickstart Then
                bquickstart = True
                Dim lStartupCount As Int16 = GetAppKeyValue(AFMRegData.NEWSLETTERCOUNT)
                ' The saved counter goes up on each startup until it reaches 3. When it reads 2,
                ' RegDoReg is called with the newsletter command (passing the window handle) and
                ' the counter moves to 3. After that it never changes again, so the newsletter
                ' call happens at most once.
                If lStartupCount = 2 Then
                    RegDoReg(Me.Handle.ToInt32, RegCmd.RC_NEWSLETTER)
                    SetAppKeyValue(AFMRegData.NEWSLETTERCOUNT, lStartupCount + 1)
                Else
                    If lStartupCount < 3 Then SetAppKeyValue(AFMRegData.NEWSLETTERCOUNT, lStartupCount + 1)
                End If

                ' The wizard is shown at startup only when QUICKSTART is stored as 1. The Help
                ' menu check mark reflects that setting.
                If GetAppKeyValue(AFMRegData.QUICKSTART) = 1 Then
                    mnuHelpTutAtStartUp.Checked = True
                    Dim Startf As New frmquickwizard
                    If Startf.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        If Startf.Chkstartup.Checked = True Then
                            SetAppKeyValue(AFMRegData.QUICKSTART, 1)
                        Else : SetAppKeyValue(AFMRegData.QUICKSTART, 0)
                        End If
                        If Startf.Optviewtutorial.Checked = True Then
                            Try
                                Dim ap As String
                                ap = Application.StartupPath + "\Tutorial\SAFlashPlayer.exe " + """" + Application.StartupPath
                                ap = ap + "\Tutorial\Tutorial AFM.swf" + """"
                                ' Window style 1 is AppWinStyle.NormalFocus, the same style the
                                ' menu version uses.
                                Shell(ap, 1)
                            Catch ex As Exception

                            End Try
                        ElseIf Startf.Optnewprofile.Checked = True Then
                            AddAutomatedTransferProfile(False)
                        ElseIf Startf.Optnewquickconnect.Checked = True Then
                            gfrm_main.mnuFileQuickConnect_Click(gfrm_main.mnuFileQuickConnect, New System.EventArgs)
                        ElseIf Startf.OptViewuserguide.Checked = True Then
                            SendKeys.Send("{F1}")
                        End If
                    End If
                End If
            End If
        Catch exp As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' In VB, Not binds more loosely than =, so this condition holds only in the normal window
    ''' state. In that state the position and size are stored. A maximized or minimized window
    ''' stores -1 for left and top but keeps its height and width. Failures while saving are
    ''' ignored.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        Try
            If Not WindowState = FormWindowState.Maximized And Not WindowState = FormWindowState.Minimized Then
                SetAppKeyValue(AFMRegData.LEFT, Me.Left)
                SetAppKeyValue(AFMRegData.TOP, Me.Top)
                SetAppKeyValue(AFMRegData.HEIGHT, Me.Height)
                SetAppKeyValue(AFMRegData.WIDTH, Me.Width)
            Else
                SetAppKeyValue(AFMRegData.LEFT, -1)
                SetAppKeyValue(AFMRegData.TOP, -1)
                SetAppKeyValue(AFMRegData.HEIGHT, Me.Height)
                SetAppKeyValue(AFMRegData.WIDTH, Me.Width)
            End If
        Catch exp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Disables profile-specific commands in pairs: each context-menu item (cMnu prefix) together
    ''' with its main-menu counterpart (mnu prefix). The convert items are hidden rather than
    ''' disabled.
    ''' </summary>
    Private Sub DisableMenuItem()
        'Disable Error Log
        cMnuViewErrorLog.Enabled = False
        mnuViewErrorLog.Enabled = False
        cMnuClearErrorLog.Enabled = False
        mnuFileProfActionsErrorLogClear.Enabled = False

        'Disable Delete Profile
        cMnuDelProf.Enabled = False
        mnuEditProfDel.Enabled = False

        'Disable Profile Properties
        cMnuProfProps.Enabled = False
        mnuEditProfProps.Enabled = False

        'Disable Duplicate Profile
        CMnuDuplicateProfile.Enabled = False
        Mnuduplicateprofile.Enabled = False

        'Disable Convert Quick Connect Profile
        MnuConvertAutomationProfile.Visible = False
        CMnuconvertquickconnect.Visible = False

        'Disable Synchronization
        cMnuSynchr.Enabled = False
        mnuFileProfActionsSynch.Enabled = False

        'Disable File Manager
        cMnuFileManager.Enabled = False
        mnuFileProfActionsPreview.Enabled = False

        'Disable Backup COntext Menu item
        cMnuBackup.Enabled = False
        mnuToolsBackup.Enabled = False

        'Disable Cleanup context Menu item
        cMnuCleanup.Enabled = False
        mnuToolsCleanup.Enabled = False

        'Disable Comparator menu Item
        cMnuCompareFiles.Enabled = False
        mnuToolsComparator.Enabled = False
    End Sub

    ''' <summary>
    ''' Sets the menus for an automation profile. Statements run in order and later assignments win.
    ''' </summary>
    Private Sub EnableAutomationProfile()


        'Enable Error Log
        cMnuViewErrorLog.Enabled = True
        cMnuViewErrorLog.Visible = True
        mnuViewErrorLog.Enabled = True
        cMnuClearErrorLog.Enabled = True
        cMnuClearErrorLog.Visible = True
        mnuFileProfActionsErrorLogClear.Enabled = True

        'Enable Delete Profile
        cMnuDelProf.Enabled = True
        cMnuDelProf.Visible = True
        mnuEditProfDel.Enabled = True

        'Enable Profile Properties
        cMnuProfProps.Enabled = True
        cMnuProfProps.Visible = True
        mnuEditProfProps.Enabled = True

        'Enable Duplicate Profile
        CMnuDuplicateProfile.Enabled = True
        CMnuDuplicateProfile.Visible = True
        Mnuduplicateprofile.Enabled = True

        'Hide Convert Quick Connect Profile
        MnuConvertAutomationProfile.Visible = False
        CMnuconvertquickconnect.Visible = False

        'Enable New Profile
        cMnuNewProf.Enabled = True

        'Enable Synchronization
        cMnuSynchr.Enabled = True
        cMnuSynchr.Visible = True
        mnuFileProfActionsSynch.Enabled = True

        'Enable Filemanager
        cMnuFileManager.Enabled = True
        cMnuFileManager.Visible = True
        mnuFileProfActionsPreview.Enabled = True

        'Disable New Profile and New Quick Connect
        cMnuNewProf.Enabled = False
        cMnuNewProf.Visible = False
        cMnuQuickConnect.Visible = False
        cMnuQuickConnect.Enabled = False

        'Enable Backup Context Menu Item
        cMnuBackup.Enabled = True
        cMnuBackup.Visible = True
        mnuToolsBackup.Enabled = True

        'Enable Cleanup Context Menu Item
        MenuItem8.Visible = True

        'Enable Comparator menu Item
        MenuItem50.Visible = True

    End Sub

    ''' <summary>
    ''' Sets the menus for a quick-connect profile. File manager, delete, properties, duplicate and
    ''' the convert items become available. Error log, synchronization, backup, cleanup and compare
    ''' are disabled and hidden. As in EnableAutomationProfile, cMnuNewProf is enabled first and
    ''' then disabled and hidden further down.
    ''' </summary>
    Private Sub EnableQuickConnectMenu()

        'Disable Quick Connect
        cMnuQuickConnect.Enabled = False
        cMnuFileManager.Enabled = True
        mnuFileProfActionsPreview.Enabled = True

        ' Enable Delete Automation Profile
        cMnuNewProf.Enabled = True
        cMnuDelProf.Enabled = True
        mnuEditProfDel.Enabled = True

        'Enable Profile properties Menu Item
        cMnuProfProps.Enabled = True
        mnuEditProfProps.Enabled = True

        'Enable Duplicate Menu item
        CMnuDuplicateProfile.Enabled = True
        Mnuduplicateprofile.Enabled = True

        'Enable Convert to Quick Connect Profile Menu item
        MnuConvertAutomationProfile.Visible = True
        CMnuconvertquickconnect.Visible = True

        'Disable Viewing Error Log
        cMnuViewErrorLog.Enabled = False
        cMnuViewErrorLog.Visible = False
        mnuViewErrorLog.Enabled = False
        cMnuClearErrorLog.Enabled = False
        cMnuClearErrorLog.Visible = False
        mnuFileProfActionsErrorLogClear.Enabled = False

        'Disable Synchronization
        cMnuSynchr.Enabled = False
        cMnuSynchr.Visible = False
        mnuFileProfActionsSynch.Enabled = False


        'Hide Quick Connect and New Profile
        cMnuQuickConnect.Visible = False
        cMnuQuickConnect.Enabled = False
        cMnuNewProf.Enabled = False
        cMnuNewProf.Visible = False

        'Disable context menu item for backup operation
        cMnuBackup.Enabled = False
        cMnuBackup.Visible = False
        mnuToolsBackup.Enabled = False

        'Disable context menu item for clean up operation
        cMnuCleanup.Enabled = False
        cMnuCleanup.Visible = False
        mnuToolsCleanup.Enabled = False

        'Disable context menu item for Compare file operation
        cMnuCompareFiles.Enabled = False
        cMnuCompareFiles.Visible = False
        mnuToolsComparator.Enabled = False

        MenuItem8.Visible = False
        MenuItem50.Visible = False

    End Sub

    'This routine will start the priview from menu item
    Private Sub mnuFileProfActionsSynchPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles mnuFileProfActionsSynchPreview.Click, cMnuSynchrPreview.Click
        ' Wired to both the menu item and the context-menu item. When IsNextOperationAllowed
        ' refuses, an unregistered copy exits silently and a registered copy shows the
        ' scheduling-limit message with the number 10.
        Dim tSynchTab As Crownwood.Magic.Controls.TabPage
        If IsNextOperationAllowed() = False Then
            Dim pCount As Integer = 0
            If RegDoReg(pCount, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then
                Exit Sub
            Else
                ShowMsgBoxWithOneString(AFM_Messages.AFM_DEMOVERSIONSCHEDULING, CInt(10).ToString.Trim, Me)
                Exit Sub
            End If
        End If

        ' With the automation root selected, an empty root offers to create a profile. A non-empty
        ' root on a registered copy shows the limited-profile message and offers the same. An
        ' unregistered copy falls through to the next check, which rejects the root selection.
        If trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(1) Then
            If trvProfiles.Nodes.Item(1).GetNodeCount(False) = 0 Then
                Dim iReply As MsgBoxResult = ShowMsgBoxWithOneString(AFM_Messages.AFM_NOPROFILE, vbCrLf, Me)
                If iReply = MsgBoxResult.Yes Then
                    mnuFileNewProfile_Click(mnuFileNewProfile, New System.EventArgs)
                    Exit Sub
                Else : Exit Sub
                End If
            Else
                Dim pCount As Integer = 0
                If RegDoReg(pCount, RegCmd.RC_CHECKONLY) = RegStatus.DR_REGISTERED Then
                    Dim iReply As MsgBoxResult = ShowMsgBoxWithOneString(AFM_Messages.AFM_LIMITEDPROFILELOGO, vbCrLf, Me)
                    If iReply = MsgBoxResult.Yes Then
                        mnuFileNewProfile_Click(mnuFileNewProfile, New System.EventArgs)
                        Exit Sub
                    Else : Exit Sub
                    End If
                End If
            End If
        End If

        If trvProfiles.SelectedNode Is Nothing Or trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes.Item(0) Then
            ShowMsgBox(AFM_Messages.AFM_NOPROFILESELECTION, Me)
            Exit Sub
        End If
        ' The node text is a description, and it is converted to the internal profile name here.
        ' Tab lookups and titles below convert it back with GetProfileDescForName.
        Dim sProfile As String = GetProfileNameForDesc(trvProfiles.SelectedNode.Text)
        ' The mutex is taken before the Try block. Every exit must release it: the early returns
        ' release it explicitly, the Catch releases it and rethrows, and the normal end releases
        ' it last. Any new exit path added here must release it too.
        oSynchMutex.WaitOne()
        Try
        Me.Cursor = Cursors.WaitCursor
        ' A profile that conflicts with one the synch thread is already handling is refused with a
        ' message.
        If objMainSynchThread.checkConflictingProfile(sProfile) = True Then
            Me.Cursor = Cursors.Arrow
            ShowMsgBoxWithOneString(AFM_Messages.AFMPROFILEIGNORED, GetProfileDescForName(sProfile), Me)
            oSynchMutex.ReleaseMutex()
            Exit Sub
        End If
        Dim iIndex As Integer = -1
        ' _filler_ClosePressed acts on the selected tab, so the matching tab is selected first. An
        ' open file-manager tab is closed only if the user agrees; otherwise the preview is
        ' abandoned.
        iIndex = checkSpecificEarlierFMTab(GetProfileDescForName(sProfile))
        If iIndex <> -1 Then
            _filler.TabPages(iIndex).Selected = True
            Me.Cursor = Cursors.Arrow
            If ShowMsgBox(AFM_Messages.AFM_PROFILEISOPEN, Me) = MsgBoxResult.Yes Then
                _filler_ClosePressed(_filler, New System.EventArgs)
            Else : oSynchMutex.ReleaseMutex()
                Exit Sub
            End If
        End If
        ' An earlier preview tab for the same profile is closed without asking.
        iIndex = checkSpecificEarlierPreviewSynchTab(GetProfileDescForName(sProfile))

        If iIndex <> -1 Then
            _filler.TabPages(iIndex).Selected = True
            Me.Cursor = Cursors.Arrow
            _filler_ClosePressed(_filler, New System.EventArgs)
        End If

        Me.Cursor = Cursors.Arrow
        ' After any earlier synch tab is closed, iIndex is reset to -1, so the block below always
        ' builds a fresh tab.
        iIndex = checkAnyEarlierSynchTab(GetProfileDescForName(sProfile), False)

        If iIndex <> -1 Then
            _filler.TabPages(iIndex).Selected = True
            _filler_ClosePressed(_filler, New System.EventArgs)
            iIndex = -1
        End If
        If iIndex = -1 Then
            ' ReDim Preserve to the old Length adds exactly one slot. For example, a length of 3
            ' becomes an upper bound of 3, which is a length of 4, and the new slot is index
            ' Length - 1 = 3.
            If arSynchControls Is Nothing Then
                ReDim arSynchControls(0)
            Else
                ReDim Preserve arSynchControls( _
                        arSynchControls.Length)
            End If


            sProfile = GetProfileDescForName(sProfile)

            ' The tab is titled with the profile description plus a preview suffix. sProfile is
            ' then switched back to the internal name before cSynchControls is created.
            tSynchTab = New Crownwood.Magic.Controls.TabPage(sProfile & " [Preview Automated Transfer]")
            _filler.TabPages.Add(tSynchTab)
            sProfile = GetProfileNameForDesc(sProfile)
            arSynchControls(arSynchControls.Length - 1) = New cSynchControls(sProfile, tSynchTab, True)

            ' AddSynchTab returns the tab page that is then made the selected tab.
            tSynchTab = arSynchControls(arSynchControls.Length - 1).AddSynchTab(sProfile, False)
        Else
            tSynchTab = _filler.TabPages(iIndex)

        End If
        _filler.SelectedTab = tSynchTab
        Me.Cursor = Cursors.WaitCursor
        ' arUdtSynch grows by one slot in the same way, and the new last element records the
        ' profile name.
        If arUdtSynch Is Nothing Then
            ReDim arUdtSynch(0)
        Else
            ReDim Preserve arUdtSynch(arUdtSynch.Length)
        End If
        Application.DoEvents()
        arUdtSynch(arUdtSynch.Length - 1).szSynchProfile = sProfile
        ' Before the synch thread starts, the profile is registered as explicitly activated for a
        ' synch operation, its list row shows the examining status, and the running synch count
        ' goes up by one.
        AddToExplicitActivatedProfiles(sProfile, Operations.OPER_SYN)
        addCommentToProfileList(sProfile, "Examining remote contents...", 1, "0 KBps", "", 0)
        iSynchProcess = iSynchProcess + 1
        ' The preview flag must be set before Main runs. Main is called directly on this thread
        ' while the mutex is still held.
        objMainSynchThread.m_bIsPreview = True
        objMainSynchThread.Main(sProfile, -1)
        Catch
            Me.Cursor = Cursors.Arrow
            oSynchMutex.ReleaseMutex()
            Throw
        End Try
        Me.Cursor = Cursors.Arrow
        oSynchMutex.ReleaseMutex()
    End Sub

End Class
End Namespace
#End Region
