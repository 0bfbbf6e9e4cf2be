' Creates new FTP profiles through the profile wizard and keeps the profile tree, the profile list
' view, the redirect hash and the docked Profiles/Schedules panes in step with each new profile.
' Both creation paths run the same sequence: show the wizard, add a node under tree group 0 (quick
' connect) or group 1 (automation), select it, rebuild the hash, run
' performFirstOpeartionOnProfile, and bring the matching docking pane forward. g_bModifyProfile is
' cleared before each wizard is shown, and GetCaptionOfProfilefileTab leaves the matched tab's
' position in iTabIndex. A show-at-startup flag is kept under HKEY_CURRENT_USER. Failures are
' reported through the frmSendError dialog.
Imports Crownwood.Magic.Docking
Imports Crownwood.Magic.Controls
Imports AutoFTPManager.AFMLogger
Imports AutoFTPManager.AFMScheduler
Imports AutoFTPManager.AFMToolBar
Imports AutoFTPManager.AFMConversionFunctions
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions
Imports AutoFTPManager.AFMOutlookBar

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variable/Object Declaration"

#Region "Delegate Definitions"
    ''' <summary>
    ''' Both signatures take the tab page ByRef, so a method called through them can replace the
    ''' caller's TabPage reference.
    ''' </summary>
    Private Delegate Sub AddSynchTabFunctionDelegate(ByRef oTabPage As Crownwood.Magic.Controls.TabPage)
    Private Delegate Sub InvokeCloseFMTabDel(ByRef oTabPage As Crownwood.Magic.Controls.TabPage)
#End Region
#End Region

#Region "Form Variables Register"

#End Region

    ''' <summary>
    ''' Finds the tab in _filler whose title has the form "&lt;sProfileDesc&gt; [&lt;caption&gt;]"
    ''' and returns the text inside the brackets. For example, with the title "Backup [site1]" and
    ''' sProfileDesc "Backup", the prefix before " [" is "Backup", which matches. The text after "["
    ''' is "site1]", and dropping its last character gives "site1". Only the first matching tab is
    ''' used.
    ''' </summary>
    Private Function GetCaptionOfProfilefileTab(ByVal sProfileDesc As String) As String

        Try

            If _filler Is Nothing Then
                GetCaptionOfProfilefileTab = False
                Exit Function
            End If

            Dim iCount As Integer
            Dim sTemp As String
            Dim sProfName As String

            For iCount = 0 To _filler.TabPages.Count - 1

                ' This substring test alone would also accept "MyBackup [x]", so the exact
                ' comparison below is still needed.
                If _filler.TabPages.Item(iCount).Title.IndexOf(sProfileDesc & " [") > -1 Then

                    ' Mid is 1-based and IndexOf is 0-based, so a length equal to the position of
                    ' " [" takes exactly the text before it.
                    sProfName = Mid(_filler.TabPages.Item(iCount).Title, 1, _filler.TabPages.Item(iCount).Title.IndexOf(" ["))

                    ' String.Compare with no options is case-sensitive, so "backup" does not match
                    ' "Backup".
                    If String.Compare(sProfName, sProfileDesc) = 0 Then

                        sTemp = _filler.TabPages.Item(iCount).Title.Substring(_filler.TabPages.Item(iCount).Title.IndexOf("[") + 1)
                        sTemp = sTemp.Substring(0, sTemp.Length - 1)

                        ' The index of the matched tab is saved in form-level state for callers
                        ' that need to act on that tab after getting the caption.
                        iTabIndex = iCount

                        GetCaptionOfProfilefileTab = sTemp

                        Exit Function

                    End If

                End If

            Next

            GetCaptionOfProfilefileTab = False

            Exit Function
        Catch ex As Exception

        End Try

    End Function

#Region "Profile Tree Events"

    Private Sub trvProfiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvProfiles.Click

    End Sub

    Private Sub trvSchedules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvSchedules.Click

    End Sub

    ''' <summary>
    ''' When the profile tree gets focus, the profile list replaces the schedule list in the
    ''' overview panel. trvSchedules_GotFocus does the reverse, so only one list is visible at a
    ''' time.
    ''' </summary>
    Private Sub trvProfiles_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvProfiles.GotFocus
        pnlOverViewMain.Visible = True
        lstProfile.Visible = True
        lstSchedules.Visible = False
        Me.trvProfiles.Focus()

        ' Resizing is skipped until the list has columns, because there is nothing to lay out
        ' before then.
        If lstProfile.Columns.Count > 0 Then lstProfile_Resize()

    End Sub

    Private Sub trvSchedules_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvSchedules.GotFocus
        pnlOverViewMain.Visible = True
        lstProfile.Visible = False
        lstSchedules.Visible = True
        Me.trvSchedules.Focus()

        If lstSchedules.Columns.Count > 0 Then lstSchedules_Resize()

    End Sub

