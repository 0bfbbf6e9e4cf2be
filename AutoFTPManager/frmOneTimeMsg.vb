' The form only shows the notice. optShowAgain is public so the caller can read its state after
' the form closes, and it starts checked, so a box left untouched keeps the notice on.
Namespace AutoFTPManager
''' <summary>
''' Notice shown when items outside the profile's local folder are to be marked. Clearing
''' optShowAgain stops the notice and leaves the mark commands off outside that folder.
''' </summary>
Partial Public Class frmOneTimeMsg
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Close is needed when the form is shown modelessly, where the button's DialogResult does not
    ''' close the form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Public WithEvents optShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.optShowAgain = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(16, 16)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(350, 48)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Only files and folders inside the local folder of the profile can be marked for upload or delete."
        '
        'optShowAgain
        '
        Me.optShowAgain.Checked = True
        Me.optShowAgain.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optShowAgain.Location = New System.Drawing.Point(16, 72)
        Me.optShowAgain.Name = "optShowAgain"
        Me.optShowAgain.Size = New System.Drawing.Size(250, 20)
        Me.optShowAgain.TabIndex = 1
        Me.optShowAgain.Text = "&Show this message again"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(286, 70)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        '
        'frmOneTimeMsg
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(382, 106)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.optShowAgain)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOneTimeMsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Manager"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
