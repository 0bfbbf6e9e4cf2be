' Turns a file path, or no path at all, into a managed Icon by asking the shell through
' SHGetFileInfo. Each public function fills a fresh SHFILEINFO, clones the icon behind the handle
' the shell returned, then destroys that native handle in a Finally block so only the managed copy
' survives. Any exception, including one from a zero handle, makes the function return Nothing.
Option Explicit On 
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Interop.Scripting
Imports System.Runtime.InteropServices

Namespace AutoFTPManager
Module modGetLocalIcon


    ''' <summary>
    ''' SHGetFileInfo writes its result into psfi in place; cbFileInfo must be the marshalled size
    ''' of that structure, which every caller computes with Marshal.SizeOf. Auto lets the runtime
    ''' pick the ANSI or Unicode entry point to match how the string is marshalled.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32" (ByVal pszPath As String, _
  ByVal dwFileAttributes As Integer, _
  ByRef psfi As SHFILEINFO, _
  ByVal cbFileInfo As Integer, _
  ByVal uFlags As Integer) As Integer
    Private Const SHGFI_ICON = &H100
    Private Const SHGFI_DISPLAYNAME = &H200
    Private Const SHGFI_EXETYPE = &H2000
    Private Const SHGFI_SYSICONINDEX = &H4000
    Private Const SHGFI_LARGEICON = &H0
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_SHELLICONSIZE As Integer = &H4
    Private Const SHGFI_TYPENAME = &H400
    ''' <summary>
    ''' Bits for uFlags, combined with Or. LARGEICON is zero, so a large icon is asked for simply by
    ''' leaving SMALLICON out.
    ''' </summary>
    Public Enum SHGFI
        SMALLICON = &H1
        LARGEICON = &H0
        OPENICON = &H2
        SHELLICONSIZE = &H4
        PIDL = &H8
        USEFILEATTRIBUTES = &H10
        ICON = &H100
        DISPLAYNAME = &H200
        TYPENAME = &H400
        ATTRIBUTES = &H800
        ICONLOCATION = &H1000
        EXETYPE = &H2000
        SYSICONINDEX = &H4000
        LINKOVERLAY = &H8000
        SELECTED = &H10000
    End Enum

    ''' <summary>
    ''' Works out to &amp;H4 + &amp;H200 + &amp;H400 + &amp;H2000 + &amp;H4000 = &amp;H6604.
    ''' </summary>
    Private Const BASIC_SHGFI_FLAGS As Integer = _
        SHGFI.SHELLICONSIZE Or SHGFI.DISPLAYNAME Or SHGFI.TYPENAME Or SHGFI.EXETYPE Or SHGFI.SYSICONINDEX
    Private Const SHGFI_USEFILEATTRIBUTES = &H10

    Private filedescr As SHFILEINFO

    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Integer

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Long, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' LVM_SETIMAGELIST works out to &amp;H1003.
    ''' </summary>
    Public Const LVM_FIRST As Long = &H1000
    Public Const LVM_SETIMAGELIST As Long = (LVM_FIRST + 3)

    Public Declare Function SHGetSpecialFolderLocation Lib _
  "shell32.dll" (ByVal hWndOwner As Long, _
  ByVal nFolder As Long, _
  ByVal pidl As ITEMIDLIST) As Long

    Public Declare Function SHGetPathFromIDList Lib _
  "shell32.dll" (ByVal pidl As Long, _
  ByVal pszPath As String) As Long

    Public Structure ITEMIDLIST
        Dim mkid As ShortItemId
    End Structure

    Public Structure ShortItemId
        Dim cb As Long
        Dim abID As Byte
    End Structure


    ''' <summary>
    ''' 257 is &amp;H101, that is ICON Or SMALLICON, so the shell returns the small icon of the real
    ''' file at szFilename. The Return expression is evaluated before Finally runs, so the clone
    ''' exists before DestroyIcon frees the shell's handle.
    ''' </summary>
    Public Function getIcon(ByVal szFilename As String) As Icon
        Try
            Dim fileinfo As New SHFILEINFO()
            Dim cbfileinfo As Integer = Marshal.SizeOf(fileinfo)
            Dim uflags As Integer = 257 'just small icon.. az ikon ba van állítva basic icon or large
            SHGetFileInfo(szFilename, 0, fileinfo, cbFileinfo, uFlags)
            Try
                Return CType(Icon.FromHandle(fileinfo.hIcon).Clone(), Icon)
            Finally
                DestroyIcon(fileinfo.hIcon)
            End Try
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function getDirIcon(ByVal szFile As String, Optional ByVal blarge As Boolean = False) As Icon
        Try
            Dim fileinfo As New SHFILEINFO()
            Dim cbfileinfo As Integer = Marshal.SizeOf(fileinfo)
            Dim uflags As Integer = 257 'just small icon.. az ikon ba van állítva basic icon or large
            ' With blarge set, uflags becomes ICON alone (&H100), and because LARGEICON is zero
            ' that requests the large icon.
            If blarge Then
                uflags = SHGFI.ICON
            End If
            SHGetFileInfo(szFile, 0, fileinfo, cbFileinfo, uFlags)
            Try
                Return CType(Icon.FromHandle(fileinfo.hIcon).Clone(), Icon)
            Finally
                DestroyIcon(fileinfo.hIcon)
            End Try
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the shell's icon for the empty name and zero attributes rather than for an actual
    ''' file: &amp;H101 gives the small icon, ICON alone gives the large one.
    ''' </summary>
    Public Function getDefaultIcon(Optional ByVal bLarge As Boolean = False) As Icon
        Dim fileinfo As New SHFILEINFO()

        Try
            Dim cbfileinfo As Integer = Marshal.SizeOf(fileinfo)
            Dim uflags As Integer

            If Not bLarge Then
                uflags = &H101
            Else
                uflags = SHGFI.ICON
            End If

            ' USEFILEATTRIBUTES makes the shell answer from the name and the attributes argument
            ' instead of reading a file from disk.
            SHGetFileInfo("", 0, fileinfo, cbFileinfo, uFlags Or SHGFI.USEFILEATTRIBUTES)
            Try
                Return CType(Icon.FromHandle(fileinfo.hIcon).Clone(), Icon)
            Finally
                DestroyIcon(fileinfo.hIcon)
            End Try
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
End Namespace
