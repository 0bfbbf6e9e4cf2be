' A caller passes the folder name to setParameters, shows the dialog, then reads m_iAction after
' it closes. Each button stores one code and closes the form, and any other way of closing keeps
' the ACTION_CANCEL that setParameters set. Because the codes alias frmOverWriteFile's constants,
' a value from either dialog compares equal to the same constant.
Namespace AutoFTPManager
''' <summary>
''' Asks whether the content of a folder that already stands at the destination may be
''' overwritten. m_iAction takes the ACTION_ codes of frmOverWriteFile.
''' </summary>
Partial Public Class frmOverWriteFolder
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing the dialog without pressing a button leaves this as ACTION_CANCEL.
    ''' </summary>
    Public m_iAction As Integer = ACTION_CANCEL

    Public Const ACTION_YES As Integer = frmOverWriteFile.ACTION_YES
    Public Const ACTION_NO As Integer = frmOverWriteFile.ACTION_NO
    Public Const ACTION_YESTOALL As Integer = frmOverWriteFile.ACTION_YESTOALL
    Public Const ACTION_CANCEL As Integer = frmOverWriteFile.ACTION_CANCEL

    ''' <summary>
    ''' Declared as a Function with no return type and no Return, so it returns Nothing; resetting
    ''' m_iAction lets one instance be reused for the next folder without carrying over the previous
    ''' answer.
    ''' </summary>
    Public Function setParameters(ByVal szFolderName As String)
        lblFolderName.Text = "'" & szFolderName & "'"
        m_iAction = ACTION_CANCEL
    End Function

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        m_iAction = ACTION_YES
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

    ''' <summary>
    ''' The button reads "No to All", yet it stores ACTION_CANCEL, the same code that closing the
    ''' window leaves behind.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        m_iAction = ACTION_CANCEL
        Me.Close()
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblFolderName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents btnYes As System.Windows.Forms.Button
    Public WithEvents btnNo As System.Windows.Forms.Button
    Public WithEvents btnYesToAll As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblFolderName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnYesToAll = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(350, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "This folder already contains a folder named: "
        '
        'lblFolderName
        '
        Me.lblFolderName.Location = New System.Drawing.Point(20, 36)
        Me.lblFolderName.Name = "lblFolderName"
        Me.lblFolderName.Size = New System.Drawing.Size(346, 27)
        Me.lblFolderName.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(350, 30)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Files of the same name in it will be replaced. Do you want to transfer the folder?"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(16, 108)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(80, 23)
        Me.btnYes.TabIndex = 3
        Me.btnYes.Text = "&Yes"
        '
        'btnYesToAll
        '
        Me.btnYesToAll.Location = New System.Drawing.Point(104, 108)
        Me.btnYesToAll.Name = "btnYesToAll"
        Me.btnYesToAll.Size = New System.Drawing.Size(80, 23)
        Me.btnYesToAll.TabIndex = 4
        Me.btnYesToAll.Text = "Yes to &All"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(192, 108)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(80, 23)
        Me.btnNo.TabIndex = 5
        Me.btnNo.Text = "&No"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(280, 108)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "N&o to All"
        '
        'frmOverWriteFolder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(382, 146)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYesToAll)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblFolderName)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOverWriteFolder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Confirm Folder Replace"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
