Namespace AutoFTPManager
Partial Friend Class frmEditProfileProperties
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents txtDataTimeout As System.Windows.Forms.TextBox
	Public WithEvents txtSerTimeout As System.Windows.Forms.TextBox
	Public WithEvents _lblOptions_3 As System.Windows.Forms.Label
	Public WithEvents _lblOptions_2 As System.Windows.Forms.Label
	Public WithEvents _lblOptions_1 As System.Windows.Forms.Label
	Friend WithEvents pnlFTPServer As System.Windows.Forms.Panel
	Friend WithEvents gbLogin As System.Windows.Forms.GroupBox
	Friend WithEvents pnlCommand As System.Windows.Forms.Panel
	Friend WithEvents pnlCommandContainers As System.Windows.Forms.Panel
	Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
	Friend WithEvents pnlRight As System.Windows.Forms.Panel
	Friend WithEvents tbEditProfileProperties As System.Windows.Forms.TabControl
	Friend WithEvents tbFTPDetails As System.Windows.Forms.TabPage
	Friend WithEvents tbActionRules As System.Windows.Forms.TabPage
	Friend WithEvents pnlAction As System.Windows.Forms.Panel
	Friend WithEvents optsize As System.Windows.Forms.RadioButton
	Friend WithEvents opttime As System.Windows.Forms.RadioButton
	Public WithEvents Cmbremotesize As System.Windows.Forms.ComboBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Cmblocalsize As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents cmbRfNewer As System.Windows.Forms.ComboBox
	Public WithEvents cmbLfNewer As System.Windows.Forms.ComboBox
	Public WithEvents _lblActions_7 As System.Windows.Forms.Label
	Public WithEvents _lblActions_6 As System.Windows.Forms.Label
	Public WithEvents cmbRfrnp As System.Windows.Forms.ComboBox
	Public WithEvents _lblActions_5 As System.Windows.Forms.Label
	Public WithEvents cmbLfrnp As System.Windows.Forms.ComboBox
	Public WithEvents cmbLfnp As System.Windows.Forms.ComboBox
	Public WithEvents cmbRfnp As System.Windows.Forms.ComboBox
	Public WithEvents _lblActions_4 As System.Windows.Forms.Label
	Public WithEvents _lblActions_1 As System.Windows.Forms.Label
	Public WithEvents _lblActions_0 As System.Windows.Forms.Label
	Public WithEvents Label33 As System.Windows.Forms.Label
	Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents btnIncludeList As System.Windows.Forms.Button
	Public WithEvents txtIncludeList As System.Windows.Forms.TextBox
	Friend WithEvents cmdIgnoringList As System.Windows.Forms.Button
	Public WithEvents txtIgnoringList As System.Windows.Forms.TextBox
	Friend WithEvents rbIgnore As System.Windows.Forms.RadioButton
	Friend WithEvents rbInclude As System.Windows.Forms.RadioButton
	Public WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Public WithEvents lblProfileDescNew As System.Windows.Forms.Label
	Public WithEvents txtProfileDesc As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Public WithEvents Label31 As System.Windows.Forms.Label
	Friend WithEvents picLine As System.Windows.Forms.PictureBox
	Public WithEvents _lblFTPServer_0 As System.Windows.Forms.Label
	Public WithEvents txtHostName As System.Windows.Forms.TextBox
	Public WithEvents txtServerPort As System.Windows.Forms.TextBox
	Public WithEvents _lblOptions_0 As System.Windows.Forms.Label
	Public WithEvents txtUserName As System.Windows.Forms.TextBox
	Public WithEvents txtPassword As System.Windows.Forms.TextBox
	Public WithEvents _lblFTPServer_1 As System.Windows.Forms.Label
	Public WithEvents _lblFTPServer_2 As System.Windows.Forms.Label
    Friend WithEvents cmbTransferMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkanonymous As System.Windows.Forms.CheckBox
    Friend WithEvents btntestftp As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents cmdRemoteBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdLocalBrowse As System.Windows.Forms.Button
#End Region

End Class
End Namespace
