' Declares the wizard form's labels, combo boxes, check boxes and text boxes for a new profile's
' folder, transfer, timeout, cache and description settings. Every field is Public and WithEvents,
' so other code can reach each control and Handles clauses can bind to its events. Event binding
' starts once a control instance is assigned, because each field starts as Nothing. Option Strict
' Off allows implicit narrowing conversions and late binding throughout the file.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace AutoFTPManager
Partial Public Class frmProfileNewWizard
    Inherits System.Windows.Forms.Form
    Public WithEvents _lblOptions_0 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_0 As System.Windows.Forms.Label
    ''' <summary>
    ''' Only the four combo box fields' odd names tell them apart, so check each one's Handles
    ''' clauses before renaming it.
    ''' </summary>
    Public WithEvents cmbRfrnp As System.Windows.Forms.ComboBox
    Public WithEvents _lblActions_5 As System.Windows.Forms.Label
    Public WithEvents cmbLfrnp As System.Windows.Forms.ComboBox
    Public WithEvents cmbLfnp As System.Windows.Forms.ComboBox
    Public WithEvents cmbRfnp As System.Windows.Forms.ComboBox
    Public WithEvents _lblActions_4 As System.Windows.Forms.Label
    Public WithEvents _lblActions_1 As System.Windows.Forms.Label
    Public WithEvents _lblActions_0 As System.Windows.Forms.Label
    Public WithEvents txtIgnoringList As System.Windows.Forms.TextBox
    Public WithEvents chkSubFolder As System.Windows.Forms.CheckBox
    Public WithEvents txtLocalFolder As System.Windows.Forms.TextBox
    Public WithEvents _lblFTPServer_9 As System.Windows.Forms.Label
    Public WithEvents _lblFTPServer_8 As System.Windows.Forms.Label
    Public WithEvents chkActiveMode As System.Windows.Forms.CheckBox
    Public WithEvents chkDirCache As System.Windows.Forms.CheckBox
    Public WithEvents chkResDownload As System.Windows.Forms.CheckBox
    Public WithEvents chkResUpload As System.Windows.Forms.CheckBox
    Public WithEvents chkSafeTransfer As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These text boxes hold strings, so any numeric use of their Text needs a conversion that can
    ''' fail on non-numeric input.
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
End Class
End Namespace
