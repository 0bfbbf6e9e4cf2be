Imports System.ComponentModel

Namespace AutoFTPManager.CP.Windows.Forms
    ''' <summary>
    ''' Folder chooser component of the profile, backup and restore forms. It shows the Windows
    ''' Forms folder dialog with Title as its description and keeps the chosen path in FolderPath.
    ''' </summary>
    Public Class ShellFolderBrowser
        Inherits Component

        Private titleValue As String = ""
        Private flagsValue As BrowseFlags = BrowseFlags.ReturnOnlyFSDirs
        Private folderPathValue As String = ""

        ''' <summary>
        ''' Text shown above the folder tree.
        ''' </summary>
        Public Property Title() As String
            Get
                Return titleValue
            End Get
            Set(ByVal Value As String)
                titleValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Dialog options. NewDialogStyle offers the new-folder button unless NoNewFolderButton is
        ''' set.
        ''' </summary>
        Public Property BrowseFlags() As BrowseFlags
            Get
                Return flagsValue
            End Get
            Set(ByVal Value As BrowseFlags)
                flagsValue = Value
            End Set
        End Property

        ''' <summary>
        ''' The folder chosen by the last ShowDialog that returned True; the dialog also starts there.
        ''' </summary>
        Public Property FolderPath() As String
            Get
                Return folderPathValue
            End Get
            Set(ByVal Value As String)
                folderPathValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Shows the dialog modal to owner. Returns True when a folder was chosen, False on Cancel.
        ''' </summary>
        Public Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As Boolean
            Using oDialog As New System.Windows.Forms.FolderBrowserDialog
                oDialog.Description = titleValue
                oDialog.ShowNewFolderButton = (flagsValue And BrowseFlags.NewDialogStyle) <> 0 And (flagsValue And BrowseFlags.NoNewFolderButton) = 0
                If folderPathValue <> "" AndAlso IO.Directory.Exists(folderPathValue) Then
                    oDialog.SelectedPath = folderPathValue
                End If
                If oDialog.ShowDialog(owner) = System.Windows.Forms.DialogResult.OK Then
                    folderPathValue = oDialog.SelectedPath
                    Return True
                End If
            End Using
            Return False
        End Function
    End Class
End Namespace
