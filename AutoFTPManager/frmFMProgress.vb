' Shows the progress of a data transfer that runs on another thread and can stop that thread when
' the window closes. On load, the auto-close checkbox is restored from the stored PFC key value,
' and on closing it is saved back as 1 or 0. setParentThread lets an existing form follow a new
' transfer thread by resetting its title, labels and bars.
Option Strict Off
Option Explicit On

Namespace AutoFTPManager
Public Class frmFMProgress
    Inherits System.Windows.Forms.Form

    Private m_ThreadData As System.Threading.Thread
    ''' <summary>
    ''' Both the constructor and setParentThread set this to True, which lets closing the form abort
    ''' the transfer thread.
    ''' </summary>
    Public m_bAbortThread As Boolean

    Public Sub New(ByVal threadDataTransfer As System.Threading.Thread, ByVal szProfileName As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_ThreadData = threadDataTransfer
        m_bAbortThread = True
        Me.Text = "Data Transfer: " & szProfileName
        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        gfrm_main.BringToFront()
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If chkAutoClose.Checked = True Then
                SetAppKeyValue(AFMRegData.PFC, 1)
            Else
                SetAppKeyValue(AFMRegData.PFC, 0)
            End If

            ' Once the button reads "&Close", the transfer is treated as finished, so no abort is
            ' attempted.
            If btnCancel.Text <> "&Close" Then
                If m_ThreadData.IsAlive = True And m_bAbortThread = True And m_ThreadData.ThreadState <> System.Threading.ThreadState.Aborted And m_ThreadData.ThreadState <> System.Threading.ThreadState.AbortRequested Then
                    'Abort the data transfer thread.
                    m_ThreadData.Abort()
                    ' Join blocks closing until the aborted thread has ended.
                    m_ThreadData.Join()
                End If
            End If
            gfrm_main.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmFMProgress_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Call StopFlashWnd(Me.Handle.ToInt32)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Any stored value other than 1 leaves auto-close unchecked.
        If GetAppKeyValue(AFMRegData.PFC) = 1 Then
            chkAutoClose.Checked = True
        Else
            chkAutoClose.Checked = False
        End If
    End Sub

    Public Function setParentThread(ByVal threadDataTransfer As System.Threading.Thread)
        m_ThreadData = threadDataTransfer
        m_bAbortThread = True
        Me.Text = "Data Transfer"
        lblOverall.Text = ""
        lblFile.Text = ""
        prgOverall.Value = 0
        prgFile.Value = 0
    End Function
End Class
End Namespace
