' Drives a dialog that creates or edits a profile of FTP server and folder settings, checks every
' field before saving, and writes the result through ProfileWrite or ProfileModify. The Finish
' handler runs ValidateInputs first, and only then calls GetProfile to copy the controls into a
' udtProfileRec. ValidateInputs also rewrites some text boxes (trimmed host, default port 21,
' cleared or slash-converted folders), so GetProfile must run after it. In edit mode, changing a
' connection field can delete the profile's tasks, cache and backup entries, then rebuild the
' schedule and tree. Key-press handlers limit the numeric boxes to digits.
#Region "Imports"

Imports AutoFTPManager.CP.Windows.Forms
Imports AutoFTPManager.AFMProfileFunctions.modProfile

#End Region

Namespace AutoFTPManager
Partial Friend Class frmEditProfileProperties
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'SUBFOLDER SUPPORT

#End Region

#Region "Form Events"

#Region "Search"
#End Region

#Region "Command Buttons"

    ''' <summary>
    ''' Clears the shared g_bModifyProfile flag, which cmdFinish_Click ANDs into its change test,
    ''' then closes the dialog with a Cancel result.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            g_bModifyProfile = False 'refer desc'
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            ' Any exception is shown in the error-report dialog with its message, stack trace and
            ' source, and Errn is always -1. The exception is not rethrown, so the form stays
            ' open.
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Saves the profile only when validation passes. It may first remove data tied to the old
    ''' profile, then either rewrites the existing record or adds a new one, and closes with OK.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click
        Try

            'getting the profile record number of the profile'
            Dim strProfileArray() As String
            ' The old record name is read in the edit branch below, before anything is deleted.
            ' The cache and backup entries are removed by this name.
            Dim sProfRecordName As String = ""
            Dim udtTemp As udtProfileRec

            ' When validation fails, ValidateInputs has already focused the bad panel and shown a
            ' message, so the handler simply ends and the dialog stays open for correction.
            If ValidateInputs() = ValidateInputEnum.NoError Then
                ' The change check runs only when the tree's selected node sits under the second
                ' root node, Nodes(1). For any other selection the code goes straight to saving.
                If g_oFrmMain.trvProfiles.SelectedNode.Parent Is g_oFrmMain.trvProfiles.Nodes(1) Then
                    ' Set by the change test below. The host box passes through SetHostname before
                    ' comparing, so formatting that SetHostname alters is not counted as a change.
                    ' Compares are binary and case-sensitive: "Host" against "host" counts.
                    ' Password and port are not compared, and the Or/And operators evaluate every
                    ' term.
                    Dim bResult As Boolean

                    'Finding out if any value changed'
                    bResult = ((StrComp(sHostName, SetHostname(txtHostName.Text), CompareMethod.Binary) <> 0) _
                    Or (StrComp(sUserName, txtUserName.Text, CompareMethod.Binary) <> 0) _
                    Or (StrComp(sLocalFolder, txtLocalFolder.Text, CompareMethod.Binary) <> 0) _
                    Or (StrComp(sRemoteFolder, txtRemoteFolder.Text, CompareMethod.Binary) <> 0) _
                    Or (StrComp(sProfileDesc, txtProfileDesc.Text, CompareMethod.Binary) <> 0)) And g_bModifyProfile

                    If bResult Then

                        ' Answering anything but Yes leaves through Exit Sub below, so nothing is
                        ' deleted or saved and the dialog stays open.
                        If (ShowMsgBox(AFM_Message.AFM_Messages.iMsgDelete_Profile_War, Me) = MsgBoxResult.Yes) Then 'delete the profile and its associated tasks'

                            If Not (oThreading Is Nothing) Then
                                ' The conflict test is skipped when oThreading is Nothing. If a
                                ' running task conflicts with this profile, the dialog closes with
                                ' Cancel before any deletion or save.
                                If oThreading.IsConflicting(GetProfileNameForDesc(sProfileDesc)) Then
                                    'Show Error Message'
                                    Call ShowMsgBox(AFM_Message.AFM_Messages.iMsgRunning_Task_Delete_Profile_War, Me)
                                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                                    Me.Close()
                                    Exit Sub
                                End If
                            End If

                            ' The record name is looked up by g_iProfileRecordNumber in the
                            ' current profile list. It must be read before the deletions below,
                            ' and the index has to be inside the array.
                            strProfileArray = GetProfileList()
                            sProfRecordName = strProfileArray(g_iProfileRecordNumber)

                            ' Tasks are removed by the old description held in sProfileDesc, not
                            ' the edited text. The schedule stack, task list and profile tree are
                            ' then rebuilt so they no longer show the removed tasks.
                            DeleteTasksByProfile(sProfileDesc)
                            Call modfnDeleteCache(sProfRecordName)
                            Call modDeleteBackupEntries(sProfRecordName)
                            BuildScheduleStack(gfrm_main.oTimer)
                            Call frmScheduleManager.SharedFillTaskList()
                            g_oFrmMain.ClearTreeView()

                            g_oFrmMain.AddItemsToTreeView()

                        Else

                            Exit Sub

                        End If

                    End If
                End If

                ' Writes the normalized, trimmed host back into the box, because GetProfile reads
                ' the box rather than a variable.
                txtHostName.Text = SetHostname(txtHostName.Text.Trim())
                ' Only the list that matches the chosen mode is kept; the other becomes Nothing.
                ' GetProfile copies both fields, so the saved record carries a single list.
                If (rbIgnore.Checked) Then
                    m_oIncludeList = Nothing
                Else
                    m_oIgnoreList = Nothing
                End If

                ' The mode is chosen by an exact binary compare of the caption with "Edit
                ' profile". CShort throws on record numbers above 32767, and the handler below
                ' reports that, so nothing is written. Both paths store the returned name in
                ' m_sNewProfileName.
                udtTemp = GetProfile()
                'check if the form is for modify or create'
                If StrComp(Text, "Edit profile") = 0 Then
                    m_sNewProfileName = ProfileModify(CShort(g_iProfileRecordNumber), udtTemp)
                Else
                    m_sNewProfileName = ProfileWrite(udtTemp)
                End If
                ' The OK result is set only after ProfileModify or ProfileWrite has returned
                ' without throwing.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdFinish_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a local folder with a new-style dialog that shows a usage hint. The text box
    ''' changes only when the dialog reports success, so cancelling keeps the previous path.
    ''' </summary>
    Private Sub cmdLocalBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLocalBrowse.Click
        Try
            Dim eBrowseFlags As BrowseFlags ' to select from a flags collection
            eBrowseFlags = 0
            ' Must use the new style dialog to display a Shell Tree and allow
            ' creation of new direcories
            eBrowseFlags = eBrowseFlags Or BrowseFlags.NewDialogStyle
            eBrowseFlags = eBrowseFlags Or BrowseFlags.AddUsageHint
            ' Assign the flags to the control
            folderBrowser.BrowseFlags = eBrowseFlags

            If folderBrowser.ShowDialog(Me) Then
                txtLocalFolder.Text = folderBrowser.FolderPath
            End If
        Catch ex As Exception
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdLocalBrowse_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try
    End Sub

