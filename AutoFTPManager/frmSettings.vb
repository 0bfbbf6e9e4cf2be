' Loads the application's connection, proxy, keep-alive, transfer and startup options into a
' tabbed settings dialog, and writes them back only when OK passes validation. OnLoad runs
' InitialiseControls, which reads each group from registry helpers and from the main form held in
' g_oFrmMain. The server-type combo drives which proxy, authentication and dial-up controls are
' enabled or visible. On OK, IsValidInput stops at the first bad field and records which tab and
' control to focus. Otherwise it saves general and connection settings, then options, then FTP
' transfer settings, and closes with DialogResult.OK.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.IO
Imports AFMUIL.clsImportProfile
Imports AFMUIL.clsExportProfile
Namespace AutoFTPManager
Public Class frmSettings
	Inherits System.Windows.Forms.Form
	
#Region "Declare structures"
	'structure to hold generaL settings for use by the form
	Friend Structure udtGeneralSettings
		''' <summary>
		''' Fields of this structure are passed to RegSaveGeneralSettings and read back from
		''' RegGetGeneralSettings, so they are the persisted form of the General tab.
		''' </summary>
		Dim m_bEnableKeepAlive As Boolean
		''' <summary>
		''' Whole seconds parsed with Val from txtKAInterval; FillGeneralSettings shows a value of 0
		''' or below as an empty box.
		''' </summary>
		Dim m_iKeepAliveIntervalSecs As Integer
		''' <summary>
		''' Holds "NOOP" or "PWD". Saving writes "PWD" when neither radio button is checked, while
		''' loading falls back to NOOP for any other stored text.
		''' </summary>
		Dim m_sKeepAliveCommand As String
		Dim m_bContinueOnError As Boolean
		''' <summary>
		''' Treated as minutes on load: GetHHMMFromString splits it into hours and minutes for the
		''' time picker.
		''' </summary>
		Dim m_iIgnoreSynchTimeDiff As Integer
	End Structure
	
#End Region
	
