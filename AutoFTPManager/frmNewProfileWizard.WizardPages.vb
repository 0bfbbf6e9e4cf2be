' Drives the new-profile wizard's page flow. One panel is shown at a time and m_iActiveTab records
' which one, so Next, Back and Finish each switch on that field to pick the next panel and to set
' which buttons are enabled. OnLoad picks the start page from duplicationflag and iProfileType.
' IsValidInput checks the page being left and stores the failing control in
' m_ControlToFocusAfterValidate, and each caller then focuses it. Finish validates, normalises the
' host name, builds and writes a profile record, and closes with OK. Several handlers report
' exceptions through frmSendError.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class frmNewProfileWizard
    Inherits System.Windows.Forms.Form
#Region "Member Variables"


#End Region

#Region "Form Events"
    ''' <summary>
    ''' Sets the help topic, docks every panel and hides them all, then shows exactly one start
    ''' panel chosen by duplicationflag. The show calls below rely on every panel starting hidden.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        SetHelpString(Me, "CreatingNewProfiles.htm")
        ArrangePanels()
        HideAllPanels()
        ' Values 0, 2 and 3 also reset the combo defaults and load connection details. Any other
        ' value only opens on FTPServer with Back off and Finish on, and leaves the combo boxes
        ' and oConnectionDetails as they were.
        If duplicationflag = 0 Or duplicationflag = 2 Or duplicationflag = 3 Then
            ' 0 starts at Welcome, where Back and Finish stay off. 2 and 3 skip Welcome and start
            ' at FTPServer with Finish available.
            If duplicationflag = 0 Then
                pnlWelcome.Show()
                m_iActiveTab = SelectedPanelEnum.Welcome
                btnFinish.Enabled = False
                btnBack.Enabled = False
            Else
                pnlFTPServer.Show()
                m_iActiveTab = SelectedPanelEnum.FTPServer
                btnFinish.Enabled = True
                ' iProfileType 1 selects the automation route. Anything else selects quick
                ' connect, whose only page is FTPServer, so Next is turned off.
                If iProfileType = 1 Then
                    OptAutomation.Checked = True
                Else
                    OptQuickConnect.Checked = True
                    btnNext.Enabled = False
                End If
                ' Of the two values that reach this point, only 3 starts with Back enabled, which
                ' leads to Welcome. With 2, Back is off on the start page.
                If duplicationflag <> 2 Then
                    btnBack.Enabled = True
                Else
                    btnBack.Enabled = False
                End If
            End If
            ' Default selections for the file-handling combo boxes. Each index must exist in its
            ' list, or setting SelectedIndex throws.
            cmbLfnp.SelectedIndex = 2
            cmbRfnp.SelectedIndex = 2
            cmbLfrnp.SelectedIndex = 2
            cmbRfrnp.SelectedIndex = 2
            cmbLfNewer.SelectedIndex = 0
            cmbRfNewer.SelectedIndex = 0
            Cmblocalsize.SelectedIndex = 0
            Cmbremotesize.SelectedIndex = 0
            ' Fills the shared oConnectionDetails field. This happens only in the 0, 2 and 3
            ' branch.
            oConnectionDetails = GetRegConnDetails()
            ' Cache expiry starts unchecked and disabled. chkDirCache_CheckStateChanged enables it
            ' again when directory caching is switched on.
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            m_bShowTimeMessage = True
        Else
            pnlFTPServer.Show()
            m_bShowTimeMessage = True
            btnBack.Enabled = False
            btnFinish.Enabled = True
            m_iActiveTab = SelectedPanelEnum.FTPServer
        End If
        ' Exactly one of the two list buttons is enabled, matching the current rbIgnore state.
        If (rbIgnore.Checked = True) Then
            cmdIgnoringList.Enabled = True
            btnIncludeList.Enabled = False
        Else
            cmdIgnoringList.Enabled = False
            btnIncludeList.Enabled = True
        End If
        Me.ToolTip1.SetToolTip(Me.chkMDTM, "Retain file date/time when uploading with MDTM command. This requires support from FTP server(not all FTP servers support this features)")
    End Sub

    ''' <summary>
    ''' Setting DialogResult before Close lets the code that called ShowDialog see Cancel. A failure
    ''' is reported through frmSendError with Errn -1 and the exception's message, stack trace and
    ''' source.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As System.Exception
            Dim newErr As New frmSendError
            With newErr
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnCancel_Click"

                .ErrDescriptionForBug = ex.Message
                .Errn = -1

                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            newErr.ShowDialog()
            'General error trap
        End Try
    End Sub

    ''' <summary>
    ''' Advances one page. It checks the profile limit, validates the page being left, hides all
    ''' panels, then picks the next panel from m_iActiveTab and the chosen option. If validation
    ''' fails, the current panel stays visible and the recorded control gets focus.
    ''' </summary>
    Private Sub btnNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnNext.Click
        If CheckForProfileLimitExceed() Then
            Exit Sub
        End If
        ' Every path in IsValidInput that returns False sets m_ControlToFocusAfterValidate first,
        ' so this Focus call always has a target.
        If Not IsValidInput(m_iActiveTab) Then
            m_ControlToFocusAfterValidate.Focus()
            Exit Sub
        End If

        ' Panels are hidden only after validation has passed, so a failed check never leaves the
        ' wizard with no panel showing.
        HideAllPanels()
        ' Next and Back are switched on for the new page, and the branches below turn Next off
        ' again where no later page follows.
        btnNext.Enabled = True
        btnBack.Enabled = True
        'Next screen to show (and any relevent process) are determined
        'here case by case. Not modular, but gets the job done.
        If OptAutomation.Checked Then
            ' Automation route: Welcome goes to FTPServer, then ActionRules, then CompletionPage.
            ' AdvOptions also jumps straight to CompletionPage.
            Select Case m_iActiveTab
                Case SelectedPanelEnum.ActionRules
                    FillSummary()
                    pnlCompletion.Show()
                    m_iActiveTab = SelectedPanelEnum.CompletionPage
                    btnNext.Enabled = False
                Case SelectedPanelEnum.AdvOptions
                    FillSummary()
                    pnlCompletion.Show()
                    m_iActiveTab = SelectedPanelEnum.CompletionPage

                    btnNext.Enabled = False
                Case SelectedPanelEnum.CompletionPage
                    btnNext.Enabled = False
                    btnFinish.Focus()
                Case SelectedPanelEnum.FTPServer
                    ' The user name and host name are trimmed, and the host name is passed through
                    ' SetHostname before leaving FTPServer. btnBack_Click passes it through
                    ' SetBackHostname when the user returns to this panel.
                    txtUserName.Text = txtUserName.Text.Trim
                    txtHostName.Text = txtHostName.Text.Trim
                    txtHostName.Text = SetHostname(txtHostName.Text.Trim)
                    pnlActionRules.Show()
                    m_iActiveTab = SelectedPanelEnum.ActionRules
                    cmbRfnp.Focus()
                Case SelectedPanelEnum.Welcome
                    Dim regstatus As Integer
                    Dim RCmd As RegCmd = RegCmd.RC_CHECKONLY
                    regstatus = RegDoReg(0, RCmd)
                    ' An unregistered copy checks the children of node 1 of the main profile tree.
                    ' If that node has none, the limit dialog is shown and the automation route
                    ' continues. Otherwise the dialog is shown, quick connect is selected and the
                    ' wizard stays on Welcome, with m_iActiveTab unchanged.
                    If (regstatus <> moduleReg.RegStatus.DR_REGISTERED) Then
                        If g_oFrmMain.trvProfiles.Nodes(1).GetNodeCount(False) = 0 Then
                            g_oFrmMain.ShowLimitDialog(False)
                        Else
                            g_oFrmMain.ShowLimitDialog(True)
                            OptQuickConnect.Checked = True
                            ' Welcome must be shown again because HideAllPanels already hid it
                            ' above.
                            Me.pnlWelcome.Show()
                            Exit Sub
                        End If
                    End If
                    pnlFTPServer.Show()
                    m_iActiveTab = SelectedPanelEnum.FTPServer
                    ' Finish becomes available from FTPServer onward, because every required field
                    ' is checked on this page.
                    txtProfileDesc.Focus()
                    btnFinish.Enabled = True
            End Select
        ElseIf OptQuickConnect.Checked Then
            ' Quick connect always lands on FTPServer with Next off, so Finish is the only way
            ' forward from there.
            pnlFTPServer.Show()
            m_iActiveTab = SelectedPanelEnum.FTPServer
            txtProfileDesc.Focus()
            btnFinish.Enabled = True
            btnNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Steps back one page by m_iActiveTab. ActionRules and SynchFolder return to FTPServer,
    ''' AdvOptions and CompletionPage return to ActionRules, and FTPServer returns to Welcome with
    ''' Back switched off.
    ''' </summary>
    Private Sub btnBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBack.Click
        'Back button needs to find where we where and put us back
        'here after the last screen  gets hidden all screens are
        'checked to see which ones are being displayed
        HidealLPanels()
        btnBack.Enabled = True
        btnNext.Enabled = True
        Select Case m_iActiveTab
            Case SelectedPanelEnum.ActionRules
                ' For any non-zero duplicationflag, Back is switched off once FTPServer is shown
                ' again.
                If (duplicationflag <> 0) Then
                    btnBack.Enabled = False
                End If
                pnlFTPServer.Show()
                ' Next rewrote the host name with SetHostname when it left FTPServer, so the name
                ' goes through SetBackHostname before the user sees it again.
                txtHostName.Text = SetBackHostname(txtHostName.Text.Trim)
                m_iActiveTab = SelectedPanelEnum.FTPServer
                txtProfileDesc.Focus()
            Case SelectedPanelEnum.AdvOptions
                pnlActionRules.Show()
                m_iActiveTab = SelectedPanelEnum.ActionRules
                cmbRfnp.Focus()
            Case SelectedPanelEnum.CompletionPage
                ' CompletionPage always returns to ActionRules, whichever page led to it.
                pnlActionRules.Show()
                m_iActiveTab = SelectedPanelEnum.ActionRules
                rbIgnore.Focus()
            Case SelectedPanelEnum.FTPServer
                pnlWelcome.Show()
                m_iActiveTab = SelectedPanelEnum.Welcome
                btnBack.Enabled = False
            Case SelectedPanelEnum.SynchFolder
                If (duplicationflag <> 0) Then
                    btnBack.Enabled = False
                End If
                pnlFTPServer.Show()
                txtHostName.Text = SetBackHostname(txtHostName.Text.Trim)
                m_iActiveTab = SelectedPanelEnum.FTPServer
                txtHostName.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Finishes from whatever page is showing. It validates, normalises the host name, builds the
    ''' record with GetProfile for iProfileType 0 or 1, saves it with ProfileWrite, runs
    ''' setFirstOperation and closes with OK.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFinish.Click
        Try
            ' Finish can still be enabled on Welcome after Back from FTPServer. IsValidInput has
            ' no Welcome case, so the FTPServer fields are checked here instead, and on failure
            ' that panel is shown so the focused control is visible.
            If m_iActiveTab = SelectedPanelEnum.Welcome Then
                If Not IsValidInput(SelectedPanelEnum.FTPServer) Then
                    HidealLPanels()
                    pnlFTPServer.Show()
                    m_iActiveTab = SelectedPanelEnum.FTPServer
                    m_ControlToFocusAfterValidate.Focus()
                    Exit Sub
                End If
            End If
            ' Validates the page that is actually showing. For Welcome, ActionRules, AdvOptions
            ' and CompletionPage this always returns True.
            If Not IsValidInput(m_iActiveTab) Then
                m_ControlToFocusAfterValidate.Focus()
                Exit Sub
            End If
            ' SetHostname is applied here as well, so the host name is run through it even when
            ' Finish is pressed on FTPServer without going through Next.
            txtHostName.Text = SetHostname(txtHostName.Text.ToString)
            Dim ProfilerRec As udtProfileRec
            If iProfileType = 1 Then
                ProfilerRec = GetProfile(1)
            ElseIf iProfileType = 0 Then
                ProfilerRec = GetProfile(0)
            End If
            ' ProfileWrite returns a name for the saved profile, and it is kept in
            ' m_sNewProfileName before setFirstOperation runs.
            m_sNewProfileName = ProfileWrite(ProfilerRec)
            setFirstOperation()
            'After we have all our information we verify that all the information
            'and insert it into the database
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As System.Exception
            Dim newErr As New frmSendError
            With newErr
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnFinish_Click"

                .ErrDescriptionForBug = ex.Message
                .Errn = -1

                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            newErr.ShowDialog()
        End Try
    End Sub
#End Region

#Region "Misc Events"
    Private Sub pnlCommand_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles pnlCommand.Paint

    End Sub
    ''' <summary>
    ''' Lets only digits and Backspace through. Characters strictly between '/' (47) and ':' (58)
    ''' are the digits 0 to 9: '5' is 53 and passes, 'a' is 97 and is rejected. And binds tighter
    ''' than Or, so Backspace (Keys.Back, 8) passes on its own. Setting Handled stops the TextBox
    ''' from inserting a rejected character.
    ''' </summary>
    Private Sub txtCacheExpire_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCacheExpire.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            If (KeyAscii > Asc("/")) And (KeyAscii < Asc(":")) Or (KeyAscii = System.Windows.Forms.Keys.Back) Then
            Else
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As System.Exception
            Dim newErr As New frmSendError
            With newErr
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtCacheExpire_KeyPress"

                .ErrDescriptionForBug = ex.Message
                .Errn = -1

                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            newErr.ShowDialog()
        End Try
    End Sub
    Private Sub chkCacheExpire_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCacheExpire.CheckedChanged
        Try
            ' Unchecking clears the expiry text as well as disabling the box, so no old number is
            ' kept while expiry is off.
            If chkCacheExpire.Checked Then
                txtCacheExpire.Enabled = True
            Else
                txtCacheExpire.Text = ""
                txtCacheExpire.Enabled = False
            End If
        Catch exp As Threading.ThreadAbortException
        Catch ex As System.Exception
            Dim newErr As New frmSendError
            With newErr
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "chkCacheExpire_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            newErr.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Cache expiry depends on directory caching. Turning caching off forces expiry off and
    ''' disabled, which also raises chkCacheExpire's CheckedChanged if it was checked. Turning
    ''' caching on only enables the checkbox and leaves it unchecked.
    ''' </summary>
    Private Sub chkDirCache_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDirCache.CheckedChanged
        If chkDirCache.Checked = False Then
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            txtCacheExpire.Text = ""
        Else
            chkCacheExpire.Enabled = True
        End If
    End Sub
