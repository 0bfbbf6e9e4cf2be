' Moves FTP profile settings between the wizard's controls and a udtProfileRec: GetProfile reads
' the controls into a new record, and FillControls loads a stored profile through ProfileRead and
' sets the controls from it. The KeyPress handlers filter typed characters in the host, port,
' timeout and retry boxes, and GetProfile converts those boxes with Val, so any text still
' converts to a number. The browse, ignore-list and include-list buttons open modal dialogs built
' from the current control values plus GetRegConnDetails. They write the results back into
' txtRemoteFolder or the form-level m_oIgnoreList and m_oIncludeList, which GetProfile then puts
' in the record. Every handler reports exceptions through frmSendError, and only GetProfile
' rethrows after reporting.
Option Strict Off
Option Explicit On

Imports AutoFTPManager.modFTPDecl
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFM_Message

Namespace AutoFTPManager
Partial Public Class frmProfileNewWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a profile record from the controls. Any exception is reported through frmSendError
    ''' and then passed to the caller.
    ''' </summary>
    Private Function GetProfile() As udtProfileRec
        ' Any failure in the steps below, including a conversion overflow, goes to the Catch,
        ' which shows frmSendError and rethrows, so the caller never receives a half-filled
        ' record.
        Try
            ' rec starts with default field values, so any numeric field not set below stays 0.
            ' This happens when a combo box has no selection (SelectedIndex -1), or when the time
            ' or size option is off.
            Dim rec As udtProfileRec

            rec.m_oIgnoreList = New cIgnoreList

            '---> Check if the user enter '\' instead of '/', if so replace it
            If txtRemoteFolder.Text.IndexOf("\") <> -1 Then
                ' The replaced text is written back into the text box itself, so the user sees
                ' forward slashes too. For example "pub\in\" becomes "pub/in/" here, and the
                ' trailing-slash step further down then trims it to "pub/in".
                txtRemoteFolder.Text = txtRemoteFolder.Text.Replace("\", "/")
            End If

            ' Text fields are trimmed of leading and trailing spaces, but the password is taken
            ' exactly as typed, spaces included.
            rec.m_sProfileDesc = txtProfileDesc.Text.Trim
            rec.m_sHostName = txtHostName.Text.Trim
            rec.m_sUserName = txtUserName.Text.Trim
            rec.m_sPassWord = txtPassword.Text
            rec.m_sLocalFolder = txtLocalFolder.Text.Trim
            ' Trim runs after the slash replacement, so " /pub/ " becomes "/pub/" before the
            ' trailing-slash test below.
            rec.m_sRemoteFolder = txtRemoteFolder.Text.Trim

            '---> Make sure that the end of the remote folder is not a
            'slash unless it's the only charector, i.e make sure
            'c:\temp works but c:\temp\ fails.
            If Strings.Right(rec.m_sRemoteFolder, 1) = "/" And Len(rec.m_sRemoteFolder) > 1 Then
                ' Only one trailing slash is removed: "/pub/" becomes "/pub", "/pub//" becomes
                ' "/pub/", and "/" alone stays because its length is 1.
                rec.m_sRemoteFolder = Strings.Left(rec.m_sRemoteFolder, Len(rec.m_sRemoteFolder) - 1)
            End If

            ' The record takes the form's current list objects, which FillControls sets on load
            ' and the ignore and include dialogs replace when closed with OK.
            rec.m_oIgnoreList = m_oIgnoreList
            rec.m_oIncludeList = m_oIncludeList

            ' Val reads the leading number and ignores the rest, so "21" and "21abc" both give 21
            ' and an empty box gives 0. CInt then rounds any fraction to the nearest integer, with
            ' ties going to even.
            rec.m_iServerPort = CInt(Val(Trim(txtServerPort.Text)))
            'UPGRADE_WARNING: Change of Text has a new behavior.
            rec.m_iOperTimeout = ModFunction.GetSecondsFromTime(dtSerTimeout.Text)
            ' CShort accepts only -32768 to 32767. The key filter on this box has no upper bound,
            ' so typing 40000 raises an OverflowException here. The Catch then reports the error
            ' and rethrows it, so the caller writes no record. The same applies to login retries
            ' on the next line.
            rec.m_iDataTimeout = CShort(Val(Trim(txtDataTimeout.Text)))
            rec.m_iLoginRetries = CShort(Val(Trim(txtLoginRetries.Text)))

            ' Active mode is copied straight from Checked. The same control also feeds
            ' ConnectionParam.m_bActive when the ignore and include dialogs open.
            If chkActiveMode.Checked = True Then
                rec.m_bActive = True
            Else
                rec.m_bActive = False
            End If

            ' Comparing CheckState with Checked means an Indeterminate box gives False, the same
            ' as Unchecked, and this holds for each CheckState test below.
            If Me.chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked Then
                rec.m_bResumeDownload = True
            Else
                rec.m_bResumeDownload = False
            End If

            If Me.chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked Then
                rec.m_bResumeUpload = True
            Else
                rec.m_bResumeUpload = False
            End If

            '---> Filters
            If Me.chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked Then
                rec.m_bSafeTransfer = True
            Else
                rec.m_bSafeTransfer = False
            End If

            ' Combo indexes map to enum members by list position, so the item order in cmbLFnp
            ' must stay: 0 all, 1 any folder, 2 any file, 3 include, 4 exclude, 5 no subfolders.
            ' FillControls maps back using the same positions, and an index outside 0-5 leaves
            ' m_iLfnp at its default.
            Select Case Me.cmbLFnp.SelectedIndex
                Case 0 'all files and folders
                    rec.m_iLfnp = enmLFNP.eALL
                Case 1 'any folder
                    rec.m_iLfnp = enmLFNP.eANYFOLDER
                Case 2 'any file.
                    rec.m_iLfnp = enmLFNP.eANYFILE
                Case 3 'include files only
                    rec.m_iLfnp = enmLFNP.eIncludeFiles
                Case 4 '(Exclude files only)
                    rec.m_iLfnp = enmLFNP.eExcludeFiles
                Case 5 '(no subfolders)
                    rec.m_iLfnp = enmLFNP.eNOSUBFOLDERS
            End Select
            ' Uses the same positions as cmbLFnp but writes the remote enum. On load, FillControls
            ' sends any remote value it doesn't recognise to index 5.
            Select Case Me.cmbRfnp.SelectedIndex
                Case 0 'all files and folders
                    rec.m_iRfnp = enmRFNP.eALL
                Case 1 'any folder
                    rec.m_iRfnp = enmRFNP.eANYFOLDER
                Case 2 'any file.
                    rec.m_iRfnp = enmRFNP.eANYFILE
                Case 3 'include files only
                    rec.m_iRfnp = enmRFNP.eIncludeFiles
                Case 4 '(Exclude files only)
                    rec.m_iRfnp = enmRFNP.eExcludeFiles
                Case 5 '(no subfolders)
                    rec.m_iRfnp = enmRFNP.eNOSUBFOLDERS
            End Select


            ' Folder filters have five entries, so index 4 here is the no-subfolders choice, where
            ' the file filters above use index 5.
            Select Case Me.cmbLFRNP.SelectedIndex
                Case 0 'all files and folders
                    rec.m_iLfoldernp = enmLFOLDERNP.eALL
                Case 1 'any folder
                    rec.m_iLfoldernp = enmLFOLDERNP.eANYFOLDER
                Case 2
                    rec.m_iLfoldernp = enmLFOLDERNP.eFOLDERSEQ
                Case 3
                    rec.m_iLfoldernp = enmLFOLDERNP.eFOLDERRE
                Case 4 '(no subfolders)
                    rec.m_iLfoldernp = enmLFOLDERNP.eNOSUBFOLDERS
            End Select

            ' Mirrors cmbLFRNP for the remote side, and FillControls maps any unmatched stored
            ' value back to index 4.
            Select Case Me.cmbRFRNP.SelectedIndex
                Case 0 'all files and folders
                    rec.m_iRfoldernp = enmRFOLDERNP.eALL
                Case 1 'any folder
                    rec.m_iRfoldernp = enmRFOLDERNP.eANYFOLDER
                Case 2
                    rec.m_iRfoldernp = enmRFOLDERNP.eFOLDERSEQ
                Case 3
                    rec.m_iRfoldernp = enmRFOLDERNP.eFOLDERRE
                Case 4 '(no subfolders)
                    rec.m_iRfoldernp = enmRFOLDERNP.eNOSUBFOLDERS
            End Select

            ' chkSubFolder sets m_bInclSubFol here and also feeds ConnectionParam.m_bInclSubFol
            ' when the list dialogs open.
            If Me.chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked Then
                rec.m_bInclSubFol = True
            Else
                rec.m_bInclSubFol = False
            End If

            'We are no longer use the lcache and rcache
            rec.m_bRemoteCache = False
            rec.m_iCacheExpiry = -1

            ' The date rule and the size rule are set in two separate blocks. When the time option
            ' is off, both date fields are forced to 0, and when neither option is on,
            ' m_actionrule keeps its default.
            If Me.opttime.Checked = True Then
                rec.m_actionrule = enumActionRules.eDATETIME

                ' Both date combos use six positions, and index 0 on both is the state the shared
                ' SelectedIndexChanged handler treats as needing no warning.
                Select Case Me.cmbRfNewer.SelectedIndex
                    Case 0 '   "All files"
                        rec.m_iRfNewer = enmRFNewer.eALL
                    Case 1 '  "Any older"
                        rec.m_iRfNewer = enmRFNewer.eANYOLDER
                    Case 2 '  "Any newer"
                        rec.m_iRfNewer = enmRFNewer.eANYNEWER
                    Case 3 '  "Same or older"
                        rec.m_iRfNewer = enmRFNewer.eSAMEOROLDER
                    Case 4 '  "Same or newer"
                        rec.m_iRfNewer = enmRFNewer.eSAMEORNEWER
                    Case 5
                        rec.m_iRfNewer = enmRFNewer.eEXACTDATETIME
                End Select

                Select Case Me.cmbLFNewer.SelectedIndex
                    Case 0 '  "None"
                        rec.m_iLfNewer = enmLFNewer.eNONE
                    Case 1 '  "Older"
                        rec.m_iLfNewer = enmLFNewer.eOLDER
                    Case 2 '  "Newer"
                        rec.m_iLfNewer = enmLFNewer.eNEWER
                    Case 3 '  "Same or older"
                        rec.m_iLfNewer = enmLFNewer.eSAMEOROLDER
                    Case 4 '  "Same or newer"
                        rec.m_iLfNewer = enmLFNewer.eSAMEORNEWER
                    Case 5
                        rec.m_iLfNewer = enmLFNewer.eEXACTDATETIME
                End Select

            Else
                ' Zero is written directly rather than an enum member, so a disabled date rule
                ' saves whichever member of each enum has the value 0.
                rec.m_iLfNewer = 0
                rec.m_iRfNewer = 0
            End If

            ' Runs after the date block, so if both options report Checked, the size rule is the
            ' one left in m_actionrule.
            If Me.optsize.Checked = True Then 'size rules
                rec.m_actionrule = enumActionRules.eSIZE

                ' The local and remote size combos follow the same six positions as the date
                ' combos, with index 5 meaning an exact size.
                Select Case Me.Cmblocalsize.SelectedIndex
                    Case 0 '  "None"
                        rec.m_ilsize = enmLFNewer.eNONE
                    Case 1 '  "smaller"
                        rec.m_ilsize = enmLFSize.eSMALLER
                    Case 2 '  "Larger"
                        rec.m_ilsize = enmLFSize.eLARGER
                    Case 3 '  "smaller or equal"
                        rec.m_ilsize = enmLFSize.eSAMEORSMALLER
                    Case 4 '  "Larger or equal"
                        rec.m_ilsize = enmLFSize.eSAMEORLARGER
                    Case 5
                        rec.m_ilsize = enmLFSize.eEXACTSIZE
                End Select

                Select Case Me.CmbremoteSize.SelectedIndex
                    Case 0 '   "All files"
                        rec.m_irsize = enmRFSize.eALL
                    Case 1 '  "smaller"
                        rec.m_irsize = enmRFSize.eSMALLER
                    Case 2 '  "Larger"
                        rec.m_irsize = enmRFSize.eLARGER
                    Case 3 '  "smaller or equal"
                        rec.m_irsize = enmRFSize.eSAMEORSMALLER
                    Case 4 '  "Larger or equal"
                        rec.m_irsize = enmRFSize.eSAMEORLARGER
                    Case 5
                        rec.m_irsize = enmRFSize.eEXACTSIZE
                End Select

            Else  'size rules disabled
                ' With the size option off, both size fields are stored as 0, just as the date
                ' fields are when the time option is off.
                rec.m_ilsize = 0
                rec.m_irsize = 0
            End If

            rec.m_bChangeModificationTimeAfterUpload = chkChangeModTime.Checked

            ' Assigning to the function name sets the return value. It is the last step in the
            ' Try, so it runs only when every conversion above succeeded.
            GetProfile = rec

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "GetProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
            ' Throw with no operand rethrows the caught exception with its original stack trace,
            ' after the user has closed the error dialog.
            Throw
        End Try
    End Function

    Private Sub txtServerPort_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtServerPort.KeyPress
        Try
            ' Asc gives the character code of the typed key, so backspace is 8 and the digits are
            ' 48 to 57.
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

            ' The typed key replaces the selection at the caret before testing. For example,
            ' "6553" plus "6" at the end reads as 65536 and is dropped. This test runs before the
            ' digit filter, so a non-digit key is judged on the existing text alone.
            If Val(txtServerPort.Text.Remove(txtServerPort.SelectionStart, txtServerPort.SelectionLength).Insert(txtServerPort.SelectionStart, eventArgs.KeyChar)) > 65535 Then
                ' Setting Handled drops the key before it reaches the text box.
                eventArgs.Handled = True
                Exit Sub
            End If

            ' Codes 48 to 57 are the digits 0-9 and Keys.Back is 8, the backspace character. Every
            ' other code, control characters included, is set to 0 and rejected below.
            If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = System.Windows.Forms.Keys.Back Then


            Else
                KeyAscii = 0
            End If

            ' Only typed characters pass through this filter. Text set in code, such as by
            ' FillControls, is not checked here, and GetProfile converts it with Val either way.
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtServerPort_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Wired to both txtLoginRetries and txtSerTimeout, so one change here alters the
    ''' digit-and-backspace filter on both boxes.
    ''' </summary>
    Private Sub txtSerTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLoginRetries.KeyPress, txtSerTimeout.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


            If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = System.Windows.Forms.Keys.Back Then


            Else
                KeyAscii = 0
            End If

            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtSerTimeout_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same digit-and-backspace filter as txtSerTimeout_KeyPress, as a separate handler
    ''' for txtDataTimeout alone.
    ''' </summary>
    Private Sub txtDataTimeout_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDataTimeout.KeyPress
        Try
            Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


            If (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = System.Windows.Forms.Keys.Back Then


            Else
                KeyAscii = 0
            End If

            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtDataTimeout_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the controls and the form's sHostName, sUserName, sLocalFolder, sRemoteFolder and
    ''' m_oIgnoreList fields from one stored profile. Unlike GetProfile, errors here are reported
    ''' and not rethrown, so a failure part-way leaves the earlier controls filled and the later
    ''' ones unchanged.
    ''' </summary>
    Private Function FillControls(ByVal iProfileNumber As Short)
        Try

            Dim rec As udtProfileRec
            ' ProfileRead fetches the record by the number passed in, and every field below comes
            ' from this one copy.
            rec = ProfileRead(iProfileNumber)

            Dim sSplitHostname() As String
            ' Only the text before the first "(" is shown and kept. For "myhost(2)", Split gives
            ' "myhost" and "2)", UBound is 1 and the box shows "myhost". Without "(" the array has
            ' one element and the full name is used, and a profile saved again through GetProfile
            ' keeps only what the box shows.
            sSplitHostname = Split(rec.m_sHostName, "(")
            If UBound(sSplitHostname) = 0 Then
                txtHostName.Text = rec.m_sHostName
                sHostName = rec.m_sHostName
            Else
                txtHostName.Text = sSplitHostname(0)
                'UPGRADE_WARNING: Couldn't resolve default property of object sHostName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                sHostName = sSplitHostname(0)
            End If

            txtUserName.Text = rec.m_sUserName
            'UPGRADE_WARNING: Couldn't resolve default property of object sUserName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sUserName = rec.m_sUserName
            ' The password goes into the box exactly as stored, and GetProfile saves it back
            ' untrimmed.
            txtPassword.Text = rec.m_sPassWord
            txtLocalFolder.Text = rec.m_sLocalFolder
            'UPGRADE_WARNING: Couldn't resolve default property of object sLocalFolder. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sLocalFolder = rec.m_sLocalFolder
            txtRemoteFolder.Text = rec.m_sRemoteFolder
            'UPGRADE_WARNING: Couldn't resolve default property of object sRemoteFolder. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sRemoteFolder = rec.m_sRemoteFolder

            ' The form keeps the record's list object, so GetProfile puts this same list into the
            ' next record unless the ignore dialog replaces it first.
            m_oIgnoreList = rec.m_oIgnoreList
            If m_oIgnoreList Is Nothing Then
                txtIgnoringList.Text = "No items in the ignore list"
            Else
                ' Str$ puts a leading space before a positive number, so three items read " 3
                ' items ignored". An existing but empty list reads " 0 items ignored" rather than
                ' the Nothing message.
                txtIgnoringList.Text = Str$(m_oIgnoreList.Count) & " items ignored"
            End If
            ' The port and data timeout are shown with CStr. The operation timeout is shown
            ' through ModFunction.GetMinuteSeconds, and GetProfile reads it back with
            ' ModFunction.GetSecondsFromTime, so those two calls form the load and save path for
            ' that value.
            txtServerPort.Text = CStr(rec.m_iServerPort)
            'UPGRADE_WARNING: Change of Text has a new behavior.
            dtSerTimeout.Text = ModFunction.GetMinuteSeconds(rec.m_iOperTimeout)
            txtDataTimeout.Text = CStr(rec.m_iDataTimeout)
            txtLoginRetries.Text = CStr(rec.m_iLoginRetries)

            ' The check boxes are set from the Booleans, reversing GetProfile's mapping, so each
            ' box ends fully checked or unchecked.
            If rec.m_bResumeDownload = True Then
                chkResDownload.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkResDownload.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            If rec.m_bResumeUpload = True Then
                chkResUpload.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkResUpload.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            If rec.m_bSafeTransfer = True Then
                chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkSafeTransfer.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            '---> Fill filters

            If rec.m_iRfnp = enmRFNP.eIncludeFiles Then
                cmbRfnp.SelectedIndex = 3
            ElseIf rec.m_iRfnp = enmRFNP.eExcludeFiles Then
                cmbRfnp.SelectedIndex = 4
            ElseIf rec.m_iRfnp = enmRFNP.eANYFILE Then
                cmbRfnp.SelectedIndex = 2
            ElseIf rec.m_iRfnp = enmRFNP.eANYFOLDER Then
                cmbRfnp.SelectedIndex = 1
            ElseIf rec.m_iRfnp = 0 Then
                cmbRfnp.SelectedIndex = 0
            Else
                cmbRfnp.SelectedIndex = 5
            End If

            ' The local file filter tests six members and has no Else, so a stored value matching
            ' none of them leaves cmbLFnp at whatever index it already had.
            If rec.m_iLfnp = enmLFNP.eIncludeFiles Then
                cmbLFnp.SelectedIndex = 3
            ElseIf rec.m_iLfnp = enmLFNP.eExcludeFiles Then
                cmbLFnp.SelectedIndex = 4
            ElseIf rec.m_iLfnp = enmLFNP.eANYFILE Then
                cmbLFnp.SelectedIndex = 2
            ElseIf rec.m_iLfnp = enmLFNP.eANYFOLDER Then
                cmbLFnp.SelectedIndex = 1
            ElseIf rec.m_iLfnp = enmLFNP.eALL Then
                cmbLFnp.SelectedIndex = 0
            ElseIf rec.m_iLfnp = enmLFNP.eNOSUBFOLDERS Then
                cmbLFnp.SelectedIndex = 5
            End If

            'Folder filters
            If rec.m_iLfoldernp = enmLFOLDERNP.eALL Then
                ' The chain tests four members and sends any other value to index 4, the
                ' no-subfolders entry.
                cmbLFRNP.SelectedIndex = 0
            ElseIf rec.m_iLfoldernp = enmLFOLDERNP.eANYFOLDER Then
                cmbLFRNP.SelectedIndex = 1
            ElseIf rec.m_iLfoldernp = enmLFOLDERNP.eFOLDERSEQ Then
                cmbLFRNP.SelectedIndex = 2
            ElseIf rec.m_iLfoldernp = enmLFOLDERNP.eFOLDERRE Then
                cmbLFRNP.SelectedIndex = 3
            Else
                cmbLFRNP.SelectedIndex = 4 'no subfolders
            End If

            ' The remote folder filter uses the same four tests and index-4 fallback as the local
            ' one.
            If rec.m_iRfoldernp = enmRFOLDERNP.eALL Then
                cmbRFRNP.SelectedIndex = 0
            ElseIf rec.m_iRfoldernp = enmRFOLDERNP.eANYFOLDER Then
                cmbRFRNP.SelectedIndex = 1
            ElseIf rec.m_iRfoldernp = enmRFOLDERNP.eFOLDERSEQ Then
                cmbRFRNP.SelectedIndex = 2
            ElseIf rec.m_iRfoldernp = enmRFOLDERNP.eFOLDERRE Then
                cmbRFRNP.SelectedIndex = 3
            Else
                cmbRFRNP.SelectedIndex = 4  'no subfolders
            End If

            ' chkActiveMode is set through Checked, while chkSubFolder below is set through
            ' CheckState.
            chkActiveMode.Checked = rec.m_bActive

            If rec.m_bInclSubFol = True Then
                chkSubFolder.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkSubFolder.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            ' Cleared on every load, whatever the record holds, in line with GetProfile writing
            ' m_bRemoteCache as False and m_iCacheExpiry as -1 for every profile.
            chkDirCache.CheckState = System.Windows.Forms.CheckState.Unchecked


        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "FillControls"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Opens the remote folder picker with the typed login details and the proxy settings from
    ''' GetRegConnDetails, and copies the chosen folder into txtRemoteFolder on OK.
    ''' </summary>
    Private Sub cmdRemoteBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoteBrowse.Click
        Dim oConnectionDetails As AutoFTPManager.AFMProfileFunctions.modProfile.udtConnectionDetails
        Dim oRemoteFolder As frmRemoteFolder = Nothing
        Try

            ' The four checks run in order and stop at the first empty field, so the user sees one
            ' message at a time. Only the empty string fails, and the port's value is not
            ' range-checked here.
            If txtHostName.Text = "" Then
                'Invalid IP
                ShowMsgBox(AFM_Messages.CmsgEnterHostName, Me)
                Exit Sub
            End If

            If txtUserName.Text = "" Then
                ShowMsgBox(AFM_Messages.CmsgEnterUserName, Me)
                Exit Sub
            End If

            If txtPassword.Text = "" Then
                ShowMsgBox(AFM_Messages.CmsgEnterPassword, Me)
                Exit Sub
            End If

            If txtServerPort.Text = "" Then
                'Invalid Server Port
                ShowMsgBox(AFM_Messages.CmsgEnterPort, Me)
                Exit Sub
            End If

            ' GetRegConnDetails supplies the proxy type and settings, while the host, user,
            ' password and port still come from the form.
            oConnectionDetails = GetRegConnDetails()

            '---Get the connection type
            If oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then
                ' For a direct connection, the proxy name is empty, 1080 is passed as the proxy
                ' port, and no proxy login is passed.
                oRemoteFolder = New frmRemoteFolder(txtHostName.Text.Trim(), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", CInt(Val(txtServerPort.Text)), 1080, False, Nothing, Nothing, False, False, Nothing)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then
                ' SOCKS4 and SOCKS4A pass the proxy name and port but pass False and Nothing for
                ' the proxy login.
                oRemoteFolder = New frmRemoteFolder(txtHostName.Text.Trim(), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4, oConnectionDetails.m_sProxyName, CInt(Val(txtServerPort.Text)), oConnectionDetails.m_iProxyPort, False, Nothing, Nothing, False, False, Nothing)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then
                oRemoteFolder = New frmRemoteFolder(txtHostName.Text.Trim(), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK4A, oConnectionDetails.m_sProxyName, CInt(Val(txtServerPort.Text)), oConnectionDetails.m_iProxyPort, False, Nothing, Nothing, False, False, Nothing)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                ' SOCKS5 adds the stored proxy login flag, name and password.
                oRemoteFolder = New frmRemoteFolder(txtHostName.Text.Trim(), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_SOCK5, oConnectionDetails.m_sProxyName, CInt(Val(txtServerPort.Text)), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, False, False, Nothing)
            ElseIf oConnectionDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                ' Dial-up is the only branch that passes chkActiveMode, the auto-dial flag and the
                ' connection name. The other branches pass False, False and Nothing for those
                ' three.
                oRemoteFolder = New frmRemoteFolder(txtHostName.Text.Trim(), txtUserName.Text, txtPassword.Text, FTPConnectionTypes.SOCKTYPE_DIALUP, oConnectionDetails.m_sProxyName, CInt(Val(txtServerPort.Text)), oConnectionDetails.m_iProxyPort, oConnectionDetails.m_bUseAunthentication, oConnectionDetails.m_sLoginName, oConnectionDetails.m_sLoginPassWord, chkActiveMode.Checked, oConnectionDetails.m_bAutoDialUp, oConnectionDetails.m_sDialUpConnectionName)
            End If

            ' The dialog is modal with this form as owner. Only an OK result changes
            ' txtRemoteFolder, and Cancel leaves the typed folder as it was.
            If oRemoteFolder.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                txtRemoteFolder.Text = oRemoteFolder.m_sProfileRemoteFolder
            End If

            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            oRemoteFolder.Dispose()

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "cmdRemoteBrowse_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmIgnore with the current connection settings and ignore list, and adopts the edited
    ''' list on OK.
    ''' </summary>
    Private Sub cmdIgnoringList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIgnoringList.Click
        Dim oIgnoreList As frmIgnore
        Dim ConnectionParam As modIgnoreConnection.udtIgnoreConnectionParams

        Try

            ' IsValidInput for the sync-folder panel must pass first. When it fails, nothing is
            ' opened and the list is unchanged.
            If Not IsValidInput(SelectedPanelEnum.SynchFolder) Then Exit Sub

            ' oConnectionDetails is not declared in this method, so this call writes a form-level
            ' field that btnIncludeList_Click also overwrites.
            oConnectionDetails = GetRegConnDetails()

            ' The profile name comes from the form field, and the host, login, folders, subfolder
            ' flag and mode come from the controls. The proxy and dial-up settings come from
            ' GetRegConnDetails, and the text is copied untrimmed, unlike in GetProfile.
            ConnectionParam.m_sProfileName = m_sProfileName
            ConnectionParam.m_sHostName = txtHostName.Text
            ConnectionParam.m_sUserName = txtUserName.Text
            ConnectionParam.m_sPassWord = txtPassword.Text
            ConnectionParam.m_iProxyType = oConnectionDetails.m_iProxyType
            ConnectionParam.m_sProxyName = oConnectionDetails.m_sProxyName
            ConnectionParam.m_iProxyPort = oConnectionDetails.m_iProxyPort
            ConnectionParam.m_bUseAunthentication = oConnectionDetails.m_bUseAunthentication
            ConnectionParam.m_sLoginName = oConnectionDetails.m_sLoginName
            ConnectionParam.m_sLoginPassWord = oConnectionDetails.m_sLoginPassWord
            ConnectionParam.m_sDialUpConnectionName = oConnectionDetails.m_sDialUpConnectionName
            ConnectionParam.m_bAutoDialUp = oConnectionDetails.m_bAutoDialUp
            ConnectionParam.m_sLocalFolder = txtLocalFolder.Text
            ConnectionParam.m_sRemoteFolder = txtRemoteFolder.Text
            ConnectionParam.m_bInclSubFol = chkSubFolder.Checked
            ConnectionParam.m_bActive = chkActiveMode.Checked
            ' Val and CInt turn the port text into a number as GetProfile does, so an empty box
            ' gives 0.
            ConnectionParam.m_iServerPort = CInt(Val(txtServerPort.Text))

            oIgnoreList = New frmIgnore(ConnectionParam)
            ' The dialog starts from the form's current list, which may be the one loaded by
            ' FillControls or the result of an earlier OK.
            oIgnoreList.m_oIgnoreList = m_oIgnoreList

            If oIgnoreList.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' On OK the form's list is replaced by the dialog's, so the next GetProfile call
                ' puts it in the record. On Cancel the earlier list stays.
                m_oIgnoreList = oIgnoreList.m_oIgnoreList
                txtIgnoringList.Text = Str$(m_oIgnoreList.Count) & " items ignored"
            End If

            oIgnoreList.Dispose()

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "cmdIgnoringList_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    Private Sub txtHostName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHostName.KeyPress
        Try

            Dim KeyAscii As Short = Asc(e.KeyChar)
            ' Blocks backslash, <, >, *, ?, |, # and the double quote (code 34). All other keys
            ' pass, including "(", which FillControls later splits on when the profile is loaded.
            If e.KeyChar = "\" Or e.KeyChar = "<" Or e.KeyChar = ">" Or e.KeyChar = "*" Or e.KeyChar = "?" Or e.KeyChar = "|" Or e.KeyChar = "#" Or Asc(e.KeyChar) = 34 Then
                KeyAscii = 0
            End If

            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "txtHostName_KeyPress"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as cmdIgnoringList_Click, but for frmInclude and m_oIncludeList, with
    ''' the count shown in txtIncludeList.
    ''' </summary>
    Private Sub btnIncludeList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncludeList.Click
        Dim oIncludeList As frmInclude
        Dim ConnectionParam As modIgnoreConnection.udtIgnoreConnectionParams
        Try
            If Not IsValidInput(SelectedPanelEnum.SynchFolder) Then Exit Sub

            ' Shares the form-level oConnectionDetails with cmdIgnoringList_Click, and each call
            ' refreshes it from GetRegConnDetails before use.
            oConnectionDetails = GetRegConnDetails()

            ConnectionParam.m_sProfileName = m_sProfileName
            ConnectionParam.m_sHostName = txtHostName.Text
            ConnectionParam.m_sUserName = txtUserName.Text
            ConnectionParam.m_sPassWord = txtPassword.Text
            ConnectionParam.m_iProxyType = oConnectionDetails.m_iProxyType
            ConnectionParam.m_sProxyName = oConnectionDetails.m_sProxyName
            ConnectionParam.m_iProxyPort = oConnectionDetails.m_iProxyPort
            ConnectionParam.m_bUseAunthentication = oConnectionDetails.m_bUseAunthentication
            ConnectionParam.m_sLoginName = oConnectionDetails.m_sLoginName
            ConnectionParam.m_sLoginPassWord = oConnectionDetails.m_sLoginPassWord
            ConnectionParam.m_sDialUpConnectionName = oConnectionDetails.m_sDialUpConnectionName
            ConnectionParam.m_bAutoDialUp = oConnectionDetails.m_bAutoDialUp
            ConnectionParam.m_sLocalFolder = txtLocalFolder.Text
            ConnectionParam.m_sRemoteFolder = txtRemoteFolder.Text
            ConnectionParam.m_bInclSubFol = chkSubFolder.Checked
            ConnectionParam.m_bActive = chkActiveMode.Checked
            ConnectionParam.m_iServerPort = CInt(Val(txtServerPort.Text))

            oIncludeList = New frmInclude(ConnectionParam)
            oIncludeList.m_oIncludeList = m_oIncludeList

            If oIncludeList.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' Replacing m_oIncludeList here is what GetProfile later copies into
                ' rec.m_oIncludeList.
                m_oIncludeList = oIncludeList.m_oIncludeList
                txtIncludeList.Text = Str$(m_oIncludeList.Count) & " items included"
            End If

            oIncludeList.Dispose()

        Catch ex As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "frmProfileNewWizard"
                .SubroutineNameForBug = "btnIncludeList_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Enables the ignore-list box and button only while rbIgnore is checked, and
    ''' rbInclude_CheckedChanged does the same for the include controls.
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
    ''' Handles both date combos, and cmbLfNewer here is the same control GetProfile reads as
    ''' cmbLFNewer, since VB names ignore case. When m_bShowTimeMessage is True, the warning shows
    ''' and bDisplayTime is cleared, so it appears once until bDisplayTime is set again. When
    ''' m_bShowTimeMessage is False, bDisplayTime stays set.
    ''' </summary>
    Private Sub cmbRfNewer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLfNewer.SelectedIndexChanged, cmbRfNewer.SelectedIndexChanged
        If bDisplayTime Then

            ' Both combos at index 0 means no date test on either side, so no warning appears.
            ' Moving the remote combo to index 2 while the local one stays at 0 gets past this
            ' test.
            If cmbRfNewer.SelectedIndex = 0 And cmbLfNewer.SelectedIndex = 0 Then Exit Sub

            If m_bShowTimeMessage Then
                ShowCustomMsgBox(AFMCustomMessages.CmsgTimeFuture, Me)
                bDisplayTime = False
            End If

        End If
    End Sub

End Class
End Namespace
