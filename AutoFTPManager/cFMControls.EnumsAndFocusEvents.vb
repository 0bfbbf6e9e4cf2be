' Declares the column and operation enums for the file manager and handles two kinds of list
' event. The local and remote Select All menu items both call the same operationSelectAll routine.
' When either list gains focus, in-place renaming is allowed only if IsAnyDataTransferOn reports
' that no transfer is running.
Imports System.Windows.Forms

Imports System.Data.OleDb
Imports System.Windows.Forms.ListView
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Image
Imports AutoFTPManager.Shell32
Imports AutoFTPManager.Ras
Imports System.Drawing.Printing

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control

#Region " Control Delclarations "

    Private Enum LocalIndex
        Name
        Size
        Type
        [Date]
        Attrib
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 to 4, matching the sub-item positions the remote list code reads:
    ''' size at 1, date at 3 and permission text at 4.
    ''' </summary>
    Private Enum RemoteIndex
        Name
        Size
        Type
        [Date]
        Attrib
    End Enum

    ''' <summary>
    ''' Passed to ExecuteDirectOperations, where it chooses which listing is refreshed and which
    ''' completion text is shown.
    ''' </summary>
    Private Enum RemoteOperation
        Download
        Delete
    End Enum

#End Region

#Region " File Manager Control Events"

    Private Sub CMnuRtClickItemlocSelectAll_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles CMnuRtClickItemlocSelectAll.Click

        Me.operationSelectAll()

    End Sub

    Private Sub CMnuRtClickItemremSelectAll_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles CMnuRtClickItemremSelectAll.Click

        Me.operationSelectAll()

    End Sub

    ''' <summary>
    ''' The setting is checked only when focus arrives, so it reflects the transfer state at the
    ''' moment the list was entered.
    ''' </summary>
    Private Sub lstFMLocal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMLocal.GotFocus
        If IsAnyDataTransferOn() Then
            Me.lstFMLocal.LabelEdit = False
        Else
            Me.lstFMLocal.LabelEdit = True
        End If
    End Sub

    Private Sub lstFMRemote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMRemote.GotFocus
        If IsAnyDataTransferOn() Then
            Me.lstFMRemote.LabelEdit = False
        Else
            Me.lstFMRemote.LabelEdit = True
        End If
    End Sub
#End Region

End Class
End Namespace
