' Holds the constructor, disposal and control fields of the new-profile wizard form. The
' constructor builds the controls and sets a default in the timeout picker. It then picks how to
' pre-fill the fields from dupflag: with 1 it calls fillcontrolforduplicateprofile with the global
' g_iProfileRecordNumber, and with 2 and a non-empty profilename it reads that stored profile and
' copies its host, user, password, port and remote folder into the text boxes. Whatever the path,
' a non-blank host name is trimmed and passed through SetBackHostname last. Dispose releases the
' designer's component container before the base form cleans up.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class frmProfileNewWizard
    Inherits System.Windows.Forms.Form
	'-------------------------------------------------------------------------------
	' Procedure : class variables decleration
	' DateTime  : 9/18/2004 10:43
	'-------------------------------------------------------------------------------
	Dim m_bShowTimeMessage As Boolean = False
	Public m_iOperation As Integer
	Dim bDisplayTime As Boolean = True
	''' <summary>
	''' Keeps the constructor's dupflag for the life of the form. In the constructor only 1 and 2
	''' pre-fill the fields, and any other value leaves them as InitializeComponent set them.
	''' </summary>
	Public duplicationflag As Integer

	'The below variable has been introduced to store the newly created profile's name in case
	'the profilewizard needs to be used for creating a new profile. In the mainform, it will
	'be compared against the global string variable
	Public m_sNewProfileName As String

	Dim sHostName As String
	Dim sUserName As String
	Dim sLocalFolder As String
	Dim sRemoteFolder As String
	Dim m_sProfileName As String

	' object of ignore list
	Dim m_oIgnoreList As New cIgnoreList

	'object of include list 
	Dim m_oIncludeList As New cIncludeList
	'Course of changing back color of labels when Back,Next,Cancel or Finish button
	'is clicked, In that case this variable help to decide which tab does user want to see.
	Private m_iActiveTab As SelectedPanelEnum

	'----------------------------------------------------------------------------
	' Variable to store the control's reference. Once th Value is validated, focus will change over
	' to the m_ControlToFocusAfterValidate control
	'----------------------------------------------------------------------------
	Private m_ControlToFocusAfterValidate As System.Windows.Forms.Control

	' To store the structure of connection details
	Dim oConnectionDetails As udtConnectionDetails

	''' <summary>
	''' Only the constructor touches this picker in the code here, setting its Text to "0:2:00" once
	''' the controls exist.
	''' </summary>
	Friend WithEvents dtsertimeout As System.Windows.Forms.DateTimePicker
    Public WithEvents txtServerPort As System.Windows.Forms.TextBox
	Public WithEvents txtHostName As System.Windows.Forms.TextBox
	Public WithEvents txtRemoteFolder As System.Windows.Forms.TextBox

