' A fixed, centered notice with two labels and one Continue button. Continue, or Enter as the
' AcceptButton, only closes the form, so closing is the only answer it gives, and Esc does
' nothing.
Namespace AutoFTPManager
''' <summary>
''' Tells the user of the evaluation copy that one transfer run is limited to 100 files
''' (clsSynchronize.showDataTransferExceeded, frmBackupWizard.showDataTransferExceeded).
''' </summary>
Public Class frmDataTransferExceeded
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Me.Close()
    End Sub

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnContinue As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(416, 32)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "You are using evaluation copy of Auto FTP Manager. The evaluation copy limits you" & _
        " to transfer only 100 files in one transfer run."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(416, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Please register to remove this limitation."
        '
        'btnContinue
        '
        Me.btnContinue.Location = New System.Drawing.Point(352, 72)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(80, 24)
        Me.btnContinue.TabIndex = 2
        Me.btnContinue.Text = "&Continue"
        '
        'frmDataTransferExceeded
        '
        Me.AcceptButton = Me.btnContinue
        Me.ClientSize = New System.Drawing.Size(442, 103)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataTransferExceeded"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
