Namespace AutoFTPManager
Public Class frmabout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmabout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim stringver As String = System.Windows.Forms.Application.ProductVersion ' Setting Version

        Dim lngver() As String = stringver.Split("."c)
        lblabout.Text = "Auto FTP Manager " + lngver(0) + "." + lngver(1)

        Dim appname As Integer = 0 'Setting Registration

        ' RC_CHECKONLY only queries the status. Each branch sets which labels are visible as well
        ' as the text.
        If (RegDoReg(appname, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED) Then
            lbldaysleft.Visible = False
            lblregistration.Text = "This is a registered version of Auto FTP Manager"
        Else
            lblregistration.Visible = True
            lblregistration.Text = "This is an unregistered version of Auto FTP Manager"
            lbldaysleft.Visible = True
            lbldaysleft.Text = "To remove any limitations, please register"
        End If
    End Sub

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

    Private Sub btnsupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsupport.Click
        Dim sSupportMail As String
        sSupportMail = "explorer " & Chr(34) & "http://www.talnevel.com/email_technical_support.aspx" & Chr(34)
        ' Passing False for Wait returns at once, leaving this form usable while explorer runs.
        Shell(sSupportMail, AppWinStyle.MaximizedFocus, False)

    End Sub

    Private Sub btnregister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnregister.Click
        ' Handles the Register button event,
        ' brings up a registration dialogue 
        Dim frmreg As New frmReg(False)
        frmreg.bfromhlp = True
        ' Show is modeless, so the about box stays usable while registration is open.
        frmreg.Show()
    End Sub
End Class
End Namespace
