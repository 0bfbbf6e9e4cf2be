' Shows a folder-browser dialog that starts at My Computer with a caller-supplied description, and
' returns the path it holds once the dialog closes.
Imports System.Windows.Forms.Design
Namespace AutoFTPManager
Public Class cBrowseFolder
	Inherits FolderNameEditor

	Private fBrowser As FolderNameEditor.FolderBrowser

	Sub New()
		MyBase.New()
		fBrowser = New FolderNameEditor.FolderBrowser
	End Sub
	Public Function BrowseForFolder(ByVal sDescription As String) As String

		fBrowser.Description = sDescription
		fBrowser.StartLocation = FolderNameEditor.FolderBrowserFolder.MyComputer
		fBrowser.ShowDialog()
		Return fBrowser.DirectoryPath

	End Function
	Protected Overloads Sub Dispose()
		fBrowser.Dispose()
	End Sub

End Class
End Namespace
