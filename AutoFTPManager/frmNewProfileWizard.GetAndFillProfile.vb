' Converts between the new-profile wizard's controls and a stored profile record, and runs the
' dialogs and key filters behind those controls. GetProfile reads text boxes, check boxes and
' combo indexes into a udtProfileRec; FillControls loads a record by number through ProfileRead
' and writes it back into the controls. The form fields m_oIgnoreList and m_oIncludeList hold the
' filter lists between calls: FillControls loads the ignore list, the list dialogs replace either
' list, and GetProfile copies both into the record. The remote-folder browser and the list dialogs
' combine the host, user, password and port boxes with the settings from GetRegConnDetails. Every
' handler sends exceptions to frmSendError, and only GetProfile rethrows.
Namespace AutoFTPManager
Partial Public Class frmNewProfileWizard
	
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Branches on the form field iProfileType, not on the profileType argument: 1 builds the
	''' record from the wizard controls, 0 takes it from AddQuickConnectToProfileList, and any other
	''' value returns a record whose only assignment is the new ignore list below.
	''' </summary>
	Private Function GetProfile(ByVal profileType As Integer) As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec
		
        Dim Profile As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec
		
		Try 
			
			' Gives the record an ignore list even when neither branch below assigns one; the type
			' 1 branch then replaces it with the form's m_oIgnoreList, which can be Nothing.
			Profile.m_oIgnoreList = New cIgnoreList
			' The converted path is written back into the text box, so the user sees it too; for
			' example "pub\www" becomes "pub/www" before it is copied into the record.
			If (txtRemoteFolder.Text.IndexOf("\") <> - 1) Then
				txtRemoteFolder.Text = txtRemoteFolder.Text.Replace("\", "/") 'remote folder should have unix style path
			End If
			
			If (iProfileType = 1) Then
				Profile.m_sProfileDesc = txtProfileDesc.Text.Trim
				Profile.m_sHostName = txtHostName.Text.Trim
				Profile.m_sUserName = txtUserName.Text.Trim
				Profile.m_sPassWord = txtPassword.Text
				Profile.m_sLocalFolder = CollapseDoubledBackslashes(txtLocalFolder.Text.Trim)
				Profile.m_sRemoteFolder = txtRemoteFolder.Text.Trim
				' Removes one trailing slash unless the path is only "/": "/pub/" becomes "/pub",
				' "/" stays "/", and "/pub//" becomes "/pub/".
				If (Microsoft.VisualBasic.Strings.Right(Profile.m_sRemoteFolder, 1) = "/") And (Len(Profile.m_sRemoteFolder) > 1) Then
					Profile.m_sRemoteFolder = Microsoft.VisualBasic.Strings.Left(Profile.m_sRemoteFolder, Len(Profile.m_sRemoteFolder) - 1)
				End If
				Profile.m_oIgnoreList = m_oIgnoreList
				Profile.m_oIncludeList = m_oIncludeList
				' Val reads leading digits and stops at the first other character, so an empty box
				' gives port 0 and "21" gives 21.
				Profile.m_iServerPort = Val(Trim(txtServerPort.Text))
				' The operation timeout comes from the time picker's text turned into seconds;
				' FillControls turns the stored seconds back with GetMinuteSeconds.
				Profile.m_iOperTimeout = GetSecondsFromTime(dtsertimeout.Text)
				Profile.m_iDataTimeout = Val(Trim(txtDataTimeout.Text))
				' Login retries are always stored as 1; txtLoginRetries is filled by FillControls
				' but not read here.
				Profile.m_iLoginRetries = 1
				' Only index 1 sets active mode; index 0, or -1 when nothing is selected, stores
				' False. FillControls maps True back to index 1.
				If (cmbTransferMode.SelectedIndex = 1) Then
					Profile.m_bActive = True
				Else
					Profile.m_bActive = False
				End If
				If chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked Then
					Profile.m_bResumeDownload = True
				Else
					Profile.m_bResumeDownload = False
				End If
				If chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked Then
					Profile.m_bResumeUpload = True
				Else
					Profile.m_bResumeUpload = False
				End If
				If chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked Then
					Profile.m_bSafeTransfer = True
				Else
					Profile.m_bSafeTransfer = False
				End If
				'case non printable format
				Select Case cmbLfnp.SelectedIndex
					Case 0
						' Local and remote use different codes for the same choice (local 0, 7, 3,
						' 17; remote 0, 5, 1, 18), and FillControls reverses both tables. An index
						' outside 0 to 3 matches no case and leaves the field unassigned.
						Profile.m_iLfnp = 0 'auto
					Case 1
						Profile.m_iLfnp = 7 'blankspace
					Case 2
						Profile.m_iLfnp = 3 'underscore
					Case 3
						Profile.m_iLfnp = 17 'hyphen
				End Select
				Select Case cmbRfnp.SelectedIndex
					Case 0
						Profile.m_iRfnp = 0 'auto
					Case 1
						Profile.m_iRfnp = 5 'blankspace
					Case 2
						Profile.m_iRfnp = 1 'underscore
					Case 3
						Profile.m_iRfnp = 18 'hyphen
				End Select
				' Both folder-name codes are fixed; no control on this form sets them.
				Profile.m_iRfoldernp = 15
				Profile.m_iLfoldernp = 11
				If chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked Then
					Profile.m_bInclSubFol = True
				Else
					Profile.m_bInclSubFol = False
				End If
				' The remote cache is always off with expiry -1, matching FillControls, which
				' always unchecks chkDirCache.
				Profile.m_bRemoteCache = False
				Profile.m_iCacheExpiry = - 1
				' The two rule options are tested separately; if neither is checked m_actionrule
				' is not assigned here. cmbRfNewer uses the codes 0, 7, 3, 17 and cmbLfNewer uses
				' 0, 5, 1, 18.
				If opttime.Checked Then
					Profile.m_actionrule = AutoFTPManager.AFMProfileFunctions.modProfile.eActionRules.TIME_STAMP
					Select Case cmbRfNewer.SelectedIndex
						Case 0
							Profile.m_iRfNewer = 0
						Case 1
							Profile.m_iRfNewer = 7
						Case 2
							Profile.m_iRfNewer = 3
						Case 3
							Profile.m_iRfNewer = 17
					End Select
					
					Select Case cmbLfNewer.SelectedIndex
						Case 0
							Profile.m_iLfNewer = 0
						Case 1
							Profile.m_iLfNewer = 5
						Case 2
							Profile.m_iLfNewer = 1
						Case 3
							Profile.m_iLfNewer = 18
					End Select
				Else
					' Without the time-stamp rule both newer-file codes are stored as 0.
					Profile.m_iLfNewer = 0
					Profile.m_iRfNewer = 0
				End If
				' A checked size option sets the SIZE rule after the time-stamp test, so it
				' decides m_actionrule if both options were checked. Cmblocalsize uses codes 0, 5,
				' 1, 18 and Cmbremotesize uses 0, 7, 3, 17.
				If optsize.Checked Then
					Profile.m_actionrule = AutoFTPManager.AFMProfileFunctions.modProfile.eActionRules.SIZE
					Select Case Cmblocalsize.SelectedIndex
						Case 0
							Profile.m_ilsize = 0
						Case 1
							Profile.m_ilsize = 5
						Case 2
							Profile.m_ilsize = 1
						Case 3
							Profile.m_ilsize = 18
					End Select
					
					Select Case Cmbremotesize.SelectedIndex
						Case 0
							Profile.m_irsize = 0
						Case 1
							Profile.m_irsize = 7
						Case 2
							Profile.m_irsize = 3
						Case 3
							Profile.m_irsize = 17
					End Select
				Else
					Profile.m_ilsize = 0
					Profile.m_irsize = 0
				End If
				' With the modification-time option on, the time-zone type and difference come
				' from objTimeZone; with it off the type is -1 and the difference is not assigned.
				Profile.m_bChangeModificationTimeAfterUpload = chkMDTM.Checked
                If (chkMDTM.Checked) Then
                    Profile.m_iTimeZonetype = objTimeZone.m_iTimeZonetype
                    Profile.m_iTimeZoneDifference = objTimeZone.m_itimeZoneValue
                Else
                    Profile.m_iTimeZonetype = -1
                End If
            ElseIf (iProfileType = 0) Then
				' The quick-connect path replaces the whole record, including the ignore list set
				' above.
				Profile = AddQuickConnectToProfileList()
			End If
			' If an exception is caught, the error form is shown and the exception is rethrown, so
			' the caller writes no record.
			GetProfile = Profile
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "GetProfile"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
            ' Throw without an operand rethrows the caught exception with its original stack trace
            ' after the error form closes.
            Throw
		End Try
		
	End Function
	''' <summary>
	''' Allows only digits (codes 48 to 57) and backspace (8): "5" (53) gets through and "a" (97) is
	''' dropped.
	''' </summary>
	Private Sub txtDataTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDataTimeout.KeyPress
		Try
			Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
			If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = 8 Then
				' if the key pressed is 0-9
				'Do Nothing
			Else
				' Zero marks the key as rejected; the next test turns that into Handled = True,
				' which keeps the character out of the text box.
				KeyAscii = 0
			End If
			If KeyAscii = 0 Then
				eventArgs.Handled = True
			End If
		Catch excep As System.Exception
            ' The error is reported and swallowed, so typing continues.
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtDataTimeout_KeyPress"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Shared by the login-retries and server-timeout boxes, with the same digit and backspace rule
	''' as the data-timeout box.
	''' </summary>
	Private Sub txtSerTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLoginRetries.KeyPress, txtSerTimeout.KeyPress
		Try
			Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
			If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = 8 Then
				' if the key pressed is 0-9
				'Do Nothing
			Else
				KeyAscii = 0
			End If
			If KeyAscii = 0 Then
				eventArgs.Handled = True
			End If
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtSerTimeout_KeyPress"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
		
	End Sub
	
	''' <summary>
	''' Applies two checks in order: a range check on the text the key would produce, then the digit
	''' and backspace filter. For example "65" plus "a" gives "65a", Val reads 65, so it passes the
	''' range check and the digit filter then drops it.
	''' </summary>
	Private Sub txtServerPort_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtServerPort.KeyPress
		Dim KeyAscii As Short
		Try
			KeyAscii = Asc(eventArgs.KeyChar)
			' The key replaces the selection at the caret. For example, with "6553" typed, "6" at
			' the end gives 65536 and is blocked. Val stops at the backspace character, so
			' backspace never trips this check.
			If Val(txtServerPort.Text.Remove(txtServerPort.SelectionStart, txtServerPort.SelectionLength).Insert(txtServerPort.SelectionStart, eventArgs.KeyChar)) > 65535 Then
				' Exit Sub skips the digit filter, because the key is already rejected.
				eventArgs.Handled = True
				Exit Sub
			End If
			' allow only numbers + backspace
			If KeyAscii > 47 And KeyAscii < 58 Or KeyAscii = 8 Then
				' if the key pressed is 0-9
				'Do Nothing
			Else
				KeyAscii = 0
			End If
			If KeyAscii = 0 Then
				eventArgs.Handled = True
			End If
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtServerPort_KeyPress"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Reads stored profile iProfileNumber and writes it into the controls and into the form fields
	''' sHostName, sUserName, sLocalFolder, sRemoteFolder and m_oIgnoreList. It does not write the
	''' include list, action rules, time-zone fields or description. An exception is reported and
	''' not rethrown, so the controls set before the failure keep their new values.
	''' </summary>
	Private Function FillControls(ByVal iProfileNumber As Short) As Object
		Try
			
			Dim oProfile As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec = AutoFTPManager.AFMProfileFunctions.modProfile.ProfileRead(iProfileNumber)
			' Keeps only the text before the first "(": "host(x)" shows as "host". With no "(" the
			' split gives one element, UBound is 0, and the name is used unchanged.
			Dim arrHostName As String() = Split(oProfile.m_sHostName, "(")
			If UBound(arrHostName) = 0 Then
				txtHostName.Text = oProfile.m_sHostName
				sHostName = oProfile.m_sHostName
			Else
				txtHostName.Text = arrHostName(0)
				sHostName = arrHostName(0)
			End If
			txtUserName.Text = oProfile.m_sUserName
			sUserName = oProfile.m_sUserName
			txtPassword.Text = oProfile.m_sPassWord
			txtLocalFolder.Text = oProfile.m_sLocalFolder
			sLocalFolder = oProfile.m_sLocalFolder
			txtRemoteFolder.Text = oProfile.m_sRemoteFolder
			sRemoteFolder = oProfile.m_sRemoteFolder
			' Str puts a leading space before a positive number, so three items show as " 3
			' items". A list that is Nothing shows "0 items".
			m_oIgnoreList = oProfile.m_oIgnoreList
			If m_oIgnoreList Is Nothing Then
				txtIgnoringList.Text = "0 items"
			Else
				If m_oIgnoreList.Count = 1 Then
					txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " item"
				Else
					txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " items"
				End If
			End If
			txtServerPort.Text = CStr(oProfile.m_iServerPort)
			' Date.Parse throws if the text from GetMinuteSeconds is not a valid time; the handler
			' below then catches it.
			dtsertimeout.Value = Date.Parse(GetMinuteSeconds(oProfile.m_iOperTimeout))
			txtDataTimeout.Text = CStr(oProfile.m_iDataTimeout)
			txtLoginRetries.Text = CStr(oProfile.m_iLoginRetries)
			If oProfile.m_bResumeDownload = True Then
				chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				chkResDownload.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			If oProfile.m_bResumeUpload = True Then
				chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				chkResUpload.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			If oProfile.m_bSafeTransfer = True Then
				chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			' Any remote code other than 0, 5 or 1 selects index 3. For the local box below, a
			' code other than 0, 7, 3 or 17 leaves the current selection unchanged.
			If oProfile.m_iRfnp = 0 Then
				cmbRfnp.SelectedIndex = 0
			ElseIf oProfile.m_iRfnp = 5 Then 
				cmbRfnp.SelectedIndex = 1
			ElseIf oProfile.m_iRfnp = 1 Then 
				cmbRfnp.SelectedIndex = 2
			Else
				cmbRfnp.SelectedIndex = 3
			End If
			If oProfile.m_iLfnp = 0 Then
				cmbLfnp.SelectedIndex = 0
			ElseIf oProfile.m_iLfnp = 7 Then 
				cmbLfnp.SelectedIndex = 1
			ElseIf oProfile.m_iLfnp = 3 Then 
				cmbLfnp.SelectedIndex = 2
			ElseIf oProfile.m_iLfnp = 17 Then 
				cmbLfnp.SelectedIndex = 3
			End If
			' Always reset to the first entry; GetProfile does not read this combo.
			cmbLfrnp.SelectedIndex = 0
			' The reverse of GetProfile's rule, where only index 1 means active.
			If oProfile.m_bActive = True Then
				cmbTransferMode.SelectedIndex = 1
			Else
				cmbTransferMode.SelectedIndex = 0
			End If
			If oProfile.m_bInclSubFol = True Then
				chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				chkSubFolder.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			chkDirCache.CheckState = System.Windows.Forms.CheckState.Unchecked
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "FillControls"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
		
	End Function
	
	''' <summary>
	''' Requires non-empty host, user, password and port, in that order, and stops with a message at
	''' the first empty one. It then builds the folder browser with the proxy settings that match
	''' the proxy type. Without a proxy it passes an empty proxy name and port 1080. SOCKS4 and 4A
	''' pass the proxy name and port with no login. SOCKS5 also passes the login details. Dial-up
	''' also passes the auto-dial settings.
	''' </summary>
	Private Sub cmdRemoteBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemoteBrowse.Click
		Try
			Dim oConnDetails As AutoFTPManager.AFMProfileFunctions.modProfile.udtConnectionDetails
			Dim frmRemoteFolders As frmRemoteFolder
			If txtHostName.Text = "" Then
				ShowMsgBox(AFM_Message.AFM_Messages.IndHostName, Me)
				Exit Sub
			End If
			If txtUserName.Text = "" Then
				ShowMsgBox(AFM_Message.AFM_Messages.IndUserName, Me)
				Exit Sub
			End If
			If txtPassword.Text = "" Then
				ShowMsgBox(AFM_Message.AFM_Messages.IndPassword, Me)
				Exit Sub
			End If
			If txtServerPort.Text = "" Then
				ShowMsgBox(AFM_Message.AFM_Messages.IndServerPort, Me)
				Exit Sub
			End If
			oConnDetails = GetRegConnDetails()
			If oConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then
				frmRemoteFolders = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", Val(txtServerPort.Text), 1080, False, vbNullString, vbNullString, False, False, vbNullString)
			ElseIf oConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then 
				frmRemoteFolders = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4, oConnDetails.m_sProxyName, Val(txtServerPort.Text), oConnDetails.m_iProxyPort, False, vbNullString, vbNullString, False, False, vbNullString)
			ElseIf oConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then 
				frmRemoteFolders = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4A, oConnDetails.m_sProxyName, Val(txtServerPort.Text), oConnDetails.m_iProxyPort, False, vbNullString, vbNullString, False, False, vbNullString)
			ElseIf oConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then 
				frmRemoteFolders = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK5, oConnDetails.m_sProxyName, Val(txtServerPort.Text), oConnDetails.m_iProxyPort, oConnDetails.m_bUseAunthentication, oConnDetails.m_sLoginName, oConnDetails.m_sLoginPassWord, False, False, vbNullString)
			ElseIf oConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then 
				' In the dial-up case the eleventh argument is True only when transfer-mode index
				' 1 is selected; any other index matches neither branch and no form is built.
				If cmbTransferMode.SelectedIndex = 0 Then
					frmRemoteFolders = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_DIALUP, oConnDetails.m_sProxyName, Val(txtServerPort.Text), oConnDetails.m_iProxyPort, oConnDetails.m_bUseAunthentication, oConnDetails.m_sLoginName, oConnDetails.m_sLoginPassWord, False, oConnDetails.m_bAutoDialUp, oConnDetails.m_sDialUpConnectionName)
				ElseIf cmbTransferMode.SelectedIndex = 1 Then 
					frmRemoteFolders = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_DIALUP, oConnDetails.m_sProxyName, Val(txtServerPort.Text), oConnDetails.m_iProxyPort, oConnDetails.m_bUseAunthentication, oConnDetails.m_sLoginName, oConnDetails.m_sLoginPassWord, True, oConnDetails.m_bAutoDialUp, oConnDetails.m_sDialUpConnectionName)
				End If
			End If
			
			' On OK the chosen folder replaces the text box; on any other result the box is left
			' as it was.
			If frmRemoteFolders.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
				txtRemoteFolder.Text = frmRemoteFolders.m_sProfileRemoteFolder
			End If
			' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is
			' disposed here.
			frmRemoteFolders.Dispose()
			
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "cmdRemoteBrowse_Click"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Opens the ignore-list editor for the current connection once IsValidInput passes for the
	''' sync-folder panel. It also refreshes the form field oConnectionDetails as a side effect.
	''' </summary>
	Private Sub cmdIgnoringList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdIgnoringList.Click
		Try
			Dim frIgnore As frmIgnore
			Dim udtIgnoreConnParams As modIgnoreConnection.udtIgnoreConnectionParams
			Dim oIgnoreListCopy As cIgnoreList
			Dim i As Integer
			
			If Not IsValidInput(SelectedPanelEnum.SynchFolder) Then Exit Sub
			oConnectionDetails = GetRegConnDetails()
			
			udtIgnoreConnParams.m_sProfileName = m_sProfileName
			udtIgnoreConnParams.m_sHostName = txtHostName.Text
			udtIgnoreConnParams.m_sUserName = txtUserName.Text
			udtIgnoreConnParams.m_sPassWord = txtPassword.Text
			udtIgnoreConnParams.m_iProxyType = oConnectionDetails.m_iProxyType
			udtIgnoreConnParams.m_sProxyName = oConnectionDetails.m_sProxyName
			udtIgnoreConnParams.m_iProxyPort = oConnectionDetails.m_iProxyPort
			udtIgnoreConnParams.m_bUseAunthentication = oConnectionDetails.m_bUseAunthentication
			udtIgnoreConnParams.m_sLoginName = oConnectionDetails.m_sLoginName
			udtIgnoreConnParams.m_sLoginPassWord = oConnectionDetails.m_sLoginPassWord
			udtIgnoreConnParams.m_sDialUpConnectionName = oConnectionDetails.m_sDialUpConnectionName
			udtIgnoreConnParams.m_bAutoDialUp = oConnectionDetails.m_bAutoDialUp
			
			udtIgnoreConnParams.m_sLocalFolder = txtLocalFolder.Text
			udtIgnoreConnParams.m_sRemoteFolder = txtRemoteFolder.Text
			udtIgnoreConnParams.m_bInclSubFol = chkSubFolder.Checked
			' Here only index 0 gives passive mode, so an empty selection (-1) is sent as active,
			' unlike GetProfile.
			If cmbTransferMode.SelectedIndex = 0 Then
				udtIgnoreConnParams.m_bActive = False
			Else
				udtIgnoreConnParams.m_bActive = True
			End If
			
			udtIgnoreConnParams.m_iServerPort = Val(txtServerPort.Text)
			
			' The copy is taken because the dialog is handed m_oIgnoreList itself, not the copy.
			' On Cancel the copy is put back whenever the form had a list. Items are read
			' with 1-based indexes.
			oIgnoreListCopy = New cIgnoreList
			If Not m_oIgnoreList Is Nothing Then
				If m_oIgnoreList.Count > 0 Then
					For i = 1 To m_oIgnoreList.Count
						' Items are copied one at a time into a new list, so later changes to the
						' form's list do not alter the copy.
						oIgnoreListCopy.Add(m_oIgnoreList.Item(i))
					Next 
				End If
			End If
			
			frIgnore = New frmIgnore(udtIgnoreConnParams)
			frIgnore.m_oIgnoreList = m_oIgnoreList
			' On OK the form field takes the dialog's list, and the summary box shows the count,
			' with " item" for exactly one.
			If frIgnore.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
				m_oIgnoreList = frIgnore.m_oIgnoreList
				If m_oIgnoreList.Count = 1 Then
					txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " item"
				Else
					txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " items ignored"
				End If
			Else
				' oIgnoreListCopy is always set above, so only the second test can fail; a form
				' list that was Nothing stays Nothing on Cancel.
				If Not oIgnoreListCopy Is Nothing Then
					If Not m_oIgnoreList Is Nothing Then
						m_oIgnoreList = oIgnoreListCopy
					End If
				End If
			End If
			' Disposed for the same reason as the folder browser: ShowDialog forms are not
			' disposed on close.
			frIgnore.Dispose()
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "cmdIgnoringList_Click"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
		
	End Sub
	
	''' <summary>
	''' Drops \ &lt; &gt; * ? | # and the double quote (code 34); every other key, including space,
	''' "/" and ":", reaches the box.
	''' </summary>
	Private Sub txtHostName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtHostName.KeyPress
		Try
			Dim KeyAscii As Short = Asc(e.KeyChar)
			If (CStr(e.KeyChar) = "\") Or (CStr(e.KeyChar) = "<") Or (CStr(e.KeyChar) = ">") Or (CStr(e.KeyChar) = "*") Or (CStr(e.KeyChar) = "?") Or (CStr(e.KeyChar) = "|") Or (CStr(e.KeyChar) = "#") Or Asc(e.KeyChar) = 34 Then
				KeyAscii = 0
			End If
			If KeyAscii = 0 Then
				e.Handled = True
			End If
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtHostName_KeyPress"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Works the same way as the ignore-list button, with the include dialog and m_oIncludeList.
	''' </summary>
	Private Sub btnIncludeList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnIncludeList.Click
		Try
			Dim frInclude As frmInclude
			Dim udtIgnoreConnParams As modIgnoreConnection.udtIgnoreConnectionParams
			Dim oIncludeListCopy As cIncludeList
			Dim i As Integer
			
			If Not IsValidInput(SelectedPanelEnum.SynchFolder) Then Exit Sub
			oConnectionDetails = GetRegConnDetails()
			
			udtIgnoreConnParams.m_sProfileName = m_sProfileName
			udtIgnoreConnParams.m_sHostName = txtHostName.Text
			udtIgnoreConnParams.m_sUserName = txtUserName.Text
			udtIgnoreConnParams.m_sPassWord = txtPassword.Text
			udtIgnoreConnParams.m_iProxyType = oConnectionDetails.m_iProxyType
			udtIgnoreConnParams.m_sProxyName = oConnectionDetails.m_sProxyName
			udtIgnoreConnParams.m_iProxyPort = oConnectionDetails.m_iProxyPort
			udtIgnoreConnParams.m_bUseAunthentication = oConnectionDetails.m_bUseAunthentication
			udtIgnoreConnParams.m_sLoginName = oConnectionDetails.m_sLoginName
			udtIgnoreConnParams.m_sLoginPassWord = oConnectionDetails.m_sLoginPassWord
			udtIgnoreConnParams.m_sDialUpConnectionName = oConnectionDetails.m_sDialUpConnectionName
			udtIgnoreConnParams.m_bAutoDialUp = oConnectionDetails.m_bAutoDialUp
			
			udtIgnoreConnParams.m_sLocalFolder = txtLocalFolder.Text
			udtIgnoreConnParams.m_sRemoteFolder = txtRemoteFolder.Text
			udtIgnoreConnParams.m_bInclSubFol = chkSubFolder.Checked
			If cmbTransferMode.SelectedIndex = 0 Then
				udtIgnoreConnParams.m_bActive = False
			Else
				udtIgnoreConnParams.m_bActive = True
			End If
			
			udtIgnoreConnParams.m_iServerPort = Val(txtServerPort.Text)
			
			oIncludeListCopy = New cIncludeList
			If Not m_oIncludeList Is Nothing Then
				If m_oIncludeList.Count > 0 Then
					For i = 1 To m_oIncludeList.Count
						oIncludeListCopy.Add(m_oIncludeList.Item(i))
					Next 
				End If
			End If
			
			frInclude = New frmInclude(udtIgnoreConnParams)
			' The dialog gets the form's own list, and oIncludeListCopy is the only untouched
			' version if the user cancels.
			frInclude.m_oIncludeList = m_oIncludeList
			If frInclude.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
				m_oIncludeList = frInclude.m_oIncludeList
				' On OK the summary shows " 1 item" for one entry and " N items" otherwise, with
				' Str's leading space.
				If m_oIncludeList.Count = 1 Then
					txtIncludeList.Text = Str(m_oIncludeList.Count) & " item"
				Else
					txtIncludeList.Text = Str(m_oIncludeList.Count) & " items"
				End If
			Else
				' The saved copy is restored whenever the list is not Nothing, so an include list
				' that was empty before the dialog is empty again on Cancel.
				If Not m_oIncludeList Is Nothing Then
					m_oIncludeList = oIncludeListCopy
				End If
			End If
			frInclude.Dispose()
		Catch excep As System.Exception
            Dim frm As New frmSendError()
            With frm
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnIncludeList_Click"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            frm.ShowDialog()
		End Try
		
	End Sub
	''' <summary>
	''' Only enables or disables the ignore-list controls; GetProfile still copies both lists
	''' whichever radio button is chosen.
	''' </summary>
	Private Sub rbIgnore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIgnore.CheckedChanged
		
		If rbIgnore.Checked Then
			txtIgnoringList.Enabled = True
			cmdIgnoringList.Enabled = True
		Else
			txtIgnoringList.Enabled = False
			cmdIgnoringList.Enabled = False
		End If
		
	End Sub
	''' <summary>
	''' Mirrors the ignore radio button for the include-list controls.
	''' </summary>
	Private Sub rbInclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInclude.CheckedChanged
		
		If rbInclude.Checked Then
			txtIncludeList.Enabled = True
			btnIncludeList.Enabled = True
		Else
			txtIncludeList.Enabled = False
			btnIncludeList.Enabled = False
		End If
		
	End Sub
	
	''' <summary>
	''' Handles both newer-file combos. The warning appears when either combo is off index 0 while
	''' the modification-time option is unchecked. Clearing bDisplayTime stops it from showing again
	''' on later changes.
	''' </summary>
	Private Sub cmbRfNewer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRfNewer.SelectedIndexChanged, cmbLfNewer.SelectedIndexChanged
		If bDisplayTime = True Then
			If (cmbRfNewer.SelectedIndex <> 0 Or cmbLfNewer.SelectedIndex <> 0) And Not chkMDTM.Checked Then
				ShowCustomMsgBox(AFMCustomMessages.Remote_file_times_are_probably_shifted_by_different_hours, Me)
				bDisplayTime = False
			End If
		End If
	End Sub
End Class
End Namespace
