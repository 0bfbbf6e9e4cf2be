' Loads a stored profile into the profile editor's controls, sets the form up on load, and moves
' between the settings pages through a tree view. On load, the caption decides between edit mode
' and new mode. In edit mode, FillControls reads the record numbered g_iProfileRecordNumber and
' copies its values into the controls and into form-level fields such as sHostName, sLocalFolder,
' sRemoteFolder, m_oIgnoreList and m_oIncludeList. Selecting a tree node hides the panels and
' shows the one that matches the node text. The show-all check box adds or removes three child
' nodes, and Ctrl+N and Ctrl+P step through the nodes. Each method catches its own exceptions and
' reports them in a frmSendError dialog instead of passing them on.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports AutoFTPManager.AFMProfileFunctions
Namespace AutoFTPManager
Partial Friend Class frmEditProfileProperties
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fills the controls from the profile with the given number. No value is ever assigned to the
    ''' return value, so callers rely only on the side effects on controls and fields. If the
    ''' remote-folder lookup rethrows, the outer catch reports the error, and every control after
    ''' that point keeps its previous state.
    ''' </summary>
    Private Function FillControls(ByVal iProfileNumber As Short) As Object

        Try


            ' Every value below comes from this one record, so the order of the later steps does
            ' not matter for reading, only for which controls get filled before a failure.
            Dim objProfile As modProfile.udtProfileRec = modProfile.ProfileRead(iProfileNumber)

            Dim sHostParts() As String

            Dim iCount As Integer

            txtProfileDesc.Text = objProfile.m_sProfileDesc

            ' Only the text before the first "(" is kept as the host. For example, "host(x)"
            ' splits into {"host", "x)"}, whose upper bound is 1, so "host" is used. A name with
            ' no "(" gives a single element and is used whole.
            sHostParts = Split(objProfile.m_sHostName, "(")

            If UBound(sHostParts) = 0 Then

                txtHostName.Text = objProfile.m_sHostName

                sHostName = objProfile.m_sHostName

            Else

                txtHostName.Text = sHostParts(0)

                sHostName = sHostParts(0)
            End If


            txtUserName.Text = objProfile.m_sUserName

            sUserName = objProfile.m_sUserName

            sProfileDesc = objProfile.m_sProfileDesc

            txtPassword.Text = objProfile.m_sPassWord

            ' A profile with no local folder opens on the user's Documents folder. sLocalFolder
            ' then holds that default, not the empty stored value.
            If objProfile.m_sLocalFolder = "" Then

                txtLocalFolder.Text = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            Else

                txtLocalFolder.Text = objProfile.m_sLocalFolder

            End If
            sLocalFolder = txtLocalFolder.Text.Trim


            ' When no remote folder is stored, the code logs in with the profile's own settings
            ' and uses the server's current directory as the starting folder.
            If objProfile.m_sRemoteFolder = "" Then

                Try

                    objFTP = AutoFTPManager.AFMGetRemoteDirectory.modConnectForProfile.ConnectToFTPServer(objProfile)

                    txtRemoteFolder.Text = objFTP.GetFTPCurrentDirectory

                    If Not objFTP Is Nothing Then

                        objFTP.FTPClose()

                    End If

                Catch FtpExc As FtpException

                    ' An FTP failure does not stop the load: the remote folder falls back to the
                    ' root "/", and the connection is dropped if one was made.
                    txtRemoteFolder.Text = "/"

                    If Not objFTP Is Nothing Then

                        objFTP.FTPDisconnect()

                    End If

                Catch OtherExc As Exception

                    ' Any other error drops the connection and is rethrown to the outer handler,
                    ' so the rest of FillControls is skipped.
                    If Not objFTP Is Nothing Then

                        objFTP.FTPDisconnect()

                    End If

                    Throw

                End Try

            Else

                txtRemoteFolder.Text = objProfile.m_sRemoteFolder

            End If
            sRemoteFolder = txtRemoteFolder.Text.Trim

            ' A list that is Nothing and a list with zero items both show the same text. However,
            ' only a non-Nothing list, even an empty one, checks its radio button.
            m_oIgnoreList = objProfile.m_oIgnoreList

            If m_oIgnoreList Is Nothing Then


                txtIgnoringList.Text = "No items in the ignore list"

            Else

                rbIgnore.Checked = True

                If m_oIgnoreList.Count = 0 Then

                    txtIgnoringList.Text = "No items in the ignore list"

                ElseIf m_oIgnoreList.Count = 1 Then

                    ' Str puts a leading space before positive numbers, so a count of 3 produces "
                    ' 3 items included".
                    txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " item included"

                Else

                    txtIgnoringList.Text = Str(m_oIgnoreList.Count) & " items included"

                End If

            End If

            m_oIncludeList = objProfile.m_oIncludeList

            If m_oIncludeList Is Nothing Then


                txtIncludeList.Text = "No items in the include list"

            Else

                ' This runs after the ignore-list step, so when the profile holds both lists,
                ' rbInclude is the last button to be checked.
                rbInclude.Checked = True

                If m_oIncludeList.Count = 0 Then

                    txtIncludeList.Text = "No items in the include list"

                ElseIf m_oIncludeList.Count = 1 Then

                    txtIncludeList.Text = Str(m_oIncludeList.Count) & " item included"

                Else

                    txtIncludeList.Text = Str(m_oIncludeList.Count) & " items included"

                End If

            End If


            ' When the profile holds neither list, the ignore mode is the default. The block that
            ' follows then enables only the button that matches the checked mode.
            If rbIgnore.Checked = False And rbInclude.Checked = False Then

                rbIgnore.Checked = True

            End If

            If rbIgnore.Checked = True Then


                cmdIgnoringList.Enabled = True

                btnIncludeList.Enabled = False

            ElseIf rbInclude.Checked = True Then

                cmdIgnoringList.Enabled = False

                btnIncludeList.Enabled = True

            End If

            ' Option Strict Off lets these numeric fields be assigned straight to Text. The
            ' conversion to a string is implicit.
            txtServerPort.Text = objProfile.m_iServerPort
            ' The string that GetMinuteSeconds builds from the operation timeout must parse as a
            ' date. If it does not, Date.Parse throws and the outer handler skips the remaining
            ' controls.
            dtsertimeout.Value = Date.Parse(GetMinuteSeconds(objProfile.m_iOperTimeout))
            txtDataTimeout.Text = objProfile.m_iDataTimeout
            txtLoginRetries.Text = objProfile.m_iLoginRetries


            If objProfile.m_bResumeDownload = True Then

                chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked

            Else

                chkResDownload.CheckState = System.Windows.Forms.CheckState.Unchecked

            End If

            If objProfile.m_bResumeUpload = True Then

                chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked

            Else

                chkResUpload.CheckState = System.Windows.Forms.CheckState.Unchecked

            End If

            If objProfile.m_bSafeTransfer = True Then

                chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked

            Else

                chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Unchecked

            End If

            ' Stored codes map to list positions as 0→0, 5→1, 1→2, and any other value→3.
            If objProfile.m_iRfnp = 0 Then

                cmbRfnp.SelectedIndex = 0

            ElseIf objProfile.m_iRfnp = 5 Then

                cmbRfnp.SelectedIndex = 1

            ElseIf objProfile.m_iRfnp = 1 Then

                cmbRfnp.SelectedIndex = 2

            Else

                cmbRfnp.SelectedIndex = 3

            End If

            ' This set of codes is 0→0, 7→1, 3→2, 17→3. A code outside these four leaves the
            ' combo's current selection unchanged, unlike the block above.
            If objProfile.m_iLfnp = 0 Then

                cmbLfnp.SelectedIndex = 0

            ElseIf objProfile.m_iLfnp = 7 Then

                cmbLfnp.SelectedIndex = 1

            ElseIf objProfile.m_iLfnp = 3 Then

                cmbLfnp.SelectedIndex = 2

            ElseIf objProfile.m_iLfnp = 17 Then

                cmbLfnp.SelectedIndex = 3

            End If

            ' These two combos always start at their first entry, whatever the profile holds.
            cmbRfrnp.SelectedIndex = 0
            cmbLfrnp.SelectedIndex = 0

            ' The transfer mode chosen here may be overridden by the form's Load handler. That
            ' handler runs its proxy check after FillControls and forces index 0 for proxy types
            ' other than dial-up and no-socket.
            If objProfile.m_bActive Then

                cmbTransferMode.SelectedIndex = 1

            Else

                cmbTransferMode.SelectedIndex = 0

            End If

            If objProfile.m_bInclSubFol Then

                chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked

            Else

                chkSubFolder.CheckState = System.Windows.Forms.CheckState.Unchecked

            End If

            ' The cache-expiry option is always cleared and disabled here. No profile value is
            ' read for it.
            chkCacheExpire.Checked = False
            chkCacheExpire.Enabled = False
            txtCacheExpire.Text = ""
            txtCacheExpire.Enabled = False


            ' This combo uses the 0/5/1/other mapping from cmbRfnp, giving positions 0, 1, 2 and
            ' 3.
            If objProfile.m_iLfNewer = 0 Then

                cmbLfNewer.SelectedIndex = 0

            ElseIf objProfile.m_iLfNewer = 5 Then

                cmbLfNewer.SelectedIndex = 1

            ElseIf objProfile.m_iLfNewer = 1 Then

                cmbLfNewer.SelectedIndex = 2

            Else

                cmbLfNewer.SelectedIndex = 3

            End If

            ' This combo uses the 0/7/3/17 mapping from cmbLfnp. Unknown codes leave the selection
            ' unchanged.
            If objProfile.m_iRfNewer = 0 Then

                cmbRfNewer.SelectedIndex = 0

            ElseIf objProfile.m_iRfNewer = 7 Then

                cmbRfNewer.SelectedIndex = 1

            ElseIf objProfile.m_iRfNewer = 3 Then

                cmbRfNewer.SelectedIndex = 2

            ElseIf objProfile.m_iRfNewer = 17 Then

                cmbRfNewer.SelectedIndex = 3

            End If

            ' Same 0/5/1/other mapping as cmbLfNewer.
            If objProfile.m_ilsize = 0 Then

                Cmblocalsize.SelectedIndex = 0

            ElseIf objProfile.m_ilsize = 5 Then

                Cmblocalsize.SelectedIndex = 1

            ElseIf objProfile.m_ilsize = 1 Then

                Cmblocalsize.SelectedIndex = 2

            Else

                Cmblocalsize.SelectedIndex = 3

            End If

            ' Same 0/7/3/17 mapping as cmbRfNewer. Any other code keeps the current selection.
            If objProfile.m_irsize = 0 Then

                Cmbremotesize.SelectedIndex = 0

            ElseIf objProfile.m_irsize = 7 Then

                Cmbremotesize.SelectedIndex = 1

            ElseIf objProfile.m_irsize = 3 Then

                Cmbremotesize.SelectedIndex = 2

            ElseIf objProfile.m_irsize = 17 Then

                Cmbremotesize.SelectedIndex = 3

            End If

            ' Rule 1 enables the size combos and disables the time combos, and rule 0 does the
            ' reverse. Any other value leaves both the enabled states and the option buttons as
            ' they were.
            If objProfile.m_actionrule = 1 Then


                Cmbremotesize.Enabled = True
                Cmblocalsize.Enabled = True

                cmbLfNewer.Enabled = False
                cmbRfNewer.Enabled = False


                optsize.Checked = True

                opttime.Checked = False

            ElseIf objProfile.m_actionrule = 0 Then


                Cmbremotesize.Enabled = False
                Cmblocalsize.Enabled = False

                cmbLfNewer.Enabled = True
                cmbRfNewer.Enabled = True

                optsize.Checked = False

                opttime.Checked = True

            End If

            chkMDTM.Checked = objProfile.m_bChangeModificationTimeAfterUpload

            If objProfile.m_iTimeZonetype <> -1 Then 'this profile is created after adding afm converter to services..

                ' When the stored type is -1, objTimeZone is not touched and keeps whatever it
                ' already held.
                objTimeZone.m_iTimeZonetype = objProfile.m_iTimeZonetype
                objTimeZone.m_itimeZoneValue = objProfile.m_iTimeZoneDifference

            End If

        Catch ex As Exception
            ' Errors are reported through the shared error dialog with a fixed error number of -1
            ' plus the exception's message, stack trace and source.
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "FillControls"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try

    End Function
    ''' <summary>
    ''' Prepares the form for either editing or creating a profile, and then adjusts controls that
    ''' depend on the stored connection details.
    ''' </summary>
    Private Sub frmProfileWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try


            Dim iCount As Integer

            Dim sSection As String

            ' Links the form to its help topic page.
            SetHelpString(Me, "ChangingProfileProperties.htm")

            ' The caption serves as the mode flag and must be exactly "Modify Profile" before Load
            ' runs. Any other caption gives new-profile mode. The caption is then replaced, so
            ' this check only works once per form.
            If Me.Text = "Modify Profile" Then

                Me.Text = "Edit profile"

                g_bModifyProfile = True

                chkShowAll.Checked = True

                ' chkShowAll is set before this call. If that changes its state, the
                ' CheckedChanged handler runs first and adds the three extra tree nodes.
                FillControls(g_iProfileRecordNumber)

                m_bShowTimeMessage = True

                ' iProfileType is not set in this file. When it is 0, the action-rules tab is
                ' removed from the tab control for this edit.
                If iProfileType = 0 Then

                    tbEditProfileProperties.TabPages.Remove(tbActionRules)

                End If

            Else

                chkShowAll.Checked = False

                Me.Text = "New profile"

                g_bModifyProfile = False

            End If

            ' The connection details are read again on each load, so proxy changes made elsewhere
            ' apply the next time the form opens.
            oConnectionDetails = GetRegConnDetails()

            ' The active/passive choice can only be changed for dial-up and no-socket connections.
            ' For any other proxy type, the combo is locked at index 0, which overrides the value
            ' FillControls set.
            If oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Or oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then

                cmbTransferMode.Enabled = True

            Else

                cmbTransferMode.Enabled = False

                cmbTransferMode.SelectedIndex = 0

            End If

            pnlAction.Visible = True

            ' In edit mode, the user name comes from the profile. A name of "anonymous", in any
            ' letter case and with any surrounding spaces, locks both credential boxes and ticks
            ' the anonymous box.
            If String.Compare(txtUserName.Text.Trim.ToLower, "anonymous") = 0 Then

                txtUserName.Enabled = False

                txtPassword.Enabled = False

                chkanonymous.Checked = True

            End If

            ' A new profile starts with sub-folders checked; an edited profile keeps the
            ' setting FillControls loaded.
            If Not g_bModifyProfile Then
                chkSubFolder.Checked = True
            End If

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "frmProfileWizard_Load"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try

    End Sub
    ''' <summary>
    ''' Switches the visible settings panel to match the selected tree node, using the node's exact
    ''' text. A node whose text matches no case leaves every panel hidden.
    ''' </summary>
    Private Sub trvProfile_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvProfile.AfterSelect

        Try


            ' When the user leaves a page, the host box is stored in its SetHostname form. The two
            ' server pages below convert it back with SetBackHostname so that it can be edited
            ' there.
            If txtHostName.Text.Trim.Length > 0 Then


                txtHostName.Text = SetHostname(txtHostName.Text.Trim)

            End If

            ' pnlAction is not among the panels hidden here. It stays as Load and the "Action
            ' rules" case leave it.
            Call HideAllPanels()

            Select Case e.Node.Text

                Case "FTP Server"

                    pnlFTPServer.Visible = True

                    ' This page and "Host specifications" below both show pnlFTPServer and restore
                    ' the editable host form.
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

                Case "Host specifications"

                    pnlFTPServer.Visible = True

                    txtHostName.Text = SetBackHostname(txtHostName.Text.Trim)

                    lblNote.Text = "Select one of the subitems."

                Case "Folder specifications"

                    pnlFolders.Visible = True

                    lblNote.Text = "Select one of the subitems."

            End Select

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "trvProfile_AfterSelect"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try

    End Sub
    ''' <summary>
    ''' Hides the four settings panels before the tree handler shows the one that was chosen.
    ''' </summary>
    Private Sub HideAllPanels()
        Try


            pnlFTPServer.Visible = False

            pnlAdvanceOptions.Visible = False

            pnlTimeout.Visible = False

            pnlFolders.Visible = False

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "HideAllPanels"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Shows a hand cursor while the mouse is over any tree node and an arrow elsewhere. GetNodeAt
    ''' returns Nothing for points outside every node.
    ''' </summary>
    Private Sub trvProfile_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvProfile.MouseMove
        Try
            Dim ndeSelected As New TreeNode

            ndeSelected = trvProfile.GetNodeAt(e.X, e.Y)

            If Not ndeSelected Is Nothing Then

                trvProfile.Cursor = System.Windows.Forms.Cursors.Hand

            Else

                trvProfile.Cursor = System.Windows.Forms.Cursors.Arrow

            End If

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "trvProfile_MouseMove"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' The Indeterminate state matches neither branch and changes nothing.
    ''' </summary>
    Private Sub chkShowAll_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAll.CheckedChanged
        Try


            If chkShowAll.CheckState = System.Windows.Forms.CheckState.Checked Then

                ShowAllParameters()

            ElseIf chkShowAll.CheckState = System.Windows.Forms.CheckState.Unchecked Then

                HideParameters()

            End If

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "chkShowAll_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Removes the three optional nodes that ShowAllParameters appended. The fixed indices assume
    ''' that each appended node follows exactly one existing child.
    ''' </summary>
    Private Sub HideParameters()
        Try


            ' The first group's second child, index 1, is removed.
            trvProfile.Nodes.Remove(trvProfile.Nodes(0).Nodes(1))

            ' Removing index 1 shifts the next child down into that slot, so the same index is
            ' removed twice. For example, the children [A, Action rules, Advance options] become
            ' [A, Advance options] and then [A].
            trvProfile.Nodes.Remove(trvProfile.Nodes(1).Nodes(1))
            trvProfile.Nodes.Remove(trvProfile.Nodes(1).Nodes(1))

            ' Selecting the first page fires AfterSelect, which shows that page's panel.
            trvProfile.SelectedNode = trvProfile.Nodes(0).Nodes(0)

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "HideParamaters"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Appends the optional pages to the end of the two groups: one page to the first group and two
    ''' to the second. HideParameters depends on these positions.
    ''' </summary>
    Private Sub ShowAllParameters()
        Try


            Dim tnNode As New TreeNode

            ' Nodes.Add returns the new node, so the node created above is discarded, and the
            ' image indices are set on the added node.
            tnNode = trvProfile.Nodes(0).Nodes.Add("Timeout/Login retries")
            tnNode.ImageIndex = 3
            tnNode.SelectedImageIndex = 2

            tnNode = trvProfile.Nodes(1).Nodes.Add("Action rules")
            tnNode.ImageIndex = 3
            tnNode.SelectedImageIndex = 2

            tnNode = trvProfile.Nodes(1).Nodes.Add("Advance options")
            tnNode.ImageIndex = 3
            tnNode.SelectedImageIndex = 2

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "ShowAllParamaters"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the remote folder browser with the credentials typed into the form and the stored
    ''' proxy settings, and copies back the folder the user picks.
    ''' </summary>
    Private Sub cmdRemoteBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoteBrowse.Click
        Try


            Dim objRemote As frmRemoteFolder

            ' The fields are checked in order, and the first empty one shows its message and
            ' cancels the browse. The checks do not trim, so a box holding only spaces passes.
            If txtHostName.Text = "" Then

                ShowMsgBox(AFM_Message.AFM_Messages.MsgNote_HostNameForBrowse, Me)

                Exit Sub

            ElseIf txtUserName.Text = "" Then

                ShowMsgBox(AFM_Message.AFM_Messages.MsgNote_UsernameForBrowse, Me)

                Exit Sub

            ElseIf txtPassword.Text = "" Then

                ShowMsgBox(AFM_Message.AFM_Messages.MsgNote_PasswordForBrowse, Me)

                Exit Sub

            ElseIf txtServerPort.Text = "" Then

                ShowMsgBox(AFM_Message.AFM_Messages.MsgNote_PortNumber, Me)

                Exit Sub

            End If

            ' The proxy settings are read from storage each time, not from the copy Load obtained.
            oConnectionDetails = GetRegConnDetails()

            If oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then

                ' Without a proxy, the browser gets an empty proxy name and the fixed port 1080.
                ' Val turns a non-numeric server port into 0.
                objRemote = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", Val(txtServerPort.Text), 1080, False, Nothing, Nothing, False, False, Nothing)

            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then

                ' SOCKS4 and SOCKS4A pass the stored proxy host and port, with proxy
                ' authentication off.
                objRemote = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, False, Nothing, Nothing, False, False, Nothing)


            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then

                objRemote = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4A, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, False, Nothing, Nothing, False, False, Nothing)

            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then

                ' SOCKS5 also passes the stored proxy login flag, name and password.
                objRemote = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK5, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, False, False, Nothing)

            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then

                ' For dial-up, the eleventh argument follows the transfer mode: it is False for
                ' index 0 and True otherwise. The auto-dial flag and connection name are also
                ' passed on.
                If cmbTransferMode.SelectedIndex = 0 Then

                    objRemote = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_DIALUP, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, False, oConnectionDetails.m_bAutoDialUp, oConnectionDetails.m_sDialUpConnectionName)

                Else

                    objRemote = New frmRemoteFolder(SetHostname(txtHostName.Text.Trim), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_DIALUP, oConnectionDetails.m_sProxyName, Val(txtServerPort.Text), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, True, oConnectionDetails.m_bAutoDialUp, oConnectionDetails.m_sDialUpConnectionName)

                End If

            End If

            ' Only an OK result changes the remote folder. Cancelling keeps the current text.
            If objRemote.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                txtRemoteFolder.Text = objRemote.m_sProfileRemoteFolder

            End If

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "cmdRemoteBrowse_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Ctrl+N and Ctrl+P move the tree selection forward and backward, crossing between groups.
    ''' Each move fires AfterSelect, which changes the visible panel.
    ''' </summary>
    Private Sub frmProfileWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try


            ' Ctrl+N goes to the first child when the node has children, and otherwise to the next
            ' sibling. At the end of a group it goes to the first child of the parent's next
            ' sibling.
            If e.KeyCode = Keys.N And e.Control Then

                If trvProfile.SelectedNode.GetNodeCount(False) > 0 Then

                    trvProfile.SelectedNode = trvProfile.SelectedNode.Nodes(0)

                    Exit Sub

                Else

                    If Not trvProfile.SelectedNode.NextNode Is Nothing Then

                        trvProfile.SelectedNode = trvProfile.SelectedNode.NextNode

                    ElseIf Not trvProfile.SelectedNode.Parent.NextNode Is Nothing Then

                        ' On the last child of the last group, both checks fail and the selection
                        ' stays where it is.
                        trvProfile.SelectedNode = trvProfile.SelectedNode.Parent.NextNode.Nodes(0)

                    End If

                End If

            End If

            ' Ctrl+P from the first child of a group goes to the last child of the previous group.
            ' In the first group it stays put, because Exit Sub skips the sibling logic below.
            If e.KeyCode = Keys.P And e.Control Then

                If Not trvProfile.SelectedNode.Parent Is Nothing Then

                    If trvProfile.SelectedNode.Parent.Nodes(0) Is trvProfile.SelectedNode Then

                        If Not trvProfile.SelectedNode.Parent.PrevNode Is Nothing Then

                            trvProfile.SelectedNode = trvProfile.SelectedNode.Parent.PrevNode.Nodes(trvProfile.SelectedNode.Parent.PrevNode.GetNodeCount(False) - 1)

                        End If

                        Exit Sub

                    End If

                End If

                ' Otherwise the previous sibling is chosen. If that sibling has children, its last
                ' child is chosen instead. For example, from the second child of a group, the
                ' selection moves to the first child.
                If Not trvProfile.SelectedNode.PrevNode Is Nothing Then

                    If trvProfile.SelectedNode.PrevNode.GetNodeCount(False) > 0 Then

                        trvProfile.SelectedNode = trvProfile.SelectedNode.PrevNode.Nodes(trvProfile.SelectedNode.PrevNode.GetNodeCount(False) - 1)

                    Else

                        trvProfile.SelectedNode = trvProfile.SelectedNode.PrevNode

                    End If

                ElseIf Not trvProfile.SelectedNode.Parent Is Nothing Then

                    ' A node with no previous sibling that was not handled above moves up to its
                    ' parent.
                    trvProfile.SelectedNode = trvProfile.SelectedNode.Parent

                End If

            End If

        Catch ex As Exception
            Dim objsenderror As New frmSendError
            With objsenderror
                .FormNameForBug = "frmProfileWizard"
                .SubroutineNameForBug = "frmProfileWizard_KeyDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objsenderror.ShowDialog()
        End Try
    End Sub
End Class 'frmEditProfileProperties
End Namespace