#End Region

#Region "Private Procedures"
    ''' <summary>
    ''' Every panel is docked to the top of the form. Because only one is visible at a time, each
    ''' panel occupies the same area when shown.
    ''' </summary>
    Private Sub ArrangePanels()
        pnlActionRules.Dock = DockStyle.Top
        pnlAdvance.Dock = DockStyle.Top
        pnlFolders.Dock = DockStyle.Top
        pnlFTPServer.Dock = DockStyle.Top
        pnlWelcome.Dock = DockStyle.Top

        pnlCompletion.Dock = DockStyle.Top
    End Sub

    ''' <summary>
    ''' After calling this, callers show a single panel and set m_iActiveTab to match it.
    ''' </summary>
    Private Sub HideAllPanels()
        'All tabs can only been seen one at a time so this
        'hides absolutely everything so you start with a clean slate
        pnlActionRules.Hide()
        pnlAdvance.Hide()
        pnlFolders.Hide()
        pnlFTPServer.Hide()
        pnlWelcome.Hide()

        pnlCompletion.Hide()
    End Sub

    ''' <summary>
    ''' Checks the fields of one page. On failure it shows a message, sets
    ''' m_ControlToFocusAfterValidate and returns False, and the caller does the focusing. Branches
    ''' that use Exit Function also return False, the default value of a Boolean function. Pages
    ''' without checks fall through to True.
    ''' </summary>
    Private Function IsValidInput(ByVal oValidateEnum As SelectedPanelEnum) As Boolean
        'input for each screen is validated here
        Dim strArray() As String
        Dim i As Integer
        Dim bDigit As Boolean
        Select Case oValidateEnum
            ' ActionRules has no checks and, like AdvOptions, reaches Return True at the end.
            Case SelectedPanelEnum.ActionRules
            Case SelectedPanelEnum.AdvOptions
                'Do Nothing
            Case SelectedPanelEnum.FTPServer
                ' Description rules: the text must not be empty or blank, must not match an
                ' existing profile (case-insensitive), and must not contain / \ < > * ? : | # or a
                ' double quote. It may be at most 259 characters, counted before trimming.
                If txtProfileDesc.Text.Length < 1 Then

                    m_ControlToFocusAfterValidate = txtProfileDesc
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterProfileDesc, Me)
                    Return False
                ElseIf txtProfileDesc.Text.Trim = "" Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterProfileDesc, Me)
                    Return False
                ElseIf IsDuplicateDesc(txtProfileDesc.Text.Trim) Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertProfileExists, Me)
                    Return False
                ElseIf (txtProfileDesc.Text.IndexOf("/") <> -1) Or (txtProfileDesc.Text.IndexOf("\") <> -1) Or (txtProfileDesc.Text.IndexOf("<") <> -1) Or (txtProfileDesc.Text.IndexOf(">") <> -1) Or (txtProfileDesc.Text.IndexOf("*") <> -1) Or (txtProfileDesc.Text.IndexOf("?") <> -1) Or (txtProfileDesc.Text.IndexOf(":") <> -1) Or (txtProfileDesc.Text.IndexOf("|") <> -1) Or (txtProfileDesc.Text.IndexOf("#") <> -1) Or (txtProfileDesc.Text.IndexOf(Chr(34)) <> -1) Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterProfileDesc, Me)
                    Return False
                ElseIf (txtProfileDesc.Text.Length > 259) Then
                    m_ControlToFocusAfterValidate = txtProfileDesc

                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterProfileDesc, Me)
                    Return False
                End If

                If txtHostName.Text.Length < 1 Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                ElseIf (txtHostName.Text.Trim = "") Then
                    m_ControlToFocusAfterValidate = txtHostName
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterHostName, Me)
                    Return False
                End If

                ' The trimmed host name is written back, so the later checks and the saved profile
                ' both use it.
                txtHostName.Text = txtHostName.Text.Trim
                ' The host name rejects the same characters as the description, except / and :,
                ' which are allowed here.
                If (txtHostName.Text.IndexOf("\") <> -1) Or (txtHostName.Text.IndexOf("<") <> -1) Or (txtHostName.Text.IndexOf(">") <> -1) Or (txtHostName.Text.IndexOf("*") <> -1) Or (txtHostName.Text.IndexOf("?") <> -1) Or (txtHostName.Text.IndexOf("|") <> -1) Or (txtHostName.Text.IndexOf("#") <> -1) Or (txtHostName.Text.IndexOf(Chr(34)) <> -1) Then
                    m_ControlToFocusAfterValidate = txtHostName
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterHostName, Me)
                    Return False
                ElseIf (txtHostName.Text.Length > 259) Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If

                If Not (CheckHostNameForRegularExpression(txtHostName.Text.Trim)) Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If

                strArray = txtHostName.Text.Split(New Char() {"."c})
                For i = 0 To UBound(strArray)
                    If IsNumeric(strArray(i)) Then
                        bDigit = True
                    ElseIf strArray(i) <> "" Then
                        bDigit = False
                    End If
                Next
                If bDigit And strArray.Length > 4 Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If

                ' The user name and password only need to be non-empty, and spaces count as
                ' content.
                If (Len(txtUserName.Text) < 1) Then

                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterUsername, Me)
                    m_ControlToFocusAfterValidate = txtUserName
                    Return False
                End If

                If Len(txtPassword.Text) < 1 Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterPassword, Me)
                    m_ControlToFocusAfterValidate = txtPassword
                    Return False
                End If


                ' An empty port is not an error if the user accepts the default of 21, the
                ' standard FTP control port. Declining returns False through Exit Function.
                If (Len(txtServerPort.Text) < 1) Then
                    If (ShowMsgBox(AFM_Message.AFM_Messages.AlertSetPortDefault, Me) = MsgBoxResult.Yes) Then
                        txtServerPort.Text = "21"
                    Else
                        m_ControlToFocusAfterValidate = txtServerPort
                        Exit Function
                    End If
                End If
                If (Len(txtLocalFolder.Text) < 1) Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    Return False
                End If
                ' Blank paths and paths refused by validatepath are rejected, and a refused path
                ' is also cleared from the box.
                If txtLocalFolder.Text.Trim = "" Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    Exit Function
                ElseIf validatepath(txtLocalFolder.Text.Trim) = False Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    txtLocalFolder.Text = ""
                    Return False
                End If
                If Len(txtRemoteFolder.Text) < 1 Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.EnterRemoteFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    Return False
                End If
                If txtRemoteFolder.Text.Trim = "" Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.EnterRemoteFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    Exit Function
                End If
                ' The remote folder must be an absolute path starting with '/'. Otherwise the box
                ' is cleared and False is returned.
                If txtRemoteFolder.Text.StartsWith("/") = False Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.EnterRemoteFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    txtRemoteFolder.Text = ""
                    Exit Function
                End If
            ' SynchFolder repeats the FTPServer folder rules, using explicit Return False.
            Case SelectedPanelEnum.SynchFolder
                If Len(txtLocalFolder.Text) < 1 Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    Return False
                End If
                If txtLocalFolder.Text.Trim = "" Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    Return False
                ElseIf validatepath(txtLocalFolder.Text.Trim) = False Then
                    Call ShowMsgBox(AFM_Message.AFM_Messages.AlertEnterFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    txtLocalFolder.Text = ""
                    Return False
                End If
                If Len(txtRemoteFolder.Text) < 1 Then

                    Call ShowMsgBox(AFM_Message.AFM_Messages.EnterRemoteFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    Return False
                End If
                If txtRemoteFolder.Text.Trim = "" Then

                    Call ShowMsgBox(AFM_Message.AFM_Messages.EnterRemoteFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    Return False
                End If
                If txtRemoteFolder.Text.StartsWith("/") = False Then

                    Call ShowMsgBox(AFM_Message.AFM_Messages.EnterRemoteFolderPath, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    txtRemoteFolder.Text = ""
                    Return False
                End If
            Case Else
                Return True
        End Select
        Return True
    End Function

    Private Sub FillSummary()


    End Sub

    ''' <summary>
    ''' Compares descriptions without regard to case, skipping Nothing entries. If
    ''' GetProfileDescList gives Nothing, Exit Function returns the Boolean default, False.
    ''' IsValidInput passes the description already trimmed, so " Site " becomes "Site" and matches
    ''' an existing "site".
    ''' </summary>
    Private Function IsDuplicateDesc(ByVal sDescription As String) As Boolean
        Dim arrProfiles() As String
        Dim iLooper As Integer

        arrProfiles = GetProfileDescList()

        If arrProfiles Is Nothing Then Exit Function

        For iLooper = LBound(arrProfiles) To UBound(arrProfiles)
            If Not arrProfiles(iLooper) Is Nothing And Not sDescription Is Nothing Then
                If arrProfiles(iLooper).ToLower = sDescription.ToLower Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function
#End Region


    ''' <summary>
    ''' Shows the folder browser with the new dialog style and the usage hint. FolderPath is copied
    ''' into txtLocalFolder only when the dialog's result converts to True, so cancelling keeps the
    ''' existing text.
    ''' </summary>
    Private Sub cmdLocalBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLocalBrowse.Click
        Try
            Dim flags As CP.Windows.Forms.BrowseFlags
            ' flags starts at zero, so only the two options combined on the next line are set.
            flags = 0
            flags = flags Or CP.Windows.Forms.BrowseFlags.NewDialogStyle Or CP.Windows.Forms.BrowseFlags.AddUsageHint
            folderBrowser.BrowseFlags = flags
            If folderBrowser.ShowDialog(Me) Then
                txtLocalFolder.Text = folderBrowser.FolderPath
            End If
        Catch ex As System.Exception
            Dim newErr As New frmSendError
            With newErr
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "cmdLocalBrowse_Click"

                .ErrDescriptionForBug = ex.Message
                .Errn = -1

                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            newErr.ShowDialog()
        End Try
    End Sub
End Class
End Namespace
