' Event handlers for the profile properties form: they filter keystrokes, enable or disable
' dependent controls, open the ignore-list, include-list and time zone dialogs, draw etched
' separator lines and test the FTP connection. The list dialogs are fed a connection record built
' from the form's current fields plus registry connection settings, and their results are kept in
' m_oIgnoreList and m_oIncludeList. Time zone choices are kept in objTimeZone. Several handlers
' chain through CheckedChanged events, so setting one check box can run another handler. Both list
' buttons run only after ValidateInputs reports NoError.
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Friend Class frmEditProfileProperties
    Inherits System.Windows.Forms.Form

#Region "Declarations"


#End Region

    Private Sub cmdIgnoringList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIgnoringList.Click
        Try
            ' Any page error stops the click here, so the list dialog is only opened with fields
            ' that passed validation.
            If ValidateInputs() <> ValidateInputEnum.NoError Then Exit Sub

            Dim ii As Integer
            ' Holds a copy of the current items, taken before the dialog opens, so Cancel has
            ' something to fall back to.
            Dim otempIgnoreList As New cIgnoreList

            ' Proxy, login and dial-up values are reread from the registry on each click, while
            ' host, credentials and folders come from the form's unsaved fields.
            oConnectionDetails = modUtilFuns.GetRegConnDetails

            Dim oIgnoreConDetails As modIgnoreConnection.udtIgnoreConnectionParams

            With oIgnoreConDetails
                .m_sProfileName = m_sProfileName
                .m_sHostName = ModFunction.SetHostname(txtHostName.Text)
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


                ' Index 0 gives m_bActive False, and every other index gives True.
                If cmbTransferMode.SelectedIndex = 0 Then
                    .m_bActive = False
                Else
                    .m_bActive = True
                End If
                ' Val reads only the leading number: "21" gives 21, "2a1" gives 2, and "abc" or an
                ' empty box gives 0.
                .m_iServerPort = Val(txtServerPort.Text)
            End With

            If Not m_oIgnoreList Is Nothing Then
                If m_oIgnoreList.Count > 0 Then
                    ' The list is indexed from 1 to Count, so a list of 3 items copies Item(1) to
                    ' Item(3).
                    For ii = 1 To m_oIgnoreList.Count
                        otempIgnoreList.Add(m_oIgnoreList.Item(ii))
                    Next
                End If
            End If


            Dim frmIgnoreInstance As New frmIgnore(oIgnoreConDetails)

            ' The dialog receives the form's list object itself, not the copy, so the copy is what
            ' Cancel can restore.
            frmIgnoreInstance.m_oIgnoreList = m_oIgnoreList

            If frmIgnoreInstance.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                m_oIgnoreList = frmIgnoreInstance.m_oIgnoreList

                ' Count is read without a Nothing check, so after OK the dialog must hand back a
                ' list object.
                If m_oIgnoreList.Count = 0 Then
                    txtIgnoringList.Text = "No items in the ignore list"
                ElseIf m_oIgnoreList.Count = 1 Then
                    ' Str puts a leading space before a positive number, so 1 shows as " 1 item
                    ' included" and 3 shows as " 3 items included".
                    txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " item included"
                Else
                    txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " items included"
                End If
            Else
                ' On cancel, the snapshot is restored whenever the form had a list, so a list that
                ' started empty is empty again.
                If Not otempIgnoreList Is Nothing Then
                    If Not m_oIgnoreList Is Nothing Then
                        m_oIgnoreList = otempIgnoreList
                    End If
                End If
            End If
            frmIgnoreInstance.Dispose()
        Catch ex As Exception
            ' Any error is shown in the modal frmSendError dialog with Errn set to -1, and the
            ' click then ends without changing the label.
            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdIgnoringList_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()

        End Try
    End Sub

    Private Sub txtHostName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHostName.KeyPress
        Try
            Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
            ' Blocks \ < > * ? | # and the double quote (code 34); every other key, Backspace
            ' included, reaches the text box.
            If e.KeyChar = "\" Or e.KeyChar = "<" Or e.KeyChar = ">" Or e.KeyChar = "*" Or e.KeyChar = "?" Or e.KeyChar = "|" Or e.KeyChar = "#" Or Asc(e.KeyChar) = 34 Then
                KeyAscii = 0
            End If
            ' Setting Handled stops the blocked character from being typed.
            If KeyAscii = 0 Then e.Handled = True
        Catch ex As Exception
            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtHostName_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Docks every option panel to fill the right side, so the page shown depends on which panel is
    ''' visible. The folder-rule combos start at indexes 2, 2, 2 and 4.
    ''' </summary>
    Private Sub InitUI()
        'this method takes no parameters
        'returns nothing
        frHeading.Left = 0
        frHeading.Top = 0
        frHeading.Width = Me.Width - 5
        trvProfile.Left = 0
        pnlFTPServer.Visible = True
        pnlFTPServer.Dock = DockStyle.Fill
        pnlAction.Dock = DockStyle.Fill
        pnlAdvanceOptions.Dock = DockStyle.Fill
        pnlFolders.Dock = DockStyle.Fill
        pnlTimeout.Dock = DockStyle.Fill
        pnlCommand.Dock = DockStyle.Bottom
        pnlCommand.Width = pnlRight.Width - 10
        ' Leaves room at the bottom of the tree for the docked command panel.
        trvProfile.Height = pnlTree.Height - (pnlCommand.Height - 10)
        lblNote.Width = frHeading.Width - 100
        cmbRfnp.SelectedIndex = 2
        cmbLfnp.SelectedIndex = 2
        cmbLfrnp.SelectedIndex = 2
        cmbRfrnp.SelectedIndex = 4
    End Sub
    Private Sub SetFocusToPanel(ByVal oValidateEnumType As ValidateInputEnum)
        Dim sValidateEnumType As String
        ' Maps an error code to the caption of its tree node. A caption has to match the node's
        ' text exactly to be found.
        Select Case oValidateEnumType
            Case ValidateInputEnum.ActionRules
                sValidateEnumType = "Action rules"
            Case ValidateInputEnum.AdvOptions
                sValidateEnumType = "Advance options"
            Case ValidateInputEnum.ConnType
                sValidateEnumType = "Connection type"
            Case ValidateInputEnum.FTPServer
                sValidateEnumType = "FTP Server"
            Case ValidateInputEnum.SynchFolder
                sValidateEnumType = "Synchronize Folders"
            Case ValidateInputEnum.TimeOut
                sValidateEnumType = "Timeout/Login retries"
        End Select

        ' Children of root node 0 are searched first, then those of root node 1, and the first
        ' match is selected. With no match the selection stays as it is. The tree needs at least
        ' two root nodes, or Nodes(1) throws.
        For Each oNode As TreeNode In Me.trvProfile.Nodes(0).Nodes
            If oNode.Text = sValidateEnumType Then
                Me.trvProfile.SelectedNode = oNode
                Return
            End If
        Next

        For Each oNode As TreeNode In Me.trvProfile.Nodes(1).Nodes
            If oNode.Text = sValidateEnumType Then
                Me.trvProfile.SelectedNode = oNode
                Return
            End If
        Next
    End Sub

    Private Sub txtCacheExpire_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCacheExpire.KeyPress
        Try
            Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
            'The Conditional statment below is that the value avaiable is only between the "0 - 9" and "BackSpace" Only
            If Not (KeyAscii > 47 And KeyAscii < 58) And Not (KeyAscii = 8) Then
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then e.Handled = True
        Catch ex As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtCacheExpire_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub


    Private Sub chkCacheExpire_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCacheExpire.CheckedChanged
        Try
            If chkCacheExpire.Checked Then
                txtCacheExpire.Enabled = True
            Else
                ' Clearing the box when the option is off stops an old expiry value from staying
                ' in the field.
                txtCacheExpire.Text = ""
                txtCacheExpire.Enabled = False
            End If
        Catch ex1 As Threading.ThreadAbortException
        Catch ex As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "chkCacheExpire_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub chkDirCache_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDirCache.CheckedChanged
        ' Unchecking sets chkCacheExpire to False, which runs chkCacheExpire_CheckStateChanged as
        ' well, so that handler also clears and disables the expiry box.
        If Not chkDirCache.Checked Then
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            txtCacheExpire.Text = ""
        Else
            chkCacheExpire.Enabled = True
        End If
    End Sub

    Private Function IsDuplicateDesc(ByVal sDescription As String) As Boolean
        Dim ii As Integer
        Dim sProfDescList() As String

        ' Returns False when the description list is Nothing, because the function's default value
        ' is returned.
        sProfDescList = GetProfileDescList()

        If sProfDescList Is Nothing Then Exit Function

        For ii = LBound(sProfDescList) To UBound(sProfDescList)
            If Not sProfDescList(ii) Is Nothing And Not (sDescription Is Nothing) Then
                ' The comparison ignores case, so "Daily Sync" matches "daily sync". The entry at
                ' index g_iProfileRecordNumber is skipped.
                If sProfDescList(ii).ToLower = sDescription.ToLower And Not (ii = g_iProfileRecordNumber) Then
                    Return True
                End If
            End If
        Next ii

        Return False
    End Function

    Private Sub frmProfileWizard_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The separators are redrawn on Activated, Validated, Enter and on every paint handled
        ' below, so they come back after the form is covered or repainted.
        DrawLineSeparators()
    End Sub

    Private Sub frmProfileWizard_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        DrawLineSeparators()
    End Sub

    Private Sub frmProfileWizard_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        DrawLineSeparators()
    End Sub

    Private Sub DrawLineSeparators()
        ' Each separator is a gray line with a white line one pixel below it, drawn from the same
        ' x range, which gives an etched look.
        DrawLine(Me.pnlCommand, 10, 5, Me.pnlCommand.Width - 10, 5, Color.Gray)
        DrawLine(Me.pnlCommand, 10, 6, Me.pnlCommand.Width - 10, 6, Color.White)
        DrawLine(Me.pnlCommandContainers, 0, 5, Me.pnlCommandContainers.Width - 10, 5, Color.Gray)
        DrawLine(Me.pnlCommandContainers, 0, 6, Me.pnlCommandContainers.Width - 10, 6, Color.White)

        ' The folder separator sits 5 pixels under the sub-folder check box. With Top 100 and
        ' Height 17, the gray line is at y 122 and the white one at y 123.
        DrawLine(Me.pnlFolders, Me.pnlFolders.Left + 10, Me.chkSubFolder.Top + Me.chkSubFolder.Height + 5, Me.pnlFolders.Width - Me.pnlFolders.Left - 10, Me.chkSubFolder.Top + Me.chkSubFolder.Height + 5, Color.Gray)
        DrawLine(Me.pnlFolders, Me.pnlFolders.Left + 10, Me.chkSubFolder.Top + Me.chkSubFolder.Height + 6, Me.pnlFolders.Width - Me.pnlFolders.Left - 10, Me.chkSubFolder.Top + Me.chkSubFolder.Height + 6, Color.White)
    End Sub

    ''' <summary>
    ''' Painting the form does nothing except draw the separators.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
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
            ' Follows the same steps as cmdIgnoringList_Click, working on m_oIncludeList and
            ' frmInclude instead.
            If ValidateInputs() <> ValidateInputEnum.NoError Then Exit Sub

            Dim ii As Integer
            Dim otempIncludeList As New cIncludeList

            oConnectionDetails = modUtilFuns.GetRegConnDetails

            Dim oIncludeConDetails As modIgnoreConnection.udtIgnoreConnectionParams

            With oIncludeConDetails
                .m_sProfileName = m_sProfileName
                .m_sHostName = ModFunction.SetHostname(txtHostName.Text)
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

                If cmbTransferMode.SelectedIndex = 0 Then
                    .m_bActive = False
                Else
                    .m_bActive = True
                End If
                .m_iServerPort = Val(txtServerPort.Text)
            End With

            If Not m_oIncludeList Is Nothing Then
                If m_oIncludeList.Count > 0 Then
                    For ii = 1 To m_oIncludeList.Count
                        otempIncludeList.Add(m_oIncludeList.Item(ii))
                    Next
                End If
            End If


            Dim frmIncludeInstance As New frmInclude(oIncludeConDetails)

            frmIncludeInstance.m_oIncludeList = m_oIncludeList

            If frmIncludeInstance.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                m_oIncludeList = frmIncludeInstance.m_oIncludeList

                If m_oIncludeList.Count = 0 Then
                    txtIncludeList.Text = "No items in the ignore list"
                ElseIf m_oIncludeList.Count = 1 Then
                    txtIncludeList.Text = Str(m_oIncludeList.Count) & " item included"
                Else
                    txtIncludeList.Text = Str(m_oIncludeList.Count) & " items included"
                End If
            Else
                ' On Cancel the snapshot replaces the list whenever the form had one, undoing any
                ' changes the dialog made to the shared object.
                If Not m_oIncludeList Is Nothing Then
                    m_oIncludeList = otempIncludeList
                End If
            End If

            frmIncludeInstance.Dispose()

        Catch ex As Exception
            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnIncludeList_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub rbIgnore_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbIgnore.CheckedChanged
        ' The ignore list's box and button are usable only while rbIgnore is checked.
        If rbIgnore.Checked Then
            txtIgnoringList.Enabled = True
            cmdIgnoringList.Enabled = True
        Else
            txtIgnoringList.Enabled = False
            cmdIgnoringList.Enabled = False
        End If
    End Sub

    Private Sub rbInclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbInclude.CheckedChanged
        ' The include list's box and button are usable only while rbInclude is checked.
        If rbInclude.Checked Then
            txtIncludeList.Enabled = True
            btnIncludeList.Enabled = True
        Else
            txtIncludeList.Enabled = False
            btnIncludeList.Enabled = False
        End If
    End Sub

    Private Sub cmbRfNewer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRfNewer.SelectedIndexChanged, cmbLfNewer.SelectedIndexChanged
        If bDisplayTime Then
            ' Warns when either newer-file rule is set to a nonzero index while chkMDTM is off.
            ' The message appears once, because bDisplayTime is then set to False and nothing here
            ' sets it back.
            If (cmbRfNewer.SelectedIndex <> 0 Or cmbLfNewer.SelectedIndex <> 0) And chkMDTM.Checked = False Then
                ShowCustomMsgBox(AFMCustomMessages.AFMMSGTimeSelectCommand, Me)
                bDisplayTime = False
            End If
        End If
    End Sub

    Private Sub txtProfileDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProfileDesc.KeyPress
        Try
            Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
            ' Blocks the same characters as the host name filter, plus / and :.
            If e.KeyChar = "/" Or e.KeyChar = "\" Or e.KeyChar = "<" Or e.KeyChar = ">" Or e.KeyChar = "*" Or e.KeyChar = "?" Or e.KeyChar = ":" Or e.KeyChar = "|" Or e.KeyChar = "#" Or Asc(e.KeyChar) = 34 Then
                KeyAscii = 0
            End If
            If KeyAscii = 0 Then e.Handled = True
        Catch ex As Exception
            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtProfileDesc_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub opttime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub opttime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opttime.Click
        ' Time and size comparison are exclusive: choosing time enables only the newer-file
        ' combos, and optsize_Click does the reverse.
        cmbLfNewer.Enabled = True
        cmbRfNewer.Enabled = True
        Cmblocalsize.Enabled = False
        Cmbremotesize.Enabled = False
    End Sub
    Private Sub optsize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optsize.Click
        cmbLfNewer.Enabled = False
        cmbRfNewer.Enabled = False

        Cmblocalsize.Enabled = True
        Cmbremotesize.Enabled = True
    End Sub

    Public Function validatepath(ByVal filepath As String) As Boolean
        Try
            ' A path starting with two backslashes is rejected before the directory check.
            If filepath.Length > 1 Then
                If filepath.Chars(0) = "\" And filepath.Chars(1) = "\" Then Return False
            End If

            Dim chrindx As Integer = filepath.IndexOf(":")
            Dim chrSlash As String

            ' A colon after the first character must be followed by a backslash: "C:\data" goes on
            ' to the directory check, "C:data" returns False, and "C:" with nothing after the
            ' colon skips this test.
            If chrindx > 0 Then
                If (chrindx + 1) < filepath.Length Then
                    chrSlash = filepath.Substring((chrindx + 1), 1)
                    If (String.Compare(chrSlash, "\") = 0) Then

                    Else
                        Return False
                    End If
                End If
            End If

            ' Only a path that passed both shape tests and exists as a directory returns True.
            If Not IO.Directory.Exists(filepath) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ' An exception is reported, and the function then returns its default value of False.
            ' A path of Nothing ends up here through the Length call.
            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmeditprofileproperties"
                .SubroutineNameForBug = "validatepath"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The flag is cleared on every close attempt.
        g_bModifyProfile = False
    End Sub


    Private Sub txtLocalFolder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLocalFolder.Validating
        Try
            ' Trimming on Validating means the stored folder never keeps surrounding spaces. Any
            ' error while trimming is ignored.
            txtLocalFolder.Text = txtLocalFolder.Text.Trim
        Catch ex As Exception
        End Try

    End Sub

#Region "Folder operation"
    Private Sub chkSubFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSubFolder.Click

        ' Unchecking sub-folders disables both folder-rule combos and resets them to index 0.
        ' Checking enables them at index 4, so cmbLfrnp does not return to its starting index of
        ' 2.
        If Not chkSubFolder.Checked Then
            DisableActionRuleOfFolder()
        ElseIf chkSubFolder.Checked Then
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

#End Region

    Private Sub btntestftp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btntestftp.Click
        Dim hostname As String = Me.txtHostName.Text
        ' The empty check trims the text, but the host name that is sent is not trimmed.
        If Me.txtHostName.Text.Trim = "" Then
            Call modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.TestConnectionFailedNeedHost, Me)
            Exit Sub

        End If
        If hostname.IndexOf("ftp://") <> -1 Then
            hostname = hostname.Substring((hostname.IndexOf("ftp://") + ("ftp://").Length))
        End If
        Try
            ' The cursor is reset only on the success path or after an FtpException, so any other
            ' exception leaves the wait cursor showing.
            Me.Cursor = Cursors.WaitCursor
            ' Only a True result shows a message. A False result gives no feedback, and only
            ' FtpException is caught here. The mode is the one the profile saves: item 1 of
            ' cmbTransferMode is active.
            If modTestFTPConnection.TestConnection(hostname, txtUserName.Text, txtPassword.Text, txtServerPort.Text, cmbTransferMode.SelectedIndex = 1) Then
                MsgBox("Test Connection succeeded ")
            End If
            Me.Cursor = Cursors.Default
        Catch ex As FtpException
            Me.Cursor = Cursors.Default
            Call modAFMMessages.ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.TestConnectionFailed, ex.Message, Me)
        End Try
    End Sub

    ''' <summary>
    ''' The handler is empty, so every key reaches the login retries box.
    ''' </summary>
    Private Sub txtLoginRetries_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoginRetries.KeyPress

    End Sub
    ''' <summary>
    ''' NoError (0) means the inputs passed. Each other value names the page holding the first
    ''' error, and SetFocusToPanel maps it to a tree caption.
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
    ''' The timeout panel's paint draws no separators.
    ''' </summary>
    Private Sub pnlTimeout_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTimeout.Paint

    End Sub

    ''' <summary>
    ''' Same codes as the new profile wizard: type 1 is automatic (value -1), 2 is a leading offset
    ''' stored as negative seconds, 3 is a trailing offset stored as positive seconds, and -1/-1
    ''' means disabled. Cancel leaves the settings untouched.
    ''' </summary>
    Private Sub btntimezonesetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btntimezonesetting.Click
        ' The dialog opens with the current type and value, so it can show the saved setting.
        Dim frmtimeZoneSetting1 As New frmtimeZoneSetting(objTimeZone.m_iTimeZonetype, objTimeZone.m_itimeZoneValue)
        If frmtimeZoneSetting1.ShowDialog(Me) = DialogResult.OK Then
            If frmtimeZoneSetting1.chkTimeZone.Checked = True Then
                If frmtimeZoneSetting1.optauto.Checked = True Then
                    objTimeZone.m_iTimeZonetype = 1
                    objTimeZone.m_itimeZoneValue = -1
                ElseIf frmtimeZoneSetting1.optmanually.Checked = True Then
                    If frmtimeZoneSetting1.opttzleading.Checked = True Then
                        objTimeZone.m_iTimeZonetype = 2
                        ' The time picker value is passed as text in the form "HH : mm", for
                        ' example "05 : 30".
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
        ' The dialog is disposed after OK and after Cancel alike.
        frmtimeZoneSetting1.Dispose()
    End Sub

    Private Sub chkMDTM_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMDTM.CheckedChanged
        ' The time zone button is usable only while chkMDTM is checked.
        btntimezonesetting.Enabled = chkMDTM.Checked
    End Sub

    ''' <summary>
    ''' Checking fills in the anonymous login unless the user name already is anonymous, so a
    ''' stored anonymous password is kept. Unchecking clears the user name and password.
    ''' </summary>
    Private Sub chkanonymous_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkanonymous.CheckedChanged
        ' Setting the user name to "anonymous" here runs txtUserName_TextChanged, but the box is
        ' already checked, so the two handlers do not loop. Clearing the name when unchecking
        ' leaves the box unchecked.
        If chkanonymous.Checked = True Then
            If String.Compare(txtUserName.Text.Trim.ToLower, "anonymous") <> 0 Then
                txtUserName.Text = "anonymous"
                txtPassword.Text = "AFM@"
            End If
            txtUserName.Enabled = False
            txtPassword.Enabled = False
        Else
            txtUserName.Text = ""
            txtPassword.Text = ""
            txtUserName.Enabled = True
            txtPassword.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A user name of "anonymous" (any case, surrounding spaces ignored) is the anonymous login,
    ''' so the check box follows it, as on Load.
    ''' </summary>
    Private Sub txtUserName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged
        ' Only turns the check box on; editing the name away from "anonymous" never unchecks it.
        If String.Compare(txtUserName.Text.Trim.ToLower, "anonymous") = 0 And chkanonymous.Checked = False Then
            chkanonymous.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The rule is read when the profile is saved (GetProfile); choosing another one needs
    ''' nothing more.
    ''' </summary>
    Private Sub cmbRfnp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRfnp.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Nothing is done when these buttons or Cancel lose the focus.
    ''' </summary>
    Private Sub btntimezonesetting_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btntimezonesetting.LostFocus, cmdRemoteBrowse.LostFocus, cmdIgnoringList.LostFocus, btnIncludeList.LostFocus
    End Sub

    Private Sub cmdCancel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.LostFocus
    End Sub
End Class
End Namespace
