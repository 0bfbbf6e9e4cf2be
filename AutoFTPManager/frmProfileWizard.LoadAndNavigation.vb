' Loads a saved profile into the wizard's controls and drives the wizard's tree navigation, where
' each tree node shows one settings panel. On load, the caption decides the mode. In edit mode,
' FillControls fills every control from ProfileRead. In new-profile mode the controls stay as set
' up. In both modes HideParameters then trims the tree and the first node is selected. Selecting a
' node hides every panel and shows the one named by the node's text. The Show all checkbox,
' Ctrl+N/Ctrl+P and the browse and ignore-list buttons either reshape the tree or open child
' dialogs built from the current control values. Every handler catches its own exceptions and
' shows them in frmSendError instead of letting them escape.
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports ProfileSettings
Imports IxsaZo

Namespace AutoFTPManager
Partial Friend Class frmProfileWizard
    Inherits System.Windows.Forms.Form

#Region " FUNCTIONS FOR FORM"

    ''' <summary>
    ''' Reads the profile numbered iProfileNumber with ProfileRead and copies each field into its
    ''' control. It also keeps the host, user, description and folder values in the s-prefixed form
    ''' fields. Stored codes become combo indexes through fixed if-chains, so any change to a
    ''' combo's item order must be mirrored here. An exception at any step stops the fill part-way,
    ''' leaving the earlier controls filled, and is reported through frmSendError.
    ''' </summary>
    Private Function FillControls(ByVal iProfileNumber As Short)

        Dim i As Integer

        Try
            Dim oProfile As udtProfileRec
            'call function to read the profile data
            oProfile = ProfileRead(iProfileNumber)
            'fill controls with the data
            txtProfileDesc.Text = oProfile.m_sProfileDesc
            Dim aTemp() As String
            ' Only the text before the first "(" is shown and kept. "myhost(abc)" splits into
            ' {"myhost", "abc)"}, UBound is 1, so "myhost" is used. With no "(" the array has one
            ' element and the whole stored name is used.
            aTemp = Split(oProfile.m_sHostName, "(")
            If UBound(aTemp) = 0 Then
                txtHostName.Text = oProfile.m_sHostName
                sHostName = oProfile.m_sHostName
            Else
                txtHostName.Text = aTemp(0)
                sHostName = aTemp(0)
            End If
            ' The s-prefixed fields hold the loaded values alongside the text boxes; the password
            ' goes only into its text box.
            txtUserName.Text = oProfile.m_sUserName
            sUserName = oProfile.m_sUserName
            sProfileDesc = oProfile.m_sProfileDesc
            txtPassword.Text = oProfile.m_sPassWord
            txtLocalFolder.Text = oProfile.m_sLocalFolder
            sLocalFolder = oProfile.m_sLocalFolder
            txtRemoteFolder.Text = oProfile.m_sRemoteFolder
            sRemoteFolder = oProfile.m_sRemoteFolder
            ' Nothing means the profile has no ignore list. Any list object, even one with zero
            ' items, checks rbIgnore and shows its count.
            m_oIgnoreList = oProfile.m_oIgnoreList
            If m_oIgnoreList Is Nothing Then
                txtIgnoringList.Text = "No items in the ignore list"
            Else
                rbIgnore.Checked = True
                ' Str puts a leading space before a non-negative number, so three items show as "
                ' 3 items ignored".
                txtIgnoringList.Text = Str(m_oIgnoreList.Count()) & " items ignored"
            End If

            'MM-806
            m_oIncludeList = oProfile.m_oIncludeList
            ' The include list is handled after the ignore list, so when a profile holds both,
            ' rbInclude is the last radio button checked.
            If m_oIncludeList Is Nothing Then
                txtIncludeList.Text = "No items in the include list"
            Else
                rbInclude.Checked = True
                txtIncludeList.Text = Str(m_oIncludeList.Count()) & " items included"
            End If

            ' If neither radio button is checked at this point, the ignore option becomes the
            ' default.
            If (rbIgnore.Checked = False And rbInclude.Checked = False) Then
                rbIgnore.Checked = True
            End If
            ' The numeric fields reach Text through implicit conversion. The operation timeout
            ' goes through GetMinuteSeconds first, so its box holds that function's text rather
            ' than the raw number.
            txtServerPort.Text = oProfile.m_iServerPort
            dtsertimeout.Text = GetMinuteSeconds(oProfile.m_iOperTimeout)
            txtDataTimeout.Text = oProfile.m_iDataTimeout
            txtLoginRetries.Text = oProfile.m_iLoginRetries

            ' Each boolean flag maps to Checked or Unchecked only; no profile value produces
            ' Indeterminate.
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

            ' Each stored code maps to a fixed combo index. For cmbRfnp: 0→0, 5→1, 6→2, 1→3, 2→4,
            ' and every other value falls to index 5. A stored 6 therefore selects the third item.
            If oProfile.m_iRfnp = 0 Then
                cmbRfnp.SelectedIndex = 0
            ElseIf oProfile.m_iRfnp = 5 Then
                cmbRfnp.SelectedIndex = 1
            ElseIf oProfile.m_iRfnp = 6 Then
                cmbRfnp.SelectedIndex = 2
            ElseIf oProfile.m_iRfnp = 1 Then
                cmbRfnp.SelectedIndex = 3
            ElseIf oProfile.m_iRfnp = 2 Then
                cmbRfnp.SelectedIndex = 4
            Else
                cmbRfnp.SelectedIndex = 5
            End If
            ' This chain has no final Else, so a code other than 0, 7, 8, 3, 4 or 17 leaves
            ' cmbLfnp's selection as it was before the call.
            If oProfile.m_iLfnp = 0 Then
                cmbLfnp.SelectedIndex = 0
            ElseIf oProfile.m_iLfnp = 7 Then
                cmbLfnp.SelectedIndex = 1
            ElseIf oProfile.m_iLfnp = 8 Then
                cmbLfnp.SelectedIndex = 2
            ElseIf oProfile.m_iLfnp = 3 Then
                cmbLfnp.SelectedIndex = 3
            ElseIf oProfile.m_iLfnp = 4 Then
                cmbLfnp.SelectedIndex = 4
            ElseIf oProfile.m_iLfnp = 17 Then
                cmbLfnp.SelectedIndex = 5
            End If
            ' Folder codes 0, 9, 10 and 11 select indexes 0 to 3 in that order; any other value
            ' selects index 4.
            If oProfile.m_iLfoldernp = 0 Then
                cmbLfrnp.SelectedIndex = 0
            ElseIf oProfile.m_iLfoldernp = 9 Then
                cmbLfrnp.SelectedIndex = 1
            ElseIf oProfile.m_iLfoldernp = 10 Then
                cmbLfrnp.SelectedIndex = 2
            ElseIf oProfile.m_iLfoldernp = 11 Then
                cmbLfrnp.SelectedIndex = 3
            Else
                cmbLfrnp.SelectedIndex = 4
            End If
            ' Same pattern for the remote folder combo with codes 0, 13, 14 and 15; any other
            ' value selects index 4.
            If oProfile.m_iRfoldernp = 0 Then
                cmbRfrnp.SelectedIndex = 0
            ElseIf oProfile.m_iRfoldernp = 13 Then
                cmbRfrnp.SelectedIndex = 1
            ElseIf oProfile.m_iRfoldernp = 14 Then
                cmbRfrnp.SelectedIndex = 2
            ElseIf oProfile.m_iRfoldernp = 15 Then
                cmbRfrnp.SelectedIndex = 3
            Else
                cmbRfrnp.SelectedIndex = 4
            End If
            ' Active mode is loaded from the profile here, but frmProfileWizard_Load may later
            ' clear and disable it depending on the proxy type.
            chkActiveMode.Checked = oProfile.m_bActive
            If oProfile.m_bInclSubFol = True Then
                chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkSubFolder.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            ' The cache-expire controls are cleared and disabled whatever the profile holds, so no
            ' stored value reaches them.
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            txtCacheExpire.Text = ""
            txtCacheExpire.Enabled = False

            ' Positions do not follow code order. Index 5 is reached only by code 18, and index 4
            ' by any unlisted code, so 1 gives index 3 while 2 or 99 give index 4.
            If oProfile.m_iLfNewer = 0 Then
                cmbLfNewer.SelectedIndex = 0
            ElseIf oProfile.m_iLfNewer = 5 Then
                cmbLfNewer.SelectedIndex = 1
            ElseIf oProfile.m_iLfNewer = 6 Then
                cmbLfNewer.SelectedIndex = 2
            ElseIf oProfile.m_iLfNewer = 1 Then
                cmbLfNewer.SelectedIndex = 3
            ElseIf oProfile.m_iLfNewer = 18 Then
                cmbLfNewer.SelectedIndex = 5
            Else
                cmbLfNewer.SelectedIndex = 4
            End If
            ' As with cmbLfnp, only the listed codes change cmbRfNewer; any other value leaves its
            ' selection untouched.
            If oProfile.m_iRfNewer = 0 Then
                cmbRfNewer.SelectedIndex = 0
            ElseIf oProfile.m_iRfNewer = 7 Then
                cmbRfNewer.SelectedIndex = 1
            ElseIf oProfile.m_iRfNewer = 8 Then
                cmbRfNewer.SelectedIndex = 2
            ElseIf oProfile.m_iRfNewer = 3 Then
                cmbRfNewer.SelectedIndex = 3
            ElseIf oProfile.m_iRfNewer = 4 Then
                cmbRfNewer.SelectedIndex = 4
            ElseIf oProfile.m_iRfNewer = 17 Then
                cmbRfNewer.SelectedIndex = 5
            End If


            ' Same mapping as cmbLfNewer, including code 18 to index 5 and unlisted codes to index
            ' 4.
            If oProfile.m_ilsize = 0 Then
                Cmblocalsize.SelectedIndex = 0
            ElseIf oProfile.m_ilsize = 5 Then
                Cmblocalsize.SelectedIndex = 1
            ElseIf oProfile.m_ilsize = 6 Then
                Cmblocalsize.SelectedIndex = 2
            ElseIf oProfile.m_ilsize = 1 Then
                Cmblocalsize.SelectedIndex = 3
            ElseIf oProfile.m_ilsize = 18 Then
                Cmblocalsize.SelectedIndex = 5
            Else
                Cmblocalsize.SelectedIndex = 4
            End If
            ' Same mapping as cmbRfNewer; unlisted codes leave Cmbremotesize unchanged.
            If oProfile.m_irsize = 0 Then
                Cmbremotesize.SelectedIndex = 0
            ElseIf oProfile.m_irsize = 7 Then
                Cmbremotesize.SelectedIndex = 1
            ElseIf oProfile.m_irsize = 8 Then
                Cmbremotesize.SelectedIndex = 2
            ElseIf oProfile.m_irsize = 3 Then
                Cmbremotesize.SelectedIndex = 3
            ElseIf oProfile.m_irsize = 4 Then
                Cmbremotesize.SelectedIndex = 4
            ElseIf oProfile.m_irsize = 17 Then
                Cmbremotesize.SelectedIndex = 5
            End If

            ' The action rule picks which comparison is active. With 1, the size combos are
            ' enabled, optsize is checked and the newer-than combos are disabled. With 0, the
            ' reverse happens and opttime is checked. Any other value changes none of these six
            ' controls.
            If oProfile.m_actionrule = 1 Then
                Cmbremotesize.Enabled = True
                Cmblocalsize.Enabled = True
                cmbLfNewer.Enabled = False
                cmbRfNewer.Enabled = False
                optsize.Checked = True
                opttime.Checked = False
            Else
                If oProfile.m_actionrule = 0 Then
                    Cmbremotesize.Enabled = False
                    Cmblocalsize.Enabled = False
                    cmbLfNewer.Enabled = True
                    cmbRfNewer.Enabled = True
                    optsize.Checked = False
                    opttime.Checked = True
                End If
            End If
            chkChangeModTime.Checked = oProfile.m_bChangeModificationTimeAfterUpload
        Catch ex As Exception
            ' Every handler in this form reports a caught exception the same way: a modal
            ' frmSendError filled with the form and routine names, the message, stack trace and
            ' source, with Errn fixed at -1. The handler then returns normally.
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "FillControls"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Function

#End Region

#Region " EVENTS FOR FORM"

    'UPGRADE_WARNING: Event frmProfileWizard.Load may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frmProfileWizard_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim sPass As String
        Try
            Call SetHelpString(Me, "ChangingProfileProperties.htm")
            InitUI()
            ' The caption set before the form loads decides the mode. "Modify Profile" becomes an
            ' edit of record g_iProfileRecordNumber, and any other caption starts a new profile.
            ' Either way, the choice is recorded in g_bModifyProfile and the caption is replaced.
            If Me.Text = "Modify Profile" Then
                Me.Text = "Edit profile"
                g_bModifyProfile = True
                ' Setting Checked raises CheckStateChanged when the state actually changes. That
                ' runs ShowAllParameters or HideParameters, which adds or removes tree nodes
                ' before the tree is expanded.
                chkShowAll.Checked = True
                Call FillControls(g_iProfileRecordNumber)
                ' m_bShowTimeMessage is turned on only for edits; a new profile leaves it as it
                ' was.
                m_bShowTimeMessage = True
            Else
                chkShowAll.Checked = False
                Me.Text = "New profile"
                g_bModifyProfile = False
            End If
            trvProfile.ExpandAll()
            ' Selecting the first child of the first root raises AfterSelect, which shows that
            ' child's panel and sets lblNote.
            trvProfile.SelectedNode = trvProfile.Nodes(0).Nodes(0)
            ' HideParameters runs in both modes. It removes the node at position 1 under the first
            ' root and two nodes at position 1 under the second, and reports through its own catch
            ' if the tree lacks them.
            HideParameters()
            oConnectionDetails = GetRegConnDetails()
            ' Only the dial-up and no-proxy types from GetRegConnDetails allow active mode. Every
            ' other proxy type forces the checkbox off and disables it, overriding the value
            ' FillControls loaded.
            If oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Or oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then
                chkActiveMode.Enabled = True
            Else
                chkActiveMode.Checked = False
                chkActiveMode.Enabled = False
            End If
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "frmProfileWizard_Load"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    'UPGRADE_WARNING: Event trvProfile.AfterSelect may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub trvProfile_AfterSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles trvProfile.AfterSelect
        'find out which tree node is clicked by the user

        Try
            ' Before each panel switch, a non-empty host name is trimmed and passed through
            ' SetHostname, so changing nodes rewrites txtHostName with that function's result.
            If txtHostName.Text.Trim.Length > 0 Then
                txtHostName.Text = SetHostname(txtHostName.Text.Trim)
            End If
            ' All panels are hidden first, so that after the switch exactly one panel is visible,
            ' or none for an unlisted node.
            HideAllPanels()
            Dim sSelNode As String = eventArgs.Node.Text
            ' Panels are chosen by the node's display text. These strings must match the node
            ' captions exactly, including those added by ShowAllParameters, and a node matching no
            ' case leaves every panel hidden.
            Select Case sSelNode
                Case "FTP Server"
                    pnlFTPServer.Visible = True
                    ' Panels that show the host name apply SetBackHostname to the value
                    ' SetHostname produced just above.
                    txtHostName.Text = SetBackHostname(txtHostName.Text.Trim)
                    lblNote.Text = "Enter the FTP server details."
                Case "Timeout/Login retries"
                    pnlTimeout.Visible = True
                    lblNote.Text = "Specify the timeout periods and login retry count."

                Case "Synchronize Folders"
                    pnlFolders.Visible = True
                    lblNote.Text = "Specify the folders to synchronize."
                Case "Action rules"
                    pnlAction.Visible = True
                    lblNote.Text = "Specify various actions to be taken during synchronization. (Optional)"
                Case "Advance options"
                    pnlAdvanceOptions.Visible = True
                    lblNote.Text = "Select or deselect advance options. (Optional)"
                ' The parent nodes reuse a child's panel: Host specifications shows the server
                ' panel and Folder specifications shows the folders panel, each with a generic
                ' note.
                Case "Host specifications"
                    pnlFTPServer.Visible = True
                    txtHostName.Text = SetBackHostname(txtHostName.Text.Trim)
                    lblNote.Text = "Select one of the subitems."
                Case "Folder specifications"
                    pnlFolders.Visible = True
                    lblNote.Text = "Select one of the subitems."
            End Select
            Exit Sub
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "trvProfile_AfterSelect"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Hides all five settings panels; trvProfile_AfterSelect relies on this to reset visibility
    ''' before showing one.
    ''' </summary>
    Private Sub HideAllPanels()
        Try
            pnlFTPServer.Visible = False
            pnlAction.Visible = False
            pnlAdvanceOptions.Visible = False
            pnlTimeout.Visible = False
            pnlFolders.Visible = False
            Exit Sub
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "HideAllPanels"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    'UPGRADE_WARNING: Event trvProfile.MouseMove may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub trvProfile_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles trvProfile.MouseMove
        'change cursor type depending on the hovering position
        Dim tvNode As New TreeNode
        Try
            ' GetNodeAt returns Nothing over empty space in the tree, so the hand cursor appears
            ' only while hovering over a node.
            tvNode = trvProfile.GetNodeAt(eventArgs.X, eventArgs.Y)

            If Not tvNode Is Nothing Then
                trvProfile.Cursor = Cursors.Hand
            Else
                trvProfile.Cursor = Cursors.Arrow
            End If
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "trvProfile_MouseMove"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    'UPGRADE_WARNING: Event chkShowAll.CheckStateChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub chkShowAll_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowAll.CheckStateChanged
        Try
            ' An Indeterminate state matches neither branch and leaves the tree unchanged.
            If chkShowAll.CheckState = System.Windows.Forms.CheckState.Checked Then  'if it is not check simply hide the parameters , on 13-9-2006
                Call ShowAllParameters()
            Else
                If chkShowAll.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    Call HideParameters()
                End If
            End If
            Exit Sub
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "chkShowAll_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the optional nodes, expecting each at position 1 under its root. The second root's
    ''' node at position 1 is removed twice because the first removal shifts the next child down.
    ''' With children [x, Action rules, Advance options], the first call removes Action rules and
    ''' the second removes Advance options, which has moved to position 1. The nodes must be present
    ''' when this runs.
    ''' </summary>
    Private Sub HideParameters()
        Try
            trvProfile.Nodes.Remove(trvProfile.Nodes(0).Nodes(1))
            trvProfile.Nodes.Remove(trvProfile.Nodes(1).Nodes(1))
            trvProfile.Nodes.Remove(trvProfile.Nodes(1).Nodes(1))
            ' Selection is reset to the first child of the first root because a removed node may
            ' have been selected. This raises AfterSelect and shows that panel.
            trvProfile.SelectedNode = trvProfile.Nodes(0).Nodes(0)
            Exit Sub
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "HideParamaters"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three optional nodes to the end of their roots, with image index 3 normally and
    ''' 2 when selected. Their captions must match the Select Case strings in
    ''' trvProfile_AfterSelect. Because HideParameters expects them at position 1, each root must
    ''' hold exactly one other child when this runs.
    ''' </summary>
    Private Sub ShowAllParameters()
        Try
            Dim tvNode As New TreeNode
            tvNode = trvProfile.Nodes(0).Nodes.Add("Timeout/Login retries")
            tvNode.ImageIndex = 3
            tvNode.SelectedImageIndex = 2
            tvNode = trvProfile.Nodes(1).Nodes.Add("Action rules")
            tvNode.ImageIndex = 3
            tvNode.SelectedImageIndex = 2
            tvNode = trvProfile.Nodes(1).Nodes.Add("Advance options")
            tvNode.ImageIndex = 3
            tvNode.SelectedImageIndex = 2
            Exit Sub
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "ShowAllParamaters"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    'UPGRADE_WARNING: Event cmdRemoteBrowse.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub cmdRemoteBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoteBrowse.Click
        Try
            Dim frmRemote As frmRemoteFolder
            ' The four connection fields are checked in this order, and only the first empty one
            ' is reported before returning. Val later turns the port text into a number, so "21x"
            ' gives 21 and "abc" gives 0.
            If txtHostName.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.afmError_NO_HOSTNAME, Me)
                Exit Sub
            End If
            If txtUserName.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.afmError_NO_USERNAME, Me)
                Exit Sub
            End If
            If txtPassword.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.afmError_NO_PASSWORD, Me)
                Exit Sub
            End If
            If txtServerPort.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.afmError_NO_SERVERPORT, Me)
                Exit Sub
            End If
            oConnectionDetails = GetRegConnDetails()
            ' Arguments differ by proxy type. No proxy passes an empty proxy name with a fixed
            ' proxy port. SOCK4 and SOCK4A pass the proxy name and port without authentication,
            ' and SOCK5 adds the authentication settings. Only dial-up also passes the active-mode
            ' checkbox and the auto-dial settings; every other type passes False for active mode.
            If oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then
                frmRemote = New frmRemoteFolder(txtHostName.Text.Trim, txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", Val(txtServerPort.Text), 1080, False, vbNullString, vbNullString, False, False, vbNullString)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then
                frmRemote = New frmRemoteFolder(txtHostName.Text.Trim, txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, False, vbNullString, vbNullString, False, False, vbNullString)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then
                frmRemote = New frmRemoteFolder(txtHostName.Text.Trim, txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4A, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, False, vbNullString, vbNullString, False, False, vbNullString)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                frmRemote = New frmRemoteFolder(txtHostName.Text.Trim, txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK5, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, False, False, vbNullString)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                frmRemote = New frmRemoteFolder(txtHostName.Text.Trim, txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_DIALUP, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, chkActiveMode.Checked, oConnectionDetails.m_bAutoDialUp, oConnectionDetails.m_sDialUpConnectionName)
            End If
            ' Only an OK result copies the chosen folder back into txtRemoteFolder. Dispose
            ' follows because a form shown with ShowDialog is not disposed when it closes.
            If frmRemote.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                txtRemoteFolder.Text = frmRemote.m_sProfileRemoteFolder
            End If
            frmRemote.Dispose()
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdRemoteBrowse_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    'UPGRADE_WARNING: Event frmProfileWizard.KeyDown may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frmProfileWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'when the user press Ctrl + P to move to the previous tree node 
        'or Ctrl + N to move to the  next node
        Try
            ' Ctrl+N moves forward in depth-first order: into the first child, else to the next
            ' sibling, else to the first child of the parent's next sibling. With roots A[a1, a2]
            ' and B[b1], Ctrl+N on a2 finds no child and no next sibling, so it moves to b1.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.N And eventArgs.Control Then
                If trvProfile.SelectedNode.GetNodeCount(False) > 0 Then
                    trvProfile.SelectedNode = trvProfile.SelectedNode.Nodes(0)
                Else
                    If Not trvProfile.SelectedNode.NextNode Is Nothing Then
                        trvProfile.SelectedNode = trvProfile.SelectedNode.NextNode
                    Else  'FIXED BUG NO. 80
                        If Not trvProfile.SelectedNode.Parent.NextNode Is Nothing Then
                            trvProfile.SelectedNode = trvProfile.SelectedNode.Parent.NextNode.Nodes(0)
                        End If
                    End If
                End If
            End If
            ' Ctrl+P from the first child of a parent jumps to the last child of the parent's
            ' previous sibling, or stays put when there is none. On b1 in the tree above, it
            ' selects a2.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.P And eventArgs.Control Then
                If Not trvProfile.SelectedNode.Parent Is Nothing Then
                    If trvProfile.SelectedNode.Parent.Nodes(0) Is trvProfile.SelectedNode Then
                        If Not trvProfile.SelectedNode.Parent.PrevNode Is Nothing Then
                            trvProfile.SelectedNode = trvProfile.SelectedNode.Parent.PrevNode.Nodes(trvProfile.SelectedNode.Parent.PrevNode.GetNodeCount(False) - 1)
                        End If
                        Exit Sub
                    End If
                End If
                ' Otherwise the previous sibling's last child is chosen when that sibling has
                ' children, else the sibling itself. With no previous sibling, the parent is
                ' selected.
                If Not trvProfile.SelectedNode.PrevNode Is Nothing Then
                    If trvProfile.SelectedNode.PrevNode.GetNodeCount(False) > 0 Then
                        trvProfile.SelectedNode = trvProfile.SelectedNode.PrevNode.Nodes(trvProfile.SelectedNode.PrevNode.GetNodeCount(False) - 1)
                    Else
                        trvProfile.SelectedNode = trvProfile.SelectedNode.PrevNode
                    End If
                Else
                    If Not trvProfile.SelectedNode.Parent Is Nothing Then
                        trvProfile.SelectedNode = trvProfile.SelectedNode.Parent
                    End If
                End If
            End If
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "frmProfileWizard_KeyDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

    'UPGRADE_WARNING: Event cmdIgnoringList.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub cmdIgnoringList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIgnoringList.Click
        Try

            Dim oIgnoreConnection As udtIgnoreConnectionParams
            Dim frmIgnoreList As frmIgnore

            ' The ignore-list dialog opens only when ValidateInputs reports NoError; any other
            ' result returns without touching the list.
            If ValidateInputs() <> ValidateInputEnum.NoError Then
                Exit Sub
            End If
            oConnectionDetails = GetRegConnDetails()

            ' The parameters combine the current text box values, which may not be saved yet, with
            ' the proxy and dial-up settings from GetRegConnDetails. The dialog therefore works
            ' with what the user has typed rather than with the stored profile.
            oIgnoreConnection.m_sProfileName = m_sProfileName
            oIgnoreConnection.m_sHostName = txtHostName.Text
            oIgnoreConnection.m_sUserName = txtUserName.Text
            oIgnoreConnection.m_sPassWord = txtPassword.Text
            oIgnoreConnection.m_iProxyType = oConnectionDetails.m_iProxyType
            oIgnoreConnection.m_sProxyName = oConnectionDetails.m_sProxyName
            oIgnoreConnection.m_iProxyPort = oConnectionDetails.m_iProxyPort
            oIgnoreConnection.m_bUseAunthentication = oConnectionDetails.m_bUseAunthentication
            oIgnoreConnection.m_sLoginName = oConnectionDetails.m_sLoginName
            oIgnoreConnection.m_sLoginPassWord = oConnectionDetails.m_sLoginPassWord
            oIgnoreConnection.m_sDialUpConnectionName = oConnectionDetails.m_sDialUpConnectionName
            oIgnoreConnection.m_bAutoDialUp = oConnectionDetails.m_bAutoDialUp
            oIgnoreConnection.m_sLocalFolder = txtLocalFolder.Text
            oIgnoreConnection.m_sRemoteFolder = txtRemoteFolder.Text
            oIgnoreConnection.m_bInclSubFol = chkSubFolder.Checked
            oIgnoreConnection.m_bActive = chkActiveMode.Checked
            oIgnoreConnection.m_iServerPort = Val(txtServerPort.Text)

            frmIgnoreList = New frmIgnore(oIgnoreConnection)
            ' The dialog starts from the current list, which is Nothing for a profile without one.
            ' On OK the form takes whatever list the dialog holds and refreshes the count; Cancel
            ' keeps the previous list and text.
            frmIgnoreList.m_oIgnoreList = m_oIgnoreList
            If (frmIgnoreList.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
                m_oIgnoreList = frmIgnoreList.m_oIgnoreList
                txtIgnoringList.Text = Str(m_oIgnoreList.Count()) & " items ignored"
            End If
            ' Disposed after its result is read, as with the remote folder dialog.
            frmIgnoreList.Dispose()
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdIgnoringList_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Sub

#End Region

End Class
End Namespace
