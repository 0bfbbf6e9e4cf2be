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
Public Enum ListViewColumnType
	Text = 1
	Numeric = 2
	[Date] = 3
	AutoDetect = 4
End Enum
#End Region
End Namespace
