' Declares public label, combo box and text box fields for the wizard form; WithEvents lets
' methods with Handles clauses receive these controls' events.
Namespace AutoFTPManager
Partial Public Class frmProfileNewWizard
    Inherits System.Windows.Forms.Form

    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' Assigning a new control to a WithEvents field moves its Handles-bound handlers from the old
    ''' control to the new one.
    ''' </summary>
    Public WithEvents Cmbremotesize As System.Windows.Forms.ComboBox
    Public WithEvents Cmblocalsize As System.Windows.Forms.ComboBox
    Public WithEvents cmbRfNewer As System.Windows.Forms.ComboBox
    Public WithEvents cmbLfNewer As System.Windows.Forms.ComboBox
    Public WithEvents _lblActions_7 As System.Windows.Forms.Label
    Public WithEvents _lblActions_6 As System.Windows.Forms.Label
    Public WithEvents txtIncludeList As System.Windows.Forms.TextBox

End Class
End Namespace