#End Region

#End Region

#Region "Private Methods"

#Region "Profile Retrieval"

    ''' <summary>
    ''' Builds a profile record purely from control values plus a few fixed settings. Text fields
    ''' are trimmed except the password. Combo indexes are mapped to stored codes through fixed
    ''' tables.
    ''' </summary>
    Private Function GetProfile() As udtProfileRec
        Try
            Dim udtProfileTemp As udtProfileRec

            udtProfileTemp.m_oIgnoreList = New cIgnoreList
            udtProfileTemp.m_sProfileDesc = txtProfileDesc.Text.Trim
            udtProfileTemp.m_sHostName = txtHostName.Text.Trim
            udtProfileTemp.m_sUserName = txtUserName.Text.Trim
            udtProfileTemp.m_sPassWord = txtPassword.Text
            udtProfileTemp.m_sLocalFolder = CollapseDoubledBackslashes(txtLocalFolder.Text.Trim)
            udtProfileTemp.m_sRemoteFolder = txtRemoteFolder.Text.Trim
            ' Drops one trailing slash unless the path is only "/". Example: "/pub/" becomes
            ' "/pub", "/" stays, and "/pub//" becomes "/pub/" because only one character is
            ' removed.
            If StrComp(Strings.Right(udtProfileTemp.m_sRemoteFolder, 1), "/") = 0 And Len(udtProfileTemp.m_sRemoteFolder) > 1 Then
                udtProfileTemp.m_sRemoteFolder = Strings.Left(udtProfileTemp.m_sRemoteFolder, Len(udtProfileTemp.m_sRemoteFolder) - 1)
            End If


            udtProfileTemp.m_oIgnoreList = m_oIgnoreList
            udtProfileTemp.m_oIncludeList = m_oIncludeList
            ' Val reads leading digits only, so an empty box gives 0. The data timeout goes
            ' through CShort, which throws above 32767. The key filter limits that box to digits,
            ' not length.
            udtProfileTemp.m_iServerPort = CInt(Val(Trim(txtServerPort.Text)))

            udtProfileTemp.m_iOperTimeout = GetSecondsFromTime(dtsertimeout.Text)
            udtProfileTemp.m_iDataTimeout = CShort(Val(Trim(txtDataTimeout.Text)))
            ' The login retry count is fixed at 1 no matter what the form shows.
            udtProfileTemp.m_iLoginRetries = 1
            ' Convert Active checkbox checkstate to a boolean
            If cmbTransferMode.SelectedIndex = 1 Then udtProfileTemp.m_bActive = True Else udtProfileTemp.m_bActive = False

            'Convert Resume Download checkbox checkstate to a boolean'
            If chkResDownload.CheckState = CheckState.Checked Then udtProfileTemp.m_bResumeDownload = True Else udtProfileTemp.m_bResumeDownload = False

            'Convert Resume 'Upload' checkbox checkstate to a boolean'
            If chkResUpload.CheckState = CheckState.Checked Then udtProfileTemp.m_bResumeUpload = True Else udtProfileTemp.m_bResumeUpload = False
            If chkSafeTransfer.CheckState = CheckState.Checked Then udtProfileTemp.m_bSafeTransfer = True Else udtProfileTemp.m_bSafeTransfer = False

            ' Maps the local combo index to the codes 0, 7, 3 and 17. Index -1, or anything above
            ' 3, matches no Case, so the field keeps its default value.
            Select Case cmbLfnp.SelectedIndex
                Case 0
                    udtProfileTemp.m_iLfnp = 0
                Case 1
                    udtProfileTemp.m_iLfnp = 7
                Case 2
                    udtProfileTemp.m_iLfnp = 3
                Case 3
                    udtProfileTemp.m_iLfnp = 17
            End Select

            ' The remote combo uses a different table, 0, 5, 1 and 18. Unmatched indexes again
            ' leave the default.
            Select Case cmbRfnp.SelectedIndex
                Case 0
                    udtProfileTemp.m_iRfnp = 0
                Case 1
                    udtProfileTemp.m_iRfnp = 5
                Case 2
                    udtProfileTemp.m_iRfnp = 1
                Case 3
                    udtProfileTemp.m_iRfnp = 18
            End Select

            'INTODUCED LOCALFOLDERNP'
            udtProfileTemp.m_iRfoldernp = 15
            ' Both folder codes are fixed at 15 and 11 regardless of any control.
            udtProfileTemp.m_iLfoldernp = 11

            'Convert IncludeSubfolder checkbox checkstate to boolean'
            If chkSubFolder.CheckState = CheckState.Checked Then udtProfileTemp.m_bInclSubFol = True Else udtProfileTemp.m_bInclSubFol = False

            ' Remote caching is always off, and the cache expiry is always stored as -1.
            udtProfileTemp.m_bRemoteCache = False

            udtProfileTemp.m_iCacheExpiry = -1

            'Action rule assign Newer time according to profile type
            If opttime.Checked Then
                ' Time rule: the newer codes come from their combos and both size codes are
                ' zeroed, so only this rule's codes are nonzero. The remote combo uses 0, 7, 3, 17
                ' and the local uses 0, 5, 1, 18.
                udtProfileTemp.m_actionrule = 0
                Select Case cmbRfNewer.SelectedIndex
                    Case 0
                        udtProfileTemp.m_iRfNewer = 0
                    Case 1
                        udtProfileTemp.m_iRfNewer = 7
                    Case 2
                        udtProfileTemp.m_iRfNewer = 3
                    Case 3
                        udtProfileTemp.m_iRfNewer = 17
                End Select

                Select Case cmbLfNewer.SelectedIndex
                    Case 0
                        udtProfileTemp.m_iLfNewer = 0
                    Case 1
                        udtProfileTemp.m_iLfNewer = 5
                    Case 2
                        udtProfileTemp.m_iLfNewer = 1
                    Case 3
                        udtProfileTemp.m_iLfNewer = 18
                End Select

                udtProfileTemp.m_irsize = 0
                udtProfileTemp.m_ilsize = 0
            End If

            'Action rule assign Newer time according to profile type
            If optsize.Checked Then
                ' Size rule, mirroring the time branch: size codes come from their combos and both
                ' newer codes are zeroed. If neither option is checked, all four codes and
                ' m_actionrule keep their defaults.
                Select Case Cmbremotesize.SelectedIndex
                    Case 0
                        udtProfileTemp.m_irsize = 0
                    Case 1
                        udtProfileTemp.m_irsize = 7
                    Case 2
                        udtProfileTemp.m_irsize = 3
                    Case 3
                        udtProfileTemp.m_irsize = 17
                End Select

                Select Case Cmblocalsize.SelectedIndex
                    Case 0
                        udtProfileTemp.m_ilsize = 0
                    Case 1
                        udtProfileTemp.m_ilsize = 5
                    Case 2
                        udtProfileTemp.m_ilsize = 1
                    Case 3
                        udtProfileTemp.m_ilsize = 18
                End Select

                udtProfileTemp.m_iLfNewer = 0
                udtProfileTemp.m_iRfNewer = 0

            End If

            'Convert FileSize and Time Radio button to Integer'
            If optsize.Checked Then
                ' optsize is tested first, so it decides the rule value if both options read as
                ' checked.
                udtProfileTemp.m_actionrule = 1
            ElseIf opttime.Checked Then
                udtProfileTemp.m_actionrule = 0
            End If

            ' MDTM
            If chkMDTM.Checked = True Then
                ' With the modification-time option on, a time zone type of 0 is replaced by -1
                ' for both type and value. This is written back into objTimeZone itself, so later
                ' calls also see -1. With the option off, the time zone fields keep their
                ' defaults.
                udtProfileTemp.m_bChangeModificationTimeAfterUpload = True

                ' Check the time zone setting is chosen
                If objTimeZone.m_iTimeZonetype = 0 Then
                    objTimeZone.m_iTimeZonetype = -1
                    objTimeZone.m_itimeZoneValue = -1
                End If

                udtProfileTemp.m_iTimeZonetype = objTimeZone.m_iTimeZonetype
                udtProfileTemp.m_iTimeZoneDifference = objTimeZone.m_itimeZoneValue

            Else
                udtProfileTemp.m_bChangeModificationTimeAfterUpload = False
            End If

            ' Return the calculated UDT
            GetProfile = udtProfileTemp
        Catch ex As Exception
            ' Unlike the other handlers, this one rethrows after reporting. The exception then
            ' reaches cmdFinish_Click, whose own handler reports it too, and no profile is
            ' written.
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "GetProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure. On failure it focuses the
    ''' panel that holds the field, shows a message, and returns that panel's value. Some checks
    ''' change the text boxes as they go.
    ''' </summary>
    Private Function ValidateInputs() As ValidateInputEnum
        Try
            Dim iLabel As Integer
            ' An empty description fails here; a description of only spaces fails at the next
            ' check.
            If txtProfileDesc.Text.Length < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgProfileDesc, Me)
                Return ValidateInputEnum.FTPServer
            End If

            If StrComp(txtProfileDesc.Text.Trim, "") = 0 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgProfileDesc, Me)
                Return ValidateInputEnum.FTPServer
            End If

            ' Duplicates are tested on the trimmed description, so " Site" and "Site" compare as
            ' the same text.
            If IsDuplicateDesc(txtProfileDesc.Text.Trim) Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgDupProd, Me)
                Return ValidateInputEnum.FTPServer
            End If

            ' Rejects a description containing any of / \ < > * ? : | # or a double quote.
            If (txtProfileDesc.Text.IndexOf("/") <> -1) Or (txtProfileDesc.Text.IndexOf("\") <> -1) Or _
            (txtProfileDesc.Text.IndexOf("<") <> -1) Or (txtProfileDesc.Text.IndexOf(">") <> -1) Or _
            (txtProfileDesc.Text.IndexOf("*") <> -1) Or (txtProfileDesc.Text.IndexOf("?") <> -1) Or _
            (txtProfileDesc.Text.IndexOf(":") <> -1) Or (txtProfileDesc.Text.IndexOf("|") <> -1) Or _
            (txtProfileDesc.Text.IndexOf("#") <> -1) Or (txtProfileDesc.Text.IndexOf(ControlChars.Quote) <> -1) Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgProfileDesc, Me)
                Return ValidateInputEnum.FTPServer
            End If

            ' Length is measured before trimming, so spaces count. A 260-character description
            ' fails; 259 passes.
            If txtProfileDesc.Text.Length > 259 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgProfileDesc, Me)
                Return ValidateInputEnum.FTPServer
            End If

            If txtHostName.Text.Length < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgHostName, Me)
                Return ValidateInputEnum.FTPServer
            End If

            If StrComp(txtHostName.Text.Trim, "") = 0 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgHostName, Me)
                Return ValidateInputEnum.FTPServer
            End If

            ' Trimming the box here means every later host check and the saved profile see the
            ' trimmed text.
            txtHostName.Text = txtHostName.Text.Trim

            ' The host set omits / and :, which the description check does reject.
            If (txtHostName.Text.IndexOf("\") <> -1) Or _
            (txtHostName.Text.IndexOf("<") <> -1) Or (txtHostName.Text.IndexOf(">") <> -1) Or _
            (txtHostName.Text.IndexOf("*") <> -1) Or (txtHostName.Text.IndexOf("?") <> -1) Or _
            (txtHostName.Text.IndexOf("|") <> -1) Or _
            (txtHostName.Text.IndexOf("#") <> -1) Or (txtHostName.Text.IndexOf(ControlChars.Quote) <> -1) Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgHostName, Me)
                Return ValidateInputEnum.FTPServer
            End If

            If txtHostName.Text.Length > 259 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgHostName, Me)
                Return ValidateInputEnum.FTPServer
            End If

            ' After the pattern check, the host is split on dots. bNumeric follows the last
            ' non-empty label, because empty labels leave it unchanged.
            If (Not CheckHostNameForRegularExpression(txtHostName.Text.Trim)) Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgHostName, Me)
                Return ValidateInputEnum.FTPServer
            Else
                Dim bNumeric As Boolean = False
                Dim sHostLabels() As String = txtHostName.Text.Split(New [Char]() {"."c})

                For iLabel = 0 To UBound(sHostLabels)
                    If IsNumeric(sHostLabels(iLabel)) Then
                        bNumeric = True
                    ElseIf StrComp(sHostLabels(iLabel), "") = 0 Then
                    Else
                        bNumeric = False
                    End If
                Next

                If bNumeric = True And sHostLabels.Length > 4 Then
                    SetFocusToPanel(ValidateInputEnum.FTPServer)
                    ShowMsgBox(AFM_Message.AFM_Messages.iMsgHostName, Me)
                    Return ValidateInputEnum.FTPServer
                End If
            End If

            ' User name and password are checked without trimming, so a single space passes.
            If Len(txtUserName.Text) < 1 Then
                Call SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgUserName, Me)
                Return ValidateInputEnum.FTPServer
            End If

            If Len(txtPassword.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgPassword, Me)
                Return ValidateInputEnum.FTPServer
            End If

            ' When the port is empty, Yes fills in "21" and validation continues. Any other answer
            ' stops with the server panel focused.
            If Len(txtServerPort.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.FTPServer)
                If ShowMsgBox(AFM_Message.AFM_Messages.iMsgServerPort, Me) = MsgBoxResult.Yes Then
                    txtServerPort.Text = "21"
                Else
                    Return ValidateInputEnum.FTPServer
                End If
            End If

            If Len(txtLocalFolder.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgLocalFolder, Me)
                Return ValidateInputEnum.SynchFolder
            End If

            If StrComp(txtLocalFolder.Text.Trim, "") = 0 Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgLocalFolder, Me)
                Return ValidateInputEnum.SynchFolder
            End If

            ' A path that validatepath rejects is cleared from the box, so the user has to enter
            ' or browse for it again.
            If Not validatepath(txtLocalFolder.Text.Trim) Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgLocalFolder, Me)
                txtLocalFolder.Text = ""
                Return ValidateInputEnum.SynchFolder
            End If

            If Len(txtRemoteFolder.Text) < 1 Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgRemoteOrder, Me)
                Return ValidateInputEnum.SynchFolder
            End If

            If StrComp(txtRemoteFolder.Text.Trim, "") = 0 Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgRemoteOrder, Me)
                Return ValidateInputEnum.SynchFolder
            End If

            ' The remote folder must start with "/" or it is cleared. Backslashes are converted
            ' only after this test, so "\pub" is rejected while "/pub\in" becomes "/pub/in".
            If txtRemoteFolder.Text.StartsWith("/") = False Then
                SetFocusToPanel(ValidateInputEnum.SynchFolder)
                ShowMsgBox(AFM_Message.AFM_Messages.iMsgRemoteOrder, Me)
                txtRemoteFolder.Text = ""
                Return ValidateInputEnum.SynchFolder
            Else
                If txtRemoteFolder.Text.IndexOf("\") <> -1 Then
                    txtRemoteFolder.Text = txtRemoteFolder.Text.Replace("\", "/")
                End If
            End If

            ' NoError is returned only after every check above has passed.
            Return ValidateInputEnum.NoError
        Catch ex As Exception
            ' The exception is reported but not rethrown, and the catch has no Return. The
            ' function therefore yields the enum's zero value.
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "ValidateInputs"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try
    End Function

#Region "Textbox Key press"

    ''' <summary>
    ''' Only the digits 0 to 9 (codes 48 to 57) and Backspace (8) reach the box; every other key is
    ''' marked Handled and swallowed.
    ''' </summary>
    Private Sub txtDataTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDataTimeout.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            If Not ((KeyAscii > 47 And KeyAscii < 58) _
            Or (KeyAscii = 8)) Then KeyAscii = 0

            If KeyAscii = 0 Then eventArgs.Handled = True
        Catch ex As Exception
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtDataTimeout_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same digit and Backspace filter as the data timeout box.
    ''' </summary>
    Private Sub txtSerTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSerTimeout.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            If Not ((KeyAscii > 47 And KeyAscii < 58) Or (KeyAscii = 8)) Then KeyAscii = 0

            If KeyAscii = 0 Then eventArgs.Handled = True
        Catch ex As Exception
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtSerTimeout_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The range test runs before the digit filter, so any key that would push the value past 65535
    ''' is swallowed. Typed text replaces the current selection. Example: with "65" selected in
    ''' "65535", typing "9" gives "9535", which is allowed.
    ''' </summary>
    Private Sub txtServerPort_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtServerPort.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
            ' The typed key replaces the selection at the caret. "6553" followed by "6" at the end
            ' gives 65536, so the key is swallowed. Backspace never raises the value, because Val
            ' stops at the non-digit.
            Dim sNewPort As String = txtServerPort.Text.Remove(txtServerPort.SelectionStart, txtServerPort.SelectionLength).Insert(txtServerPort.SelectionStart, eventArgs.KeyChar)
            If Val(sNewPort) > 65535 Then
                eventArgs.Handled = True
                Exit Sub
            End If
            If Not ((KeyAscii > 47 And KeyAscii < 58) Or (KeyAscii = 8)) Then KeyAscii = 0

            If KeyAscii = 0 Then eventArgs.Handled = True
        Catch ex As Exception
            Dim frmTemp As New frmSendError
            With frmTemp
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "txtServerPort_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmTemp.ShowDialog()
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
