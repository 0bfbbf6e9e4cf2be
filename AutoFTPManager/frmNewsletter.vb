' Two handlers hold all of the form's behaviour: the link hands LINK_SUBSCRIBE to the shell, and
' OK is also the accept button, so pressing Enter takes the same path as clicking it.
Namespace AutoFTPManager
''' <summary>
''' Offers the newsletter subscription. The main window creates it at start-up while the
''' NewsLetter preference is 1 and the copy is not registered; "Don't show this again" sets the
''' preference to 0.
''' </summary>
Public Class frmNewsletter
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblNewsletter As System.Windows.Forms.Label
    Friend WithEvents lnkSubscribe As System.Windows.Forms.LinkLabel
    Friend WithEvents chkDontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblNewsletter = New System.Windows.Forms.Label
        Me.lnkSubscribe = New System.Windows.Forms.LinkLabel
        Me.chkDontShowAgain = New System.Windows.Forms.CheckBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblNewsletter
        '
        Me.lblNewsletter.Location = New System.Drawing.Point(16, 16)
        Me.lblNewsletter.Name = "lblNewsletter"
        Me.lblNewsletter.Size = New System.Drawing.Size(352, 32)
        Me.lblNewsletter.TabIndex = 0
        Me.lblNewsletter.Text = "Subscribe to our newsletter to hear about new versions, tips and offers."
        '
        'lnkSubscribe
        '
        Me.lnkSubscribe.Location = New System.Drawing.Point(16, 56)
        Me.lnkSubscribe.Name = "lnkSubscribe"
        Me.lnkSubscribe.Size = New System.Drawing.Size(200, 16)
        Me.lnkSubscribe.TabIndex = 1
        Me.lnkSubscribe.TabStop = True
        Me.lnkSubscribe.Text = "Subscribe to the newsletter"
        '
        'chkDontShowAgain
        '
        Me.chkDontShowAgain.Location = New System.Drawing.Point(16, 88)
        Me.chkDontShowAgain.Name = "chkDontShowAgain"
        Me.chkDontShowAgain.Size = New System.Drawing.Size(208, 24)
        Me.chkDontShowAgain.TabIndex = 2
        Me.chkDontShowAgain.Text = "Don't show this message again"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(288, 88)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 24)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "&Ok"
        '
        'frmNewsletter
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 126)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkDontShowAgain)
        Me.Controls.Add(Me.lnkSubscribe)
        Me.Controls.Add(Me.lblNewsletter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewsletter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Newsletter"
        Me.ResumeLayout(False)

    End Sub

    Private Sub lnkSubscribe_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSubscribe.LinkClicked
        ' Process.Start opens the value through the shell, so the program that runs is whichever
        ' one is registered for its scheme.
        System.Diagnostics.Process.Start(LINK_SUBSCRIBE)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Only the OK path writes the preference; closing through the title bar leaves the stored
        ' value as it was.
        If chkDontShowAgain.Checked Then
            SetAppKeyValue(AFMRegData.NEWSLETTER, 0)
        End If
        Me.Close()
    End Sub
End Class
End Namespace
