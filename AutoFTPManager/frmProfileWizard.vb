' A Windows Forms dialog that holds the working state for setting up a profile: host, user, folder
' and description strings, an ignore list, an include list, connection details and two display
' flags. Its constructor takes an optional profile name and keeps it for later use. Its controls
' include a profile tree, a splitter and panels for the FTP server, folders, timeouts, actions and
' advanced options.
Imports AutoFTPManager.AFMProfileFunctions
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AutoFTPManager
Partial Friend Class frmProfileWizard
    Inherits System.Windows.Forms.Form

    Dim sHostName As String
    Dim sUserName As String
    Dim sLocalFolder As String
    Dim sRemoteFolder As String
    Dim sProfileDesc As String
    Dim m_sProfileName As String
    ''' <summary>
    ''' Both list objects are created by field initializers, which run after MyBase.New and before
    ''' InitializeComponent, so they already exist while the designer code runs.
    ''' </summary>
    Dim m_oIgnoreList As New cIgnoreList
    Dim m_oIncludeList As New cIncludeList
    ''' <summary>
    ''' This is the container for designer-created components; Dispose releases it only when it is
    ''' not Nothing.
    ''' </summary>
    Private components As IContainer

    ''' <summary>
    ''' Declared Public so code outside the form can read it directly.
    ''' </summary>
    Public m_sNewProfileName As String

    Private oConnectionDetails As modProfile.udtConnectionDetails
    Private m_bShowTimeMessage As Boolean = False

    Private bDisplayTime As Boolean = True

#Region "Initialization & Dispose of Form"
    ''' <summary>
    ''' When the caller omits sProfileName, the stored name is Nothing.
    ''' </summary>
    Public Sub New(Optional ByVal sProfileName As String = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The name is assigned after InitializeComponent, so anything that runs during
        ' InitializeComponent still sees m_sProfileName as Nothing.
        m_sProfileName = sProfileName

        'Add any initialization after the InitializeComponent call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, and only then are managed components
        ' released.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub

#End Region

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents imlProfile As System.Windows.Forms.ImageList
    Friend WithEvents pnlHeading As System.Windows.Forms.Panel
    Public WithEvents frHeading As System.Windows.Forms.GroupBox
    Public WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents trvProfile As System.Windows.Forms.TreeView
    Friend WithEvents spltVert As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlParams As System.Windows.Forms.Panel
    Friend WithEvents pnlAdvanceOptions As System.Windows.Forms.Panel
    Public WithEvents chkActiveMode As System.Windows.Forms.CheckBox
    Public WithEvents chkDirCache As System.Windows.Forms.CheckBox
    Public WithEvents chkResDownload As System.Windows.Forms.CheckBox
    Public WithEvents chkResUpload As System.Windows.Forms.CheckBox
    Public WithEvents chkSafeTransfer As System.Windows.Forms.CheckBox
    Friend WithEvents pnlAction As System.Windows.Forms.Panel
    Public WithEvents cmbRfrnp As System.Windows.Forms.ComboBox
    Public WithEvents _lblActions_5 As System.Windows.Forms.Label
    Public WithEvents cmbLfrnp As System.Windows.Forms.ComboBox
    Public WithEvents cmbLfnp As System.Windows.Forms.ComboBox
    Public WithEvents cmbRfnp As System.Windows.Forms.ComboBox
    Public WithEvents _lblActions_4 As System.Windows.Forms.Label
    Public WithEvents _lblActions_1 As System.Windows.Forms.Label
    Public WithEvents _lblActions_0 As System.Windows.Forms.Label
    Friend WithEvents pnlTimeout As System.Windows.Forms.Panel
    Public WithEvents txtLoginRetries As System.Windows.Forms.TextBox
    Public WithEvents txtDataTimeout As System.Windows.Forms.TextBox
    Public WithEvents txtSerTimeout As System.Windows.Forms.TextBox
    Public WithEvents _lblOptions_3 As System.Windows.Forms.Label
    Public WithEvents _lblOptions_2 As System.Windows.Forms.Label
    Public WithEvents _lblOptions_1 As System.Windows.Forms.Label
    Friend WithEvents pnlFTPServer As System.Windows.Forms.Panel
    Public WithEvents _lblFTPServer_0 As System.Windows.Forms.Label
    Public WithEvents txtHostName As System.Windows.Forms.TextBox
    Friend WithEvents pnlFolders As System.Windows.Forms.Panel
    Friend WithEvents cmdIgnoringList As System.Windows.Forms.Button

End Class

End Namespace