#End Region

    Private Sub mnuOnlineR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOnlineR.Click

        Try

            ' With Wait set to True, Shell blocks this handler until the launched explorer process
            ' exits.
            Shell("explorer ""http://www.vendor.example/resources/resources.aspx""", AppWinStyle.MaximizedFocus, True)

        Catch ex As Exception

            ' This is the error reporting pattern used throughout the form: form name, routine
            ' name, message, stack trace and source go to frmSendError, with the error number
            ' fixed at -1.
            Dim oSendError As New frmSendError

            With oSendError

                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "mnuOnlineR_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            oSendError.ShowDialog(Me)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the wizard for a new profile. The chosen option button decides where the profile goes.
    ''' Quick connect profiles are added under tree group 0 and also registered with
    ''' addQuickConnect. Automation profiles are added under group 1 and get a row in lstProfile. If
    ''' the user cancels, nothing is added and the previous tree selection is restored.
    ''' </summary>
    Private Function AddQuickConnectProfile()

        Try

            Dim nodNewNode As TreeNode

            ' Pending window messages are processed before the profile count check and the modal
            ' wizard.
            System.Windows.Forms.Application.DoEvents()

            ' When GetTotalProfile reports False, the function ends before any dialog is shown.
            If GetTotalProfile() = False Then

                Exit Function

            End If

            Dim ofrmNewProfileDialogBox As frmNewProfileWizard

            ofrmNewProfileDialogBox = New frmNewProfileWizard(3, 0)

            ' The current selection is kept so that it can be restored if the wizard is cancelled.
            If Not trvProfiles.SelectedNode Is Nothing Then nodNewNode = trvProfiles.SelectedNode

            g_bModifyProfile = False

            If ofrmNewProfileDialogBox.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then

                ofrmNewProfileDialogBox.Dispose()

                GC.Collect()

                'this is used to select previous selected node. 
                If Not nodNewNode Is Nothing Then trvProfiles.SelectedNode = nodNewNode

                Exit Function

            Else

                ' This path opens the wizard with the same arguments as
                ' AddAutomatedTransferProfile except the second one, but either option can still
                ' be chosen inside the wizard, so both branches exist here too.
                If ofrmNewProfileDialogBox.OptQuickConnect.Checked = True Then

                    ' The new node is appended last under group 0, which is why LastNode selects
                    ' it on the next line.
                    trvProfiles.Nodes.Item(0).Nodes.Add(New TreeNode(ofrmNewProfileDialogBox.m_sNewProfileName, IMAGE_INACTIVE_PROFILE, IMAGE_INACTIVE_PROFILE))

                    'select the node which was recently added
                    trvProfiles.SelectedNode = trvProfiles.Nodes.Item(0).LastNode

                    'add this profile name to quick connect folder as well.
                    addQuickConnect(ofrmNewProfileDialogBox.m_sNewProfileName)

                    ' The selected node is the new profile, so its text is the new profile's name.
                    Dim sCurProfCaption As String = trvProfiles.SelectedNode.Text

                    'EDIT: 9/4/2004
                    'we need to rebuild the hash after adding the new profile to the tree.
                    BuildProfRedirectHash()

                    Dim iRet As Integer = ofrmNewProfileDialogBox.m_iOperation

                    ' An empty caption is passed in the quick connect branch, and the pane shown
                    ' afterwards does not depend on the result.
                    performFirstOpeartionOnProfile(iRet, "")

                    'when a new profile is added focus should be on profile tab at the top.
                    SetProfileTabAtTop()

                ElseIf ofrmNewProfileDialogBox.OptAutomation.Checked = True Then

                    trvProfiles.Nodes.Item(1).Nodes.Add(New TreeNode(ofrmNewProfileDialogBox.m_sNewProfileName, IMAGE_INACTIVE_PROFILE, IMAGE_INACTIVE_PROFILE))

                    'select the node which was recently added
                    trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).LastNode

                    'this will add item to listview
                    'This will always be index of 0 bcoz here control is always going to fire
                    AddSubItemsToProfileLV(lstProfile.Items.Add(ofrmNewProfileDialogBox.m_sNewProfileName, 0))

                    ' The row is found again by the trimmed profile name, then columns 5 and 6
                    ' receive the wizard's local folder and remote folder.
                    lstProfile.Items.Item(getIndexOfProfileFromList(( _
                    ofrmNewProfileDialogBox.m_sNewProfileName.Trim))). _
                    SubItems.Item(5).Text = ofrmNewProfileDialogBox.txtLocalFolder.Text.Trim()

                    lstProfile.Items.Item(getIndexOfProfileFromList(( _
                    ofrmNewProfileDialogBox.m_sNewProfileName.Trim))). _
                    SubItems.Item(6).Text = ofrmNewProfileDialogBox.txtRemoteFolder.Text.Trim()

                    Dim sCurProfCaption As String = trvProfiles.SelectedNode.Text

                    'EDIT: 9/4/2004
                    'we need to rebuild the hash after adding the new profile to the tree.
                    BuildProfRedirectHash()

                    Dim iRet As Integer = ofrmNewProfileDialogBox.m_iOperation

                    ' A True result brings the Schedules pane forward. Otherwise the Profiles pane
                    ' comes forward.
                    If (performFirstOpeartionOnProfile(iRet, sCurProfCaption)) Then

                        SetScheduleTabAtTop()

                    Else

                        ' When a new profile is added focus should be on profile tab at the top.
                        SetProfileTabAtTop()

                    End If

                End If


            End If

            ' The wizard is disposed only after its fields (name, folders, operation) have been
            ' read.
            ofrmNewProfileDialogBox.Dispose()

            ' release the form from memory.
            GC.Collect()

            Exit Function

        Catch ex As Exception

            Dim oSendError As New frmSendError

            With oSendError

                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "AddQuickConnectProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            oSendError.ShowDialog(Me)

        End Try

    End Function

