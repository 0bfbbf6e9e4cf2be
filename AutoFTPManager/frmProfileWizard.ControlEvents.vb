' Handles the control events of the profile wizard form. Key-press filters keep unwanted
' characters out of text boxes, and check boxes and option buttons turn their dependent controls
' on and off. Separator lines are repainted on several form and panel events, and SetFocusToPanel
' selects the tree node for a validation category. Most handlers catch exceptions and show
' frmSendError modally with the message, stack trace and source. InitUI sets default combo indexes
' that chkSubFolder_Click later overwrites, and m_oIncludeList goes to and comes back from
' frmInclude.
Imports System.Threading

Namespace AutoFTPManager
Partial Friend Class frmProfileWizard
	Inherits System.Windows.Forms.Form

	Private Sub txtHostName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHostName.KeyPress
		Try
			' KeyAscii is used as a flag: it becomes 0 when the character must be rejected.
			Dim KeyAscii As Short = Asc(e.KeyChar)
			' Rejects / \ < > * ? : | # and the double quote (code 34); setting Handled keeps the
			' character out of the text box.
			If (e.KeyChar = "/") Or (e.KeyChar = "\") Or (e.KeyChar = "<") Or (e.KeyChar = ">") Or (e.KeyChar = "*") Or (e.KeyChar = "?") Or (e.KeyChar = ":") Or (e.KeyChar = "|") Or (e.KeyChar = "#") Or (Asc(e.KeyChar) = 34) Then KeyAscii = 0
			If KeyAscii = 0 Then e.Handled = True
		Catch ex As Exception
            Dim clsSendErr As New frmSendError
            With clsSendErr
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtHostName_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            clsSendErr.ShowDialog()
        End Try
	End Sub

    Private Sub InitUI()
        Me.frHeading.Left = 0
        Me.frHeading.Top = 0
        Me.frHeading.Width = Me.Width - 5

        Me.trvProfile.Left = 0

        pnlFTPServer.Visible = True
        pnlFTPServer.Dock = DockStyle.Fill
        pnlAction.Dock = DockStyle.Fill
        pnlAdvanceOptions.Dock = DockStyle.Fill
        pnlFolders.Dock = DockStyle.Fill
        pnlTimeout.Dock = DockStyle.Fill
        pnlCommand.Dock = DockStyle.Bottom
        pnlCommand.Width = Me.pnlRight.Width - 10
        ' The tree gets the panel height less the command panel height plus 10; e.g. 400 - (50 -
        ' 10) = 360.
        trvProfile.Height = pnlTree.Height - (pnlCommand.Height - 10)
        lblNote.Width = frHeading.Width - 100
        ' Each combo must already hold enough items for these indexes (cmbRfrnp needs at least
        ' five), otherwise setting SelectedIndex throws ArgumentOutOfRangeException.
        cmbRfnp.SelectedIndex = 3
        cmbLfnp.SelectedIndex = 2
        cmbLfrnp.SelectedIndex = 2
        cmbRfrnp.SelectedIndex = 4
    End Sub
	''' <summary>
	''' Maps a validation category to the text of its tree node and selects the first child with
	''' that text under the first root node, then under the second.
	''' </summary>
	Private Sub SetFocusToPanel(ByVal oValidateEnumType As ValidateInputEnum)
		Dim strNodeName As String
		Select Case oValidateEnumType
			Case ValidateInputEnum.ActionRules
				strNodeName = "Action rules"
			Case ValidateInputEnum.AdvOptions
				strNodeName = "Advance options"
			Case ValidateInputEnum.ConnType
				strNodeName = "Connection type"
			Case ValidateInputEnum.FTPServer
				strNodeName = "FTP Server"
			Case ValidateInputEnum.SynchFolder
				strNodeName = "Synchronize Folders"
			Case ValidateInputEnum.TimeOut
				strNodeName = "Timeout/Login retries"
		End Select
		For Each trvNode As TreeNode In trvProfile.Nodes.Item(0).Nodes
			If trvNode.Text = strNodeName Then
				trvProfile.SelectedNode = trvNode
				Return
			End If
		Next
		' Reached only when the first root has no match; the tree then needs a second root node,
		' or Item(1) throws.
		For Each trvNode As TreeNode In trvProfile.Nodes.Item(1).Nodes
			If trvNode.Text = strNodeName Then
				trvProfile.SelectedNode = trvNode
				Return
			End If
		Next
	End Sub

	Private Sub txtCacheExpire_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCacheExpire.KeyPress
		Try
            Dim KeyAscii As Short = Asc(e.KeyChar)
            ' Only digits (codes 48–57) and backspace (8) pass; e.g. "5" (53) is kept and "a" (97)
            ' is dropped.
            If Not (KeyAscii > 47 And KeyAscii < 58) And (KeyAscii <> 8) Then
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then e.Handled = True
        Catch ex As Exception
            Dim clsSendErr As New frmSendError
            With clsSendErr
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtCacheExpire_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            clsSendErr.ShowDialog()
        End Try
	End Sub

	''' <summary>
	''' Unchecking clears the expiry text as well as disabling it, so no stale value remains.
	''' </summary>
	Private Sub chkCacheExpire_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCacheExpire.CheckStateChanged
		Try
			If chkCacheExpire.Checked = True Then
				txtCacheExpire.Enabled = True
			Else
				txtCacheExpire.Text = ""
                txtCacheExpire.Enabled = False
            End If
		Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim clsSendErr As New frmSendError
            With clsSendErr
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "chkCacheExpire_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            clsSendErr.ShowDialog()
        End Try
	End Sub

	Private Sub chkDirCache_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDirCache.CheckStateChanged
		' Unchecking also unchecks chkCacheExpire, and its CheckStateChanged handler then clears
		' and disables txtCacheExpire.
		If chkDirCache.Checked = False Then
			chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            txtCacheExpire.Text = ""
		Else
			chkCacheExpire.Enabled = True
        End If
	End Sub

    ''' <summary>
    ''' Compares the description without regard to case against every stored profile description. It
    ''' skips the index equal to g_iProfileRecordNumber, so a profile does not match its own saved
    ''' entry. For the list {"Backup","Sync"} with record number 0, "BACKUP" gives False and "sync"
    ''' gives True.
    ''' </summary>
    Private Function IsDuplicateDesc(ByVal sDescription As String) As Boolean
        Dim i As Int32
        Dim saProfileDesc() As String = AFMProfileFunctions.modProfile.GetProfileDescList()

        ' No list at all means nothing can clash.
        If saProfileDesc Is Nothing Then Return False

        For i = LBound(saProfileDesc) To UBound(saProfileDesc)
            ' A Nothing entry or a Nothing description never counts as a match.
            If saProfileDesc(i) Is Nothing = False And sDescription Is Nothing = False Then
                If saProfileDesc(i).ToLower() = sDescription.ToLower() And i <> AFMProfileFunctions.modProfile.g_iProfileRecordNumber Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
	''' <summary>
	''' Activation, validation and Enter each redraw the separators.
	''' </summary>
	Private Sub frmProfileWizard_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		DrawLineSeparators()
	End Sub

	Private Sub frmProfileWizard_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated
		DrawLineSeparators()
	End Sub

	Private Sub frmProfileWizard_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
		DrawLineSeparators()
	End Sub

	Private Sub DrawLineSeparators()
		' Each separator is a gray line with a white line one pixel below it, drawn 10 pixels in
		' from both edges of pnlCommand.
		DrawLine(pnlCommand, 10, 5, pnlCommand.Width - 10, 5, Color.Gray)
		DrawLine(pnlCommand, 10, 6, pnlCommand.Width - 10, 6, Color.White)
        DrawLine(pnlCommandContainers, 0, 5, pnlCommandContainers.Width - 10, 5, Color.Gray)
        DrawLine(pnlCommandContainers, 0, 6, pnlCommandContainers.Width - 10, 6, Color.White)
        ' The folder separator sits 5 pixels below the bottom of chkSubFolder; with Top 40 and
        ' Height 20 the lines fall at y 65 and 66.
        DrawLine(pnlFolders, pnlFolders.Left + 10, chkSubFolder.Top + chkSubFolder.Height + 5, pnlFolders.Width - pnlFolders.Left - 10, chkSubFolder.Top + chkSubFolder.Height + 5, Color.Gray)
        DrawLine(pnlFolders, pnlFolders.Left + 10, chkSubFolder.Top + chkSubFolder.Height + 6, pnlFolders.Width - pnlFolders.Left - 10, chkSubFolder.Top + chkSubFolder.Height + 6, Color.White)
    End Sub

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		DrawLineSeparators()
	End Sub

	Private Sub pnlCommand_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCommand.Paint
		DrawLineSeparators()
	End Sub

	Private Sub pnlCommandContainers_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCommandContainers.Paint
		DrawLineSeparators()
	End Sub

	Private Sub pnlConnectionType_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		DrawLineSeparators()
	End Sub
	Private Sub pnlFolders_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFolders.Paint
		DrawLineSeparators()
	End Sub


	Private Sub btnIncludeList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncludeList.Click
		Try
			' Connection settings are read fresh on each click, so proxy and dial-up values are
			' current when the include dialog opens.
			oConnectionDetails = modUtilFuns.GetRegConnDetails()
			Dim oIGConnectionParams As New modIgnoreConnection.udtIgnoreConnectionParams
			Dim oInclude As frmInclude
			With oIGConnectionParams
				.m_sProfileName = m_sProfileName
				.m_sHostName = txtHostName.Text
				.m_sUserName = txtUserName.Text
				.m_sPassWord = txtPassword.Text
				.m_iProxyType = oConnectionDetails.m_iProxyType
				.m_sProxyName = oConnectionDetails.m_sProxyName
				.m_iProxyPort = oConnectionDetails.m_iProxyPort
				.m_bUseAunthentication = oConnectionDetails.m_bUseAunthentication
				.m_sLoginName = oConnectionDetails.m_sLoginName
				.m_sLoginPassWord = oConnectionDetails.m_sLoginPassWord
				.m_sDialUpConnectionName = oConnectionDetails.m_sDialUpConnectionName
				.m_bAutoDialUp = oConnectionDetails.m_bAutoDialUp
				.m_sLocalFolder = txtLocalFolder.Text
				.m_sRemoteFolder = txtRemoteFolder.Text
				.m_bInclSubFol = chkSubFolder.Checked
				.m_bActive = chkActiveMode.Checked
				' Val returns 0 for non-numeric text and reads leading digits, so "21abc" gives
				' 21.
				.m_iServerPort = Val(txtServerPort.Text)
			End With
			oInclude = New frmInclude(oIGConnectionParams)
			' The current include list goes into the dialog and is adopted only when the dialog
			' returns OK, so Cancel leaves it unchanged.
			oInclude.m_oIncludeList = m_oIncludeList
			If oInclude.ShowDialog(Me) = DialogResult.OK Then
				m_oIncludeList = oInclude.m_oIncludeList
				' Str adds a leading space to positive numbers, so three items show as " 3 items
				' included".
				txtIncludeList.Text = Str(m_oIncludeList.Count) & " items included"
			End If
			oInclude.Dispose()
        Catch ex As Exception
            Dim clsSendErr As New frmSendError
            With clsSendErr
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnIncludeList_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            clsSendErr.ShowDialog()
        End Try
	End Sub

	Private Sub rbIgnore_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbIgnore.CheckedChanged
		' The ignore list box and its button are usable only while this option is selected.
		If rbIgnore.Checked Then
			txtIgnoringList.Enabled = True
			cmdIgnoringList.Enabled = True
		Else
			txtIgnoringList.Enabled = False
			cmdIgnoringList.Enabled = False
		End If
	End Sub

	Private Sub rbInclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbInclude.CheckedChanged
		' The include list box and its button are usable only while this option is selected.
		If rbInclude.Checked Then
			txtIncludeList.Enabled = True
			btnIncludeList.Enabled = True
		Else
			txtIncludeList.Enabled = False
			btnIncludeList.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Handles both combos. Any non-zero index shows the custom message once when
	''' m_bShowTimeMessage is set, because bDisplayTime is then cleared.
	''' </summary>
	Private Sub cmbRfNewer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRfNewer.SelectedIndexChanged, cmbLfNewer.SelectedIndexChanged
		If bDisplayTime Then
			If (cmbRfNewer.SelectedIndex <> 0) Or (cmbLfNewer.SelectedIndex <> 0) Then
				If m_bShowTimeMessage Then
					Call modAFMMessages.ShowCustomMsgBox(AFMCustomMessages.CustomMessage1, Me)
					bDisplayTime = False
				End If
			End If
		End If
	End Sub


    Private Sub txtProfileDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProfileDesc.KeyPress
        Try
            Dim KeyAscii As Short = Asc(e.KeyChar)
            ' Uses the same character filter as the host name box.
            If (e.KeyChar = "/") Or (e.KeyChar = "\") Or (e.KeyChar = "<") Or (e.KeyChar = ">") Or (e.KeyChar = "*") Or (e.KeyChar = "?") Or (e.KeyChar = ":") Or (e.KeyChar = "|") Or (e.KeyChar = "#") Or (Asc(e.KeyChar) = 34) Then KeyAscii = 0
            If KeyAscii = 0 Then e.Handled = True
        Catch ex As Exception
            Dim clsSendErr As New frmSendError
            With clsSendErr
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtProfileDesc_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            clsSendErr.ShowDialog()
        End Try
    End Sub

	Private Sub opttime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opttime.CheckedChanged

	End Sub

	''' <summary>
	''' Choosing time enables the two "newer" combos and disables the two size combos.
	''' </summary>
	Private Sub opttime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opttime.Click
		cmbLfNewer.Enabled = True
		cmbRfNewer.Enabled = True
		Cmblocalsize.Enabled = False
		Cmbremotesize.Enabled = False

	End Sub

	''' <summary>
	''' The reverse of opttime_Click: the size combos are enabled and the "newer" combos are
	''' disabled.
	''' </summary>
	Private Sub optsize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optsize.Click
		cmbLfNewer.Enabled = False
		cmbRfNewer.Enabled = False
		Cmblocalsize.Enabled = True
		Cmbremotesize.Enabled = True
	End Sub

	''' <summary>
	''' Returns False for a path starting with two backslashes, e.g. "\\server\share", and for a
	''' folder that does not exist. An empty string passes the first check but fails
	''' Directory.Exists. The path must not be Nothing, because Length is read first.
	''' </summary>
	Public Function validatepath(ByVal filepath As String) As Boolean
		If filepath.Length > 1 Then
			If filepath.Chars(0) = "\" And filepath.Chars(1) = "\" Then
				Return False
            End If
		End If
		If Not IO.Directory.Exists(filepath) Then
			Return False
		End If

		Return True
	End Function

	Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
		' Clears the shared modify flag whenever the wizard closes.
		AFMProfileFunctions.modProfile.g_bModifyProfile = False
	End Sub

	Private Sub txtLocalFolder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLocalFolder.Validating
		Try
			' Trimming runs before validation completes, so later checks see the folder path
			' without surrounding spaces; any exception is ignored.
			txtLocalFolder.Text = txtLocalFolder.Text.Trim
        Catch ex As Exception
        End Try
	End Sub

	''' <summary>
	''' Toggling sub-folders resets both folder rule combos, which replaces the defaults InitUI set
	''' (2 and 4).
	''' </summary>
	Private Sub chkSubFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSubFolder.Click
		If chkSubFolder.Checked = False Then
			DisableActionRuleOfFolder()
		ElseIf chkSubFolder.Checked = True Then
			EnableActionRuleOfFolder()
		End If
    End Sub
    Private Sub EnableActionRuleOfFolder()
        cmbLfrnp.Enabled = True
        cmbRfrnp.Enabled = True
        ' Index 4 is applied to both combos when sub-folders are included.
        cmbLfrnp.SelectedIndex = 4
        cmbRfrnp.SelectedIndex = 4
    End Sub
    Private Sub DisableActionRuleOfFolder()
        cmbLfrnp.Enabled = False
        cmbRfrnp.Enabled = False
        ' Index 0 is forced while sub-folders are excluded, so the disabled combos hold a fixed
        ' value.
        cmbLfrnp.SelectedIndex = 0
        cmbRfrnp.SelectedIndex = 0
    End Sub

    Private Sub btntestftp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btntestftp.Click
        Dim hostname As String = Me.txtHostName.Text
        ' Only the blank check uses the trimmed text; the untrimmed host is what gets tested.
        If Me.txtHostName.Text.Trim = "" Then
            Call modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.TestConnectionFailedNeedHost, Me)
            Exit Sub

        End If
        If hostname.IndexOf("ftp://") <> -1 Then
            hostname = hostname.Substring((hostname.IndexOf("ftp://") + ("ftp://").Length))
        End If
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The port goes in as raw text. A False result shows no message; only FtpException is
            ' reported as a failure.
            If modTestFTPConnection.TestConnection(hostname, txtUserName.Text, txtPassword.Text, txtServerPort.Text, Me.chkActiveMode.Checked) Then
                MsgBox("Test Connection succeeded ")
            End If
            Me.Cursor = Cursors.Default
        Catch ex As FtpException
            Me.Cursor = Cursors.Default
            Call modAFMMessages.ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.TestConnectionFailed, ex.Message, Me)
        End Try
    End Sub

    Private Sub txtLoginRetries_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoginRetries.KeyPress

    End Sub
    ''' <summary>
    ''' NoError is the only value SetFocusToPanel does not map to a tree node.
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

    Private Sub pnlTimeout_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTimeout.Paint

    End Sub
End Class
End Namespace
