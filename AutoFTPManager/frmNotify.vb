Namespace AutoFTPManager
''' <summary>
''' Small notice without buttons shown while a job works in the background (frmRemoteCleanUp shows
''' it while the cleanup list is gathered). The owner closes it when the work is done.
''' </summary>
Public Class frmNotify
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal sMessage As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        lblNotify.Text = sMessage
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblNotify As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblNotify = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblNotify
        '
        Me.lblNotify.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNotify.Name = "lblNotify"
        Me.lblNotify.TabIndex = 0
        Me.lblNotify.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmNotify
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(320, 64)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblNotify)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNotify"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