#Region "Scheduler Functions"

    ''' <summary>
    ''' Schedules ProfileName through a new frmScheduleManager, but only when the selected tree node
    ''' is a direct child of automation group 1. For any other selection the function exits with its
    ''' default result of False. If no node is selected, the Parent access throws and the error
    ''' dialog is shown.
    ''' </summary>
    Private Function AddTaskForProfile(ByVal ProfileName As String) As Boolean

        Try

            Dim ofrmSched As New frmScheduleManager

            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes.Item(1) Then

                If ofrmSched.AddProfileToSchedule(ProfileName, True) Then

                    AddTaskForProfile = True
                    Exit Function
                Else

                    AddTaskForProfile = False
                    Exit Function

                End If

            Else

                ' The return value was never assigned on this path, so the caller receives False.
                Exit Function

            End If

        Catch ex As Exception

            Dim oSendError As New frmSendError

            With oSendError

                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "AddTaskForProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            oSendError.ShowDialog()

            Exit Function

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Brings the docked pane titled "Schedules" to the front. The title is trimmed, then compared
    ''' exactly and with case sensitivity. Only the first match is raised. If no pane matches, or
    ''' the contents collection is Nothing, nothing changes. SetProfileTabAtTop works the same way
    ''' with the title "Profiles".
    ''' </summary>
    Public Function SetScheduleTabAtTop()
        Try

            Dim iCount As Integer

            If _manager.Contents Is Nothing Then Exit Function

            For iCount = 0 To _manager.Contents.Count - 1

                If String.Compare(_manager.Contents.Item(iCount).FullTitle.Trim, "Schedules") = 0 Then
                    _manager.Contents.Item(iCount).BringToFront()
                    Exit Function
                End If

            Next

            Exit Function

        Catch ex As Exception

            Dim oSendError As New frmSendError

            With oSendError

                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "SetScheduleTabAtTop"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            oSendError.ShowDialog()

            Exit Function

        End Try

    End Function

    Public Function SetProfileTabAtTop()
        Try

            Dim iCount As Integer

            If _manager.Contents Is Nothing Then Exit Function

            For iCount = 0 To _manager.Contents.Count - 1

                If String.Compare(_manager.Contents.Item(iCount).FullTitle.Trim, "Profiles") = 0 Then
                    _manager.Contents.Item(iCount).BringToFront()
                    Exit Function
                End If

            Next

            Exit Function

        Catch ex As Exception

            Dim oSendError As New frmSendError

            With oSendError

                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "SetProfileTabAtTop"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            oSendError.ShowDialog()

            Exit Function

        End Try

    End Function

    ''' <summary>
    ''' Works like AddQuickConnectProfile, with two differences: a licence check runs first, and the
    ''' operation returned by the wizard can be adjusted through bDisplayScheduler. New nodes here
    ''' use image index 2 for both the normal and the selected image.
    ''' </summary>
    Private Function AddAutomatedTransferProfile(Optional ByVal bDisplayScheduler As Boolean = False)

        Try

            Dim nodNewNode As TreeNode

            System.Windows.Forms.Application.DoEvents()

            If GetTotalProfile() = False Then

                Exit Function

            End If

            'check for scheduler profile limit (if that dll exists)
            Dim iNonExist As Integer = 0
            ' RC_CHECKONLY asks RegDoReg for the registration status only.
            Dim usrType As RegCmd = RegCmd.RC_CHECKONLY

            ' When the product is not registered, the limit dialog is always shown. Creation
            ' continues only while automation group 1 has no child nodes, so an unregistered copy
            ' can add an automation profile only while that group is empty.
            If RegDoReg(iNonExist, usrType) <> RegStatus.DR_REGISTERED Then

                If trvProfiles.Nodes.Item(1).GetNodeCount(False) = 0 Then
                    ShowLimitDialog(True)
                Else
                    ShowLimitDialog(True)
                    Exit Function
                End If

            End If

            Dim ofrmNewProfileDialogBox As frmNewProfileWizard

            ofrmNewProfileDialogBox = New frmNewProfileWizard(3, 1)

            If Not trvProfiles.SelectedNode Is Nothing Then nodNewNode = trvProfiles.SelectedNode

            g_bModifyProfile = False

            If ofrmNewProfileDialogBox.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then

                ofrmNewProfileDialogBox.Dispose()

                GC.Collect()

                'this is used to select previous selected node. 
                If Not nodNewNode Is Nothing Then trvProfiles.SelectedNode = nodNewNode

                Exit Function

            Else

                If ofrmNewProfileDialogBox.OptAutomation.Checked = True Then

                    trvProfiles.Nodes.Item(1).Nodes.Add(New TreeNode(ofrmNewProfileDialogBox.m_sNewProfileName, 2, 2))

                    'select the node which was recently added
                    trvProfiles.SelectedNode = trvProfiles.Nodes.Item(1).LastNode

                    'this will add item to listview
                    'This will always be index of 0 bcoz here control is always going to fire
                    AddSubItemsToProfileLV(lstProfile.Items.Add(ofrmNewProfileDialogBox.m_sNewProfileName, 0))

                    lstProfile.Items.Item(getIndexOfProfileFromList(( _
                    ofrmNewProfileDialogBox.m_sNewProfileName.Trim))). _
                    SubItems.Item(5).Text = ofrmNewProfileDialogBox.txtLocalFolder.Text.Trim()

                    lstProfile.Items.Item(getIndexOfProfileFromList(( _
                    ofrmNewProfileDialogBox.m_sNewProfileName.Trim))). _
                    SubItems.Item(6).Text = ofrmNewProfileDialogBox.txtRemoteFolder.Text.Trim()

                    Dim sCurProfCaption As String = trvProfiles.SelectedNode.Text

                    'EDIT: 9/4/2004
                    'we need to rebuild the hash after adding the new profile to the tree.
                    BuildProfRedirectHash()

                    Dim iRet As Integer = ofrmNewProfileDialogBox.m_iOperation

                    ' When bDisplayScheduler is False, a wizard result of -1 becomes operation 5
                    ' before it is passed on. When bDisplayScheduler is True, -1 is passed through
                    ' unchanged.
                    If bDisplayScheduler = False Then

                        If iRet = -1 Then iRet = 5

                    End If

                    If (performFirstOpeartionOnProfile(iRet, sCurProfCaption)) Then

                        SetScheduleTabAtTop()

                    Else

                        ' When a new profile is added focus should be on profile tab at the top.
                        SetProfileTabAtTop()

                    End If

                ElseIf ofrmNewProfileDialogBox.OptQuickConnect.Checked = True Then

                    ' This branch mirrors the quick connect path of AddQuickConnectProfile,
                    ' including the empty caption passed to performFirstOpeartionOnProfile.
                    trvProfiles.Nodes.Item(0).Nodes.Add(New TreeNode(ofrmNewProfileDialogBox.m_sNewProfileName, 2, 2))

                    'select the node which was recently added
                    trvProfiles.SelectedNode = trvProfiles.Nodes.Item(0).LastNode

                    'add this profile name to quick connect folder as well.
                    addQuickConnect(ofrmNewProfileDialogBox.m_sNewProfileName)

                    Dim sCurProfCaption As String = trvProfiles.SelectedNode.Text

                    'EDIT: 9/4/2004
                    'we need to rebuild the hash after adding the new profile to the tree.
                    BuildProfRedirectHash()

                    Dim iRet As Integer = ofrmNewProfileDialogBox.m_iOperation

                    performFirstOpeartionOnProfile(iRet, "")

                    'when a new profile is added focus should be on profile tab at the top.
                    SetProfileTabAtTop()

                End If


            End If

            ofrmNewProfileDialogBox.Dispose()

            ' release the form from memory.
            GC.Collect()

            Exit Function

        Catch ex As Exception

            Dim oSendError As New frmSendError

            With oSendError

                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "AddAutomatedTransferProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            oSendError.ShowDialog(Me)

        End Try

    End Function

    ''' <summary>
    ''' Writes the show-at-startup flag. If a subkey named m_sShowAtStartup exists under m_sRegPath,
    ''' the value goes inside that subkey. Otherwise it goes under m_sRegPath itself. Any failure is
    ''' shown in a message box instead of being rethrown.
    ''' </summary>
    Public Function setDisplayMessageAtStartup(ByVal bFlag As Boolean)

        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' This key is opened and then closed at once. Only the later opens are used for
            ' writing.
            oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, True)
            If Not oRegKey Is Nothing Then oRegKey.Close()

            oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath & "\" & m_sShowAtStartup, True)

            If oRegKey Is Nothing Then

                ' The value then goes under m_sRegPath itself, where getDisplayMessageAtStartup
                ' reads it. If m_sRegPath does not exist under HKEY_CURRENT_USER, this yields
                ' Nothing and the next call throws. The catch then shows the message.
                oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, True)

            End If

            ' RegistryKey.SetValue stores a Boolean as the string "True" or "False".
            ' getDisplayMessageAtStartup relies on Visual Basic's implicit conversion to turn that
            ' string back into a Boolean.
            oRegKey.SetValue(m_sShowAtStartup, bFlag)

            oRegKey.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error")

        Finally

            ' This closes the key on every exit path, including when SetValue throws.
            If Not oRegKey Is Nothing Then oRegKey.Close()

        End Try

    End Function

    ''' <summary>
    ''' Reads the flag only from m_sRegPath itself. If the key or the value is missing, False is
    ''' written through setDisplayMessageAtStartup and False is returned, so the value exists on
    ''' later calls. Any exception also yields False.
    ''' </summary>
    Public Function getDisplayMessageAtStartup() As Boolean

        Try

            Dim bFlag As Boolean
            Dim oRegKey As Microsoft.Win32.RegistryKey

            oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, False)

            If Not oRegKey Is Nothing Then

                If oRegKey.GetValue(m_sShowAtStartup) Is Nothing = False Then

                    ' The stored string, such as "True", is converted implicitly when it is
                    ' assigned to the Boolean.
                    bFlag = oRegKey.GetValue(m_sShowAtStartup)

                    oRegKey.Close()
                    getDisplayMessageAtStartup = bFlag

                Else

                    oRegKey.Close()

                    ' The key is closed before the setter runs, because the setter opens the same
                    ' path again with write access.
                    setDisplayMessageAtStartup(False)

                    getDisplayMessageAtStartup = False

                End If

            Else

                setDisplayMessageAtStartup(False)

                getDisplayMessageAtStartup = False

            End If

        Catch ex As Exception

            getDisplayMessageAtStartup = False

        End Try


    End Function
End Class
End Namespace
