' Declares interop types for a native shell folder-browse dialog. They are a flags enum, a
' structure laid out as the native browse-info record, the callback delegate that structure
' carries as a function pointer, and the COM IMalloc interface. It also declares delegates for
' folder-selection-changed, IUnknown-obtained and validate-failed events.
Imports System.Runtime.InteropServices
Namespace AutoFTPManager.CP.Windows.Forms
Delegate Function BrowseCallBackProc(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal lp As IntPtr, ByVal wp As IntPtr) As Integer

''' <summary>
''' Each value is a distinct power of two, so flags combine with Or; for example ReturnOnlyFSDirs Or
''' NewDialogStyle gives 65.
''' </summary>
<Flags()> Public Enum BrowseFlags
	ReturnOnlyFSDirs = 1
	DontGoBelowDomain = 2
	ShowStatusText = 4
	ReturnFSancestors = 8
	EditBox = 16
	Validate = 32
	NewDialogStyle = 64
	BrowseIncludeURLs = 128
	AddUsageHint = 256
	NoNewFolderButton = 512
	BrowseForComputer = 4096
	BrowseForPrinter = 8192
	IncludeFiles = 16384
	ShowShareable = 32768
End Enum

''' <summary>
''' Field order and types set the layout native code reads, so reordering or retyping a field
''' changes what the native side sees.
''' </summary>
Structure BrowseInfo
	Dim hwndOwner As IntPtr
	Dim pidlRoot As IntPtr
	<MarshalAs(UnmanagedType.LPTStr)> Dim displayname As String
	<MarshalAs(UnmanagedType.LPTStr)> Dim title As String
	Dim flags As Integer
	''' <summary>
	''' Marshaled as a native function pointer, so the delegate instance must stay referenced for as
	''' long as native code may call it.
	''' </summary>
	<MarshalAs(UnmanagedType.FunctionPtr)> Dim callback As BrowseCallBackProc
	Dim lparam As IntPtr
	Dim image As Integer
End Structure

Public Delegate Sub FolderSelChangedEventHandler(ByVal sender As Object, ByVal e As FolderSelChangedEventArgs)

''' <summary>
''' PreserveSig returns each raw native result instead of raising exceptions, and member order must
''' match the native vtable.
''' </summary>
<ComImport(), _
 Guid("00000002-0000-0000-C000-000000000046"), _
 InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Interface IMalloc
	<PreserveSig()> Function Alloc(ByVal cb As IntPtr) As IntPtr
	<PreserveSig()> Function Realloc(ByVal pv As IntPtr, ByVal cb As IntPtr) As IntPtr
	<PreserveSig()> Sub Free(ByVal pv As IntPtr)
	<PreserveSig()> Function GetSize(ByVal pv As IntPtr) As IntPtr
	<PreserveSig()> Function DidAlloc(ByVal pv As IntPtr) As Integer
	<PreserveSig()> Sub HeapMinimize()
End Interface

Public Delegate Sub IUnknownObtainedEventHandler(ByVal sender As Object, ByVal args As IUnknownObtainedEventArgs)
Public Delegate Sub ValidateFailedEventHandler(ByVal sender As Object, ByVal args As ValidateFailedEventArgs)
End Namespace
