' Asks one question per item with four possible answers and stores the choice as a code in
' m_iAction rather than in DialogResult. The caller sets the texts through setParamaters, which
' also resets the answer to ACTION_NO. It then shows the form and reads m_iAction once the form
' has closed. Each button handler stores its code and closes the form. Enter clicks Yes and Esc
' clicks No, because those buttons are the AcceptButton and CancelButton.
Namespace AutoFTPManager
''' <summary>
''' Asks about one item of an automated transfer (clsSynchronize.confirmDataTransfer). The answer is
''' left in m_iAction: 0 yes, 1 no, 3 yes to all, 4 no to all.
''' </summary>
Public Class frmCustomMsgbox
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' None of the handlers stores 2, so the codes they leave are 0, 1, 3 or 4.
    ''' </summary>
    Public Const ACTION_YES As Integer = 0
    Public Const ACTION_NO As Integer = 1
    Public Const ACTION_YESTOALL As Integer = 3
    Public Const ACTION_NOTOALL As Integer = 4

    ''' <summary>
    ''' Closing the dialog without pressing a button leaves this as ACTION_NO, so the item is
    ''' skipped.
    ''' </summary>
    Public m_iAction As Integer = ACTION_NO

    ''' <summary>
    ''' The same form is shown once per item, so the answer is reset for each new question.
    ''' </summary>
    Public Function setParamaters(ByVal szMessage As String, ByVal szItem As String, ByVal szTitle As String)
        lblMessage.Text = szMessage
        lblItem.Text = szItem
        Me.Text = szTitle
        m_iAction = ACTION_NO
    End Function

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        m_iAction = ACTION_YES
        ' No button sets DialogResult, so the answers can only be told apart through m_iAction.
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
        m_iAction = ACTION_NO
        Me.Close()
    End Sub

    Private Sub btnYesToAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYesToAll.Click
        m_iAction = ACTION_YESTOALL
        Me.Close()
    End Sub

    Private Sub btnNoToAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNoToAll.Click
        m_iAction = ACTION_NOTOALL
        Me.Close()
    End Sub

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Public WithEvents btnYes As System.Windows.Forms.Button
    Public WithEvents btnNo As System.Windows.Forms.Button
    Public WithEvents btnYesToAll As System.Windows.Forms.Button
    Public WithEvents btnNoToAll As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblItem = New System.Windows.Forms.Label()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnYesToAll = New System.Windows.Forms.Button()
        Me.btnNoToAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(16, 14)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(360, 16)
        Me.lblMessage.TabIndex = 0
        '
        'lblItem
        '
        Me.lblItem.Location = New System.Drawing.Point(16, 36)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Size = New System.Drawing.Size(360, 42)
        Me.lblItem.TabIndex = 1
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(20, 90)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(80, 23)
        Me.btnYes.TabIndex = 2
        Me.btnYes.Text = "&Yes"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(108, 90)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(80, 23)
        Me.btnNo.TabIndex = 3
        Me.btnNo.Text = "&No"
        '
        'btnYesToAll
        '
        Me.btnYesToAll.Location = New System.Drawing.Point(196, 90)
        Me.btnYesToAll.Name = "btnYesToAll"
        Me.btnYesToAll.Size = New System.Drawing.Size(80, 23)
        Me.btnYesToAll.TabIndex = 4
        Me.btnYesToAll.Text = "Yes to &All"
        '
        'btnNoToAll
        '
        Me.btnNoToAll.Location = New System.Drawing.Point(284, 90)
        Me.btnNoToAll.Name = "btnNoToAll"
        Me.btnNoToAll.Size = New System.Drawing.Size(80, 23)
        Me.btnNoToAll.TabIndex = 5
        Me.btnNoToAll.Text = "N&o to All"
        '
        'frmCustomMsgbox
        '
        Me.AcceptButton = Me.btnYes
        Me.CancelButton = Me.btnNo
        Me.ClientSize = New System.Drawing.Size(386, 126)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYesToAll)
        Me.Controls.Add(Me.btnNoToAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomMsgbox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
