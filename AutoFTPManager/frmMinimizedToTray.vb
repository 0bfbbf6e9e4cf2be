Namespace AutoFTPManager
Public Class frmMinimizedToTray
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Only a checked box is sent; unchecked leaves the main window's setting unchanged.
        If (Me.chkDontShowAgain.Checked) Then
            gfrm_main.setDisplayMessageAtStartup(True)
        End If
        Me.Dispose(True)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Ok takes focus, so Enter or Space closes the notice.
        btnOk.Focus()
        btnOk.Select()
    End Sub
End Class
End Namespace
