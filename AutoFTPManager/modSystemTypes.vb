Imports System.Reflection
Namespace AutoFTPManager
#Region " Parent form structures "
Public Module modControlsDecl
	''' <summary>
	''' Holds the file-manager controls as local and remote pairs, so a screen can pass them as one
	''' value. Copying the structure shares the same controls.
	''' </summary>
	Public Structure udtFMControls
		Public m_ocmbLocal As ComboBox
		Public m_ocmbRemote As ComboBox
		Public m_olstLocal As ListView
		Public m_olstRemote As ListView
		Public m_oimlLocalLarge As ImageList
		Public m_oimlLocalSmall As ImageList
		Public m_oimlRemoteLarge As ImageList
		Public m_oimlRemoteSmall As ImageList
	End Structure
	Public Structure udtSynchControls
		Public m_olstSynchQueue As ListView
		Public m_olstSynchLog As ListView
		Public m_oStatusBar As StatusBar
	End Structure
	''' <summary>
	''' File manager commands, numbered as the buttons of the main window's tlbFileManager
	''' (FileManagerToolBarClick gets the button's index); the view commands are 141 to 144.
	''' </summary>
	Public Enum ftpControlsCommands
		first = 0
		second = 1
		third = 2
		fifth = 4
		sixth = 5
		seventh = 6
		ninth = 8
		tenth = 9
		eleventh = 10
		twelveth = 11
		thirdteenth = 12
		fourtenth = 14
		sixteenth = 16
		ListingViewLarge = 141
		ListingViewSmall = 142
		ListingViewBullet = 143
		ListingViewDetail = 144
	End Enum
End Module
#End Region
#Region " Delegate Decl "
Public Delegate Function dlgShowProgressWindow() As Object
Public Delegate Function dlgSetValues(ByVal bDecompress As Boolean, ByRef frmParent As frmBackupWizard) As Object
#End Region

#Region " Enums "
''' <summary>
''' The values follow the usual -1, 0, 1 sign of a comparison.
''' </summary>
Public Enum CompareResult
	FirstIsSmallerThanSecond = -1
	FirstIsEqualToSecond = 0
	FirstIsBiggerThanSecond = 1
End Enum
''' <summary>
''' Answers of frmOverWriteFile and frmOverWriteFolder, equal to their ACTION_ codes.
''' </summary>
Public Enum OverWriteFile
	YES = 0
	NO = 1
	YesToAll = 3
	NoToAll = 4
	[Resume] = 5
	ResumeAll = 6
	AppendDateTime = 7
	AppendDatetimeAll = 8
End Enum
Public Enum OverwriteAction
	Yes = 0
	No = 1
	Cancel = 4
	[Resume] = 5
End Enum
''' <summary>
''' Transfer type of a file, with the values of modFTPDecl.FTPTransferType.
''' </summary>
Public Enum FileTransfer
	Binary = 0
	ASCII = 1
End Enum
Public Enum ListViewColumnType
	Text = 1
	Numeric = 2
	[Date] = 3
	AutoDetect = 4
End Enum
#End Region
End Namespace
