' A partial Windows Forms class that keeps the state for editing one profile's properties. The
' constructors build the designer controls, record the profile name and, optionally, a profile
' type, and give the time-zone structure a starting type. The designer-declared fields group the
' controls into panels for the profile tree, parameters, folders, advanced options and timeout. An
' FTP engine is held WithEvents so this class can handle its events. Dispose releases the designer
' component container before the base form.
Option Strict Off

Imports AutoFTPManager.Local
Imports Microsoft.Win32
Imports acclIconComboBox
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AFMUIL.prjCommon
Imports AFMUIL.modFTPFunctions
Namespace AutoFTPManager
Partial Friend Class frmEditProfileProperties
    Inherits System.Windows.Forms.Form

    Public m_sNewProfileName As String
    Private oConnectionDetails As AutoFTPManager.AFMProfileFunctions.modProfile.udtConnectionDetails
    Private sHostName As String
    Private sUserName As String
    Private sLocalFolder As String
    Private sRemoteFolder As String
    Private sProfileDesc As String
    Private m_sProfileName As String
    ''' <summary>
    ''' Both lists are created with the form, so they exist even before any profile data is loaded.
    ''' </summary>
    Private m_oIgnoreList As New cIgnoreList
    Private m_oIncludeList As New cIncludeList
    Private m_bShowTimeMessage As Boolean = False
    Private bDisplayTime As Boolean = True
    ''' <summary>
    ''' Both constructors set this structure's type field to -1 straight after InitializeComponent,
    ''' so it starts from the same value whichever overload is used.
    ''' </summary>
    Private objTimeZone As New ModFunction.structTimeZone()
    ''' <summary>
    ''' Stays at the Integer default of 0 when the one-argument constructor is used, because only
    ''' the two-argument overload assigns it.
    ''' </summary>
    Private iProfileType As Integer
    Private WithEvents objFTP As New CSocksFTPEngine
    ''' <summary>
    ''' With no argument, the profile name is Nothing. A call such as New("Site") binds to this
    ''' overload and not the two-parameter one.
    ''' </summary>
    Public Sub New(Optional ByVal sProfileName As String = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_sProfileName = sProfileName
        objTimeZone.m_iTimeZonetype = -1
        'Add any initialization after the InitializeComponent() call

    End Sub
    Public Sub New(ByVal sProfileName As String, ByVal profileType As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_sProfileName = sProfileName
        objTimeZone.m_iTimeZonetype = -1
        iProfileType = profileType
        'Add any initialization after the InitializeComponent() call

    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so the managed component container
        ' is released only then and is not touched during finalization.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs in both cases, so the base form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents imlProfile As System.Windows.Forms.ImageList
    Friend WithEvents pnlHeading As System.Windows.Forms.Panel
    Public WithEvents frHeading As System.Windows.Forms.GroupBox
    Public WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents trvProfile As System.Windows.Forms.TreeView
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Public WithEvents ToolTipCtrl As System.Windows.Forms.ToolTip
    Friend WithEvents pnlParams As System.Windows.Forms.Panel
    Friend WithEvents pnlFolders As System.Windows.Forms.Panel
    Friend WithEvents pnlAdvanceOptions As System.Windows.Forms.Panel
    Friend WithEvents chkChangeModTime As System.Windows.Forms.CheckBox
    Public WithEvents chkCacheExpire As System.Windows.Forms.CheckBox
    Public WithEvents lblCacheExpireDays As System.Windows.Forms.Label
    Public WithEvents txtCacheExpire As System.Windows.Forms.TextBox
    Public WithEvents chkActiveMode As System.Windows.Forms.CheckBox
    Public WithEvents chkDirCache As System.Windows.Forms.CheckBox
    Public WithEvents chkResDownload As System.Windows.Forms.CheckBox
    Public WithEvents chkResUpload As System.Windows.Forms.CheckBox
    Public WithEvents chkSafeTransfer As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTimeout As System.Windows.Forms.Panel
    Friend WithEvents dtsertimeout As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtLoginRetries As System.Windows.Forms.TextBox
    Friend WithEvents folderBrowser As AutoFTPManager.CP.Windows.Forms.ShellFolderBrowser
End Class
End Namespace
