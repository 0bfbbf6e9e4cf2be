' Shows a log list in one of two layouts chosen at construction: the default keeps the designer's
' columns and splits the width into thirds, while cleanup mode swaps in two half-width columns.
' The resize handler reads the same flag, so the flag must match the column count.
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class frmViewLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only in the constructor; selects which column layout resize applies.
    ''' </summary>
    Dim m_bIsFromFilesPreview As Boolean

    Public Sub New(Optional ByVal bIsFromFilesPreview As Boolean = True)
        MyBase.New()

        m_bIsFromFilesPreview = bIsFromFilesPreview

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Runs after InitializeComponent, since the list view exists only then; a 600-pixel form
        ' gets two 300-pixel columns.
        If Not m_bIsFromFilesPreview Then
            Me.Text = "Auto FTP Manager : Error log for cleanup"
            lvErrorLog.Columns.Clear()
            lvErrorLog.Columns.Add("File or Folder Name", CInt(Me.Width / 2), HorizontalAlignment.Left)
            lvErrorLog.Columns.Add("Reason", CInt(Me.Width / 2), HorizontalAlignment.Left)
        End If
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmViewLog_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not m_bIsFromFilesPreview Then
            lvErrorLog.Columns(0).Width = CInt(Me.Width / 2)
            lvErrorLog.Columns(1).Width = CInt(Me.Width / 2)
        Else
            ' Expects at least three designer-built columns in this mode.
            lvErrorLog.Columns(0).Width = CInt(Me.Width / 3)
            lvErrorLog.Columns(1).Width = CInt(Me.Width / 3)
            lvErrorLog.Columns(2).Width = CInt(Me.Width / 3)
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Set before the base call so the help topic exists when Load handlers run.
        SetHelpString(Me, "WhatAreErrorLogs.htm")
        MyBase.OnLoad(e)
    End Sub

    Public Function enableReTransferButton(ByVal bEnable As Boolean)
        btnReTransfer.Enabled = bEnable
    End Function

End Class
End Namespace
