' Declares the public WithEvents control fields of the new-profile wizard form, covering the FTP
' transfer option checkboxes, the retry and timeout text boxes, the cache expiry inputs and the
' profile description box. Because the fields are WithEvents, any Handles clause in this partial
' class attaches to whichever control instance the field currently holds.
Namespace AutoFTPManager
Partial Public Class frmNewProfileWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The underscores and index suffixes are part of the field names. Every reference and Handles
    ''' clause must spell them exactly this way.
    ''' </summary>
    Public WithEvents _lblOptions_0 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_0 As System.Windows.Forms.Label
    ''' <summary>
    ''' Assigning a new control to any of these WithEvents fields detaches its Handles-bound
    ''' handlers from the old control and attaches them to the new one.
    ''' </summary>
    Public WithEvents chkActiveMode As System.Windows.Forms.CheckBox
    Public WithEvents chkDirCache As System.Windows.Forms.CheckBox
    Public WithEvents chkResDownload As System.Windows.Forms.CheckBox
    Public WithEvents chkResUpload As System.Windows.Forms.CheckBox
    Public WithEvents chkSafeTransfer As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These three are plain TextBox fields, so retry counts and timeouts are held as text.
    ''' </summary>
    Public WithEvents txtLoginRetries As System.Windows.Forms.TextBox
    Public WithEvents txtDataTimeout As System.Windows.Forms.TextBox
    Public WithEvents txtSerTimeout As System.Windows.Forms.TextBox
    Public WithEvents _lblOptions_3 As System.Windows.Forms.Label
    Public WithEvents _lblOptions_2 As System.Windows.Forms.Label
    Public WithEvents _lblOptions_1 As System.Windows.Forms.Label
    Public WithEvents txtCacheExpire As System.Windows.Forms.TextBox
    Public WithEvents lblCacheExpireDays As System.Windows.Forms.Label
    Public WithEvents chkCacheExpire As System.Windows.Forms.CheckBox
    Public WithEvents lblProfileDescNew As System.Windows.Forms.Label
    Public WithEvents txtProfileDesc As System.Windows.Forms.TextBox
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_1 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_2 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
End Class
End Namespace
