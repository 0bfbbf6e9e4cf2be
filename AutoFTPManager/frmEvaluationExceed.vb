' Shows an evaluation-limit notice whose wording depends on the caller's form name, then either
' registers through RegDoReg or simply closes the dialog, flashing the window from load until it
' gets focus.
Option Strict Off
Option Explicit On 
Namespace AutoFTPManager
Public Class frmEvaluationExceed
    Public Sub New(Optional ByVal frmName As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If (String.Compare("Synchronization", frmName.Trim()) = 0) Then
            Label1.Text = "This is an evaluation version of Auto FTP Manager. The synchronization feature is limited to comparing and transferring upto 100 files. "
        Else
            Label1.Text = "This is an evaluation copy of Auto FTP Manager and limits you to upload or download up to 100 files only."
        End If
    End Sub

    Public Const REGISTER As Integer = 0
    Public Const [CONTINUE] As Integer = 1

    Dim m_ibtnClicked As Integer

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim hwnd As Integer = Me.Handle.ToInt32
        Dim retcode As RegStatus
        Dim regCommand As RegCmd

        regCommand = RegCmd.RC_REGISTER
        retcode = RegDoReg(hwnd, regCommand)

        ' Only a registered status updates the global registration state and the main window
        ' title; any other result leaves both unchanged.
        If (retcode = RegStatus.DR_REGISTERED) Then
            gRegStatus = registration.Registered
            gfrm_main.Text = "Auto FTP Manager"
        End If
    End Sub
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Me.Close()
    End Sub
    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Flashing started here continues until OnGotFocus calls StopFlashWnd.
        FlashWnd(Me.Handle.ToInt32)
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        StopFlashWnd(Me.Handle.ToInt32)
    End Sub
End Class
End Namespace
