' Collects, validates and saves an FTP profile from the wizard, and handles the wizard's cancel,
' folder-browse and numeric-key events. Finish runs ValidateInputs, whose checks stop at the first
' failure, and may also trim or rewrite some text boxes. In edit mode it asks before clearing the
' old profile's tasks, cache and backup entries when key fields changed. It then builds the record
' with GetProfile and either modifies the entry at g_iProfileRecordNumber or writes a new one. The
' handlers share the g_bModifyProfile flag, the loaded values (sHostName, sUserName, sLocalFolder,
' sRemoteFolder, sProfileDesc) and the m_oIgnoreList/m_oIncludeList fields. Every routine catches
' exceptions and shows frmSendError; only GetProfile rethrows after reporting.
Option Strict Off
Option Explicit On

Imports AutoFTPManager.AFMProfileFunctions.modProfile
Namespace AutoFTPManager
Partial Friend Class frmProfileWizard
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Try
			
			' Resets the shared edit flag; cmdFinish_Click only asks about moving schedule and
			' backup entries while this flag is True.
			g_bModifyProfile = False
			' Cancel lets the caller tell this close apart from a successful Finish, which sets
			' OK.
			Me.DialogResult = Windows.Forms.DialogResult.Cancel
			Me.Close()
			
		Catch ex As Exception

            ' The exception is reported and then swallowed, so if it happens before Close the
            ' wizard stays open.
            Dim oSendError As New frmSendError

            With oSendError
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oSendError.ShowDialog()
		End Try
		
	End Sub
	
	''' <summary>
	''' Nothing is saved unless validation passes and, for a changed profile in edit mode, the user
	''' answers Yes; every other path leaves the form open.
	''' </summary>
	Private Sub cmdFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click
		
		Try
			
			Dim sOldProfileName As String
			' Reads the old name before validation or saving can change anything, because the
			' cache and backup entries are keyed by it. The lookup also runs when creating a
			' profile, so g_iProfileRecordNumber must index the list in both modes; an
			' out-of-range index lands in the catch block and nothing is saved.
			sOldProfileName = GetProfileList()(g_iProfileRecordNumber)
			'Store old profile
			
			If ValidateInputs() <> ValidateInputEnum.NoError Then Exit Sub
			'Validate Inputs
			
			
			'Show message box for synch,backup and schedule entries modification
			If (sHostName <> ModFunction.SetHostname(txtHostName.Text) Or sUserName <> txtUserName.Text Or sLocalFolder <> txtLocalFolder.Text Or sRemoteFolder <> txtRemoteFolder.Text Or sProfileDesc <> txtProfileDesc.Text) And g_bModifyProfile = True Then
                ' Reached only when editing and at least one field differs from its loaded value.
                ' The host is compared after SetHostname, and the other fields are compared raw.
                ' Because ValidateInputs has already run, the trimmed host, the slash-converted
                ' remote folder and the filled-in port are what get compared.
                If ShowMsgBox(AFM_Message.AFM_Messages.MsgProfileMoveSOchange, Me) = MsgBoxResult.Yes Then
                    Dim arrstr As String()
                    arrstr = GetProfileList()
                    ' Tasks are removed by the loaded description held in sProfileDesc, while
                    ' cache and backup entries are removed by the name read from the profile list.
                    DeleteTasksByProfile(sProfileDesc)
                    modSynchronizeTree.modfnDeleteCache(sOldProfileName)
                    'Delete old cache
                    modBackupDeclaration.modDeleteBackupEntries(sOldProfileName)
                    ' The schedule is rebuilt only after the deletions, and then the schedule
                    ' manager list and the main tree view are refilled so they reflect the
                    ' removal.
                    BuildScheduleStack(ModuleMain.gfrm_main.oTimer)
                    frmScheduleManager.SharedFillTaskList()
                    g_oFrmMain.ClearTreeView()
                    g_oFrmMain.AddItemsToTreeView()
                Else
                    ' Any answer other than Yes abandons the save and leaves the wizard open for
                    ' further edits.
                    Exit Sub
                End If
            End If
            ' Normalises the host in the text box itself, so GetProfile, which reads the box,
            ' stores the SetHostname result.
            txtHostName.Text = ModFunction.SetHostname(txtHostName.Text.Trim)
            ' Only the list that matches the selected mode is kept. GetProfile copies both fields,
            ' so the saved record carries at most one of them.
            If rbIgnore.Checked = True Then
                m_oIncludeList = Nothing
            Else
                m_oIgnoreList = Nothing
            End If
            Dim sProfileString As AFMProfileFunctions.modProfile.udtProfileRec
            sProfileString = GetProfile()
            ' Edit or create mode is chosen by the exact caption string. Both calls return the
            ' profile name, which is kept in m_sNewProfileName.
            If Me.Text = "Edit profile" Then 'User is editing a profile
                m_sNewProfileName = ProfileModify(g_iProfileRecordNumber, sProfileString)
            Else 'user is creating a new profile
                m_sNewProfileName = ProfileWrite(sProfileString)
            End If
            ' OK is set only after ProfileModify or ProfileWrite has returned without an
            ' exception.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Dim osenderror As New frmSendError
            With osenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdFinish_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            osenderror.ShowDialog()
        End Try

    End Sub

    Private Sub cmdLocalBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLocalBrowse.Click
        Dim sPath As String
        Try
            Dim foldbrowser As New FolderBrowserDialog
            ' Starts the dialog at the current trimmed path when there is one; a cancelled dialog
            ' leaves the text box unchanged.
            If Not txtLocalFolder.Text.Trim = "" Then
                foldbrowser.SelectedPath = txtLocalFolder.Text.Trim
            End If
            foldbrowser.Description = "Select folder"
            If foldbrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtLocalFolder.Text = foldbrowser.SelectedPath
            End If
        Catch ex As Exception
            Dim osenderror As New frmSendError
            With osenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdLocalBrowse_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            osenderror.ShowDialog()
        End Try

    End Sub
	
	''' <summary>
	''' Builds the profile record from the controls. If an exception occurs, the error is reported
	''' and the exception is rethrown.
	''' </summary>
	Private Function GetProfile() As AFMProfileFunctions.modProfile.udtProfileRec 'Get the user content of the profile
		
		' Every value comes from the controls except the remote-cache fields, which are fixed. A
		' conversion overflow, such as a data timeout above the Short range, lands in the catch
		' below and is rethrown.
		Try
			
			Dim uProfileString As AFMProfileFunctions.modProfile.udtProfileRec
			
			uProfileString.m_oIgnoreList = New cIgnoreList
			
			uProfileString.m_sProfileDesc = txtProfileDesc.Text.Trim
			uProfileString.m_sHostName = txtHostName.Text.Trim
			uProfileString.m_sUserName = txtUserName.Text.Trim
			' The password is stored exactly as typed, while every other text field is trimmed.
			uProfileString.m_sPassWord = txtPassword.Text
			uProfileString.m_sLocalFolder = txtLocalFolder.Text.Trim
			uProfileString.m_sRemoteFolder = txtRemoteFolder.Text.Trim
			' Drops one trailing slash unless the folder is the root. "/data/" becomes "/data",
			' "/" stays "/", and "/data//" becomes "/data/".
			If Strings.Right(uProfileString.m_sRemoteFolder, 1) = "/" And Len(uProfileString.m_sRemoteFolder) > 1 Then
				uProfileString.m_sRemoteFolder = Strings.Left(uProfileString.m_sRemoteFolder, Len(uProfileString.m_sRemoteFolder) - 1)
			End If
			
			uProfileString.m_oIgnoreList = m_oIgnoreList
			uProfileString.m_oIncludeList = m_oIncludeList
			
			With uProfileString
				' Val reads leading digits only and gives 0 for empty text, so "21" becomes 21 and
				' "" becomes 0. CShort below throws for values above 32767.
				.m_iServerPort = CInt(Val(Trim(txtServerPort.Text)))
				.m_iOperTimeout = CShort(ModFunction.GetSecondsFromTime(dtsertimeout.Text))
				.m_iDataTimeout = CShort(Val(Trim(txtDataTimeout.Text)))
				.m_iLoginRetries = CShort(Val(Trim(txtLoginRetries.Text)))
				If (chkActiveMode.Checked) Then
					.m_bActive = True
				Else
					.m_bActive = False
				End If
				If (chkResDownload.CheckState = Windows.Forms.CheckState.Checked) Then
					.m_bResumeDownload = True
				Else
					.m_bResumeDownload = False
				End If
				If (chkResUpload.CheckState = Windows.Forms.CheckState.Checked) Then
					.m_bResumeUpload = True
				Else
					.m_bResumeUpload = False
				End If
				If (chkSafeTransfer.CheckState = Windows.Forms.CheckState.Checked) Then
					.m_bSafeTransfer = True
				Else
					.m_bSafeTransfer = False
				End If
				
				
				' Maps each list position to the code stored in the record, for example index 1 to
				' 7 and index 5 to 17. An index with no Case, including -1 when nothing is
				' selected, leaves the field at its default.
				Select Case cmbLfnp.SelectedIndex
					Case 0
						.m_iLfnp = 0
					Case 1
						.m_iLfnp = 7
					Case 2
						.m_iLfnp = 8
					Case 3
						.m_iLfnp = 3
					Case 4
						.m_iLfnp = 4
					Case 5
						.m_iLfnp = 17
				End Select
				' The remote list uses a different code table from cmbLfnp: position 1 stores 5
				' here but 7 there.
				Select Case cmbRfnp.SelectedIndex
					Case 0
						.m_iRfnp = 0
					Case 1
						.m_iRfnp = 5
					Case 2
						.m_iRfnp = 6
					Case 3
						.m_iRfnp = 1
					Case 4
						.m_iRfnp = 2
					Case 5
						.m_iRfnp = 18
				End Select
				' The folder lists have five positions (0 to 4), so the index-5 case used by the
				' file lists has no counterpart here.
				Select Case cmbLfrnp.SelectedIndex
					Case 0
						.m_iLfoldernp = 0
					Case 1
						.m_iLfoldernp = 9
					Case 2
						.m_iLfoldernp = 10
					Case 3
						.m_iLfoldernp = 11
					Case 4
						.m_iLfoldernp = 12
				End Select
				Select Case cmbRfrnp.SelectedIndex
					Case 0
						.m_iRfoldernp = 0
					Case 1
						.m_iRfoldernp = 13
					Case 2
						.m_iRfoldernp = 14
					Case 3
						.m_iRfoldernp = 15
					Case 4
						.m_iRfoldernp = 16
				End Select
				If (chkSubFolder.CheckState = Windows.Forms.CheckState.Checked) Then
					.m_bInclSubFol = True
				Else
					.m_bInclSubFol = False
				End If
				' The remote cache is always stored as off with expiry -1, whatever the controls
				' show.
				.m_bRemoteCache = False
				.m_iCacheExpiry = -1
				' Under the time rule the newer codes are filled and both size codes are zeroed.
				' The size branch below does the reverse, so only the active rule's codes can be
				' non-zero.
				If (opttime.Checked = True) Then
					uProfileString.m_actionrule = 0
					' The remote-newer list uses the same code table as cmbLfnp, and the
					' local-newer list below uses the one from cmbRfnp.
					Select Case cmbRfNewer.SelectedIndex
						Case 0
							.m_iRfNewer = 0
						Case 1
							.m_iRfNewer = 7
						Case 2
							.m_iRfNewer = 8
						Case 3
							.m_iRfNewer = 3
						Case 4
							.m_iRfNewer = 4
						Case 5
							.m_iRfNewer = 17
					End Select
					Select Case cmbLfNewer.SelectedIndex
						Case 0
							.m_iLfNewer = 0
						Case 1
							.m_iLfNewer = 5
						Case 2
							.m_iLfNewer = 6
						Case 3
							.m_iLfNewer = 1
						Case 4
							.m_iLfNewer = 2
						Case 5
							.m_iLfNewer = 18
					End Select
					.m_irsize = 0
					.m_ilsize = 0
				End If
				If (optsize.Checked = True) Then
					Select Case Cmbremotesize.SelectedIndex
						Case 0
							.m_irsize = 0
						Case 1
							.m_irsize = 7
						Case 2
							.m_irsize = 8
						Case 3
							.m_irsize = 3
						Case 4
							.m_irsize = 4
						Case 5
							.m_irsize = 17
					End Select
					Select Case Cmblocalsize.SelectedIndex
						Case 0
							.m_ilsize = 0
						Case 1
							.m_ilsize = 5
						Case 2
							.m_ilsize = 6
						Case 3
							.m_ilsize = 1
						Case 4
							.m_ilsize = 2
						Case 5
							.m_ilsize = 18
					End Select
					.m_iLfNewer = 0
					.m_iRfNewer = 0
				End If
				' Sets the rule again after both branches, so size wins if both options are
				' checked. If neither is checked, m_actionrule keeps its default.
				If optsize.Checked Then
					.m_actionrule = 1
				Else
					If opttime.Checked Then
						.m_actionrule = 0
					End If
				End If
				.m_bChangeModificationTimeAfterUpload = chkChangeModTime.Checked
			End With
			
			' Assigning to the function name sets the return value. Without a rethrow, an error
			' would let cmdFinish save an empty record.
			GetProfile = uProfileString
			'Return the content of profile
			
		Catch ex As Exception
            Dim sendError As New frmSendError

            With sendError
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "GetProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            sendError.ShowDialog()
            ' Rethrowing sends the error on to cmdFinish_Click's catch, which reports it a second
            ' time and skips the save.
            Throw
        End Try
		
	End Function
	
	''' <summary>
	''' Checks run in a fixed order: description, host, user, password, port, timeouts, then
	''' folders. The first failure moves focus to its panel, shows one message and returns that
	''' panel's value. NoError is returned only after every check passes. Some checks rewrite the
	''' text boxes as a side effect.
	''' </summary>
	Private Function ValidateInputs() As ValidateInputEnum
		
		Try
			
			'Check whether profile desc is greater than zero
			Dim i As Integer
			' Together with the Trim test below, this rejects both empty and whitespace-only
			' descriptions.
			If txtProfileDesc.Text.Length < 1 Then
				SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidProfileDesc, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            'Check for the validity of desc.
            If txtProfileDesc.Text.Trim = "" Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidProfileDesc, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            'TO AVOID DUPLICATE DESCRIPTION
            If (IsDuplicateDesc(txtProfileDesc.Text.Trim) = True) Then
                ' The duplicate test uses the trimmed text, so "Site " matches an existing "Site".
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgProfileExists, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            'Check for invalid characters
            If txtProfileDesc.Text.IndexOf("/") <> -1 Or txtProfileDesc.Text.IndexOf("\") <> -1 Or txtProfileDesc.Text.IndexOf("<") <> -1 Or txtProfileDesc.Text.IndexOf(">") <> -1 Or txtProfileDesc.Text.IndexOf("*") <> -1 Or txtProfileDesc.Text.IndexOf("?") <> -1 Or txtProfileDesc.Text.IndexOf(":") <> -1 Or txtProfileDesc.Text.IndexOf("|") <> -1 Or txtProfileDesc.Text.IndexOf("#") <> -1 Or txtProfileDesc.Text.IndexOf(Chr(34)) <> -1 Then
                ' The rejected characters are / \ < > * ? : | # and the double quote; any one of
                ' them fails the check.
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidProfileDesc, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            ' Accepts at most 259 characters.
            If txtProfileDesc.Text.Length > 259 Then 'File path cannot exceed 260 chars
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidProfileDesc, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            'Check whether hostname is zero
            If txtHostName.Text.Length < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidHostName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            'Check the validity of hostname.
            If txtHostName.Text.Trim = "" Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidHostName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            ' Trims the box in place, so the later checks and the label split see the trimmed
            ' host.
            txtHostName.Text = txtHostName.Text.Trim
            'Check for invalid characters
            If txtHostName.Text.IndexOf("\") <> -1 Or txtHostName.Text.IndexOf("<") <> -1 Or txtHostName.Text.IndexOf(">") <> -1 Or txtHostName.Text.IndexOf("*") <> -1 Or txtHostName.Text.IndexOf("?") <> -1 Or txtHostName.Text.IndexOf("|") <> -1 Or txtHostName.Text.IndexOf("#") <> -1 Or txtHostName.Text.IndexOf(Chr(34)) <> -1 Then
                ' Uses the same character set as the description except / and :, which the host
                ' may contain.
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidHostName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            If txtHostName.Text.Length > 259 Then 'File path cannot exceed 260 chars
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidHostName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            ' The pattern check runs only after the character and length checks have passed.
            If Not ModFunction.CheckHostNameForRegularExpression(txtHostName.Text.Trim) Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidHostName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            'Check the validity of hostname.
            Dim sHostLabels As String()
            sHostLabels = txtHostName.Text.Split(".")
            Dim bNumeric As Boolean
            For i = 0 To UBound(sHostLabels)
                If IsNumeric(sHostLabels(i)) Then
                    bNumeric = True
                Else
                    If sHostLabels(i) = "" Then
                    Else
                        bNumeric = False
                    End If
                End If
            Next i
            If bNumeric = True And sHostLabels.Length > 4 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidHostName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            ' User name and password only need to be non-empty, and they are not trimmed here.
            If Len(txtUserName.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidUserName, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            If Len(txtPassword.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidPassword, Me)
                ValidateInputs = ValidateInputEnum.FTPServer
                Exit Function
            End If
            If Len(txtServerPort.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ' Yes fills in port 21 and validation continues; any other answer stops it.
                If ShowMsgBox(AFM_Message.AFM_Messages.MsgInValidPort, Me) = MsgBoxResult.Yes Then
                    txtServerPort.Text = "21"
                Else
                    ValidateInputs = ValidateInputEnum.FTPServer
                    Exit Function
                End If
            End If
            ' The server timeout must convert to at least one second.
            If ModFunction.GetSecondsFromTime(dtsertimeout.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.TimeOut)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidServerTimeOut, Me)
                ValidateInputs = ValidateInputEnum.TimeOut
                Exit Function
            End If
            ' Val rejects "0" as well as empty text.
            If Len(txtDataTimeout.Text) < 1 Or Val(txtDataTimeout.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.TimeOut)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidDataTimeout, Me)
                ValidateInputs = ValidateInputEnum.TimeOut
                Exit Function
            End If
            ' Len is never negative, so Val decides this check; an empty box gives 0 and fails.
            If Len(txtLoginRetries.Text) < 0 Or Val(txtLoginRetries.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.TimeOut)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidLoginRetries, Me)
                ValidateInputs = ValidateInputEnum.TimeOut
                Exit Function
            End If
            If Len(txtLocalFolder.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidLocalFolder, Me)
                ValidateInputs = ValidateInputEnum.SynchFolder
                Exit Function
            End If
            If txtLocalFolder.Text.Trim = "" Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidLocalFolder, Me)
                ValidateInputs = ValidateInputEnum.SynchFolder
                Exit Function
            End If
            ' A path that fails validatepath is cleared from the box, so the user has to enter it
            ' again.
            If Not validatepath(txtLocalFolder.Text.Trim) Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidLocalFolder, Me)
                txtLocalFolder.Text = ""
                ValidateInputs = ValidateInputEnum.SynchFolder
                Exit Function
            End If


            If Len(txtRemoteFolder.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidRemoteFolder, Me)
                ValidateInputs = ValidateInputEnum.SynchFolder
                Exit Function
            End If
            If txtRemoteFolder.Text.Trim = "" Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidRemoteFolder, Me)
                ValidateInputs = ValidateInputEnum.SynchFolder
                Exit Function
            End If

            ' The remote folder must start with "/", and a folder that does not is cleared.
            ' Backslashes are then turned into forward slashes, so "/a\b" becomes "/a/b" before
            ' GetProfile strips any trailing slash.
            If Not txtRemoteFolder.Text.StartsWith("/") Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.MsgInvalidRemoteFolder, Me)
                txtRemoteFolder.Text = ""
                ValidateInputs = ValidateInputEnum.SynchFolder
                Exit Function
            Else
                If txtRemoteFolder.Text.IndexOf("\") <> -1 Then
                    txtRemoteFolder.Text = txtRemoteFolder.Text.Replace("\", "/")
                End If
            End If

            ValidateInputs = ValidateInputEnum.NoError

        Catch ex As Exception

            Dim osenderror As New frmSendError
            With osenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "ValidateInputs"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            osenderror.ShowDialog()
        End Try

    End Function

    Private Sub txtDataTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDataTimeout.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

            ' Only the digits 0-9 (codes 48 to 57) and Backspace (8) get through. Handled = True
            ' discards every other key.
            If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = 8 Then
            Else
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            Dim osenderror As New frmSendError
            With osenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtDataTimeout_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            osenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' One filter serves both the login-retries and server-timeout boxes, and errors from either
    ''' are reported under this routine's name.
    ''' </summary>
    Private Sub txtSerTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLoginRetries.KeyPress, txtSerTimeout.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = 8 Then
            Else
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            Dim osenderror As New frmSendError
            With osenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtSerTimeout_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            osenderror.ShowDialog()
        End Try
    End Sub
    Private Sub txtServerPort_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtServerPort.KeyPress
        Dim KeyAscii As Short
        Dim serverPort As String
        Try
            KeyAscii = Asc(eventArgs.KeyChar)
            ' The typed character replaces the selection at the caret before checking, so "6553"
            ' followed by "6" at the end gives 65536 and the key is dropped. Backspace adds no
            ' digit to the Val result, so it always passes this test.
            If Val(txtServerPort.Text.Remove(txtServerPort.SelectionStart, txtServerPort.SelectionLength).Insert(txtServerPort.SelectionStart, eventArgs.KeyChar)) > 65535 Then
                ' Dropping the key keeps the typed value at 65535 or below.
                eventArgs.Handled = True
                Exit Sub
            End If

            ' The range test runs first and Val ignores trailing non-digits. Typing "a" after "21"
            ' gives 21, passes the range test, and is then rejected here by the digit filter.
            If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = 8 Then
            Else
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            Dim osenderror As New frmSendError
            With osenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtServerPort_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            osenderror.ShowDialog()
        End Try
    End Sub

#Region "Wizard.designer"

#End Region
End Class
End Namespace
