Namespace AutoFTPManager
Partial Class frmFMProgress
#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)

        Catch exp As Exception
            Dim _str As String
            _str = exp.Message
            Debug.WriteLine("Error in dispose of frmFMprogress" & _str)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents lblFile As System.Windows.Forms.Label
    Public WithEvents lblOverall As System.Windows.Forms.Label
    Public WithEvents prgFile As System.Windows.Forms.ProgressBar
    Public WithEvents prgOverall As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents chkAutoClose As System.Windows.Forms.CheckBox
    Public WithEvents lblBytes As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFMProgress))
        Me.prgFile = New System.Windows.Forms.ProgressBar
        Me.prgOverall = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblOverall = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkAutoClose = New System.Windows.Forms.CheckBox
        Me.lblBytes = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'prgFile
        '
        Me.prgFile.Location = New System.Drawing.Point(12, 30)
        Me.prgFile.Name = "prgFile"
        Me.prgFile.Size = New System.Drawing.Size(391, 16)
        Me.prgFile.TabIndex = 0
        '
        'prgOverall
        '
        Me.prgOverall.Location = New System.Drawing.Point(12, 148)
        Me.prgOverall.Name = "prgOverall"
        Me.prgOverall.Size = New System.Drawing.Size(391, 16)
        Me.prgOverall.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(335, 214)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(68, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(12, 50)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(391, 27)
        Me.lblFile.TabIndex = 3
        '
        'lblOverall
        '
        Me.lblOverall.Location = New System.Drawing.Point(12, 168)
        Me.lblOverall.Name = "lblOverall"
        Me.lblOverall.Size = New System.Drawing.Size(391, 27)
        Me.lblOverall.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Current File Progress"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Overall Progress"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(12, 110)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(391, 3)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'chkAutoClose
        '
        Me.chkAutoClose.Checked = True
        Me.chkAutoClose.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoClose.Location = New System.Drawing.Point(12, 210)
        Me.chkAutoClose.Name = "chkAutoClose"
        Me.chkAutoClose.Size = New System.Drawing.Size(321, 30)
        Me.chkAutoClose.TabIndex = 8
        Me.chkAutoClose.Text = "Close this dialog box after the transfer is complete."
        '
        'lblBytes
        '
        Me.lblBytes.Location = New System.Drawing.Point(12, 86)
        Me.lblBytes.Name = "lblBytes"
        Me.lblBytes.Size = New System.Drawing.Size(391, 18)
        Me.lblBytes.TabIndex = 9
        '
        'frmFMProgress
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(415, 247)
        Me.Controls.Add(Me.lblBytes)
        Me.Controls.Add(Me.chkAutoClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblOverall)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.prgOverall)
        Me.Controls.Add(Me.prgFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmFMProgress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Transfer"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
