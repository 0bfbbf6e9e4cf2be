Option Strict Off
Option Explicit On
Imports System.IO
Namespace AutoFTPManager
Partial Public Class frmProfileNewWizard
	Inherits System.Windows.Forms.Form

    'used for focus after validate failed

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' set up the panels and default values when the wizard opens
    ''' </summary>
    ''' <param name="e">information occured</param>
    ''' <remarks>this is used for showing the first tab of new profile wizard</remarks>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        AutoFTPManager.AFMProfileFunctions.modProfile.SetHelpString(Me, "CreatingNewProfiles.htm")
        ArrangePanels()
        HideAllPanels()
        ' A duplicationflag of 0 starts at the welcome panel and 2 starts at the server panel, and
        ' both load the rule defaults and connection details. Any other value also starts at the
        ' server panel but skips all of those defaults, and it leaves Finish enabled from the
        ' start.
        If duplicationflag = 0 Or duplicationflag = 2 Then
            If duplicationflag = 0 Then
                pnlWelcome.Show()
                m_iActiveTab = SelectedPanelEnum.Welcome
            Else
                pnlFTPServer.Show()
                m_iActiveTab = SelectedPanelEnum.FTPServer
            End If
            btnBack.Enabled = False
            btnFinish.Enabled = False
            ' Index 3 requires each of these four combos to have at least four items, or loading
            ' the form throws.
            cmbLfnp.SelectedIndex = 3
            cmbRfnp.SelectedIndex = 3
            cmbLfrnp.SelectedIndex = 3
            cmbRfrnp.SelectedIndex = 3
            cmbLfNewer.SelectedIndex = 0
            cmbRfNewer.SelectedIndex = 0
            Cmblocalsize.SelectedIndex = 0
            Cmbremotesize.SelectedIndex = 0
            ' The connection details are read once, when the wizard opens, and only the proxy type
            ' is used, when the advanced panel is entered.
            oConnectionDetails = GetRegConnDetails()
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            m_bShowTimeMessage = True
        Else
            pnlFTPServer.Show()
            m_bShowTimeMessage = True
            btnBack.Enabled = False
            m_iActiveTab = SelectedPanelEnum.FTPServer
        End If
    End Sub

    ''' <summary>
    ''' close the wizard without creating a profile
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for cancelling the new profile wizard</remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Dim objfrmSendError As New frmSendError
            With objfrmSendError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnCancel_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objfrmSendError.ShowDialog()

        End Try
    End Sub

    ''' <summary>
    ''' select proper command and proper panel
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for moving to next tab of new profile wizard</remarks>
	Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
	
        ' The panel being left is validated. Every False return from IsValidInput first sets
        ' m_ControlToFocusAfterValidate, so the focus target is always set here.
        If Not IsValidInput(m_iActiveTab) Then

            'validation failed: Focus on control
            m_ControlToFocusAfterValidate.Focus()
            Exit Sub
        End If
        HideAllPanels()
		' Both buttons are enabled before the switch. The completion page turns Next off again
		' because it is the last panel.
		btnNext.Enabled = True
		btnBack.Enabled = True
		
		Select Case m_iActiveTab
        
            Case SelectedPanelEnum.ActionRules
                pnlAdvance.Show()
                m_iActiveTab = SelectedPanelEnum.AdvOptions
                ' Active mode can only be chosen for dial-up or no-proxy connections. For any
                ' other connection type it is forced off, so the saved profile never has it set.
                If oConnectionDetails.m_iProxyType = modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP Or oConnectionDetails.m_iProxyType = modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK Then
                    chkActiveMode.Enabled = True
                    chkActiveMode.Focus()
                Else
                    chkActiveMode.Checked = False
                    chkActiveMode.Enabled = False
                    chkResDownload.Focus()
                End If


            Case SelectedPanelEnum.AdvOptions
                'Filling up Summary Items
                FillSummary()


                pnlCompletion.Show()
                m_iActiveTab = SelectedPanelEnum.CompletionPage

                btnNext.Enabled = False

            Case SelectedPanelEnum.CompletionPage
                btnNext.Enabled = False
                btnFinish.Focus()

            Case SelectedPanelEnum.FTPServer
                'trim the text
                txtUserName.Text = txtUserName.Text.Trim()
                ' The host is trimmed before SetHostname runs, and the user name is trimmed once
                ' the checks have passed.
                txtHostName.Text = txtHostName.Text.Trim()
                txtHostName.Text = SetHostname(txtHostName.Text.Trim())

                pnlFolders.Show()
                m_iActiveTab = SelectedPanelEnum.SynchFolder

                ' Finish becomes available once the server panel passes, because every later panel
                ' already holds usable defaults from OnLoad.
                btnFinish.Enabled = True
                txtLocalFolder.Focus()
                
                

            Case SelectedPanelEnum.SynchFolder
                pnlActionRules.Show()
                m_iActiveTab = SelectedPanelEnum.ActionRules
                cmbRfnp.Focus()

            Case SelectedPanelEnum.Welcome
                pnlFTPServer.Show()
                m_iActiveTab = SelectedPanelEnum.FTPServer
                txtProfileDesc.Focus()
        End Select
	End Sub
    ''' <summary>
    ''' select proper command and proper panel
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for moving to previous tab of new profile wizard</remarks>
	Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        HideAllPanels()
        btnBack.Enabled = True
        btnNext.Enabled = True

        Select Case m_iActiveTab
            Case SelectedPanelEnum.ActionRules
                pnlFolders.Show()
                m_iActiveTab = SelectedPanelEnum.SynchFolder
                txtLocalFolder.Focus()
            Case SelectedPanelEnum.AdvOptions
                pnlActionRules.Show()
                m_iActiveTab = SelectedPanelEnum.ActionRules
                cmbRfnp.Focus()
            Case SelectedPanelEnum.CompletionPage
                pnlAdvance.Show()
                m_iActiveTab = SelectedPanelEnum.AdvOptions
                chkActiveMode.Focus()
            Case SelectedPanelEnum.FTPServer
                pnlWelcome.Show()
                m_iActiveTab = SelectedPanelEnum.Welcome
                ' The welcome panel is the first one, so Back is turned off there.
                btnBack.Enabled = False
            Case SelectedPanelEnum.SynchFolder
                ' With Option Strict Off the Integer converts to Boolean, so any non-zero flag
                ' disables Back here. Those flags have no welcome panel to return to.
                If duplicationflag Then
                    btnBack.Enabled = False
                End If
                pnlFTPServer.Show()
                ' Leaving the server panel passes the host through SetHostname, and coming back
                ' here passes it through SetBackHostname. A change to either call needs a matching
                ' change to the other.
                txtHostName.Text = SetBackHostname(txtHostName.Text.Trim())
                m_iActiveTab = SelectedPanelEnum.FTPServer
                txtHostName.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' accept the information filled by user in new profile wizard and write into profile file
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for completing methode of the wizard</remarks>
	Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
		Try
            ' Only the active panel is checked here. Panels already passed were checked by Next,
            ' and panels not yet visited are saved with the values set in OnLoad.
            If Not IsValidInput(m_iActiveTab) Then
                'validation failed: Focus on control
                m_ControlToFocusAfterValidate.Focus()
                Exit Sub
            End If

			' By this point the host has already been through SetHostname when the server panel
			' was left, so this call runs on its own output.
			txtHostName.Text = SetHostname(txtHostName.Text.ToString())
            ' The caller reads m_sNewProfileName after the dialog closes with OK.
            m_sNewProfileName = AutoFTPManager.AFMProfileFunctions.modProfile.ProfileWrite(GetProfile())
			
			'2.11 settings for continue profile dialog
			setFirstOperation()
			
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
			
			Me.Close()
		Catch ex As Exception
			Dim objfrmSendError As New frmSendError
			With objfrmSendError
				.FormNameForBug = "frmProfileNewWizard"
				.SubroutineNameForBug = "btnFinish_Click"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			objfrmSendError.ShowDialog()
		End Try
	End Sub

    ''' <summary>
    ''' this event is used for draw line for command pannel
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this is used for draw line for command pannel</remarks>
	Private Sub pnlCommand_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCommand.Paint
		
		' A gray line with a white line one pixel below it draws an etched separator above the
		' buttons.
		DrawLine(pnlCommand, 5, 5, pnlCommand.Width - 10, 5, Drawing.Color.Gray)
		DrawLine(pnlCommand, 5, 6, pnlCommand.Width - 10, 6, Drawing.Color.White)
	End Sub

    ''' <summary>
    ''' this is used for validating key pressed for number
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for validating key pressed for number</remarks>
	Private Sub txtCacheExpire_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCacheExpire.KeyPress
		
		Try
            ' Codes 48 to 57 are the digits 0 to 9 and code 8 is Backspace. Every other keystroke
            ' is marked handled and never reaches the box.
            Dim KeyAscii As Short = Asc(e.KeyChar)
            If Not (KeyAscii > 47 And KeyAscii < 58) And KeyAscii <> 8 Then KeyAscii = 0


			If KeyAscii = 0 Then
				e.Handled = True
			End If
		Catch ex As Exception
			Dim objfrmSendError As New frmSendError
			With objfrmSendError
				.FormNameForBug = "frmProfileNewWizard"
				.SubroutineNameForBug = "txtCacheExpire_KeyPress"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			objfrmSendError.ShowDialog()
		End Try
	End Sub

    ''' <summary>
    ''' this is used for initialising cache bydeactivating cache epiration
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for initializing Cache expritiration by deactivating it</remarks>
	Private Sub chkCacheExpire_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCacheExpire.CheckStateChanged
		Try
			If chkCacheExpire.Checked Then
				txtCacheExpire.Enabled = True
			Else
				' The expiry text is cleared when the box is unchecked, so an old value is not
				' kept for a disabled option.
				txtCacheExpire.Text = ""
				txtCacheExpire.Enabled = False
			End If
		Catch exThread As System.Threading.ThreadAbortException
		Catch ex As Exception
			Dim objfrmSendError As New frmSendError
			With objfrmSendError
				.FormNameForBug = Me.Name
				.SubroutineNameForBug = "chkCacheExpire_CheckStateChanged"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			objfrmSendError.ShowDialog()
		End Try
	End Sub

    ''' <summary>
    ''' this is used for disabling cache 
    ''' </summary>
    ''' <param name="sender">object fired this event</param>
    ''' <param name="e">information occured</param>
    ''' <remarks>this event is used for disabling cache </remarks>
    Private Sub chkDirCache_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDirCache.CheckStateChanged
        ' Cache expiry depends on the directory cache. Unchecking chkCacheExpire here also raises
        ' its own CheckStateChanged, which disables and clears txtCacheExpire as well.
        If Not chkDirCache.Checked Then
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            txtCacheExpire.Text = ""
        Else
            chkCacheExpire.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' this is used for docking pannel in window
    ''' </summary>
    ''' <remarks>this is used for docking pannel in window</remarks>
    Private Sub ArrangePanels()
        pnlActionRules.Dock = System.Windows.Forms.DockStyle.Top
        pnlAdvance.Dock = System.Windows.Forms.DockStyle.Top
        ' The command panel is placed by position rather than docked, so the content panels, all
        ' docked Top, stay above it. Only one content panel is shown at a time.
        pnlCommand.Top = 315
        pnlCommand.Left = 0
        pnlFolders.Dock = System.Windows.Forms.DockStyle.Top
        pnlFTPServer.Dock = System.Windows.Forms.DockStyle.Top
        pnlWelcome.Dock = System.Windows.Forms.DockStyle.Top
        pnlCompletion.Dock = System.Windows.Forms.DockStyle.Top

    End Sub

    ''' <summary>
    ''' this is used for hide all panels
    ''' </summary>
    ''' <remarks>this is used for hide all panels</remarks>
    Private Sub HideAllPanels()
        Me.pnlActionRules.Hide()
        Me.pnlAdvance.Hide()
        Me.pnlFolders.Hide()
        Me.pnlFTPServer.Hide()
        Me.pnlWelcome.Hide()
        Me.pnlCompletion.Hide()

    End Sub

    ''' <summary>
    ''' this is used for Validating data filled by user in new profile wizard
    ''' </summary>
    ''' <param name="oValidateEnum">enum for selecting proper case in function</param>
    ''' <returns >boolean value true if data is proper else false </returns>
    ''' <remarks>this function is used for validating data filled by user in new profile wizard</remarks>
    Private Function IsValidInput(ByVal oValidateEnum As SelectedPanelEnum) As Boolean

        Select Case oValidateEnum
            Case SelectedPanelEnum.ActionRules
            Case SelectedPanelEnum.AdvOptions
                ' The server timeout comes from the time picker and must be at least one second.
                ' On failure the focus goes to txtSerTimeout, not to the picker.
                If (GetSecondsFromTime(dtsertimeout.Text) < 1) Then
                    ShowMsgBox(AFM_Message.AFM_Messages.AdvOptServerTimeout, Me)
                    m_ControlToFocusAfterValidate = txtSerTimeout
                    Return False
                End If
                ' Val returns 0 for text that does not start with a number, so "abc" fails the
                ' "less than 1" test just like an empty box.
                If Len(Me.txtDataTimeout.Text) < 1 Or Val(Me.txtDataTimeout.Text) < 1 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.AdvOptDataTimeout, Me)
                    m_ControlToFocusAfterValidate = txtDataTimeout
                    Return False
                End If
                If Len(Me.txtLoginRetries.Text) < 0 Or Val(Me.txtLoginRetries.Text) < 1 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.AdvOptLoginRetries, Me)
                    m_ControlToFocusAfterValidate = txtLoginRetries
                    Return False
                End If
            Case SelectedPanelEnum.FTPServer 'check FTPServer tab
                If Me.txtProfileDesc.Text.Length < 1 Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidProfileDesc, Me)
                    Return False
                End If
                If Me.txtProfileDesc.Text.Trim() = "" Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidProfileDesc, Me)
                    Return False
                End If

                ' The trimmed description is compared without regard to case against every
                ' existing description, so "Backup" and "backup" count as the same.
                If IsDuplicateDesc(txtProfileDesc.Text.Trim()) Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    ShowMsgBox(AFM_Message.AFM_Messages.DuplicateProfileDesc, Me)
                    Return False
                End If
                'cheking irregular character in description
                If Me.txtProfileDesc.Text.IndexOf("/") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf("\") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf("<") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf(">") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf("*") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf("?") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf(":") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf("|") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf("#") <> -1 _
                Or Me.txtProfileDesc.Text.IndexOf(""""c) <> -1 Then
                    ' The rejected characters are those Windows forbids in file names, plus '#'.
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidProfileDesc, Me)
                    Return False
                End If

                If Me.txtProfileDesc.Text.Length > 259 Then
                    m_ControlToFocusAfterValidate = txtProfileDesc
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidProfileDesc, Me)
                    Return False
                End If


                If Me.txtHostName.Text.Length < 1 Then

                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If

                If Me.txtHostName.Text.Trim() = "" Then
                    m_ControlToFocusAfterValidate = txtHostName
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidHostName, Me)
                    Return False
                End If

                'Checking irregular character and Operators in HostName
                Me.txtHostName.Text = Me.txtHostName.Text.Trim()
                ' Unlike the description check, '/' and ':' are allowed in the host name.
                If Me.txtHostName.Text.IndexOf("\") <> -1 _
                Or Me.txtHostName.Text.IndexOf("<") <> -1 _
                Or Me.txtHostName.Text.IndexOf(">") <> -1 _
                Or Me.txtHostName.Text.IndexOf("*") <> -1 _
                Or Me.txtHostName.Text.IndexOf("?") <> -1 _
                Or Me.txtHostName.Text.IndexOf("|") <> -1 _
                Or Me.txtHostName.Text.IndexOf("#") <> -1 _
                Or Me.txtHostName.Text.IndexOf(""""c) <> -1 Then
                    m_ControlToFocusAfterValidate = txtHostName
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidHostName, Me)
                    Return False
                End If

                'Checking for Length of hostname
                If Me.txtHostName.Text.Length > 259 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If

                If CheckHostNameForRegularExpression(txtHostName.Text.Trim()) = False Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If

                Dim loopVar As Integer
                Dim hostParts() As String
                Dim bnum As Boolean 'to check IP Address
                hostParts = txtHostName.Text.Split("."c)
                For loopVar = 0 To UBound(hostParts)
                    If IsNumeric(hostParts(loopVar)) Then bnum = True Else If hostParts(loopVar) <> "" Then bnum = False
                Next
                If bnum = True And hostParts.Length > 4 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidHostName, Me)
                    m_ControlToFocusAfterValidate = txtHostName
                    Return False
                End If
                If Len(txtUserName.Text) < 1 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidUserName, Me)
                    m_ControlToFocusAfterValidate = txtUserName
                    Return False
                End If
                If Len(txtPassword.Text) < 1 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidPassword, Me)
                    m_ControlToFocusAfterValidate = txtPassword
                    Return False
                End If
                If Len(Me.txtServerPort.Text) < 1 Then
                    ' An empty port asks the user whether to use the default. Yes fills in 21, the
                    ' standard FTP control port, and any other answer keeps focus on the port box.
                    If ShowMsgBox(AFM_Message.AFM_Messages.InvalidServerPort, Me) = MsgBoxResult.Yes Then
                        txtServerPort.Text = "21"
                    Else
                        m_ControlToFocusAfterValidate = txtServerPort
                        Return False
                    End If
                End If
            Case SelectedPanelEnum.SynchFolder
                If Len(Me.txtLocalFolder.Text) < 1 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidLocalFolder, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    Return False
                End If
                If Me.txtLocalFolder.Text.Trim() = "" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidLocalFolder, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    Return False
                End If
                ' A local path that fails validatepath is cleared, so the user has to enter it
                ' again.
                If validatepath(txtLocalFolder.Text.Trim()) = False Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidLocalFolder, Me)
                    m_ControlToFocusAfterValidate = txtLocalFolder
                    txtLocalFolder.Text = ""
                    Return False
                End If

                If Len(Me.txtRemoteFolder.Text) < 1 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidRemoteFolder, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    Return False
                End If
                If Me.txtRemoteFolder.Text.Trim() = "" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidRemoteFolder, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    Return False
                End If
                ' The remote folder must be absolute and start with "/". The test runs on the
                ' untrimmed text, so a leading space fails it and clears the box.
                If Not txtRemoteFolder.Text.StartsWith("/") Then
                    ShowMsgBox(AFM_Message.AFM_Messages.InvalidRemoteFolder, Me)
                    m_ControlToFocusAfterValidate = txtRemoteFolder
                    txtRemoteFolder.Text = ""
                    Return False
                End If
            ' The welcome and completion panels have no input to check.
            Case Else
                
                Return True

        End Select
        Return True
    End Function
    ''' <summary>
    ''' dummy definition
    ''' </summary>
    ''' <remarks>thos function is used for dummy defination declaration so that is is not used in any where</remarks>
    Private Sub FillSummary()

    End Sub


    ''' <summary>
    ''' this function is used for checking the duplication of data entered by user
    ''' </summary>
    ''' <param name="sDescription">data string given by user to search </param>
    ''' <returns >boolean value true id description already exist,false if not exist</returns>
    Private Function IsDuplicateDesc(ByVal sDescription As String) As Boolean
        Dim di As Integer

        Dim descList As String() = AFMProfileFunctions.modProfile.GetProfileDescList()
        ' Nothing means there are no profiles yet, so no description can clash.
        If descList Is Nothing Then Return False
        For di = LBound(descList) To UBound(descList)
            ' Entries that are Nothing are skipped rather than compared.
            If Not (descList(di) Is Nothing) And Not (sDescription Is Nothing) Then
                If descList(di).ToLower = sDescription.ToLower Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' this event is used for user can set thr local folder
    ''' </summary>
    ''' <param name="eventSender">object fired this event</param>
    ''' <param name="eventArgs">information occured</param>
    ''' <remarks>this event is used for user can set thr local folder</remarks>
    Private Sub cmdLocalBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLocalBrowse.Click

        Try

            Dim objFldDialog As New FolderBrowserDialog
            ' The current local folder is shown as the starting selection when it is not blank.
            If txtLocalFolder.Text.Trim() <> "" Then
                objFldDialog.SelectedPath = txtLocalFolder.Text.Trim()

            End If

            objFldDialog.Description = "Select folder"

            If objFldDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtLocalFolder.Text = objFldDialog.SelectedPath
            End If
        Catch ex As Exception
            Dim objfrmSenderror As New frmSendError
            With objfrmSenderror
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "cmdLocalBrowse_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objfrmSenderror.ShowDialog()
        End Try

    End Sub


End Class
End Namespace
