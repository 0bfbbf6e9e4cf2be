' Shows progress for a backup, a restoration or a files preview. setValues or
' setProgressWindowForFileManager picks the mode, and the public flags let the calling code see
' the mode and any cancel request. Cancelling asks the user to confirm, then informs the owning
' wizard or stops the preview thread while closing. The Close item is stripped from the system
' menu on load, so the Cancel button is the usual way out.
Namespace AutoFTPManager
Public Class frmBackupProgress
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These flags are public so the backup and restore code can read them. bFromScheduler must be
    ''' set by showFromTaskScheduler before setValues, or the window is shown.
    ''' </summary>
    Public bCancel As Boolean
    Public bDecompression As Boolean
    Public bFromScheduler As Boolean

    Private m_bFromFilesPreview As Boolean
    Private m_oFrmParent As frmBackupWizard
    Private m_oFrmParentRestoration As frmRestorationWizard
    Private m_ThreadFileManager As System.Threading.Thread


#Region " Windows Form Designer generated code "

    Public Sub New(Optional ByVal oParent As Form = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Owner = oParent

    End Sub

#End Region
    ''' <summary>
    ''' When restoring outside the scheduler, the form opens modally, so the parent is stored only
    ''' after the dialog closes. Otherwise nothing is shown and the parent is stored at once.
    ''' </summary>
    Public Function setValues(ByVal bDecompress As Boolean, Optional ByRef frmParent As frmBackupWizard = Nothing)
        m_bFromFilesPreview = False
        If bDecompress = True Then
            bDecompression = True
            Me.Text = "Restoration"
        Else
            bDecompression = False
        End If
        If bFromScheduler = False Then

            If bDecompress = True Then
                Me.ShowDialog()

            Else

            End If
        End If
        m_oFrmParent = frmParent
    End Function
    ''' <summary>
    ''' Works like the other overload, but the window is shown modelessly, so the call returns at
    ''' once and the restoration parent is stored while the form is open.
    ''' </summary>
    Public Function setValues(ByVal bDecompress As Boolean, ByRef frmParent As frmRestorationWizard) As Object
        m_bFromFilesPreview = False
        If bDecompress = True Then
            bDecompression = True
            Me.Text = "Restoration"
        Else
            bDecompression = False
        End If
        If bFromScheduler = False Then

            If bDecompress = True Then
                Me.Show()

            Else

            End If
        End If
        m_oFrmParentRestoration = frmParent
    End Function
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bFromFilesPreview = False Then
            If bDecompression = False Then
                Dim l_userResponce As MsgBoxResult
                l_userResponce = ShowMsgBox(87, Me)
                If l_userResponce = MsgBoxResult.Yes Then
                    ' The form is disposed before the wizard is told, with Nothing, that the
                    ' backup has ended.
                    bCancel = True
                    Me.Dispose()
                    m_oFrmParent.finishedBackup(Nothing)

                Else
                    bCancel = False

                End If
            Else
                Dim l_userResponce As MsgBoxResult
                l_userResponce = ShowMsgBox(88, Me)
                If l_userResponce = MsgBoxResult.Yes Then
                    bCancel = True
                    Me.Dispose()
                    If Not m_oFrmParentRestoration Is Nothing Then
                        m_oFrmParentRestoration.finishedRestoration(Nothing)
                    End If
                Else
                    bCancel = False

                End If
            End If
        Else
            ''For files preview
            Dim l_UserResponse As MsgBoxResult
            l_UserResponse = ShowMsgBox(89, Me)
            If l_UserResponse = MsgBoxResult.Yes Then
                bCancel = True
                Me.Close()
            End If
        End If
    End Sub

    Public Function showFromTaskScheduler() As Object
        bFromScheduler = True
    End Function

    ''' <summary>
    ''' Files-preview mode: cancelling only closes the form, and OnClosing uses this thread to stop
    ''' the preview.
    ''' </summary>
    Public Function setProgressWindowForFileManager(ByVal threadFileManager As System.Threading.Thread) As Object
        m_bFromFilesPreview = True
        bCancel = False
        m_ThreadFileManager = threadFileManager
    End Function

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If m_bFromFilesPreview = True Then
                If Me.btnCancel.Text <> "&Close" Then
                    ' The thread is aborted only if it is still running and the user confirmed
                    ' cancelling, and never when the button reads "&Close". Any exception, for
                    ' example with no thread set, is discarded so the form still closes.
                    If m_ThreadFileManager.IsAlive = True And bCancel = True Then
                        m_ThreadFileManager.Abort()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub DisableCloseButton(ByVal hwnd As IntPtr)
        Dim hMenu As IntPtr
        Dim menuItemCount As Integer

        ' Get the system menu
        hMenu = GetSystemMenu(hwnd, False)

        ' Get the number of menu items
        menuItemCount = GetMenuItemCount(hMenu)

        ' Remove the Close menu item AND the separator 
        RemoveMenu(hMenu, menuItemCount - 1, MF_DISABLED Or MF_BYPOSITION)
        ' The last item is removed first, so the position one before it still points at the same
        ' item for the second removal.
        RemoveMenu(hMenu, menuItemCount - 2, MF_DISABLED Or MF_BYPOSITION)

        'Redraw menubar.
        DrawMenuBar(hwnd)
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        DisableCloseButton(Me.Handle)
    End Sub
End Class
End Namespace
