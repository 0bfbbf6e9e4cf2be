Imports System.Runtime.InteropServices
Imports System.Text

Namespace AutoFTPManager.CP.Windows.Forms
    ''' <summary>
    ''' Shell functions behind the browse event arguments: the path of a pidl and the release of a
    ''' pidl through the shell's allocator.
    ''' </summary>
    Friend NotInheritable Class UnManagedMethods
        Private Sub New()
        End Sub

        <DllImport("shell32.dll")> _
        Friend Shared Function SHGetMalloc(<Out()> ByRef ppMalloc As IMalloc) As Integer
        End Function

        <DllImport("shell32.dll", CharSet:=CharSet.Auto)> _
        Friend Shared Function SHGetPathFromIDList(ByVal pidl As IntPtr, ByVal pszPath As StringBuilder) As Integer
        End Function

        ''' <summary>
        ''' Frees memory that the shell allocated, such as a pidl.
        ''' </summary>
        Friend Shared Sub SHMemFree(ByVal ptr As IntPtr)
            Dim oMalloc As IMalloc = Nothing
            If ptr <> IntPtr.Zero AndAlso SHGetMalloc(oMalloc) = 0 Then
                oMalloc.Free(ptr)
                Marshal.ReleaseComObject(oMalloc)
            End If
        End Sub
    End Class
End Namespace
