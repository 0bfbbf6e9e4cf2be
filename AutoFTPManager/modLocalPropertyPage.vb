' Declares the shell's ShellExecuteEx with the block it reads. The block is passed ByRef so the
' call can write results, such as hInstApp or hProcess, back into it.
Namespace AutoFTPManager
Friend Module modLocalPropertyPage
	Public Structure SHELLEXECUTEINFO
		Dim cbSize As Integer
		Dim fMask As Integer
		Dim hwnd As Integer
		Dim lpVerb As String
		Dim lpFile As String
		Dim lpParameters As String
		Dim lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As Integer
		Dim lpIDList As Integer
		Dim lpClass As String
		Dim hkeyClass As Integer
		Dim dwHotKey As Integer
		Dim hIcon As Integer
		Dim hProcess As Integer
	End Structure
	
	''' <summary>
	''' Bits for fMask, combined with Or.
	''' </summary>
	Public Const SEE_MASK_CLASSNAME As Integer = &H1
	Public Const SEE_MASK_DOENVSUBST As Integer = 512
	
	Declare Function ShellExecuteEx Lib "shell32" (ByRef SEI As SHELLEXECUTEINFO) As Integer
End Module
End Namespace
