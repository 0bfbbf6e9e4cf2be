' Gets a small or large shell icon for a file or folder as a managed Icon through the Windows
' SHGetFileInfo call. The two public shared methods only pick the size flag and pass through to
' GetIcon. GetIcon fills a SHFILEINFO structure, copies the returned icon handle into an Icon
' object, then frees the native handle. Every failure path yields Nothing rather than an
' exception.
Imports System.Runtime.InteropServices

Namespace AutoFTPManager
Public Class cIconExtractor

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sequential layout with Auto charset matches the Win32 SHFILEINFO that the Auto-declared
    ''' SHGetFileInfo fills. The fixed sizes 260 and 80 reserve the display-name and type-name
    ''' buffers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : the handle to the icon that represents the file
        Public iIcon As Integer ' : the index of the icon image within the system image list
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_LARGEICON As Integer = &H0
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_USEFILEATTRIBUTES As Integer = &H10

    Public Enum IconSize As Integer
        SmallIcon = SHGFI_SMALLICON
        LargeIcon = SHGFI_LARGEICON
    End Enum

    Private Declare Auto Function SHGetFileInfo Lib "shell32" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Public Shared Function GetSmallIcon(ByVal fsi As System.IO.FileSystemInfo) As Drawing.Icon
        Try
            Return GetIcon(fsi, SHGFI_SMALLICON)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function GetLargeIcon(ByVal fsi As System.IO.FileSystemInfo) As Drawing.Icon
        Try
            Return GetIcon(fsi, SHGFI_LARGEICON)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Shared Function GetIcon(ByVal fsi As System.IO.FileSystemInfo, ByVal anIconSize As Integer) As Drawing.Icon
        Dim FI As New SHFILEINFO
        Dim Size As Integer = Marshal.SizeOf(FI)
        ' SHGFI_USEFILEATTRIBUTES makes the shell work from the given path and attributes instead
        ' of reading the file.
        Dim Flags As Integer = (SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES) Or anIconSize
        Try
            SHGetFileInfo(fsi.FullName, fsi.Attributes, FI, Size, Flags)
            Try
                ' Icon.FromHandle does not own the handle, so Clone makes an independent copy
                ' before the Finally block destroys the shell-owned handle with DestroyIcon.
                Return CType(Drawing.Icon.FromHandle(FI.hIcon).Clone(), Drawing.Icon)
            Finally
                If FI.hIcon <> IntPtr.Zero Then DestroyIcon(FI.hIcon)
            End Try
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
End Namespace