#Region "Declare form level variable"
	Dim m_iProxyType As FTPConnectionTypes
	Dim m_sProxyName As String
	Dim m_iProxyPort As Integer
	Dim m_bUseAunthentication As Boolean
	Dim m_sLoginName As String
	Dim m_sLoginPassWord As String
	Dim m_sDialUpConnectionName As String
	Dim m_bAutoDialUp As Boolean
	
	Dim m_iServerPort As Short
	''' <summary>
	''' IsValidInput sets these two targets and btnOk_Click reads them. Until a check fails they
	''' hold fresh instances, so the focus calls never see Nothing.
	''' </summary>
	Dim m_ControlToFocusAfterValidate As New Control
	Dim m_TabToFocusAfterValidate As New TabPage
	
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	
#Region "Form Methods"

    ''' <summary>
    ''' Controls are filled before the base OnLoad raises the Load event, so Load handlers see
    ''' loaded values. The help topic is attached to the form here as well.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        InitialiseControls()
        AFMProfileFunctions.modProfile.SetHelpString(Me, "ConfiguringInternetConnection.htm")
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Validation gates every save: nothing is written unless all checks in IsValidInput pass.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If IsValidInput() = False Then
            ' The tab is selected before Focus is called, because a control on a tab page that is
            ' not shown cannot take focus.
            tabSettings.SelectedTab = m_TabToFocusAfterValidate
            m_ControlToFocusAfterValidate.Focus()
        Else
            ' The three save steps are independent writes, run in this order: general and
            ' connection settings, then options on the main form, then FTP transfer settings.
            SaveSettings()
            SaveOptionsSettings()
            SaveFTPSettingInRegistry()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes without writing anything, so all edits made in the dialog are discarded.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Combo indexes are interpreted as follows: 0 disables all proxy fields; 1 swaps in the
    ''' dial-up panel; 2 and 3 enable proxy name and port only; 4 also enables the authentication
    ''' checkbox. The same indexes are checked in IsValidInput and stored as the proxy type by
    ''' SaveConnectionSettings.
    ''' </summary>
    Private Sub cmbServerType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbServerType.SelectedIndexChanged
        Try
            pnlConnectionType.Visible = True


            If cmbServerType.SelectedIndex = 0 Then
                txtProxyName.Enabled = False
                _lblFTPServer_4.Enabled = False
                _lblFTPServer_6.Enabled = False
                _lblFTPServer_7.Enabled = False
                _lblFTPServer_10.Enabled = False
                chkAuthenticate.Enabled = False
                txtProxyName.Enabled = False
                txtProxyPort.Enabled = False
                txtLoginName.Enabled = False
                txtLoginPassword.Enabled = False

                txtProxyName.BackColor = System.Drawing.SystemColors.InactiveBorder
                txtLoginName.BackColor = System.Drawing.SystemColors.InactiveBorder
                txtLoginPassword.BackColor = System.Drawing.SystemColors.InactiveBorder
                txtProxyPort.BackColor = System.Drawing.SystemColors.InactiveBorder
            End If

            If cmbServerType.SelectedIndex = 2 Or cmbServerType.SelectedIndex = 3 Then
                txtProxyName.Enabled = True
                txtProxyPort.Enabled = True
                txtProxyPort.BackColor = System.Drawing.SystemColors.HighlightText
                txtProxyName.BackColor = System.Drawing.SystemColors.HighlightText
                _lblFTPServer_4.Enabled = True
                _lblFTPServer_10.Enabled = True

                _lblFTPServer_6.Enabled = False
                _lblFTPServer_7.Enabled = False
                chkAuthenticate.Enabled = False
                txtLoginName.Enabled = False
                txtLoginPassword.Enabled = False
                txtLoginName.BackColor = System.Drawing.SystemColors.InactiveBorder
                txtLoginPassword.BackColor = System.Drawing.SystemColors.InactiveBorder
                pnlConnectionType.Show()
            End If
            If cmbServerType.SelectedIndex = 4 Then
                txtProxyName.Enabled = True
                txtProxyPort.Enabled = True
                txtProxyPort.BackColor = System.Drawing.SystemColors.HighlightText
                txtProxyName.BackColor = System.Drawing.SystemColors.HighlightText
                _lblFTPServer_4.Enabled = True
                _lblFTPServer_10.Enabled = True
                chkAuthenticate.Enabled = True
                _lblFTPServer_6.Enabled = False
                _lblFTPServer_7.Enabled = False
                txtLoginName.Enabled = False
                txtLoginPassword.Enabled = False
                txtLoginName.BackColor = System.Drawing.SystemColors.InactiveBorder
                txtLoginPassword.BackColor = System.Drawing.SystemColors.InactiveBorder
                ' The lines above have just disabled the login boxes, so the authentication
                ' handler is re-run to re-enable them when the box is already checked.
                If chkAuthenticate.Checked Then chkAuthenticate_CheckStateChanged(chkAuthenticate, New System.EventArgs())
                pnlConnectionType.Show()
            End If

            If cmbServerType.SelectedIndex = 1 Then

                gbAuthentication.Visible = False
                pnlConnectionType.Hide()

                pnlDialUp.Visible = True
                ' Pumps pending messages so the dial-up panel is drawn before the RAS entry
                ' enumeration in FillDialUpCombo runs.
                System.Windows.Forms.Application.DoEvents()
                FillDialUpCombo()
            Else

                gbAuthentication.Visible = True
                ' Sizes and places the hidden dial-up panel over the connection panel's area, 10
                ' pixels below the combo, so the two panels occupy the same spot when swapped.
                pnlDialUp.Height = pnlConnectionType.Height
                pnlDialUp.Top = cmbServerType.Top + cmbServerType.Height + 10
                pnlDialUp.Left = pnlConnectionType.Left
                pnlDialUp.Width = pnlConnectionType.Width
                pnlDialUp.Visible = False

                System.Windows.Forms.Application.DoEvents()

            End If


        Catch ex As Exception
            ' Unexpected errors are reported through frmSendError with the form name, routine
            ' name, message, stack trace and source, and a fixed number of -1. Every handler with
            ' a Try block in this form does the same.
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "cmbServerType_SelectedIndexChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try
    End Sub

    Private Sub chkAuthenticate_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAuthenticate.CheckStateChanged
        Try
            ' Login fields are enabled only when the box is checked and a proxy type is chosen,
            ' meaning any index other than 0 or 1.
            If chkAuthenticate.CheckState = CheckState.Checked And cmbServerType.SelectedIndex <> 0 And cmbServerType.SelectedIndex <> 1 Then
                _lblFTPServer_6.Enabled = True
                _lblFTPServer_7.Enabled = True
                txtLoginName.Enabled = True
                txtLoginPassword.Enabled = True
                txtLoginName.BackColor = System.Drawing.SystemColors.HighlightText
                txtLoginPassword.BackColor = System.Drawing.SystemColors.HighlightText
            Else
                _lblFTPServer_6.Enabled = False
                _lblFTPServer_7.Enabled = False
                txtLoginName.Enabled = False
                txtLoginPassword.Enabled = False
                txtLoginName.BackColor = System.Drawing.SystemColors.InactiveCaptionText
                txtLoginPassword.BackColor = System.Drawing.SystemColors.InactiveCaptionText
            End If

        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "chkAuthenticate_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Unchecking clears the interval and disables its controls. Checking restores a default of 25
    ''' when the box is empty, and selects NOOP when no command is selected.
    ''' </summary>
    Private Sub chkKeepAlive_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKeepAlive.CheckStateChanged
        Try
            If chkKeepAlive.Checked = False Then
                txtKAInterval.Clear()
                txtKAInterval.Enabled = False
                rbNOOP.Enabled = False
                rbPWD.Enabled = False
            Else
                If txtKAInterval.Text = "" Then
                    txtKAInterval.Text = "25"
                End If
                txtKAInterval.Enabled = True
                If rbNOOP.Checked = False And rbPWD.Checked = False Then
                    rbNOOP.Checked = True
                End If

                rbNOOP.Enabled = True
                rbPWD.Enabled = True
            End If
        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "chkKeepAlive_CheckStateChanged"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try
    End Sub
#End Region

#Region "Form functions"

	''' <summary>
	''' General settings are written before connection settings.
	''' </summary>
	Private Sub SaveSettings()

        SaveGeneralSettings()
        SaveConnectionSettings()

    End Sub

    ''' <summary>
    ''' Fill order matters: FillConnectionDetails sets the server-type index, which fires the
    ''' SelectedIndexChanged handler. For a stored dial-up type, that handler fills the dial-up
    ''' combo before the loop that selects the saved entry.
    ''' </summary>
    Private Sub InitialiseControls()
        FillGeneralSettings()
        fillOptionsSettings()
        FillConnectionDetails()
        FillFTPDetails()
    End Sub
	''' <summary>
	''' Lists the RAS phonebook entries returned by cRasDial from LBound to UBound and preselects
	''' the first one. A FileNotFoundException while the RasDial component is loaded is shown as the
	''' AFM_NO_DIALUP message instead of an error report.
	''' </summary>
	Private Sub FillDialUpCombo()
        Dim index As Integer
        Try
            Dim objRasDial As New RasDial.cRasDial
            cmbDialUpEnum.Items.Clear()
            Dim sRasEntries() As String
            sRasEntries = objRasDial.EnumRasEntryNames
            For index = LBound(sRasEntries) To UBound(sRasEntries)
                cmbDialUpEnum.Items.Add(sRasEntries(index))
            Next
            If cmbDialUpEnum.Items.Count > 0 Then
                cmbDialUpEnum.SelectedIndex = 0
            End If
        Catch ex As System.IO.FileNotFoundException
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_NO_DIALUP, Me)
        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "FillDialUpCombo"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the combo index as the proxy type. Fields that do not apply to the chosen type are
    ''' cleared to Nothing, 0 or False, so values from an earlier type are not kept.
    ''' </summary>
    Private Sub SaveConnectionSettings()
        Dim objConnectionDetails As AFMProfileFunctions.modProfile.udtConnectionDetails
        With objConnectionDetails
            .m_iProxyType = cmbServerType.SelectedIndex
            If .m_iProxyType <> FTPConnectionTypes.SOCKTYPE_NOSOCK And .m_iProxyType <> FTPConnectionTypes.SOCKTYPE_DIALUP Then
                .m_sProxyName = txtProxyName.Text
                ' Val reads the leading number, so "1080" gives 1080 and non-numeric text gives 0;
                ' IsValidInput has already rejected that case for proxy types.
                .m_iProxyPort = Val(txtProxyPort.Text)
                .m_bUseAunthentication = chkAuthenticate.Checked
                If .m_bUseAunthentication = True Then
                    .m_sLoginName = txtLoginName.Text
                    .m_sLoginPassWord = txtLoginPassword.Text
                Else
                    .m_sLoginName = Nothing
                    .m_sLoginPassWord = Nothing
                End If
            Else
                .m_sProxyName = Nothing
                .m_iProxyPort = 0
                .m_bUseAunthentication = False
                .m_sLoginName = Nothing
                .m_sLoginPassWord = Nothing
            End If

            If .m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                .m_sDialUpConnectionName = cmbDialUpEnum.Text
            Else
                .m_sDialUpConnectionName = Nothing
            End If

            If .m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                .m_bAutoDialUp = chkAutoDial.Checked
            Else
                .m_bAutoDialUp = False
            End If
        End With
        ' Whichever fields were set or cleared above are written together in a single call.
        RegSaveConnDetails(objConnectionDetails)
    End Sub

    ''' <summary>
    ''' Loads the saved connection details from the registry and puts them back into the proxy and
    ''' dial-up controls.
    ''' </summary>
    Private Sub FillConnectionDetails()
        Dim objConnectionDetails As New AFMProfileFunctions.modProfile.udtConnectionDetails
        Dim i As Integer

        objConnectionDetails = GetRegConnDetails()

        ' Raises cmbServerType_SelectedIndexChanged, which sets which controls are enabled for the
        ' stored type.
        cmbServerType.SelectedIndex = objConnectionDetails.m_iProxyType
        txtProxyName.Text = objConnectionDetails.m_sProxyName
        chkAuthenticate.Checked = objConnectionDetails.m_bUseAunthentication
        ' Called directly because assigning Checked its current value raises no event, and the
        ' login boxes must still match the loaded type and flag.
        chkAuthenticate_CheckStateChanged(chkAuthenticate, New System.EventArgs())
        txtLoginName.Text = objConnectionDetails.m_sLoginName
        txtLoginPassword.Text = objConnectionDetails.m_sLoginPassWord
        chkAutoDial.Checked = objConnectionDetails.m_bAutoDialUp
        ' A stored port of 0 (no proxy) is shown as the text "0".
        txtProxyPort.Text = CStr(objConnectionDetails.m_iProxyPort)

        ' The saved dial-up name is matched by exact text. If nothing matches, or the combo was
        ' not filled because the type is not dial-up, the selection set by FillDialUpCombo is
        ' kept.
        For i = 0 To cmbDialUpEnum.Items.Count - 1
            If objConnectionDetails.m_sDialUpConnectionName = cmbDialUpEnum.Items(i) Then
                cmbDialUpEnum.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the General tab into a udtGeneralSettings and writes it with RegSaveGeneralSettings.
    ''' </summary>
    Private Sub SaveGeneralSettings()
        Dim udtGeneralSetting As udtGeneralSettings
        With udtGeneralSetting
            .m_bEnableKeepAlive = chkKeepAlive.Checked
            ' Val on the trimmed text turns " 25 " into 25 and an empty box into 0.
            .m_iKeepAliveIntervalSecs = CInt(Val(txtKAInterval.Text.Trim))
            If rbNOOP.Checked = True Then
                .m_sKeepAliveCommand = "NOOP"
            ElseIf rbPWD.Checked = True Then
                .m_sKeepAliveCommand = "PWD"
            Else
                .m_sKeepAliveCommand = "PWD"
            End If
            .m_bContinueOnError = chkContinueTransfer.Checked
            .m_iIgnoreSynchTimeDiff = CInt(Val(dtpSynchTimeDiff.Text.Trim))
        End With
        RegSaveGeneralSettings(udtGeneralSetting)
    End Sub


    ''' <summary>
    ''' Loads saved general settings into the General tab, mapping the stored command text to the
    ''' matching radio button.
    ''' </summary>
    Private Sub FillGeneralSettings()
        Dim objGeneralSettings As udtGeneralSettings
        objGeneralSettings = RegGetGeneralSettings()
        chkKeepAlive.Checked = objGeneralSettings.m_bEnableKeepAlive
        If objGeneralSettings.m_iKeepAliveIntervalSecs > 0 Then
            txtKAInterval.Text = objGeneralSettings.m_iKeepAliveIntervalSecs.ToString
        Else
            txtKAInterval.Text = ""
        End If

        If objGeneralSettings.m_sKeepAliveCommand = "NOOP" Then
            rbNOOP.Checked = True
        ElseIf objGeneralSettings.m_sKeepAliveCommand = "PWD" Then
            rbPWD.Checked = True
        Else
            rbNOOP.Checked = True
        End If
        chkContinueTransfer.Checked = objGeneralSettings.m_bContinueOnError
        ' The picker is reset to midnight first, then given the stored time.
        dtpSynchTimeDiff.Value = Date.Parse("0:0")
        ' For example, 90 minutes becomes "1:30" through GetHHMMFromString, which is parsed as a
        ' time of day and shown as 1:30.
        dtpSynchTimeDiff.Value = Date.Parse(GetHHMMFromString(objGeneralSettings.m_iIgnoreSynchTimeDiff))
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure returns False. Each failure shows its
    ''' message and records the tab and control btnOk_Click will focus. Proxy checks apply only for
    ''' indexes 2 to 4, and authentication checks only for index 4.
    ''' </summary>
    Private Function IsValidInput() As Boolean
        If cmbServerType.SelectedIndex <> 0 And cmbServerType.SelectedIndex <> 1 And Len(txtProxyName.Text) < 1 Then
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_INVALID_PROXY_NAME, Me)
            m_TabToFocusAfterValidate = tbpProxySettings
            m_ControlToFocusAfterValidate = txtProxyName
            Return False
        End If

        If cmbServerType.SelectedIndex <> 0 And cmbServerType.SelectedIndex <> 1 And Len(txtProxyPort.Text) < 1 Then
            ' A Yes answer puts in port 1080 and validation continues. That value then passes the
            ' numeric check below.
            If ShowMsgBox(AFM_Message.AFM_Messages.AFM_INVALID_PROXY_PORT, Me) = MsgBoxResult.Yes Then
                txtProxyPort.Text = "1080"
            Else
                m_TabToFocusAfterValidate = tbpProxySettings
                m_ControlToFocusAfterValidate = txtProxyPort
                Return False
            End If
        End If

        If cmbServerType.SelectedIndex = 4 And chkAuthenticate.CheckState = CheckState.Checked And Len(txtLoginName.Text) < 1 Then
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_INVALID_PROXY_USERNAME, Me)
            m_TabToFocusAfterValidate = tbpProxySettings
            m_ControlToFocusAfterValidate = txtLoginName
            Return False
        End If

        If cmbServerType.SelectedIndex = 4 And chkAuthenticate.CheckState = CheckState.Checked And Len(txtLoginPassword.Text) < 1 Then
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_INVALID_PROXY_PASSWORD, Me)
            m_TabToFocusAfterValidate = tbpProxySettings
            m_ControlToFocusAfterValidate = txtLoginPassword
            Return False
        End If
        If cmbServerType.SelectedIndex <> 0 And cmbServerType.SelectedIndex <> 1 Then


            ' Catches ports that are not numeric or below 1, e.g. "12a" fails IsNumeric and "0"
            ' fails the range test.
            If IsNumeric(txtProxyPort.Text) = False Or Val(txtProxyPort.Text) < 1 Then
                ShowMsgBox(AFM_Message.AFM_Messages.AFM_INVALID_PROXY_PORT, Me)
                m_TabToFocusAfterValidate = tbpProxySettings
                m_ControlToFocusAfterValidate = txtProxyPort
                Return False
            End If
        End If

        ' The interval is checked only while keep-alive is enabled. An empty box gives Val 0 and
        ' fails.
        If chkKeepAlive.Checked = True And Val(txtKAInterval.Text) < 1 Then
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_INVALID_KEEPALIVEINTERVAL, Me)
            m_TabToFocusAfterValidate = tbpGeneral
            m_ControlToFocusAfterValidate = txtKAInterval
            Return False
        End If
        ' The data transfer timeout must be at least 1, whatever other settings are chosen.
        If Len(txtdatatransfertimeout.Text) < 1 Or Val(txtdatatransfertimeout.Text) < 1 Then
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_DATA_TRANSFER_TIMEOUT, Me)
            m_TabToFocusAfterValidate = tbAdvanceSetting
            m_ControlToFocusAfterValidate = txtdatatransfertimeout
            Return False
        End If
        ' Val of the text must be at least 1, so an empty box or "0" fails.
        If Len(txtLoginretries.Text) < 0 Or Val(txtLoginretries.Text) < 1 Then
            ShowMsgBox(AFM_Message.AFM_Messages.AFM_LOGIN_COUNT, Me)
            m_TabToFocusAfterValidate = tbAdvanceSetting
            m_ControlToFocusAfterValidate = txtLoginretries
            Return False
        End If
        Return True
    End Function

    Private Function IsValidIpAddress(ByVal sString As String) As Boolean
        Dim arr() As String
        Dim i As Integer
        If sString <> Nothing Then
            arr = sString.Split(".")
            If arr.Length <> 4 Then
                Return False
            End If
            For i = 0 To 3
                If Val(arr(i)) < 1 Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds an FTPGeneralSetting from the Advanced tab and saves it with
    ''' modFTPSetting.SetFTPSetting. If any conversion throws, the error form is shown and
    ''' SetFTPSetting is not reached, while btnOk_Click still closes the dialog.
    ''' </summary>
    Private Function SaveFTPSettingInRegistry()

        Dim setFTPSetting As FTPGeneralSetting
        Try
            ' Convert.ToInt16 throws for text beyond the Int16 range, so a value above 32767 goes
            ' to the Catch block.
            setFTPSetting.iLoginRetries = Convert.ToInt16(txtLoginretries.Text.Trim)
            If dtsertimeout.Text.Trim = "" Then
                ' When the picker text is blank, a "minutes : seconds" string is built from its
                ' Value and converted to seconds.
                setFTPSetting.iServerTimout = ModFunction.GetSecondsFromTime(dtsertimeout.Value.Minute.ToString & " : " & dtsertimeout.Value.Second)
            Else
                setFTPSetting.iServerTimout = ModFunction.GetSecondsFromTime(dtsertimeout.Text)
            End If
            setFTPSetting.iDataTransferTimout = Convert.ToInt16(txtdatatransfertimeout.Text.Trim)

            ' CBool on a CheckState maps Unchecked (0) to False and both Checked and Indeterminate
            ' to True.
            setFTPSetting.bResumeDownload = CBool(chkResumeDownload.CheckState)
            setFTPSetting.bResumeUpload = CBool(chkResumeUpload.CheckState)
            setFTPSetting.bUseSafeTransfer = CBool(chkSafeUpload.CheckState)

            modFTPSetting.SetFTPSetting(setFTPSetting)


        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = "frmSetting"
                .SubroutineNameForBug = "SaveFTPSettingInRegistry"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try

    End Function


    ''' <summary>
    ''' Reads the saved FTP settings into the Advanced tab and also refreshes the global
    ''' g_FTPSetting.
    ''' </summary>
    Private Sub FillFTPDetails()
        Try
            Dim FTPSettings As FTPGeneralSetting
            FTPSettings = GetGeneralFTPSetting()
            g_FTPSetting = GetGeneralFTPSetting()
            txtdatatransfertimeout.Text = FTPSettings.iDataTransferTimout
            txtLoginretries.Text = FTPSettings.iLoginRetries
            chkResumeDownload.Checked = CBool(FTPSettings.bResumeDownload)
            chkResumeUpload.Checked = CBool(FTPSettings.bResumeUpload)
            chkSafeUpload.Checked = CBool(FTPSettings.bUseSafeTransfer)

            ' The stored server timeout in seconds is turned into a minutes-and-seconds string by
            ' GetMinuteSeconds, then parsed into the picker's Date value.
            dtsertimeout.Value = Date.Parse(ModFunction.GetMinuteSeconds(FTPSettings.iServerTimout))

        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = "frmSetting"
                .SubroutineNameForBug = "FillFTPDetails"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try
    End Sub


#End Region

	Private Sub frmSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

	End Sub


   ''' <summary>
   ''' Lets only digit characters and Backspace (character code 8) into the box by marking all other
   ''' keys as handled. The other KeyPress handlers below use the same test.
   ''' </summary>
   Private Sub txtLoginretries_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoginretries.KeyPress
        If Char.IsNumber(e.KeyChar) Or Convert.ToInt16(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
   End Sub

    Private Sub txtdatatransfertimeout_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdatatransfertimeout.KeyPress
        If Char.IsNumber(e.KeyChar) Or Convert.ToInt16(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
   End Sub

    Private Sub txtKAInterval_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKAInterval.KeyPress
        If Char.IsNumber(e.KeyChar) Or Convert.ToInt16(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
   End Sub

#Region "Options tab functions"
    ''' <summary>
    ''' Copies the three option checkboxes to the main form's matching menu checks and calls its
    ''' setters for navigation, run-at-startup (passing the executable path) and minimize-to-tray.
    ''' </summary>
    Private Sub SaveOptionsSettings()
        If chkAutoNavigation.Checked = True Then
            g_oFrmMain.mnuToolsAutoNavigation.Checked = True
            g_oFrmMain.setAutomaticNavigationFlag(True)
        Else
            g_oFrmMain.mnuToolsAutoNavigation.Checked = False
            g_oFrmMain.setAutomaticNavigationFlag(False)
        End If

        If chkRunAtStart.Checked = True Then
            g_oFrmMain.mnuToolsAutoStart.Checked = True
            g_oFrmMain.runAtStartup("Auto FTP Manager", Application.ExecutablePath, True)
        Else
            g_oFrmMain.mnuToolsAutoStart.Checked = False
            g_oFrmMain.runAtStartup("Auto FTP Manager", Application.ExecutablePath, False)
        End If

        If chkRunInBackground.Checked = True Then
            g_oFrmMain.mnuToolsMinimize.Checked = True
            g_oFrmMain.minimizeToSysTray("Minimize To SysTray", "true", True)
        Else
            g_oFrmMain.mnuToolsMinimize.Checked = False
            g_oFrmMain.minimizeToSysTray("Minimize To SysTray", "false", False)
        End If
    End Sub

    ''' <summary>
    ''' Reads the main form's current navigation, startup and tray state into the checkboxes and
    ''' brings its menu checks into line at the same time.
    ''' </summary>
    Private Sub fillOptionsSettings()
        g_oFrmMain.mnuToolsAutoNavigation.Checked = g_oFrmMain.getNavigationState()
        chkAutoNavigation.Checked = g_oFrmMain.getNavigationState()
        If (g_oFrmMain.WillRunAtStartup()) Then
            g_oFrmMain.mnuToolsAutoStart.Checked = True
            chkRunAtStart.Checked = True
        Else
            g_oFrmMain.mnuToolsAutoStart.Checked = False
            chkRunAtStart.Checked = False
        End If
        If (g_oFrmMain.WillMinimizeToSysTray()) Then
            g_oFrmMain.mnuToolsMinimize.Checked = True
            chkRunInBackground.Checked = True
        Else
            g_oFrmMain.mnuToolsMinimize.Checked = False
            chkRunInBackground.Checked = False

        End If

    End Sub

   
    Private Sub txtSynchTimeDiff_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSynchTimeDiff.KeyPress
        If Char.IsNumber(e.KeyChar) Or Convert.ToInt16(e.KeyChar) = 8 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Resets the General and Options tabs to defaults: keep-alive on at 25 seconds with PWD, no
    ''' continue-on-error, a 5-minute sync difference ("0:5") and all startup options off. Nothing
    ''' is saved until OK.
    ''' </summary>
    Private Sub btnGeneralDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGeneralDefault.Click
        Try
            chkKeepAlive.Checked = True
            txtKAInterval.Text = CStr(25)
            rbPWD.Checked = True
            chkContinueTransfer.Checked = False
            dtpSynchTimeDiff.Value = Date.Parse("0:0")
            dtpSynchTimeDiff.Value = Date.Parse(GetHHMMFromString(5))

            chkRunAtStart.Checked = False
            chkAutoNavigation.Checked = False
            chkRunInBackground.Checked = False

        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = "frmSetting"
                .SubroutineNameForBug = "btnGeneralDefault_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Resets the Advanced tab: a 60-second server timeout, a data transfer timeout of 50, 2 login
    ''' retries, and resume and safe transfer on.
    ''' </summary>
    Private Sub btnAdvanceDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdvanceDefault.Click
        Try
            dtsertimeout.Value = Date.Parse(ModFunction.GetMinuteSeconds(60))
            txtdatatransfertimeout.Text = CStr(50)
            txtLoginretries.Text = CStr(2)
            chkResumeDownload.Checked = CBool(True)
            chkResumeUpload.Checked = CBool(True)
            chkSafeUpload.Checked = CBool(True)
        Catch ex As Exception
            Dim objErrorHandler As New frmSendError
            With objErrorHandler
                .FormNameForBug = "frmSetting"
                .SubroutineNameForBug = "btnAdvanceDefault_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1 '(-1)
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrorHandler.ShowDialog()

        End Try
    End Sub

    ''' <summary>
    ''' Setting index 0 fires the server-type handler, which disables the proxy fields, and the port
    ''' box is set to "0".
    ''' </summary>
    Private Sub btnProxyDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProxyDefault.Click
        cmbServerType.SelectedIndex = 0
        txtProxyPort.Text = CStr(0)
    End Sub

    ''' <summary>
    ''' Splits minutes into hours and leftover minutes with no zero padding, e.g. 125 gives
    ''' Fix(125/60)=2 and 125 Mod 60=5, so "2:5", which Date.Parse reads as 2:05.
    ''' </summary>
    Private Function GetHHMMFromString(ByVal m_iMin As Integer) As String
        Dim v_Hr As String
        Dim v_Min As Integer
        v_Hr = (Fix(m_iMin / 60)).ToString
        v_Hr = v_Hr + ":"
        v_Min = m_iMin Mod 60
        Return v_Hr + v_Min.ToString.Trim
    End Function

#End Region
End Class
End Namespace
