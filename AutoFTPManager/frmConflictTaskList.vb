' A fixed, modal-style dialog that lists tasks in two columns (task, operation) and returns the
' user's choice only through each button's DialogResult: Yes, No or Cancel. Enter chooses Yes and
' Esc chooses Cancel, because those buttons are the AcceptButton and CancelButton. The form adds
' no rows itself, so the Friend list view must be filled by code in the same assembly before the
' dialog is shown.
Namespace AutoFTPManager
''' <summary>
''' Lists the tasks that fall due at the same time as the task being saved in frmTaskScheduler.
''' ShowDialog answers Yes (save anyway), No (drop the task) or Cancel (back to the task dialog).
''' </summary>
Public Class frmConflictTaskList
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The designer container is released only when disposing is True, but the base Dispose
        ' runs in every case.
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lstConflictTask As System.Windows.Forms.ListView
    Friend WithEvents colTask As System.Windows.Forms.ColumnHeader
    Friend WithEvents colOperation As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lstConflictTask = New System.Windows.Forms.ListView
        Me.colTask = New System.Windows.Forms.ColumnHeader
        Me.colOperation = New System.Windows.Forms.ColumnHeader
        Me.lblQuestion = New System.Windows.Forms.Label
        Me.btnYes = New System.Windows.Forms.Button
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(8, 8)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(376, 32)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "The following task(s) are scheduled to run at the same time and use the same site " & _
        "or local folder as this task:"
        '
        'lstConflictTask
        '
        Me.lstConflictTask.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTask, Me.colOperation})
        Me.lstConflictTask.FullRowSelect = True
        Me.lstConflictTask.HideSelection = False
        Me.lstConflictTask.Location = New System.Drawing.Point(8, 44)
        Me.lstConflictTask.MultiSelect = False
        Me.lstConflictTask.Name = "lstConflictTask"
        Me.lstConflictTask.Size = New System.Drawing.Size(376, 120)
        Me.lstConflictTask.TabIndex = 1
        Me.lstConflictTask.View = System.Windows.Forms.View.Details
        '
        'colTask
        '
        Me.colTask.Text = "Task"
        Me.colTask.Width = 240
        '
        'colOperation
        '
        Me.colOperation.Text = "Operation"
        Me.colOperation.Width = 130
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(8, 172)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(376, 32)
        Me.lblQuestion.TabIndex = 2
        Me.lblQuestion.Text = "Only one of them can run at that time. Do you want to save this task anyway?" & _
        " (No discards the task, Cancel returns to it.)"
        '
        'btnYes
        '
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnYes.Location = New System.Drawing.Point(144, 212)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(72, 24)
        Me.btnYes.TabIndex = 3
        Me.btnYes.Text = "&Yes"
        '
        'btnNo
        '
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnNo.Location = New System.Drawing.Point(224, 212)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(72, 24)
        Me.btnNo.TabIndex = 4
        Me.btnNo.Text = "&No"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(304, 212)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        '
        'frmConflictTaskList
        '
        Me.AcceptButton = Me.btnYes
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(392, 244)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.lstConflictTask)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConflictTaskList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Auto FTP Manager - Conflicting Tasks"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
