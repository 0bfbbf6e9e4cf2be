' A dialog for adding or editing one file association: a name, a comma-separated list of wildcard
' extensions, an enabled flag, transfer type, priority and optional Unix permissions. The caller
' sets m_bModify and m_iFileAssocRecNumber before the form loads, and Load then either fills the
' controls from the stored record or sets defaults. Permissions are shown two ways that are kept
' in step: nine owner/group/other checkboxes and a three-digit text box, each rewriting the other
' on click or key-up. On OK the inputs are validated and packed into a udtFileAssoc for the add or
' modify routine, and the dialog closes with OK only when that call succeeds.
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Public Class frmFileAssoc

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Record number of the association being edited; in modify mode it picks the record to load
    ''' and save, and, minus one, the list index that the duplicate-name check skips.
    ''' </summary>
    Public m_iFileAssocRecNumber As Integer
    ''' <summary>
    ''' True edits an existing record and False adds a new one; Load reads it, so it must be set
    ''' before the form is shown.
    ''' </summary>
    Public m_bModify As Boolean

    ''' <summary>
    ''' Validates, builds the record from the controls and saves it; any failure of validation or
    ''' saving leaves the dialog open so the user can correct the inputs.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try
            If Not ValidateInputs() Then Exit Sub

            ' Assigning fields right after "= Nothing" works only because udtFileAssoc is a value
            ' type, so Nothing gives a zero-filled instance rather than a null reference.
            Dim udtFileAssocX As udtFileAssoc = Nothing

            udtFileAssocX.m_sAssocName = txtAssocName.Text
            udtFileAssocX.m_sExtensions = txtFileExt.Text

            ' The checkbox is stored inverted (checked saves m_bEnabled False); InitializeControls
            ' inverts it back, so the two mappings must change together.
            If chkEnabled.Checked = True Then
                udtFileAssocX.m_bEnabled = False
            Else
                udtFileAssocX.m_bEnabled = True
            End If

            ' Index 0 means image (binary) transfer; any other index saves ASCII.
            If cmbTransferType.SelectedIndex = 0 Then
                udtFileAssocX.m_iTransferType = modFTPDecl.FTPTransferType.TRANSFER_IMAGE
            Else
                udtFileAssocX.m_iTransferType = modFTPDecl.FTPTransferType.TRANSFER_ASCII
            End If

            ' Index 0 is low, 2 is high and anything else, including the default 1 set in Load, is
            ' normal.
            If cmbPriority.SelectedIndex = 2 Then
                udtFileAssocX.m_iPriority = modFTPDecl.TransferPriorities.PRIORITY_HIGH
            ElseIf cmbPriority.SelectedIndex = 0 Then
                udtFileAssocX.m_iPriority = modFTPDecl.TransferPriorities.PRIORITY_LOW
            Else
                udtFileAssocX.m_iPriority = modFTPDecl.TransferPriorities.PRIORITY_NORMAL
            End If

            ' The mode is held as a decimal number whose digits read like octal ones, e.g. owner
            ' rw, group r, other r gives 400+200+40+4 = 644; 0 means none, which
            ' InitializeControls reads back as the use-permissions box unchecked.
            udtFileAssocX.m_iUnixPermissions = 0

            If chkUseUnixPermissions.Checked Then
                If chkOrR.Checked Then udtFileAssocX.m_iUnixPermissions += 400S
                If chkOrW.Checked Then udtFileAssocX.m_iUnixPermissions += 200S
                If chkOrX.Checked Then udtFileAssocX.m_iUnixPermissions += 100S

                If chkGrR.Checked Then udtFileAssocX.m_iUnixPermissions += 40S
                If chkGrW.Checked Then udtFileAssocX.m_iUnixPermissions += 20S
                If chkGrX.Checked Then udtFileAssocX.m_iUnixPermissions += 10S

                If chkOtR.Checked Then udtFileAssocX.m_iUnixPermissions += 4S
                If chkOtW.Checked Then udtFileAssocX.m_iUnixPermissions += 2S
                If chkOtX.Checked Then udtFileAssocX.m_iUnixPermissions += 1S
            End If

            ' Only a True result from the add or modify call closes the form with DialogResult.OK.
            If m_bModify Then
                If ModifyFileAssoc(m_iFileAssocRecNumber, udtFileAssocX) Then
                    Me.DialogResult = DialogResult.OK
                    Call Me.Close()
                End If
            Else
                If AddFileAssoc(udtFileAssocX) Then
                    Me.DialogResult = DialogResult.OK
                    Call Me.Close()
                End If
            End If
        Catch ex As Exception
            ' The form's main handlers share this block: the exception's message, stack trace and
            ' source go to a modal frmSendError, and the handler then returns normally.
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "cmdOk_click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try
    End Sub

    Private Sub frmFileAssoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The help topic is registered before anything else, so it is set even if filling the
            ' controls throws.
            Call SetHelpString(CType(Me, Control), "AddingNewFileAssociation.htm")

            If m_bModify Then
                Call InitializeControls(m_iFileAssocRecNumber)
            Else
                ' New associations default to normal priority, image transfer and no Unix
                ' permissions.
                cmbPriority.SelectedIndex = 1
                cmbTransferType.SelectedIndex = 0
                gbxPermissions.Enabled = True
                chkUseUnixPermissions.Checked = False
                txtunixpermission.Text = ""
                ' Setting Checked to the value it already has raises no change event, so the
                ' handler is called directly to bring the group boxes in line.
                chkUseUnixPermissions_CheckStateChanged(chkUseUnixPermissions, New EventArgs)
                If chkUseUnixPermissions.Checked = True Then
                    txtunixpermission.Enabled = True
                Else
                    txtunixpermission.Enabled = False
                End If

            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "frmFileAssoc_Load"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()

        End Try
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult, so nothing is saved; a modal form closed this way
    ''' reports Cancel to its caller.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Call Me.Close()
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the three permission group boxes; gbxPermissions itself is only switched
    ''' on here, never off.
    ''' </summary>
    Private Sub chkUseUnixPermissions_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseUnixPermissions.CheckStateChanged
        Try
            If chkUseUnixPermissions.Checked Then
                gbxPermissions.Enabled = True
                gbxOwner.Enabled = True
                gbxGroup.Enabled = True
                gbxOther.Enabled = True
            Else
                gbxOwner.Enabled = False
                gbxGroup.Enabled = False
                gbxOther.Enabled = False
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "chkUseUnixPermissions_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Swallows only a typed "?"; everything else reaches ValidateInputs unchanged.
    ''' </summary>
    Private Sub txtFileExt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileExt.KeyPress
        Try
            If CStr(e.KeyChar) = "?" Then
                e.Handled = True
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "txtFileExt_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try
    End Sub

    Private Sub txtAssocName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAssocName.KeyPress
        Try
            If CStr(e.KeyChar) = "?" Then
                e.Handled = True
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "txtAssocName_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the stored record into the controls for modify mode and then refreshes the numeric
    ''' text from the resulting checkboxes.
    ''' </summary>
    Private Sub InitializeControls(ByVal iAssocRecNumber As Integer)

        Try

            Dim udtFileAssocX As udtFileAssoc = GetFileAssoc(iAssocRecNumber)
            Dim arg As Short = udtFileAssocX.m_iUnixPermissions

            txtAssocName.Text = udtFileAssocX.m_sAssocName
            txtFileExt.Text = udtFileAssocX.m_sExtensions

            If udtFileAssocX.m_bEnabled = False Then
                chkEnabled.Checked = True
            Else
                chkEnabled.Checked = False
            End If

            ' The combo index is taken straight from the stored enum value, so the combo item
            ' order must match the enum numbers.
            cmbPriority.SelectedIndex = CInt(udtFileAssocX.m_iPriority)
            cmbTransferType.SelectedIndex = CInt(udtFileAssocX.m_iTransferType)

            If udtFileAssocX.m_iUnixPermissions > 0 Then
                chkUseUnixPermissions.Checked = True
            Else
                chkUseUnixPermissions.Checked = False
            End If

            gbxPermissions.Enabled = True
            ' Called directly for the same reason as in Load: no event fires when the checked
            ' state does not change.
            chkUseUnixPermissions_CheckStateChanged(chkUseUnixPermissions, New EventArgs)

            ' Greedy decomposition of the digit-coded mode, e.g. 755: 400 leaves 355, 200 leaves
            ' 155, 100 leaves 55, 40 leaves 15, 10 is skipped, 4 leaves 1, 2 is skipped, 1 leaves
            ' 0, checking OrR, OrW, OrX, GrR, GrX, OtR and OtX.
            If arg >= 400S Then
                chkOrR.Checked = True

                arg -= 400S
            End If

            If arg >= 200S Then
                chkOrW.Checked = True

                arg -= 200S
            End If

            If arg >= 100S Then
                chkOrX.Checked = True

                arg -= 100S
            End If

            If arg >= 40S Then
                chkGrR.Checked = True

                arg -= 40S
            End If

            If arg >= 20S Then
                chkGrW.Checked = True

                arg -= 20S
            End If

            If arg >= 10S Then
                chkGrX.Checked = True

                arg -= 10S
            End If

            If arg >= 4S Then
                chkOtR.Checked = True

                arg -= 4S
            End If

            If arg >= 2S Then
                chkOtW.Checked = True

                arg -= 2S
            End If

            If arg >= 1S Then
                chkOtX.Checked = True

                arg -= 1S
            End If
            ' Rebuilds the permission text box from the checkboxes just set.
            SetText()
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "InitializeControls"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the name is non-empty and unused and every extension entry is a valid
    ''' pattern; each failure shows a message and focuses the offending box. An exception falls
    ''' through to End Function, which returns False.
    ''' </summary>
    Private Function ValidateInputs() As Boolean

        Try
            Dim sAssocNameList() As String = Nothing
            sAssocNameList = GetAssociationNameList()
            If Not sAssocNameList Is Nothing Then
                Dim iLoopCounter As Integer
                For iLoopCounter = LBound(sAssocNameList) To UBound(sAssocNameList)
                    If m_bModify Then
                        ' In modify mode the record's own entry, at list index
                        ' m_iFileAssocRecNumber - 1, is skipped so keeping the existing name is
                        ' not a duplicate.
                        If ((sAssocNameList(iLoopCounter) = Trim(txtAssocName.Text)) And (iLoopCounter <> Me.m_iFileAssocRecNumber - 1)) Then
                            ShowMsgBox(AFM_Message.AFM_Messages.AFM_ASSOC_NAME_EXISTS, CType(Me, Windows.Forms.IWin32Window))
                            txtAssocName.Focus()
                            Return False
                        End If
                    Else
                        ' The typed name is trimmed but list entries are compared as returned.
                        If sAssocNameList(iLoopCounter) = Trim(txtAssocName.Text) Then
                            ShowMsgBox(AFM_Message.AFM_Messages.AFM_ASSOC_NAME_EXISTS, CType(Me, Windows.Forms.IWin32Window))
                            txtAssocName.Focus()
                            Return False
                        End If
                    End If
                Next iLoopCounter

            End If

            ' Only an exactly empty name is caught here; a name made only of spaces passes.
            If txtAssocName.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.AFM_ASSOC_NAME_BLANK, CType(Me, Windows.Forms.IWin32Window))
                txtAssocName.Focus()
                Return False
            End If

            ' Entries are not trimmed, so "*.txt, *.log" fails because the second entry starts
            ' with a space, while "*.txt,*.log" passes.
            Dim sExtensions() As String = txtFileExt.Text.Split(","c)

            If Not sExtensions Is Nothing Then
                Dim iLoopCounter As Integer
                For iLoopCounter = LBound(sExtensions) To UBound(sExtensions)
                    ' Each entry must start with "*", contain exactly one "*", and not be "*"
                    ' alone; e.g. "*.t*t" fails on the second star and ".txt" fails on the first
                    ' position.
                    If Not InStr(sExtensions(iLoopCounter), "*") = 1 Or Not sExtensions(iLoopCounter).IndexOf("*") = sExtensions(iLoopCounter).LastIndexOf("*") Or sExtensions(iLoopCounter) = "*" Then
                        ShowMsgBox(AFM_Message.AFM_Messages.AFM_ASSOC_INVALID_EXTENSIONS, CType(Me, Windows.Forms.IWin32Window))
                        txtFileExt.Focus()
                        Return False
                    End If
                Next iLoopCounter
            End If

            ' Empty text is already rejected by the loop above, since splitting "" yields one
            ' empty entry for which InStr returns 0.
            If txtFileExt.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.AFM_ASSOC_INVALID_EXTENSIONS, CType(Me, Windows.Forms.IWin32Window))
                txtFileExt.Focus()
                Return False
            End If

            Return True

        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmFileAssoc"
                .SubroutineNameForBug = "ValidateInputs"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            Call frmSendError.ShowDialog()
        End Try

    End Function
    ''' <summary>
    ''' Mirrors the permission text box into the nine checkboxes; text longer than three characters
    ''' leaves them untouched.
    ''' </summary>
    Private Function setCheckvalue()

        Dim thisvalue As Short
        If (txtunixpermission.Text.Trim.Length <= 3) Then
            ' Every box is cleared first so bits from the previous value do not survive.
            thisvalue = Convert.ToInt16(txtunixpermission.Text.Trim)
            chkOrR.Checked = False
            chkOrW.Checked = False
            chkOrX.Checked = False
            chkGrR.Checked = False
            chkGrW.Checked = False
            chkGrX.Checked = False
            chkOtR.Checked = False
            chkOtW.Checked = False
            chkOtX.Checked = False
            ' Same greedy decomposition as InitializeControls; short text fills from the "other"
            ' end, e.g. "64": 40 leaves 24, 20 leaves 4, 4 leaves 0, checking GrR, GrW and OtR.
            If (thisvalue >= 400) Then
                chkOrR.Checked = True
                thisvalue -= 400
            End If
            If (thisvalue >= 200) Then
                chkOrW.Checked = True
                thisvalue -= 200
            End If
            If (thisvalue >= 100) Then
                chkOrX.Checked = True
                thisvalue -= 100
            End If
            If (thisvalue >= 40) Then
                chkGrR.Checked = True
                thisvalue -= 40
            End If
            If (thisvalue >= 20) Then
                chkGrW.Checked = True
                thisvalue -= 20
            End If
            If (thisvalue >= 10) Then
                chkGrX.Checked = True
                thisvalue -= 10
            End If
            If (thisvalue >= 4) Then
                chkOtR.Checked = True
                thisvalue -= 4
            End If
            If (thisvalue >= 2) Then
                chkOtW.Checked = True
                thisvalue -= 2
            End If
            If (thisvalue >= 1) Then
                chkOtX.Checked = True
                thisvalue -= 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds one digit per class by weighting read, write and execute as 4, 2 and 1, and joins
    ''' owner, group and other in that order.
    ''' </summary>
    Private Function SetText()
        Dim thisvalue As Short = 0
        txtunixpermission.Text = ""
        If chkOrR.Checked Then
            thisvalue += 4
        End If
        If chkOrW.Checked Then
            thisvalue += 2
        End If
        If chkOrX.Checked Then
            thisvalue += 1
        End If
        txtunixpermission.Text &= thisvalue.ToString
        thisvalue = 0
        If chkGrR.Checked Then
            thisvalue += 4
        End If
        If chkGrW.Checked Then
            thisvalue += 2
        End If
        If chkGrX.Checked Then
            thisvalue += 1
        End If
        txtunixpermission.Text &= thisvalue.ToString
        thisvalue = 0
        If chkOtR.Checked Then
            thisvalue += 4
        End If
        If chkOtW.Checked Then
            thisvalue += 2
        End If
        If chkOtX.Checked Then
            thisvalue += 1
        End If
        txtunixpermission.Text &= thisvalue.ToString
        ' Parsing and reprinting drops leading zeros, e.g. group r and other r gives "044" then
        ' "44", and all boxes clear gives "0", which setCheckvalue reads back to the same boxes.
        txtunixpermission.Text = Convert.ToInt16(txtunixpermission.Text.Trim).ToString
    End Function
    ''' <summary>
    ''' Accepts only the digits 0 to 7 and backspace (character code 8), so each typed digit is a
    ''' valid read/write/execute sum.
    ''' </summary>
    Private Sub txtunixpermission_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
       Handles txtunixpermission.KeyPress
        If (CStr(e.KeyChar) >= "0" And CStr(e.KeyChar) <= "7") Or (Asc(e.KeyChar) = 8) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub txtunixpermission_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtunixpermission.KeyUp
        If (txtunixpermission.Text.Trim.Length = 0) Then
            chkOtR.Checked = False
            chkOtW.Checked = False
            chkOtX.Checked = False
        Else
            ' Re-derives all nine checkboxes from the text after every key release.
            setCheckvalue()
        End If
    End Sub
    ''' <summary>
    ''' A second handler on the same checkbox; it switches the text box while the CheckStateChanged
    ''' handler switches the group boxes.
    ''' </summary>
    Private Sub chkUseUnixPermissions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseUnixPermissions.CheckedChanged
        If chkUseUnixPermissions.Checked = True Then
            txtunixpermission.Enabled = True
        Else
            txtunixpermission.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Click is raised after a checkbox has toggled, so SetText sees the new state; setCheckvalue
    ''' changes Checked in code, which raises no Click, so the two updates cannot loop.
    ''' </summary>
    Private Sub chkGrR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrR.Click
        SetText()
    End Sub

    Private Sub chkGrW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrW.Click
        SetText()
    End Sub

    Private Sub chkGrX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrX.Click
        SetText()
    End Sub

    Private Sub chkOrR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOrR.Click
        SetText()
    End Sub

    Private Sub chkOrW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOrW.Click
        SetText()
    End Sub

    Private Sub chkOrX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOrX.Click
        SetText()
    End Sub

    Private Sub chkOtR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOtR.Click
        SetText()
    End Sub

    Private Sub chkOtW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOtW.Click
        SetText()
    End Sub

    Private Sub chkOtX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOtX.Click
        SetText()
    End Sub
End Class
End Namespace
