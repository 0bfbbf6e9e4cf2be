Namespace AutoFTPManager
Module modLocalFolder
	Private Const SHGFI_DISPLAYNAME As Integer = &H200 ' display name
	Private Const SHGFI_EXETYPE As Integer = &H2000 ' return exe type
	Private Const SHGFI_SYSICONINDEX As Integer = &H4000 ' system icon list index
	Private Const SHGFI_LARGEICON As Integer = &H0 ' large icon
	Private Const SHGFI_SMALLICON As Integer = &H1 ' small icon
	Private Const SHGFI_SHELLICONSIZE As Integer = &H4 ' shell icon size
	Private Const SHGFI_TYPENAME As Integer = &H400 ' get type name
	''' <summary>
	''' Same as DISPLAYNAME Or TYPENAME Or EXETYPE Or SYSICONINDEX Or SHELLICONSIZE: &amp;H200 +
	''' &amp;H400 + &amp;H2000 + &amp;H4000 + &amp;H4 = &amp;H6604.
	''' </summary>
	Private Const BASIC_SHGFI_FLAGS As Integer = &H6604 ' get name, exe type, icon
    Public Structure SHFILEINFO
		Public hIcon As IntPtr
		Public iIcon As Integer
		Public dwAttributes As Integer
		''' <summary>
		''' Fixed lengths keep the structure the size the ANSI SHGetFileInfoA call fills; changing
		''' them shifts szTypeName.
		''' </summary>
		<VBFixedString(260), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
		<VBFixedString(80), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
	End Structure
	

    Private Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer
	
	Private szCurDir As String
	Private szLocalDir As String
	Declare Function GetDriveType Lib "kernel32"  Alias "GetDriveTypeA"(ByVal nDrive As String) As Integer
	Public Const DRIVE_UNKNOWN As Byte = 0 'The drive type cannot be determined.
	Public Const DRIVE_NO_ROOT_DIR As Byte = 1 'The root path is invalid; for example, there is no volume mounted at the specified path.
	Public Const DRIVE_REMOVABLE As Byte = 2 'The drive has removable media; for example, a floppy drive or removable hard disk.
	Public Const DRIVE_FIXED As Byte = 3 'The drive has fixed media; for example, a hard disk drive or flash drive.
	Public Const DRIVE_REMOTE As Byte = 4 'The drive is a remote (network) drive.
	Public Const DRIVE_CDROM As Byte = 5 'The drive is a CD-ROM drive.
	Public Const DRIVE_RAMDISK As Byte = 6 'The drive is a RAM disk
	Public templist As New ImageList
    Public localImgLst As New ImageList
	
	''' <summary>
	''' Rebuilds the list: folders first, then files, each row pointing at the image added for it. A
	''' missing directory makes GetDirectories throw. No value is returned.
	''' </summary>
	Public Function showLocalFolder(ByVal szDirectory As String, ByVal lstLocal As ListView)
        Dim ditem As System.IO.DirectoryInfo
        Dim fitem As System.IO.FileInfo
		
		Dim ext As Boolean = False
        Dim di As New System.IO.DirectoryInfo(szDirectory)
		
		Dim item As ListViewItem
		lstLocal.SmallImageList = localImgLst
		lstLocal.Items.Clear()
        ' Cleared together with the items so image indexes restart at 0 and line up with the rows.
        localImgLst.Images.Clear()

        For Each ditem In di.GetDirectories("*")
            item = lstLocal.Items.Add(ditem.Name)
            ' Folders always show size "0".
            item.SubItems.Add("0")
            item.SubItems.Add(ditem.LastWriteTime.ToString)
            item.SubItems.Add(ditem.Attributes.ToString)

            Dim ic As Icon = getIcon(ditem.FullName)
            localImgLst.Images.Add(ic.ToBitmap)
            ' The icon just added is the last one, so the third image added gets index 2.
            item.ImageIndex = localImgLst.Images.Count - 1
        Next
            For Each fitem In di.GetFiles("*")
                item = lstLocal.Items.Add(fitem.Name)
                item.SubItems.Add(CStr(fitem.Length))
                ' Files take the time from FileDateTime, folders from LastWriteTime. Both are
                ' formatted with the current culture.
                item.SubItems.Add(CStr(FileDateTime(fitem.FullName)))
                item.SubItems.Add(fitem.Attributes.ToString)

                Dim ic As Icon
                ic = getIcon(fitem.FullName)
                localImgLst.Images.Add(ic.ToBitmap)
                item.ImageIndex = localImgLst.Images.Count - 1
            Next

    End Function
	
	Public Sub setLocalCurrentDir(ByVal szDirName As String)
		szCurDir = szDirName
	End Sub
	
	Public Function getLocalCurrentDir() As String
		getLocalCurrentDir = szCurDir
	End Function
	
	Public Sub setLocalDir(ByVal szLocal As String)
		szLocalDir = szLocal
	End Sub
	
	Public Function getLocalDir() As String
		getLocalDir = szLocalDir
	End Function
End Module
End Namespace
