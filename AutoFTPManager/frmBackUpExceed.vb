' Shows a notice when a backup or profile limit is exceeded, with Label5 shown only for the
' profile-limit case. The user can register from it or continue. The window flashes when it loads
' and stops flashing once it gets focus.
Imports System.ComponentModel


Namespace AutoFTPManager
Public Class frmBackUpExceed
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    Public Sub New(ByVal frmname As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Comparison is case-sensitive. A name other than "Backup" or "ProfileLimit" leaves Label5
        ' as the designer set it.
        If String.Compare(frmname, "Backup") = 0 Then
            Label5.Visible = False
        ElseIf String.Compare(frmname, "ProfileLimit") = 0 Then
            Label5.Visible = True
        End If
    End Sub

#End Region


    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim l_iRegStatus As RegStatus

        l_iRegStatus = RegDoReg(Me.Handle.ToInt32, RegCmd.RC_REGISTER)
        ' Only a successful registration updates the global status and the main window title.
        If l_iRegStatus = RegStatus.DR_REGISTERED Then
            gRegStatus = registration.Registered
            gfrm_main.Text = "Auto FTP Manager"

        End If


    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Me.Close()
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        FlashWnd(Me.Handle.ToInt32)

    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        StopFlashWnd(Me.Handle.ToInt32)

    End Sub
End Class
End Namespace
