' Shows a small fixed dialog with a text box prefilled with *.*; pressing Enter or clicking OK
' ends it with DialogResult.OK, and the typed mask stays in the public txtExt.
Namespace AutoFTPManager
''' <summary>
''' Asks for the file mask of a file manager pane. The callers read txtExt after the dialog.
''' </summary>
Partial Public Class FileMask
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The mask is not checked here, so any text, even an empty one, is left for the caller.
        Me.Close()
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents lblExt As System.Windows.Forms.Label
    Public WithEvents txtExt As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblExt = New System.Windows.Forms.Label()
        Me.txtExt = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblExt
        '
        Me.lblExt.Location = New System.Drawing.Point(16, 16)
        Me.lblExt.Name = "lblExt"
        Me.lblExt.Size = New System.Drawing.Size(260, 16)
        Me.lblExt.TabIndex = 0
        Me.lblExt.Text = "Show the files of this type (for example *.txt):"
        '
        'txtExt
        '
        Me.txtExt.Location = New System.Drawing.Point(16, 36)
        Me.txtExt.Name = "txtExt"
        Me.txtExt.Size = New System.Drawing.Size(170, 20)
        Me.txtExt.TabIndex = 1
        Me.txtExt.Text = "*.*"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(196, 34)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        '
        'FileMask
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 72)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtExt)
        Me.Controls.Add(Me.lblExt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileMask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filter"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
