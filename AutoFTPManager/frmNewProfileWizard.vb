' Builds and prefills the new-profile wizard form, whose controls are declared as WithEvents
' fields so that Handles clauses can bind to them. The (Integer, String) constructor can copy
' values in. When the flag is ptOption_Duplicate it copies from the record in
' g_iProfileRecordNumber. When the flag is ptOption_CreateScript and a name is given, it copies
' from a profile looked up by its description. The (Integer, Integer) constructor only stores the
' profile type and skips any prefill. Both constructors then normalize the host name, lock the
' credentials for an anonymous user and check the subfolder box. Every control access comes after
' InitializeComponent, because the controls do not exist before it runs.
Imports System.data.oledb
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports System.Security.Principal
Imports System.IO.Compression
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMConversionFunctions
Imports AutoFTPManager.AFMCommonFunctions
Imports Scripting
Imports AutoFTPManager.CP.Windows.Forms
Namespace AutoFTPManager
Partial Public Class frmNewProfileWizard
    Inherits System.Windows.Forms.Form

    Private m_bShowTimeMessage As Boolean = False
    Public m_iOperation As Integer
    ''' <summary>
    ''' Holds the time-zone settings; each constructor sets the type to -1 before the designer code
    ''' runs.
    ''' </summary>
    Private objTimeZone As New ModFunction.structTimeZone
    Private bDisplayTime As Boolean = True
    Public duplicationflag As Integer
    ''' <summary>
    ''' Set from the profiletype argument, or to the automation type on the create-script path;
    ''' otherwise it keeps its default of 0.
    ''' </summary>
    Dim iProfileType As Integer
    ''' <summary>
    ''' Each wizard instance gets its own FTP engine, created when the form is constructed.
    ''' </summary>
    Private objFTP As New CSocksFTPEngine
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public m_sNewProfileName As String
    Private sHostName As String
    Private sUserName As String
    Private sLocalFolder As String
    Private sRemoteFolder As String
    Private m_sProfileName As String
    ''' <summary>
    ''' The ignore list and the include list are created per form, so two open wizards do not share
    ''' entries.
    ''' </summary>
    Dim m_oIgnoreList As New cIgnoreList
    Dim m_oIncludeList As New cIncludeList
    Private m_iActiveTab As SelectedPanelEnum
    ''' <summary>
    ''' Cleared in both constructors, so no control is focused after validation until code assigns
    ''' one.
    ''' </summary>
    Private m_ControlToFocusAfterValidate As System.Windows.Forms.Control
    Private oConnectionDetails As udtConnectionDetails

    ''' <summary>
    ''' Public, like the other prefilled text boxes, so code outside the form can read or set the
    ''' port.
    ''' </summary>
    Public WithEvents txtServerPort As System.Windows.Forms.TextBox

    Public Sub New(ByVal dupflag As Integer, ByVal profilename As String)
        objTimeZone.m_iTimeZonetype = -1
        duplicationflag = dupflag
        InitializeComponent()
        ' Date.Parse("0:2:00") gives today's date at 00:02:00, so the timeout picker starts at two
        ' minutes.
        dtsertimeout.Value = Date.Parse("0:2:00")
        ' Selects the first transfer mode. This throws ArgumentOutOfRangeException if the designer
        ' left the combo box empty.
        cmbTransferMode.SelectedIndex = 0
        m_ControlToFocusAfterValidate = Nothing

        ' Fills the controls from the global record number, so the caller must set
        ' g_iProfileRecordNumber before constructing the form.
        If dupflag = enumProxyType.ptOption_Duplicate Then
            fillcontrolforduplicateprofile(g_iProfileRecordNumber)
        End If
        ' Runs only for a non-empty profilename. The Integer-only constructor passes "", so it
        ' never takes this path.
        If dupflag = enumProxyType.ptOption_CreateScript And profilename <> "" Then
            ' The value passed in is a description, which GetProfileNameForDesc turns into the
            ' profile name that ProfileRead needs.
            Dim prof As udtProfileRec = ProfileRead(GetProfileNameForDesc(profilename))
            txtHostName.Text = prof.m_sHostName
            txtUserName.Text = prof.m_sUserName
            txtPassword.Text = prof.m_sPassWord
            ' The integer port is converted implicitly to text, so a port of 21 shows as "21".
            txtServerPort.Text = prof.m_iServerPort
            txtLocalFolder.Text = prof.m_sLocalFolder
            txtRemoteFolder.Text = prof.m_sRemoteFolder
            ' Checking the automation option and setting iProfileType together keep the visible
            ' choice and the stored type in agreement.
            OptAutomation.Checked = True
            iProfileType = modProfile.enumProfileType.rpType_AutomationProfile
        End If
       ' Runs after any prefill, so a copied host name is normalized too. An empty or blank host
       ' is left unchanged.
       If txtHostName.Text.Trim.Length > 0 Then
           txtHostName.Text = ModFunction.SetBackHostname(txtHostName.Text.Trim)
       End If
        ' Trimming and lowercasing first means " Anonymous " also matches. The user and password
        ' boxes are then disabled and the anonymous box is checked.
        If String.Compare(txtUserName.Text.Trim.ToLower, "anonymous") = 0 Then
            txtUserName.Enabled = False
            txtPassword.Enabled = False
            chkanonymous.Checked = True
        End If
        ' As the constructor's last step, this leaves the subfolder box checked whatever the
        ' prefill did to it.
        chkSubFolder.Checked = True
    End Sub

    ''' <summary>
    ''' Wizard for a call type that needs no profile name, such as
    ''' NewProfileFormCallType.CALL_DUPLICATE_PROFILE, whose source is g_iProfileRecordNumber.
    ''' </summary>
    Public Sub New(ByVal dupflag As Integer)
        Me.New(dupflag, "")
    End Sub

    ''' <summary>
    ''' Overload resolution picks this constructor over (Integer, String) when the second argument
    ''' is an Integer. Here no profile is read and only the type is stored.
    ''' </summary>
    Public Sub New(ByVal dupflag As Integer, ByVal profiletype As Integer)
        objTimeZone.m_iTimeZonetype = -1
        duplicationflag = dupflag
        iProfileType = profiletype
        InitializeComponent()
        ' Repeats the same defaults as the other constructor. A change to one default list has to
        ' be made in both places.
        dtsertimeout.Value = Date.Parse("0:2:00")
        cmbTransferMode.SelectedIndex = 0
        m_ControlToFocusAfterValidate = Nothing
        If txtHostName.Text.Trim.Length > 0 Then
            txtHostName.Text = ModFunction.SetBackHostname(txtHostName.Text.Trim)
        End If
        ' Applies to whatever text the designer gave the box, because this path does no prefill.
        If String.Compare(txtUserName.Text.Trim.ToLower, "anonymous") = 0 Then
            txtUserName.Enabled = False
            txtPassword.Enabled = False
            chkanonymous.Checked = True
        End If
        chkSubFolder.Checked = True
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer container is disposed only on an explicit Dispose. Finalization skips it,
        ' but MyBase.Dispose is still called in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The designer creates these panels, labels, buttons and pictures inside InitializeComponent.
    ''' They stay Nothing until it has run.
    ''' </summary>
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents pnlCommand As System.Windows.Forms.Panel
    Friend WithEvents pnlFolders As System.Windows.Forms.Panel
    Friend WithEvents pnlActionRules As System.Windows.Forms.Panel
    Friend WithEvents pnlAdvance As System.Windows.Forms.Panel
    Friend WithEvents picWizArt As System.Windows.Forms.PictureBox
    Friend WithEvents lblWelcomeHeading As System.Windows.Forms.Label
    Friend WithEvents lblWelcomeDesc As System.Windows.Forms.Label
    Friend WithEvents lblProfileDesc As System.Windows.Forms.Label
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlFTPServer As System.Windows.Forms.Panel

    Friend WithEvents pnlAdvanceHead As System.Windows.Forms.Panel
    Friend WithEvents pnlActionRulesHead As System.Windows.Forms.Panel
    Friend WithEvents pnlFoldersHead As System.Windows.Forms.Panel
    Friend WithEvents pnlFTPServerHead As System.Windows.Forms.Panel
    Public WithEvents txtUserName As System.Windows.Forms.TextBox
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCompletionCont As System.Windows.Forms.Label
    Friend WithEvents pnlCompletion As System.Windows.Forms.Panel
    Friend WithEvents lblWelcomeCont As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents gbxTimeouts As System.Windows.Forms.GroupBox
    Friend WithEvents dtsertimeout As System.Windows.Forms.DateTimePicker
    Friend WithEvents btntestconnection As System.Windows.Forms.Button
    Friend WithEvents gbxAdvanceOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkChangeModTime As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblActionDesc As System.Windows.Forms.Label
    Friend WithEvents lblFolderLDesc As System.Windows.Forms.Label
    Friend WithEvents lblFolderDesc As System.Windows.Forms.Label
    Friend WithEvents lblAdvanceDesc As System.Windows.Forms.Label
    Friend WithEvents lblAdvanceLDesc As System.Windows.Forms.Label
    Friend WithEvents lblCompletionHeading As System.Windows.Forms.Label
    Friend WithEvents lblCompletionDesc As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents picAdvance As System.Windows.Forms.PictureBox
    Friend WithEvents picActionRules As System.Windows.Forms.PictureBox
    Friend WithEvents picFolders As System.Windows.Forms.PictureBox
    Friend WithEvents picCompletion As System.Windows.Forms.PictureBox

    Public WithEvents chkSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLocalBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdRemoteBrowse As System.Windows.Forms.Button
    Friend WithEvents lblActionRulesHead As System.Windows.Forms.Label
    Friend WithEvents lblAdvanceHead As System.Windows.Forms.Label
    Friend WithEvents lblFoldersHead As System.Windows.Forms.Label
    Friend WithEvents lblFTPServerHead As System.Windows.Forms.Label
    Friend WithEvents lblFTPServerDesc As System.Windows.Forms.Label
    Public WithEvents txtRemoteFolder As System.Windows.Forms.TextBox
    Friend WithEvents picFTPServerHead As System.Windows.Forms.PictureBox
    Public WithEvents txtHostName As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The folder browser is a control from the project's CP.Windows.Forms namespace, separate from
    ''' the standard dialogs.
    ''' </summary>
    Friend WithEvents folderBrowser As CP.Windows.Forms.ShellFolderBrowser
End Class
End Namespace
