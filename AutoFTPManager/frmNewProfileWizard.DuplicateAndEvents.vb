' Event handlers and helpers for the new-profile wizard. When a profile is duplicated,
' fillcontrolforduplicateprofile reads the stored record through ProfileRead and copies it into
' the controls and into form-level fields (sHostName, sUserName, sLocalFolder, sRemoteFolder,
' m_oIgnoreList, m_oIncludeList, objTimeZone) that the rest of the wizard shares. Several handlers
' keep groups of combo boxes enabled or disabled in step with option buttons and check boxes.
' Pressing Enter in the main text boxes goes straight to btnNext_Click. Errors in the larger
' routines are shown through a modal frmSendError dialog instead of being passed to the caller.
Option Strict Off
Option Explicit On
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMGetRemoteDirectory.modConnectForProfile
Namespace AutoFTPManager
Partial Public Class frmNewProfileWizard
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The values are not aligned with SelectedPanelEnum past ConnType: TimeOut takes 3 here, so
	''' SynchFolder is 4 in this enum but 3 in the panel enum.
	''' </summary>
	Private Enum ValidateInputEnum
		NoError = 0
		FTPServer = 1
		ConnType = 2
		TimeOut = 3
		SynchFolder = 4
		ActionRules = 5
		AdvOptions = 6
	End Enum
	''' <summary>
	''' Panel indexes for the wizard pages; CheckForProfileLimitExceed compares m_iActiveTab with
	''' Welcome (0).
	''' </summary>
	Private Enum SelectedPanelEnum
		Welcome = 0
		FTPServer = 1
		ConnType = 2
		SynchFolder = 3
		ActionRules = 4
		AdvOptions = 5
		CompletionPage = 6
	End Enum

	Private Sub txtProfileDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles [txtProfileDesc].KeyPress
		Try
			Dim KeyAscii As Short = Asc(e.KeyChar)
			' Rejects characters Windows forbids in file names, plus '#'; Asc 34 is the double
			' quote. KeyAscii is set to 0 as a flag, and the next test turns that into e.Handled
			' so the TextBox does not insert the character.
			If e.KeyChar = "/" Or e.KeyChar = "\" Or e.KeyChar = "<" Or e.KeyChar = ">" Or e.KeyChar = "*" Or e.KeyChar = "?" Or e.KeyChar = ":" Or e.KeyChar = "|" Or e.KeyChar = "#" Or Asc(e.KeyChar) = 34 Then
				KeyAscii = 0
			End If
			If KeyAscii = 0 Then
				e.Handled = True
			End If
		Catch ex As Exception
			' The exception is reported in a modal error dialog and not rethrown, so the keystroke
			' is simply let through.
			Dim objFrmSendError As New frmSendError
			With objFrmSendError
				.FormNameForBug = "frmProfileNewWizard"
				.SubroutineNameForBug = "txtProfileDesc_KeyPress"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			objFrmSendError.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Maps the chosen welcome option to m_iOperation. The codes are not in option order (Cleanup
	''' 4, Compare 3, None -1, Schedule 5). If no option is checked, m_iOperation keeps its previous
	''' value.
	''' </summary>
	Private Function setFirstOperation()
		If optFM.Checked Then
			m_iOperation = 0
		ElseIf optSynch.Checked Then
			m_iOperation = 1
		ElseIf optBackup.Checked Then
			m_iOperation = 2
		ElseIf optCleanup.Checked Then
			m_iOperation = 4
		ElseIf optCompare.Checked Then
			m_iOperation = 3
		ElseIf optNone.Checked Then
			m_iOperation = -1

		ElseIf optSchedule.Checked Then
			m_iOperation = 5
		End If
	End Function


	''' <summary>
	''' Size comparison uses the two size combo boxes and disables the newer-file pair. This matches
	''' the m_actionrule = 1 branch in fillcontrolforduplicateprofile.
	''' </summary>
	Private Sub optsize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles [optsize].Click
		Cmblocalsize.Enabled = True
		Cmbremotesize.Enabled = True
		cmbLfNewer.Enabled = False
		cmbRfNewer.Enabled = False
	End Sub
	''' <summary>
	''' Time comparison is the reverse of optsize_Click and matches the m_actionrule = 0 branch.
	''' </summary>
	Private Sub opttime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles [opttime].Click
		Cmblocalsize.Enabled = False
		Cmbremotesize.Enabled = False
		cmbLfNewer.Enabled = True
		cmbRfNewer.Enabled = True
	End Sub
	Private Function fillcontrolforduplicateprofile(ByVal iProfileNumber As Short)
		Try
			' The profile type comes from which top-level tree node is the parent of the selected
			' node: Nodes(1) gives Automation with Next enabled, and Nodes(0) gives QuickConnect
			' with Next disabled. If no node is selected, this line throws, and the outer handler
			' shows the error dialog before any field is filled.
			If modScheduler.g_oFrmMain.trvProfiles.SelectedNode.Parent Is modScheduler.g_oFrmMain.trvProfiles.Nodes(1) Then
				btnNext.Enabled = True
				OptAutomation.Checked = True
			ElseIf modScheduler.g_oFrmMain.trvProfiles.SelectedNode.Parent Is modScheduler.g_oFrmMain.trvProfiles.Nodes(0) Then
				btnNext.Enabled = False
				OptQuickConnect.Checked = True

			End If

			Dim oProfileRec As udtProfileRec = ProfileRead(iProfileNumber)
			' A stored host such as "host(2)" splits into "host" and "2)". Only the part before
			' the first "(" is kept. UBound 0 means the name contains no "(".
			Dim sHostParts() As String = Split(oProfileRec.m_sHostName, "(", -1)

			txtProfileDesc.Text = "Copy of " & oProfileRec.m_sProfileDesc
			If UBound(sHostParts) = 0 Then
				txtHostName.Text = oProfileRec.m_sHostName
				sHostName = oProfileRec.m_sHostName

			Else
				txtHostName.Text = sHostParts(0)
				sHostName = sHostParts(0)
			End If

			txtUserName.Text = oProfileRec.m_sUserName
			sUserName = oProfileRec.m_sUserName

			txtPassword.Text = oProfileRec.m_sPassWord
			' An empty stored local folder falls back to the user's Documents folder.
			If oProfileRec.m_sLocalFolder = "" Then
				txtLocalFolder.Text = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
			Else
				txtLocalFolder.Text = oProfileRec.m_sLocalFolder.Trim()

			End If
			sLocalFolder = txtLocalFolder.Text.Trim
			' With no stored remote folder, the code connects with the stored record and uses the
			' server's current directory. An FtpException falls back to "/". Any other exception
			' disconnects and rethrows to the outer handler, which leaves every later control
			' unfilled.
			If oProfileRec.m_sRemoteFolder = "" Then
				Try
					objFTP = ConnectToFTPServer(oProfileRec)
					txtRemoteFolder.Text = objFTP.GetFTPCurrentDirectory()
					If Not objFTP Is Nothing Then
						objFTP.FTPClose()
					End If
				Catch ex As FtpException
					txtRemoteFolder.Text = "/"
					If Not objFTP Is Nothing Then
						objFTP.FTPDisconnect()
					End If
				Catch ex As Exception
					If Not objFTP Is Nothing Then
						objFTP.FTPDisconnect()
					End If
					Throw
				End Try
			Else
				txtRemoteFolder.Text = oProfileRec.m_sRemoteFolder
			End If
			sRemoteFolder = txtRemoteFolder.Text.Trim
			'══[Ignoring List]══
			m_oIgnoreList = oProfileRec.m_oIgnoreList
			' Str puts a leading space before positive numbers, so a list of 3 entries shows " 3
			' items". A list that exists also selects the matching radio button.
			If m_oIgnoreList Is Nothing Then
				txtIgnoringList.Text = "0 items"
			Else
				rbIgnore.Checked = True
				If (m_oIgnoreList.Count = 1) Then
					txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " item"
				Else
					txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " items"
				End If
			End If
			'══[Including List]══
			m_oIncludeList = oProfileRec.m_oIncludeList
			If m_oIncludeList Is Nothing Then
				txtIncludeList.Text = "0 items"
			Else
				rbInclude.Checked = True
				If (m_oIncludeList.Count = 1) Then
					txtIncludeList.Text = Str(m_oIncludeList.Count) & " item"
				Else
					txtIncludeList.Text = Str(m_oIncludeList.Count) & " items"
				End If
			End If
			' When the record has neither list, ignore mode is the default.
			If rbIgnore.Checked = False And rbInclude.Checked = False Then
				rbIgnore.Checked = True
			End If

			txtServerPort.Text = oProfileRec.m_iServerPort
			' The stored timeout is turned into text by GetMinuteSeconds. If Date.Parse cannot
			' read that text, the outer handler runs.
			dtsertimeout.Value = Date.Parse(GetMinuteSeconds(oProfileRec.m_iOperTimeout))
			txtDataTimeout.Text = oProfileRec.m_iDataTimeout
			txtLoginRetries.Text = oProfileRec.m_iLoginRetries

			If oProfileRec.m_bResumeDownload = True Then
				' CheckState 1 is Checked and 0 is Unchecked.
				chkResDownload.CheckState = 1
			Else
				chkResDownload.CheckState = 0
			End If
			If oProfileRec.m_bResumeUpload = True Then
				chkResUpload.CheckState = 1
			Else
				chkResUpload.CheckState = 0
			End If
			If oProfileRec.m_bSafeTransfer = True Then
				chkSafeTransfer.CheckState = 1
			Else
				chkSafeTransfer.CheckState = 0
			End If
			' Stored codes map to combo indexes: 0→0, 5→1, 1→2, and any other value→3. The same
			' mapping is used for m_iLfNewer and m_ilsize.
			If oProfileRec.m_iRfnp = 0 Then
				cmbRfnp.SelectedIndex = 0
			ElseIf oProfileRec.m_iRfnp = 5 Then
				cmbRfnp.SelectedIndex = 1
			ElseIf oProfileRec.m_iRfnp = 1 Then
				cmbRfnp.SelectedIndex = 2
			Else
				cmbRfnp.SelectedIndex = 3
			End If
			' This mapping (0, 7, 3, 17) has no Else branch. A value outside those four leaves
			' cmbLfnp's selection unchanged. m_iRfNewer and m_irsize follow the same pattern.
			If oProfileRec.m_iLfnp = 0 Then
				cmbLfnp.SelectedIndex = 0
			ElseIf oProfileRec.m_iLfnp = 7 Then
				cmbLfnp.SelectedIndex = 1

			ElseIf oProfileRec.m_iLfnp = 3 Then
				cmbLfnp.SelectedIndex = 2
			ElseIf oProfileRec.m_iLfnp = 17 Then
				cmbLfnp.SelectedIndex = 3

			End If
			' Folder codes 9, 10 and 11 map to indexes 1 to 3. Anything other than 0 selects index
			' 4, the same index EnableActionRuleOfFolder uses.
			If oProfileRec.m_iLfoldernp = 0 Then
				cmbLfrnp.SelectedIndex = 0
			ElseIf oProfileRec.m_iLfoldernp = 9 Then
				cmbLfrnp.SelectedIndex = 1
			ElseIf oProfileRec.m_iLfoldernp = 10 Then
				cmbLfrnp.SelectedIndex = 2
			ElseIf oProfileRec.m_iLfoldernp = 11 Then
				cmbLfrnp.SelectedIndex = 3
			Else
				cmbLfrnp.SelectedIndex = 4
			End If
			If oProfileRec.m_iRfoldernp = 0 Then
				cmbRfrnp.SelectedIndex = 0
			ElseIf oProfileRec.m_iRfoldernp = 13 Then
				cmbRfrnp.SelectedIndex = 1
			ElseIf oProfileRec.m_iRfoldernp = 14 Then
				cmbRfrnp.SelectedIndex = 2
			ElseIf oProfileRec.m_iRfoldernp = 15 Then
				cmbRfrnp.SelectedIndex = 3
			Else
				cmbRfrnp.SelectedIndex = 4
			End If
			' m_bActive True selects index 1, which btntestconnection_Click maps to bpassivemode =
			' True.
			If oProfileRec.m_bActive = True Then
				cmbTransferMode.SelectedIndex = 1
			Else
				cmbTransferMode.SelectedIndex = 0
			End If
			If oProfileRec.m_bInclSubFol = True Then
				chkSubFolder.CheckState = 1
			Else
				chkSubFolder.CheckState = 0
			End If
			' Cache-expiry controls are cleared and disabled whatever the source record holds.
			chkCacheExpire.Checked = False
			chkCacheExpire.Enabled = False
			txtCacheExpire.Text = ""
			txtCacheExpire.Enabled = False
			If oProfileRec.m_iLfNewer = 0 Then
				cmbLfNewer.SelectedIndex = 0
			ElseIf oProfileRec.m_iLfNewer = 5 Then
				cmbLfNewer.SelectedIndex = 1
			ElseIf oProfileRec.m_iLfNewer = 1 Then
				cmbLfNewer.SelectedIndex = 2
			Else
				cmbLfNewer.SelectedIndex = 3
			End If
			If oProfileRec.m_iRfNewer = 0 Then
				cmbRfNewer.SelectedIndex = 0
			ElseIf oProfileRec.m_iRfNewer = 7 Then
				cmbRfNewer.SelectedIndex = 1
			ElseIf oProfileRec.m_iRfNewer = 3 Then
				cmbRfNewer.SelectedIndex = 2
			ElseIf oProfileRec.m_iRfNewer = 17 Then
				cmbRfNewer.SelectedIndex = 3

			End If
			If oProfileRec.m_ilsize = 0 Then
				Cmblocalsize.SelectedIndex = 0
			ElseIf oProfileRec.m_ilsize = 5 Then
				Cmblocalsize.SelectedIndex = 1
			ElseIf oProfileRec.m_ilsize = 1 Then
				Cmblocalsize.SelectedIndex = 2
			Else
				Cmblocalsize.SelectedIndex = 3
			End If
			If oProfileRec.m_irsize = 0 Then
				Cmbremotesize.SelectedIndex = 0
			ElseIf oProfileRec.m_irsize = 7 Then
				Cmbremotesize.SelectedIndex = 1
			ElseIf oProfileRec.m_irsize = 3 Then
				Cmbremotesize.SelectedIndex = 2
			ElseIf oProfileRec.m_irsize = 17 Then
				Cmbremotesize.SelectedIndex = 3

			End If
			' An action rule of 1 means size comparison and 0 means time comparison. Any other
			' value leaves both option buttons and the four combo boxes as they were.
			If oProfileRec.m_actionrule = 1 Then
				Cmbremotesize.Enabled = True
				Cmblocalsize.Enabled = True
				cmbLfNewer.Enabled = False
				cmbRfNewer.Enabled = False
				optsize.Checked = True
				opttime.Checked = False
			ElseIf oProfileRec.m_actionrule = 0 Then
				Cmbremotesize.Enabled = False
				Cmblocalsize.Enabled = False
				cmbLfNewer.Enabled = True
				cmbRfNewer.Enabled = True
				optsize.Checked = False
				opttime.Checked = True
			End If

			' Both check boxes take the same field. Setting chkMDTM raises
			' chkMDTM_CheckStateChanged, which enables or disables the time-zone button.
			chkChangeModTime.Checked = oProfileRec.m_bChangeModificationTimeAfterUpload
			chkMDTM.Checked = oProfileRec.m_bChangeModificationTimeAfterUpload
			' A type of -1 means no time-zone setting, and objTimeZone keeps its current values.
			If oProfileRec.m_iTimeZonetype <> -1 Then
				objTimeZone.m_iTimeZonetype = oProfileRec.m_iTimeZonetype
				objTimeZone.m_itimeZoneValue = oProfileRec.m_iTimeZoneDifference
			End If
		Catch ex As Exception
			Dim objFrmSendError As New frmSendError
			With objFrmSendError
				.FormNameForBug = "frmProfileWizard"
				.SubroutineNameForBug = "FillControls"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			objFrmSendError.ShowDialog()
		End Try
	End Function
	''' <summary>
	''' Rejects UNC paths starting with "\\". It also rejects drive-relative paths where the
	''' character after the first colon is not a backslash: "D:Data" fails, while "D:\Data" passes
	''' if the directory exists. "D:" alone skips the colon test and goes straight to
	''' Directory.Exists.
	''' </summary>
	Public Function validatepath(ByVal filepath As String) As Boolean
		If filepath.Length > 1 Then
			If filepath(0) = "\" And filepath(1) = "\" Then
				Return False
			End If
		End If
		Dim iindex As Integer = filepath.IndexOf(":")
		If iindex > 0 Then
			If iindex + 1 < filepath.Length Then
				Dim sAfterColon As String = filepath.Substring(iindex + 1, 1)
				If (String.Compare(sAfterColon, "\") = 0) Then
				Else
					Return False
				End If
			End If
		End If
		If (System.IO.Directory.Exists(filepath) = False) Then
			Return False
		End If
		Return True
	End Function
	''' <summary>
	''' Trims the entry before validation finishes; any exception is ignored.
	''' </summary>
	Private Sub txtLocalFolder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles [txtLocalFolder].Validating
		Try
			txtLocalFolder.Text = txtLocalFolder.Text.Trim
		Catch ex As Exception
		End Try
	End Sub
	Private Sub txtHostName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles [txtHostName].Leave
		Try
			If txtHostName.Text.ToString.Trim.Length > 0 Then
				If txtHostName.Text.ToString.Trim.StartsWith("ftp://") = False Then
					txtHostName.Text = "ftp://" & txtHostName.Text
				End If
			End If
		Catch ex As Exception
			Exit Sub
		End Try
	End Sub

	''' <summary>
	''' Unchecking resets both folder rules to index 0 and disables them. Checking enables them and
	''' selects index 4. Either way, any value loaded by fillcontrolforduplicateprofile is
	''' overwritten.
	''' </summary>
	Private Sub chkSubFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles [chkSubFolder].Click
		If chkSubFolder.Checked = False Then
			DisableActionRuleOfFolder()
		ElseIf chkSubFolder.Checked = True Then
			EnableActionRuleOfFolder()
		End If
	End Sub
	Private Sub EnableActionRuleOfFolder()
		cmbLfrnp.Enabled = True
		cmbRfrnp.Enabled = True
		cmbLfrnp.SelectedIndex = 4
		cmbRfrnp.SelectedIndex = 4
	End Sub
	Private Sub DisableActionRuleOfFolder()
		cmbLfrnp.Enabled = False
		cmbRfrnp.Enabled = False
		cmbLfrnp.SelectedIndex = 0
		cmbRfrnp.SelectedIndex = 0
	End Sub
	Private Sub btntestconnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles [btntestconnection].Click
		Dim bpassivemode As Boolean
		Try
			Dim sHost As String
			' Checks host, user name, password and port in that order, stopping at the first gap.
			' An empty port can become "21" if the user answers Yes.
			If txtHostName.Text.Trim = "" Then
				ShowMsgBox(AFM_Message.AFM_Messages.AFM_Profile_FTPServer_Required, Me)
				Exit Sub
			ElseIf Len(txtUserName.Text.Trim) < 1 Then
				ShowMsgBox(AFM_Message.AFM_Messages.AFM_Profile_Username_Required, Me)
				Exit Sub
			ElseIf Len(txtPassword.Text.Trim) < 1 Then
				ShowMsgBox(AFM_Message.AFM_Messages.AFM_Profile_Password_Required, Me)
				Exit Sub
			ElseIf Len(txtServerPort.Text) < 1 Then
				If ShowMsgBox(AFM_Message.AFM_Messages.AFM_Profile_PortEmpty_DoYou, Me) = vbYes Then
					txtServerPort.Text = "21"
				Else
					Exit Sub
				End If
			End If
			sHost = txtHostName.Text.Trim
			If sHost.IndexOf("ftp://") <> -1 Then
				sHost = sHost.Substring(sHost.IndexOf("ftp://") + "ftp://".Length)
			End If
			Me.Cursor = Cursors.WaitCursor
			' Index 0 means active and index 1 passive. Any other index leaves bpassivemode False.
			If cmbTransferMode.SelectedIndex = 0 Then
				bpassivemode = False
			ElseIf cmbTransferMode.SelectedIndex = 1 Then
				bpassivemode = True
			End If

			If TestConnection(sHost, txtUserName.Text, txtPassword.Text, txtServerPort.Text, bpassivemode) Then
				MsgBox("Test Connection succeeded ", MsgBoxStyle.Information)
			End If

			Me.Cursor = Cursors.Default
		Catch Ex As FtpException
			Me.Cursor = Cursors.Default
			If String.Compare(Ex.Message, "425 Can't open data connection.") = 0 Then
				If bpassivemode = True Then
					ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_Warning_Connectionerror, Ex.Message & "Try changing mode from Active to Passive", Me)
				Else
					ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_Warning_Connectionerror, Ex.Message, Me)
				End If

			Else
				ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_Warning_Connectionerror, Ex.Message, Me)
			End If

		Catch ex As Exception
			Me.Cursor = Cursors.Default
			ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_Warning_Connectionerror, ex.Message, Me)
		End Try
	End Sub

	''' <summary>
	''' Enter in these text boxes runs btnNext_Click directly, passing the KeyEventArgs as its
	''' EventArgs.
	''' </summary>
	Private Sub txtHostName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHostName.KeyDown
		If e.KeyCode = Keys.Enter Then
			btnNext_Click(sender, e)
		End If
	End Sub
	Private Sub txtLocalFolder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLocalFolder.KeyDown
		If e.KeyCode = Keys.Enter Then
			btnNext_Click(sender, e)
		End If
	End Sub

	Private Sub txtRemoteFolder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtRemoteFolder.KeyDown

		If e.KeyCode = Keys.Enter Then
			btnNext_Click(sender, e)
		End If
	End Sub
	Private Sub txtProfileDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles [txtProfileDesc].KeyDown
		If e.KeyCode = Keys.Enter Then
			btnNext_Click(sender, e)
		End If
	End Sub
	Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
		If e.KeyCode = Keys.Enter Then
			btnNext_Click(sender, e)
		End If
	End Sub
	Private Sub txtUserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUserName.KeyDown
		If e.KeyCode = Keys.Enter Then
			btnNext_Click(sender, e)
		End If
	End Sub
	''' <summary>
	''' Opens the time-zone dialog seeded with the current objTimeZone values; Cancel leaves them
	''' unchanged. Type 1 (automatic) stores value -1. Type 2 stores negative seconds and type 3
	''' positive seconds. If GetSecondsFromTime returns 5400 for "01 : 30", type 2 stores -5400.
	''' Unchecking chkTimeZone resets both values to -1.
	''' </summary>
	Private Sub btntimezonesetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btntimezonesetting.Click
		Dim frmtimeZoneSetting1 As New frmtimeZoneSetting(objTimeZone.m_iTimeZonetype, objTimeZone.m_itimeZoneValue)
		If frmtimeZoneSetting1.ShowDialog(Me) = DialogResult.OK Then
			If frmtimeZoneSetting1.chkTimeZone.Checked = True Then
				If frmtimeZoneSetting1.optauto.Checked = True Then
					objTimeZone.m_iTimeZonetype = 1
					objTimeZone.m_itimeZoneValue = -1
				ElseIf frmtimeZoneSetting1.optmanually.Checked = True Then
					If frmtimeZoneSetting1.opttzleading.Checked = True Then
						objTimeZone.m_iTimeZonetype = 2
						objTimeZone.m_itimeZoneValue = GetSecondsFromTime(frmtimeZoneSetting1.dtTimeZoneLeading.Value.ToString("HH : mm")) * -1
					ElseIf frmtimeZoneSetting1.opttzmore.Checked = True Then
						objTimeZone.m_iTimeZonetype = 3
						objTimeZone.m_itimeZoneValue = GetSecondsFromTime(frmtimeZoneSetting1.dtTimeZoneMore.Value.ToString("HH : mm"))
					End If
				End If
			Else
				objTimeZone.m_iTimeZonetype = -1
				objTimeZone.m_itimeZoneValue = -1
			End If
		End If

	End Sub
	''' <summary>
	''' Anonymous login fills fixed credentials and locks both fields. Unchecking clears both
	''' fields, discarding whatever was typed before.
	''' </summary>
	Private Sub chkanonymous_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles [chkanonymous].CheckedChanged
		If chkanonymous.Checked = True Then
			txtUserName.Text = "anonymous"
			txtPassword.Text = "AFM@"
			txtUserName.Enabled = False
			txtPassword.Enabled = False
		Else
			txtUserName.Text = ""
			txtPassword.Text = ""
			txtUserName.Enabled = True
			txtPassword.Enabled = True
		End If
	End Sub
	Private Sub chkMDTM_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMDTM.CheckedChanged
		If chkMDTM.Checked = True Then
			Me.btntimezonesetting.Enabled = True

		Else
			Me.btntimezonesetting.Enabled = False

		End If
	End Sub

	''' <summary>
	''' When the time-zone button loses focus, focus moves to btnBack.
	''' </summary>
	Private Sub btntimezonesetting_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btntimezonesetting.LostFocus
		btnBack.Focus()
	End Sub

	''' <summary>
	''' Applies only on the Welcome panel. It queries registration with RC_CHECKONLY. If the copy is
	''' unregistered, Automation is chosen, and the automation node already has a child, it shows
	''' the limit dialog, switches to QuickConnect and returns True. Every other case returns False.
	''' </summary>
	Private Function CheckForProfileLimitExceed() As Boolean
		Dim key As Int32 = 0
		Dim RegCmd As RegCmd = RegCmd.RC_CHECKONLY

		If m_iActiveTab = SelectedPanelEnum.Welcome Then
			If RegDoReg(key, RegCmd) <> RegStatus.DR_REGISTERED Then
				If modScheduler.g_oFrmMain.trvProfiles.Nodes(1).GetNodeCount(False) > 0 Then
					If OptAutomation.Checked = True Then
						modScheduler.g_oFrmMain.ShowLimitDialog(True)
						OptQuickConnect.Checked = True
						pnlWelcome.Show()
						Return True
					End If
				End If
			End If
		End If
		Return False

	End Function
	''' <summary>
	''' Builds a profile record from the current text boxes with fixed defaults for timeouts,
	''' transfer rules and resume options. The record is returned as Object; after an exception it
	''' shows the error dialog and returns Nothing.
	''' </summary>
	Private Function AddQuickConnectToProfileList()
		Try
			Dim oProfileRec As udtProfileRec
			oProfileRec.m_oIgnoreList = New cIgnoreList
			oProfileRec.m_sProfileDesc = txtProfileDesc.Text.Trim
			oProfileRec.m_sHostName = txtHostName.Text.Trim
			oProfileRec.m_sUserName = txtUserName.Text.Trim
			oProfileRec.m_sPassWord = txtPassword.Text.Trim
			oProfileRec.m_sLocalFolder = txtLocalFolder.Text.Trim
			oProfileRec.m_sRemoteFolder = txtRemoteFolder.Text.Trim
			oProfileRec.m_oIgnoreList = New cIgnoreList
			oProfileRec.m_oIncludeList = New cIncludeList
			' Val reads leading digits only, so "21abc" gives 21 and an empty box gives 0.
			oProfileRec.m_iServerPort = CInt(Val(Trim(txtServerPort.Text.Trim)))
			oProfileRec.m_iOperTimeout = 90
			oProfileRec.m_iDataTimeout = 50
			oProfileRec.m_iLoginRetries = 1
			oProfileRec.m_bActive = False
			oProfileRec.m_bResumeDownload = True
			oProfileRec.m_bResumeUpload = True
			oProfileRec.m_bSafeTransfer = True
			oProfileRec.m_iLfnp = 4
			oProfileRec.m_iRfnp = 2
			oProfileRec.m_iLfoldernp = 12
			oProfileRec.m_iRfoldernp = 16
			oProfileRec.m_bInclSubFol = True
			oProfileRec.m_bRemoteCache = False
			oProfileRec.m_iCacheExpiry = -1
			oProfileRec.m_iRfNewer = 0
			oProfileRec.m_iLfNewer = 0
			oProfileRec.m_ilsize = 0
			oProfileRec.m_irsize = 0
			oProfileRec.m_actionrule = 0
			oProfileRec.m_bChangeModificationTimeAfterUpload = True
			Return oProfileRec
		Catch ex As Exception
			Dim objFrmSendError As New frmSendError
			With objFrmSendError
				.FormNameForBug = "frmNewProfileWizard"
				.SubroutineNameForBug = "AddQuickConnectToProfileList"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			objFrmSendError.ShowDialog()
			Exit Function
		End Try
	End Function
	''' <summary>
	''' iProfileType is 1 for Automation and 0 otherwise.
	''' </summary>
	Private Sub OptAutomation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles [OptAutomation].CheckedChanged
		If OptAutomation.Checked = True Then
			iProfileType = 1
		Else
			iProfileType = 0
		End If
	End Sub
End Class
End Namespace
