' Collects a host, credentials, port and remote folder for a quick-connect profile, then either
' writes a new profile or updates a stored one. The constructor flags pick the mode, and OnLoad
' fills the controls from the stored profile when editing or duplicating. btnOk_Click checks the
' fields in order and stops at the first failure with a message and focus on that field. On
' success the dialog returns OK with the profile's description in m_szQuickConnectDescription,
' while Cancel returns without writing anything.
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions
Namespace AutoFTPManager
Partial Public Class frmQuickConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bModify opens the form on a stored profile. dupflag, together with bModify, copies that
    ''' profile into a new one instead of editing it.
    ''' </summary>
    Public Sub New(ByVal bModify As Boolean, ByVal dupflag As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_bModify = bModify
        m_bdupflag = dupflag
    End Sub

    ''' <summary>
    ''' Output after OK, holding the description of the written profile. In modify mode it is also
    ''' an input: it must be set before the form loads, because OnLoad uses it to find the profile
    ''' to read.
    ''' </summary>
    Public m_szQuickConnectDescription As String
    ''' <summary>
    ''' OnLoad clears this flag in duplicate mode, so that OK writes a new profile rather than
    ''' modifying the one read.
    ''' </summary>
    Public m_bModify As Boolean = False
    Public m_bdupflag As Boolean
    ''' <summary>
    ''' Filled by OnLoad only in modify or duplicate mode. btnOk_Click compares the fields against
    ''' it and writes it back.
    ''' </summary>
    Private oProfile As modProfile.udtProfileRec
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim newDesc As String

        If txtHostName.Text = "" Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_HOSTNAME, Me)
            txtHostName.Focus()
            Exit Sub
        End If

        If txtHostName.Text.Trim = "" Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_HOSTNAME, Me)
            txtHostName.Focus()
            Exit Sub
        End If


        ' These are the same characters that txtHostName_KeyPress blocks while typing. The check
        ' catches text that reached the box another way, such as a paste or a loaded profile.
        If (txtHostName.Text.IndexOf("\") <> -1) Or (txtHostName.Text.IndexOf("<") <> -1) Or (txtHostName.Text.IndexOf(">") <> -1) Or (txtHostName.Text.IndexOf("*") <> -1) Or (txtHostName.Text.IndexOf("?") <> -1) Or (txtHostName.Text.IndexOf("|") <> -1) Or (txtHostName.Text.IndexOf("#") <> -1) Or (txtHostName.Text.IndexOf(Chr(34)) <> -1) Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_HOSTNAME, Me)
            txtHostName.Focus()
            Exit Sub
        End If


        ' A host name of 260 or more characters is rejected, so 259 is the longest one accepted.
        If txtHostName.Text.Length > 259 Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_HOSTNAME, Me)
            txtHostName.Focus()
            Exit Sub
        End If

        If CheckHostNameForRegularExpression(txtHostName.Text.Trim()) = False Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_HOSTNAME, Me)
            txtHostName.Focus()
            Exit Sub
        End If


        If txtUser.Text = "" Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_USERID, Me)
            txtUser.Focus()
            Exit Sub
        End If

        If txtUser.Text.Trim = "" Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_USERID, Me)
            txtUser.Focus()
            Exit Sub
        End If


        If txtPassword.Text = "" Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_PASSWORD, Me)
            txtPassword.Focus()
            Exit Sub
        End If

        If txtPassword.Text.Trim = "" Then
            ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_PASSWORD, Me)
            txtPassword.Focus()
            Exit Sub
        End If


        If txtPort.Text = "" Then
            ' Answering Yes fills in 21 as the default port. Any other answer leaves the port
            ' empty and returns the user to the port box.
            If ShowMsgBox(AFM_Message.AFM_Messages.QC_EMPTY_PORT, Me) = MsgBoxResult.Yes Then
                txtPort.Text = "21"
            Else
                txtPort.Focus()
                Exit Sub
            End If
        End If


        '***Add the profile
        txtRemoteFolder.Text = ""

        ' The host text is replaced by SetHostname's result before anything is saved. OnLoad
        ' applies SetBackHostname when the profile is shown again.
        txtHostName.Text = SetHostname(txtHostName.Text.Trim)

        If m_bModify = False Then
            ' writeQuickConnectProfile gives back Nothing if the write throws. That value is still
            ' passed on and stored as the description.
            newDesc = writeQuickConnectProfile(txtHostName.Text, _
                txtUser.Text, _
                txtPassword.Text, _
                txtPort.Text, _
                txtRemoteFolder.Text)

            addQuickConnect(newDesc)
            m_szQuickConnectDescription = newDesc
        Else
            'Edit mode

            If Not (oProfile.m_sUserName = txtUser.Text.Trim) Or _
               Not (oProfile.m_sPassWord = txtPassword.Text) Or _
               Not (oProfile.m_iServerPort = Val(txtPort.Text.Trim())) Or _
               Not (oProfile.m_sRemoteFolder = txtRemoteFolder.Text.Trim()) Then

                oProfile.m_sUserName = txtUser.Text.Trim
                oProfile.m_sPassWord = txtPassword.Text
                oProfile.m_iServerPort = CInt(Val(txtPort.Text.Trim))
                oProfile.m_sRemoteFolder = txtRemoteFolder.Text.Trim

                ' Removes a single trailing slash but keeps a lone root. For example, "/pub/"
                ' becomes "/pub", while "/" stays as it is.
                If Len(oProfile.m_sRemoteFolder) > 1 And Strings.Right(oProfile.m_sRemoteFolder, 1) = "/" Then

                    oProfile.m_sRemoteFolder = Strings.Left(oProfile.m_sRemoteFolder, Len(oProfile.m_sRemoteFolder) - 1)
                End If

                m_szQuickConnectDescription = ProfileModify(g_iProfileRecordNumber, oProfile)


            End If
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkAnonymous_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAnonymous.CheckedChanged
        ' Checking fills in fixed anonymous credentials. Unchecking clears both the user and
        ' password fields, including any values typed before.
        If chkAnonymous.Checked = True Then
            txtUser.Text = "anonymous"
            txtPassword.Text = "AFM@"
        Else
            txtUser.Text = ""
            txtPassword.Text = ""
        End If
    End Sub

    Function writeQuickConnectProfile(ByVal szHostname As String, _
                                      ByVal szUserID As String, _
                                      ByVal szPassword As String, _
                                      ByVal szPortNo As String, _
                                      ByVal szRemoteFolder As String) As String

        Try
            Dim newProfile As modProfile.udtProfileRec
            Dim szRet As String

            ' Builds the profile record from the field values and saves it. The description comes
            ' from the built record rather than from ProfileWrite's return value.
            newProfile = getProfileForQuickConnect(szHostname, szUserID, szPassword, szPortNo, szRemoteFolder)
            szRet = ProfileWrite(newProfile)
            Return newProfile.m_sProfileDesc

        Catch ex As Exception
            ' On failure, the error form is shown modally and the function ends without a Return,
            ' so the caller receives Nothing.
            Dim oErr As New frmSendError
            With oErr
                .FormNameForBug = "frmQuickCOnnect"
                .SubroutineNameForBug = "btnOk_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oErr.ShowDialog()
        End Try

    End Function

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        lbleditproperty.Visible = False

        If m_bModify = True Then
            'this is the modify mode
            Me.Text = "Edit Quick Connect"

            'get properties of this profile
            oProfile = ProfileRead(GetProfileNameForDesc(m_szQuickConnectDescription))

            txtHostName.Text = oProfile.m_sHostName
            ' Setting Checked raises chkAnonymous_CheckedChanged, which overwrites the user and
            ' password with the anonymous defaults.
            If oProfile.m_sUserName = "anonymous" Then
                chkAnonymous.Checked = True
            End If

            ' These assignments must come after the checkbox is set, so that the stored user and
            ' password replace the defaults it just wrote.
            txtUser.Text = oProfile.m_sUserName
            txtPassword.Text = oProfile.m_sPassWord
            txtPort.Text = CStr(oProfile.m_iServerPort)
            txtRemoteFolder.Text = oProfile.m_sRemoteFolder


            ' In plain edit mode the host name is locked and shown in a label. In duplicate mode
            ' it stays editable and m_bModify is cleared, so OK takes the new-profile path.
            If m_bdupflag = False Then

                txtHostName.ReadOnly = True
                lbleditproperty.Visible = True
                lbleditproperty.BringToFront()
                lbleditproperty.Text = "Quick Connect Profile For hostname : " + Chr(34) + txtHostName.Text.Trim + Chr(34)

            Else
                Me.Text = "Duplicate Profile"
                txtHostName.ReadOnly = False
                m_bModify = False
            End If

        Else
            txtHostName.ReadOnly = False
        End If
        txtHostName.Text = SetBackHostname(txtHostName.Text.Trim)

    End Sub

    Private Sub txtHostName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHostName.KeyPress
        Dim sKeyAscii As Int16

        ' A blocked character is marked by setting the code to zero. The zero is then turned into
        ' Handled, which drops the keystroke.
        sKeyAscii = Asc(e.KeyChar)

        If e.KeyChar = "\" Or e.KeyChar = "<" Or e.KeyChar = ">" Or e.KeyChar = "*" Or e.KeyChar = "?" Or e.KeyChar = "|" Or e.KeyChar = "#" Or Asc(e.KeyChar) = 34 Then
            sKeyAscii = 0
        End If

        If sKeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtPort_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        Dim sKeyAscii As Int16

        sKeyAscii = Asc(e.KeyChar)
        ' The key is tested as replacing the selection at the caret, before the digit filter. For
        ' example, "6553" plus "6" at the end gives 65536 and is rejected, while backspace stops
        ' Val at its place and passes.
        If Val(txtPort.Text.Remove(txtPort.SelectionStart, txtPort.SelectionLength).Insert(txtPort.SelectionStart, e.KeyChar)) > 65535 Then
            e.Handled = True
        Else

            ' Only the digits 0 to 9 (codes 48 to 57) and backspace (code 8) pass. Every other key
            ' is dropped.
            If Not (sKeyAscii > 47 And sKeyAscii < 58) And Not (sKeyAscii = 8) Then
                sKeyAscii = 0
            End If
            If sKeyAscii = 0 Then
                e.Handled = True
            End If
        End If
    End Sub


    Private Sub txtHostName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub txtHostName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHostName.Leave
        Try
            If txtHostName.Text.Trim().Length > 0 Then

                If Not txtHostName.Text.Trim().StartsWith("ftp://") Then

                    txtHostName.Text = "ftp://" + txtHostName.Text
                End If

            End If


        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetDefaultRootFolder()

        Try
            ' The anonymous root is a single backslash. Otherwise the folder is a backslash
            ' followed by the trimmed user name, so "bob" gives "\bob".
            If chkAnonymous.Checked Then
                txtRemoteFolder.Text = "\"
            Else
                txtRemoteFolder.Text = "\" + txtUser.Text.Trim()
            End If
        Catch ex As Exception
            ' continue
        End Try


    End Sub

    Private Sub frmQuickConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub chkAnonymous_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAnonymous.LostFocus
        ' Focus moves straight to OK whenever the anonymous checkbox loses focus.
        btnOk.Focus()
    End Sub
End Class
End Namespace
