Namespace AutoFTPManager
Partial Public Class frmEvaluationExceed
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEvaluationExceed))
        Me.btnRegister = New System.Windows.Forms.Button
        Me.btnContinue = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(294, 110)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(80, 24)
        Me.btnRegister.TabIndex = 2
        Me.btnRegister.Text = "&Register"
        '
        'btnContinue
        '
        Me.btnContinue.Location = New System.Drawing.Point(382, 110)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(80, 24)
        Me.btnContinue.TabIndex = 3
        Me.btnContinue.Text = "&Continue"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(52, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(419, 30)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "You may also register by pointing to Help and then pointing to 'Register Auto FTP" & _
            " Manager'."
        '
        'Label3
        '
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(-2, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 48)
        Me.Label3.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(52, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(419, 17)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Please register to remove this limitation. Click 'Register' if you want to regis" & _
            "ter now."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(52, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(419, 29)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "This is an evaluation copy of Auto FTP Manager and limits you to upload or downlo" & _
            "ad up to 100 files only."
        '
        'frmEvaluationExceed
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(471, 144)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Label3, Me.Label2, Me.Label1, Me.btnContinue, Me.btnRegister})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEvaluationExceed"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
