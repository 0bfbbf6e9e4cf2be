Namespace AutoFTPManager
Partial Class frmNewProfileWizard
    Inherits System.Windows.Forms.Form

    Public WithEvents txtLocalFolder As System.Windows.Forms.TextBox
    Public WithEvents _lblFTPServer_9 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_8 As System.Windows.Forms.Label
    Friend WithEvents cmbTransferMode As System.Windows.Forms.ComboBox
    Friend WithEvents chkanonymous As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbInclude As System.Windows.Forms.RadioButton
    Friend WithEvents btnIncludeList As System.Windows.Forms.Button
    Public WithEvents txtIncludeList As System.Windows.Forms.TextBox
    Friend WithEvents rbIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents cmdIgnoringList As System.Windows.Forms.Button
    Public WithEvents txtIgnoringList As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btntimezonesetting As System.Windows.Forms.Button
    Public WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents opttime As System.Windows.Forms.RadioButton
    Friend WithEvents optsize As System.Windows.Forms.RadioButton
    Public WithEvents Cmbremotesize As System.Windows.Forms.ComboBox
    Public WithEvents Cmblocalsize As System.Windows.Forms.ComboBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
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
    Friend WithEvents chkMDTM As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OptAutomation As System.Windows.Forms.RadioButton
    Friend WithEvents OptQuickConnect As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents optCleanup As System.Windows.Forms.RadioButton
    Friend WithEvents optCompare As System.Windows.Forms.RadioButton
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
    Friend WithEvents optSynch As System.Windows.Forms.RadioButton
    Friend WithEvents optFM As System.Windows.Forms.RadioButton
    Friend WithEvents optSchedule As System.Windows.Forms.RadioButton
End Class
End Namespace
