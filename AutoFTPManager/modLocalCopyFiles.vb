Imports System.Runtime.InteropServices
Namespace AutoFTPManager
Module modLocalCopyFiles
	Private Const FOF_ALLOWUNDO As Integer = &H40
	Private Const FOF_NOCONFIRMATION As Integer = &H10 ' Don't prompt the user.
	Private Const FO_COPY As Integer = &H2 ' Copy file
	Private Const FO_MOVE As Integer = &H1 ' Move file
	
	Private Const FO_DELETE As Short = &H3 ' delete file

    Private Enum FO As Integer
        MOVE = 1
        COPY = 2
        DELETE = 3
        RENAME = 4
    End Enum
    Private Enum FOF As Short
        NOFLAG = &H0
        ALLOWUNDO = &H40
        CONFIRMMOUSE = &H2
        FILESONLY = &H80
        MULTIDESTFILES = &H1
        NOCONFIRMATION = &H10
        NOCONFIRMMKDIR = &H200
        NOERRORUI = &H400
        NORECURSION = 4096
        RENAMEONCOLLISION = &H8
        SILENT = &H4
        WANTMAPPINGHANDLE = &H20
        SIMPLEPROGRESS = &H100
    End Enum

    ''' <summary>
    ''' A class passed ByVal reaches the shell as a pointer to this block. CharSet.Auto must match
    ''' the DllImport so the strings suit the entry point chosen. The fields have their natural
    ''' alignment, the shell's layout in a 64-bit process (only 32-bit Windows packs it to 1).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Class SHFILEOPSTRUCT
        Public hWnd As IntPtr ' must be IntPtr instead of int32 since at 64bit CLR, int32 may overflow
        <MarshalAs(UnmanagedType.U4)> Public wFunc As FO '  memory layout changed at 64bit CLR
        <MarshalAs(UnmanagedType.LPTStr)> Public pFrom As String
        <MarshalAs(UnmanagedType.LPTStr)> Public pTo As String
        Public fFlags As FOF
        <MarshalAs(UnmanagedType.Bool)> Public fAnyOperationsAborted As Boolean
        Public hNameMappings As IntPtr ' at 64CLR it was hNameMapping,Unknown,opAbort,ProgressTitle, at 32CLR was hNameMapping,opAbort,progress,unknown
        <MarshalAs(UnmanagedType.LPTStr)> Public lpszProgressTitle As String
    End Class

	
	' To simplify things, I have used the plain old interop.
	<DllImport("shell32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Private Function SHFileOperation(ByVal lpFileOp As SHFILEOPSTRUCT) As Integer
	End Function
	Private Structure SHFILEOPSTRUCTFORDELETE
		Public hwnd As Integer
		Public wFunc As Integer
		Public pFrom As String
        Public pTo As String
        Public fFlags As Short
		Public fAnyOperationsAborted As Boolean
		Public hNameMappings As Integer
		Public lpszProgressTitle As String
	End Structure
	
	
	''' <summary>
	''' Doubled backslashes after the first character become one, e.g. "C:\\data\\" becomes "C:\data\",
	''' while a share's "\\server\share" keeps its leading "\\". Pairs are replaced without overlap.
	''' </summary>
	Function CollapseDoubledBackslashes(ByVal sPath As String) As String
		Return Left(sPath, 1) & Mid(sPath, 2).Replace("\\", "\")
	End Function

	Function modFnFileCopy(ByVal handle As IntPtr, ByVal fromPath As String, ByVal toPath As String, Optional ByVal silent As Boolean = False) As Boolean
		' fromPath - can be single file or path with wildcard
		' toPath - can be single file or path but cannot contain wildcard
		toPath = CollapseDoubledBackslashes(toPath)
		Dim flags As FOF = FOF.NOFLAG
		' NOERRORUI replaces NOFLAG, so copy failures raise no shell dialog and show only in the
		' return value.
		flags = FOF.NOERRORUI
		If silent Then
			flags = flags Or FOF.SILENT
		End If
		Return SHFileOp(handle, FO.COPY, fromPath, toPath, flags)
		
	End Function
	
	
	Private Function SHFileOp(ByVal hWnd As IntPtr, ByVal func As FO, ByVal fromPath As String, ByVal toPath As String, ByVal flags As FOF, Optional ByVal progressTitle As String = "") As Boolean
		Dim op As New SHFILEOPSTRUCT
		Dim result As Integer
		Try
			With op
				.hWnd = hWnd
				.wFunc = func
				.fFlags = flags
				' The shell reads pFrom as a list ended by two null characters.
				.pFrom = fromPath & vbNullChar & vbNullChar
				
				' Delete leaves pTo unset. Other operations get it only when toPath is non-empty.
				If ((func = FO.COPY Or func = FO.RENAME Or func = FO.MOVE) And toPath > "") Then
					.pTo = toPath & vbNullChar & vbNullChar
				End If
				
				' The title is used only when a progress dialog can appear.
				If ((flags And FOF.SILENT) = 0 And (progressTitle > "")) Then
					.lpszProgressTitle = progressTitle & vbNullChar & vbNullChar
				End If
			End With
			
			result = SHFileOperation(op)
			' A user cancel counts as failure even when the call itself returned 0. Any exception
			' also returns False.
			If op.fAnyOperationsAborted Or result <> 0 Then
				Return False
			Else
				Return True
			End If
		Catch
			Return False
		End Try
	End Function
	Function modFnFileMove(ByVal fromPath As String, ByVal toPath As String, Optional ByVal silent As Boolean = False) As Boolean
		' fromPath - can be single file or path with wildcard
		' toPath - can be single file or path but cannot contain wildcard
        toPath = CollapseDoubledBackslashes(toPath)
        Dim flags As FOF = FOF.NOFLAG
        If silent Then
			flags = flags Or FOF.SILENT
		End If
		' No owner window and no NOERRORUI, so the shell may show its own error dialogs for a
		' move.
		Return SHFileOp(IntPtr.Zero, FO.MOVE, fromPath, toPath, flags)
		
	End Function
	
	''' <summary>
	''' Sends the path to the Recycle Bin without a prompt or progress. The shell's result is not
	''' passed back to the caller.
	''' </summary>
	Public Function LocalFileDelete(ByVal filepath As String)
		Dim fileOp As New SHFILEOPSTRUCT
        filepath = CollapseDoubledBackslashes(filepath)
        With fileOp
            .wFunc = FO.DELETE
            .fFlags = FOF.ALLOWUNDO Or FOF.NOCONFIRMATION Or FOF.SILENT
            .pFrom = filepath & vbNullChar & vbNullChar
        End With
		Dim value As Integer = SHFileOperation(fileOp)
	End Function
End Module
End Namespace
