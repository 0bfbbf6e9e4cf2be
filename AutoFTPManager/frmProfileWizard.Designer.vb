Namespace AutoFTPManager
Partial Friend Class frmProfileWizard
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents txtIgnoringList As System.Windows.Forms.TextBox
    Friend WithEvents cmdRemoteBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdLocalBrowse As System.Windows.Forms.Button
    Public WithEvents chkSubFolder As System.Windows.Forms.CheckBox
    Public WithEvents txtRemoteFolder As System.Windows.Forms.TextBox
    Public WithEvents txtLocalFolder As System.Windows.Forms.TextBox
    Public WithEvents _lblFTPServer_9 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_8 As System.Windows.Forms.Label
    Friend WithEvents pnlCommand As System.Windows.Forms.Panel
    Friend WithEvents gbLogin As System.Windows.Forms.GroupBox
    Public WithEvents txtUserName As System.Windows.Forms.TextBox
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents _lblFTPServer_1 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_2 As System.Windows.Forms.Label
    Public WithEvents txtServerPort As System.Windows.Forms.TextBox
    Public WithEvents _lblOptions_0 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlCommandContainers As System.Windows.Forms.Panel
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Public WithEvents ToolTipCtrl As System.Windows.Forms.ToolTip
    Public WithEvents lblCacheExpireDays As System.Windows.Forms.Label
    Public WithEvents txtCacheExpire As System.Windows.Forms.TextBox
    Public WithEvents chkCacheExpire As System.Windows.Forms.CheckBox
    Public WithEvents lblProfileDescNew As System.Windows.Forms.Label
    Public WithEvents txtProfileDesc As System.Windows.Forms.TextBox
    Friend WithEvents rbInclude As System.Windows.Forms.RadioButton
    Friend WithEvents btnIncludeList As System.Windows.Forms.Button
    Public WithEvents txtIncludeList As System.Windows.Forms.TextBox
    Friend WithEvents rbIgnore As System.Windows.Forms.RadioButton
    Public WithEvents cmbRfNewer As System.Windows.Forms.ComboBox
    Public WithEvents cmbLfNewer As System.Windows.Forms.ComboBox
    Public WithEvents _lblActions_7 As System.Windows.Forms.Label
    Public WithEvents _lblActions_6 As System.Windows.Forms.Label
    Friend WithEvents chkChangeModTime As System.Windows.Forms.CheckBox
    Public WithEvents Cmbremotesize As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Cmblocalsize As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents opttime As System.Windows.Forms.RadioButton
    Friend WithEvents optsize As System.Windows.Forms.RadioButton
    Friend WithEvents btntestftp As System.Windows.Forms.Button
    Friend WithEvents dtsertimeout As System.Windows.Forms.DateTimePicker
#End Region
End Class
End Namespace