#Region "Windows Form Designer generated code "
	''' <summary>
	''' dupflag selects the pre-fill path. profilename is read only when dupflag is 2, so with
	''' dupflag 1 the profile comes from g_iProfileRecordNumber and the name argument is ignored.
	''' </summary>
	Public Sub New(ByVal dupflag As Integer, ByVal profilename As String)
		'This call is required by the Windows Form Designer.
		MyBase.New()
		duplicationflag = dupflag
		InitializeComponent()
		' This must follow InitializeComponent, because dtsertimeout is Nothing until then and the
		' assignment would throw a NullReferenceException.
		Me.dtsertimeout.Text = "0:2:00"
		m_ControlToFocusAfterValidate = Nothing
		'profile desc and profile name
		If dupflag = 1 Then
			' This relies on the global g_iProfileRecordNumber already pointing at the profile to
			' copy when the form is constructed.
			fillcontrolforduplicateprofile(g_iProfileRecordNumber)
		End If
		' VB string comparison treats Nothing as equal to "", so a Nothing name also skips this
		' branch. Because the operator is And, not AndAlso, both tests are always evaluated, which
		' is harmless here.
		If dupflag = 2 And profilename <> "" Then
			Dim profilerec As udtProfileRec
			' The passed name goes through GetProfileNameForDesc first, and its result is the key
			' handed to ProfileRead.
			profilerec = ProfileRead(GetProfileNameForDesc(profilename))
			'host name
			Me.txtHostName.Text = profilerec.m_sHostName
			'username
			Me.txtUserName.Text = profilerec.m_sUserName
			'password
			Me.txtPassword.Text = profilerec.m_sPassWord
			' m_iServerPort is an Integer, and with Option Strict Off it converts to text
			' implicitly, so a port of 21 becomes "21".
			Me.txtServerPort.Text = profilerec.m_iServerPort
			'Remote Folder
			Me.txtRemoteFolder.Text = profilerec.m_sRemoteFolder
		End If
		' This runs after every path, including a form left blank. The trimmed-length test skips
		' an empty or whitespace-only host, and only the trimmed text reaches SetBackHostname. For
		' example, " ftp.host " is sent as "ftp.host".
		If Me.txtHostName.Text.Trim.Length > 0 Then
			Me.txtHostName.Text = SetBackHostname(Me.txtHostName.Text.Trim())
		End If
	End Sub
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' disposing is True only on an explicit Dispose call. On the finalizer path the managed
		' component container is not touched.
		If disposing Then
			' components is Nothing when the designer added no container-owned components, so this
			' guard avoids a null dereference.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs whatever the value of disposing, so the form's own handle and
		' controls are always released.
		MyBase.Dispose(disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' InitializeComponent creates and lays out these fields. Declaring them WithEvents lets
    ''' handlers attach through Handles clauses, and if a field is reassigned those handlers move to
    ''' the new control.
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
    Friend WithEvents lblFTPServerLDesc As System.Windows.Forms.Label
    Friend WithEvents pnlFTPServerHead As System.Windows.Forms.Panel
    Friend WithEvents picFTPServerHead As System.Windows.Forms.PictureBox
    Friend WithEvents lblFTPServerDesc As System.Windows.Forms.Label
    Friend WithEvents lblFTPServerHead As System.Windows.Forms.Label
    Friend WithEvents gbLogin As System.Windows.Forms.GroupBox
    Public WithEvents txtUserName As System.Windows.Forms.TextBox
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents _lblFTPServer_1 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_2 As System.Windows.Forms.Label
    Friend WithEvents lblFoldersHead As System.Windows.Forms.Label
    Friend WithEvents lblAdvanceHead As System.Windows.Forms.Label
    Friend WithEvents lblActionRulesHead As System.Windows.Forms.Label
    Friend WithEvents lblFolderLDesc As System.Windows.Forms.Label
    Friend WithEvents chkChangeModTime As System.Windows.Forms.CheckBox
    Friend WithEvents lblFolderDesc As System.Windows.Forms.Label
    Friend WithEvents lblAdvanceLDesc As System.Windows.Forms.Label
    Friend WithEvents lblAdvanceDesc As System.Windows.Forms.Label
    Friend WithEvents lblActionDesc As System.Windows.Forms.Label
    Friend WithEvents pnlFoldersHead As System.Windows.Forms.Panel
    Friend WithEvents pnlActionRulesHead As System.Windows.Forms.Panel
    Friend WithEvents pnlAdvanceHead As System.Windows.Forms.Panel
    Friend WithEvents lblWelcomeCont As System.Windows.Forms.Label
    Friend WithEvents pnlCompletion As System.Windows.Forms.Panel
    Friend WithEvents lblCompletionCont As System.Windows.Forms.Label
    Friend WithEvents lblCompletionDesc As System.Windows.Forms.Label
    Friend WithEvents lblCompletionHeading As System.Windows.Forms.Label
    Friend WithEvents picCompletion As System.Windows.Forms.PictureBox
    Friend WithEvents picFolders As System.Windows.Forms.PictureBox
    Friend WithEvents picActionRules As System.Windows.Forms.PictureBox
    Friend WithEvents picAdvance As System.Windows.Forms.PictureBox
    Friend WithEvents gbxAdvanceOptions As System.Windows.Forms.GroupBox
    Friend WithEvents gbxTimeouts As System.Windows.Forms.GroupBox
    Friend WithEvents btntestconnection As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' optNone and optsize sit in the same container as opttime, so the Windows Forms radio-button
    ''' grouping lets only one of them be checked at a time.
    ''' </summary>
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents optsize As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblActionLDesc As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optCleanup As System.Windows.Forms.RadioButton
    Friend WithEvents opttime As System.Windows.Forms.RadioButton
    Friend WithEvents optCompare As System.Windows.Forms.RadioButton
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
    Friend WithEvents optSynch As System.Windows.Forms.RadioButton
    Friend WithEvents optFM As System.Windows.Forms.RadioButton
    Friend WithEvents cmdLocalBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdRemoteBrowse As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnIncludeList As System.Windows.Forms.Button
    Friend WithEvents cmdIgnoringList As System.Windows.Forms.Button
    ''' <summary>
    ''' rbIgnore and rbInclude pair with the cmdIgnoringList and btnIncludeList buttons, which sit
    ''' alongside the m_oIgnoreList and m_oIncludeList objects created with the form.
    ''' </summary>
    Friend WithEvents rbIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents rbInclude As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
#End Region 
End Class
End Namespace
