Imports System.Runtime.InteropServices
Imports System.Text

Namespace AutoFTPManager.CP.Windows.Forms
    ''' <summary>
    ''' Event args for the Browse folder's selection changed event.
    ''' The event occurs (is fired) when the user selects a different
    ''' folder in the tree view.
    ''' </summary>
    Public Class FolderSelChangedEventArgs
        Inherits EventArgs
        Implements IDisposable

        ''' <summary>
        ''' Make these ones friends so that they can specify the pidl.
        ''' </summary>
        Friend Sub New(ByVal pidlNewSelect As IntPtr)
            MyBase.New()
            ' These args take ownership of the pidl, which Dispose releases.
            pidlNewSelectValue = pidlNewSelect
        End Sub

        ''' <summary>
        ''' Returns the new selected file folder pidl.
        ''' </summary>
        Public ReadOnly Property SelectedFolderPidl() As IntPtr
            Get
                Return pidlNewSelectValue
            End Get
        End Property

        ''' <summary>
        ''' Returns the actual path.
        ''' </summary>
        Public ReadOnly Property SelectedFolderPath() As String
            Get
                ' 260 is MAX_PATH, the buffer size SHGetPathFromIDList writes into. The path is
                ' read again from the pidl on every get.
                Dim builder As New StringBuilder(260)
                UnManagedMethods.SHGetPathFromIDList(pidlNewSelectValue, builder)
                Return builder.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Dispose of used resources.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Call this only once, and only after the last read of either property. The field is
            ' not cleared, so a second call frees the same pointer again.
            UnManagedMethods.SHMemFree(pidlNewSelectValue)
        End Sub

        ''' <summary>
        ''' Used to hold the new pidl.
        ''' </summary>
        Private pidlNewSelectValue As IntPtr
    End Class

End Namespace
