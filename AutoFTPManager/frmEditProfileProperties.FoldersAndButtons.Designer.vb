Namespace AutoFTPManager
Partial Friend Class frmEditProfileProperties
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

   Public WithEvents txtRemoteFolder As System.Windows.Forms.TextBox
   Public WithEvents txtLocalFolder As System.Windows.Forms.TextBox
   Public WithEvents _lblFTPServer_9 As System.Windows.Forms.Label
   Public WithEvents _lblFTPServer_8 As System.Windows.Forms.Label
   Public WithEvents chkSubFolder As System.Windows.Forms.CheckBox
   Public WithEvents Label32 As System.Windows.Forms.Label
		Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
		Friend WithEvents chkMDTM As System.Windows.Forms.CheckBox
		Friend WithEvents btntimezonesetting As System.Windows.Forms.Button
		Public WithEvents cmdCancel As System.Windows.Forms.Button
		Public WithEvents cmdFinish As System.Windows.Forms.Button
		Friend WithEvents Label6 As System.Windows.Forms.Label
#End Region 
End Class
End Namespace
