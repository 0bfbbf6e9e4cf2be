#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports Statements "

#Region " Imports Statements "

Imports ac = IxsaZo.IxsaZo
Imports acrs = IxsaZo.modRegDecl
Imports rm = System.Resources.ResourceManager

Imports vb = Microsoft.VisualBasic
Imports System.Threading
Imports System.IO
Imports System.Drawing
Imports System.Reflection
Imports Microsoft.Win32

Imports System.Runtime.InteropServices

#End Region

#End Region

Namespace AutoFTPManager
    ''' <summary>
    ''' Win32 declarations and constants, label fitting, sync status files, folder copy and
    ''' working-set trimming.
    ''' </summary>
    Friend Module modStrManip

        ' Header control notification structures
        Public Structure NMHDR
            ''' <summary>
            ''' Fields follow the Win32 NMHDR order; the structure is marshaled by position, so do
            ''' not reorder.
            ''' </summary>
            Dim hWndFrom As IntPtr
            Dim idfrom As IntPtr
            Dim code As Integer
        End Structure

        ''' <summary>
        ''' Field order mirrors Win32 HDITEM and must not change, as it is marshaled by position.
        ''' </summary>
        Public Structure HD_ITEM
            Dim mask As Integer
            Dim cxy As Integer
            Dim pszText As String
            Dim hbm As IntPtr
            Dim cchTextMax As Integer
            Dim fmt As Integer
            Dim lParam As IntPtr      'LPARAM
            Dim iImage As Integer      'int
            Dim iOrder As Integer      'int
        End Structure

        Public Structure NMHEADER
            Dim hdr As NMHDR
            Dim iItem As Integer
            Dim iButton As Integer
            Dim pitem As IntPtr 'pointer to HDItem
        End Structure

        ' System menu helpers
        Declare Function RemoveMenu Lib "user32" _
            (ByVal hMenu As IntPtr, _
            ByVal nPosition As Integer, _
            ByVal wFlags As Integer) As IntPtr

        Declare Function GetSystemMenu Lib "user32" _
            (ByVal hWnd As IntPtr, _
            ByVal bRevert As Boolean) _
        As IntPtr

        Declare Function GetMenuItemCount Lib "user32" _
            (ByVal hMenu As IntPtr) As Integer

        Declare Function DrawMenuBar Lib "user32" _
            (ByVal hwnd As IntPtr) As Boolean

        Declare Function ShellExecute Lib "shell32.dll" _
            Alias "ShellExecuteA" _
        (ByVal hwnd As IntPtr, _
       ByVal lpOperation As String, _
       ByVal lpFile As String, _
       ByVal lpParameters As String, _
       ByVal lpDirectory As String, _
       ByVal nShowCmd As Integer) As Int64

        Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As IntPtr, ByVal dwMaximumWorkingSetSize As IntPtr) As Int32

        Declare Function OpenWithDialog Lib "shell32.dll" _
       Alias "OpenAs_RunDLL" (ByVal hWndOwner As IntPtr, _
       ByVal dwUnknown1 As Integer, _
       ByVal strFileName As String, _
       ByVal dwUnknown2 As Integer) As Integer


        ' Constants
        Public Const MF_BYPOSITION = &H400
        Public Const MF_REMOVE = &H1000
        Public Const MF_DISABLED = &H2

        Public Const WM_NOTIFY = &H4E
        ''' <summary>
        ''' Header notification codes count down from -300. The -20 to -29 offsets are the Unicode
        ''' forms, e.g. HDN_ITEMCLICK = -300 - 22 = -322. BEGINDRAG and ENDDRAG have one form only.
        ''' </summary>
        Public Const HDN_FIRST = (0 - 300)
        Public Const HDN_ITEMCHANGING = (HDN_FIRST - 20)
        Public Const HDN_ITEMCHANGED = (HDN_FIRST - 21)
        Public Const HDN_ITEMCLICK = (HDN_FIRST - 22)
        Public Const HDN_ITEMDBLCLICK = (HDN_FIRST - 23)
        Public Const HDN_DIVIDERDBLCLICK = (HDN_FIRST - 25)
        Public Const HDN_BEGINTRACK = (HDN_FIRST - 26)
        Public Const HDN_ENDTRACK = (HDN_FIRST - 27)
        Public Const HDN_TRACK = (HDN_FIRST - 28)
        Public Const HDN_GETDISPINFO = (HDN_FIRST - 29) ' ;Notifies parent of a tooltip text request.)
        Public Const HDN_BEGINDRAG = (HDN_FIRST - 10)
        Public Const HDN_ENDDRAG = (HDN_FIRST - 11)

        Public app_link As String = "http://www.talnevel.com/afm.aspx"
        '------------------------------------------------------------------------------

        Public Function SaveMemory() As Integer
            ' Passing -1 for both sizes asks Windows to trim the working set. Pages come back on
            ' demand, and a nonzero return means success.
            Return SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess.Handle, New IntPtr(-1), New IntPtr(-1))
        End Function


        '' Wraps the given textbox (source) in the label (destination)
        Public Sub OldwrapLabel(ByRef lblDestination As Label, _
                                ByRef txtSource As TextBox)
            '' lblDestination = Label to wrap txtSource in
            '' txtSource = TextBox to wrap in lblDestination
            Dim g As Graphics = txtSource.CreateGraphics()
            Dim c As Integer

            Dim strPrevGroup, strChar As String
            Dim CharSize, GroupSize As SizeF

            ' c runs to TextLength inclusive, so the last pass takes the whole text. The label's
            ' current Text stays as a fixed prefix.
            For c = 0 To txtSource.TextLength

                strChar = txtSource.Text.Substring(0, c)

                Dim fLabelWidth As Single = lblDestination.Width

                GroupSize = g.MeasureString(lblDestination.Text & strChar, _
                                            lblDestination.Font)

                Dim fTextWidth As Single = GroupSize.Width


                CharSize = g.MeasureString("...", lblDestination.Font)

                ' Room for "..." is reserved. If even the empty prefix does not fit, strPrevGroup
                ' is Nothing and only "..." is appended.
                If fLabelWidth > (fTextWidth + CharSize.Width) Then
                    strPrevGroup = strChar

                Else
                    lblDestination.Text = lblDestination.Text & _
                           strPrevGroup & "..."
                    g.Dispose()
                    Exit Sub

                End If
            Next c
            ' Reached only when the whole text fits, so no ellipsis is added.
            lblDestination.Text = lblDestination.Text & strChar
            g.Dispose()
        End Sub

        '' Wraps the given string (source) in the label (destination)
        Public Sub wrapLabel(ByRef lblDestination As Label, _
                             ByRef txtSource As String)
            '' lblDestination = Label to wrap txtSource in
            '' txtSource = String to wrap in lblDestination

            Dim g As Graphics = lblDestination.CreateGraphics()
            Dim i As Integer

            Dim strPrevGroup, strChar As String
            Dim CharSize, GroupSize As SizeF

            ' Same fitting as OldwrapLabel, but measured with the label's own Graphics.
            For i = 0 To txtSource.Length
                strChar = txtSource.Substring(0, i)

                Dim fLabelWidth As Single = lblDestination.Width
                GroupSize = g.MeasureString(lblDestination.Text & strChar, _
                                            lblDestination.Font)
                Dim fTextWidth As Single = GroupSize.Width
                CharSize = g.MeasureString("...", lblDestination.Font)

                ' Strict comparison: a width equal to the label's counts as not fitting.
                If fLabelWidth > (fTextWidth + CharSize.Width) Then
                    strPrevGroup = strChar
                Else
                    lblDestination.Text = lblDestination.Text & _
                           strPrevGroup & "..."
                    g.Dispose()
                    Exit Sub
                End If
            Next i
            lblDestination.Text = lblDestination.Text & strChar
            g.Dispose()
        End Sub

        '' Sets the text of the label and grows its height by the number of lines the text needs
        Public Sub formatLabel(ByRef lblDestination As Label, ByVal txtSource As String)
            Dim g As Graphics
            Dim newline As Integer
            Dim newline1 As Integer
            Dim i As Integer
            Dim strPrevChar, strChar As String
            Dim tmplbl As Label
            tmplbl = New Label
            tmplbl.Width = lblDestination.Width
            tmplbl.Font = lblDestination.Font
            g = tmplbl.CreateGraphics()
            newline = 0
            ' Counts wraps by measuring the text a character at a time on a hidden label of the
            ' same width.
            For i = 0 To (txtSource.Length - 1)
                strChar = txtSource.Substring(i, 1)
                Dim LabelSize, CharSize, GroupSize As SizeF
                Dim test As Integer = tmplbl.Width
                LabelSize = g.MeasureString(tmplbl.Text, tmplbl.Font)
                ' Text is measured before the character is appended. Once it reaches the width, a
                ' line is counted and the current character starts the next line.
                If test > Int(LabelSize.Width) Then
                    tmplbl.Text = tmplbl.Text & strChar
                Else
                    Dim test2 As Integer = tmplbl.Width
                    LabelSize = g.MeasureString(tmplbl.Text, tmplbl.Font)
                    If test2 <= Int(LabelSize.Width) Then
                        newline = newline + 1
                        tmplbl.Text = ""
                        tmplbl.Text = strChar
                    End If
                End If
            Next
            lblDestination.Text = txtSource
            g.Dispose()
            tmplbl.Dispose()

            ' Height grows by one original height per wrap, e.g. height 13 with 2 wraps gives 13 +
            ' 26 = 39. The label is assumed to start one line high.
            lblDestination.Height = lblDestination.Height + lblDestination.Height * newline
        End Sub

        '' Writes the synchronization item
        Public Function writeSynchrItem(ByVal szProfileFileName As String, ByVal szData As String)
            ''create if not existing, ow append
            Dim srTmp As StreamWriter = New StreamWriter(New FileStream(Application.StartupPath & "\SynchFile\" & szProfileFileName.Replace("\", "").Replace("/", ""), FileMode.Append))
            ' FileMode.Append creates the file when missing and writes at the end, so each call
            ' adds one line.
            srTmp.WriteLine(szData)
            srTmp.Close()
        End Function

        ''edits the status of the given syncr item
        Public Function editSynchStatus(ByVal szProfileFileName As String, ByVal szData As String)
            Try
                ' FileMode.Open needs an existing file; a missing one raises
                ' FileNotFoundException.
                Dim sw As New StreamWriter(New FileStream(Application.StartupPath & "\SynchFile\" & _
                                        szProfileFileName.Replace("\", "").Replace("/", ""), FileMode.Open))
                ' Write, not WriteLine: szData overwrites the start of the first line in place ("listed "
                ' is as long as "started"), and the items below it stay.
                sw.Write(szData)
                sw.Close()
            Catch ex As Exception
                ' Equals compares exact types, so only FileNotFoundException itself is mapped to
                ' an FtpException.
                If ex.GetType.Equals(GetType(IO.FileNotFoundException)) Then
                    Throw New FtpException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
                Else
                    Throw
                End If
            End Try
        End Function

        ' RecursiveCopyFiles copies a directory structure. In .NET,
        ' there is the "My.Computer.FileSystem.CopyFile"... but you
        ' can't use it to copy a directory structure. This function
        ' can. ;-)
        ' Copied the function from a Microsoft knowledge base article
        ' and modified it to suit our needs...
        '
        ' Parameters:
        '      sourceDir = String representing source directory
        '      destDir = String representing destination directory
        '      fRecursive = Boolean indicating whether to recurse into
        '                   subdirectories
        '      overWrite = Boolean indicating whether to overwrite
        '                  files in the destination directory
        '
        Public Sub RecursiveCopyFiles(ByVal sourceDir As String, _
                                      ByVal destDir As String, _
                                      ByVal fRecursive As Boolean, _
                                      ByVal overWrite As Boolean)

            ' Get a list of directories in source folder...
            Dim directories() As String
            Dim files() As String


            ' Make sure the root directories aren't something that
            ' will bite us in the posterier <g>. If it doesn't end
            ' in the separator char, add that char. This helps us
            ' with our path building a little later.
            If (sourceDir.EndsWith(System.IO.Path. _
                            DirectorySeparatorChar.ToString) _
                = False) Then
                ' A trailing separator lets later paths be joined by plain concatenation, e.g.
                ' "C:\a" becomes "C:\a\".
                sourceDir = sourceDir & System.IO.Path. _
                            DirectorySeparatorChar
            End If
            If (destDir.EndsWith(System.IO.Path. _
                            DirectorySeparatorChar.ToString) _
                = False) Then
                destDir = destDir & System.IO.Path. _
                            DirectorySeparatorChar
            End If

            ' Build a list of folders and recursively copy each one...
            If fRecursive = True Then
                ' Subfolders are copied before the files of this folder.
                directories = System.IO.Directory.GetDirectories( _
                                sourceDir)
                Dim folderName, source, target As String
                For i As Integer = 0 To directories.GetUpperBound(0)

                    Dim lastSlash As Integer
                    ' GetDirectories returns full paths; the part after the last "\" is the folder
                    ' name, e.g. "C:\src\sub" gives "sub".
                    lastSlash = directories(i).LastIndexOf("\")
                    folderName = directories(i). _
                                Substring(lastSlash + 1, _
                                directories(i).Length - (lastSlash + 1))
                    ' CreateDirectory does nothing when the folder exists, so copying into an
                    ' existing tree works. It runs before recursing so the files have a target.
                    System.IO.Directory.CreateDirectory _
                        (destDir & folderName)

                    ' Now, recursively call this same subroutine.
                    RecursiveCopyFiles(directories(i), _
                                       destDir & folderName, _
                                       fRecursive, overWrite)
                Next i
            End If
            ' Now, let's get a listing of the file in the
            ' source directory
            files = System.IO.Directory.GetFiles(sourceDir)
            Dim file As String
            For i As Integer = 0 To files.GetUpperBound(0)
                Dim lastSlash As Integer
                lastSlash = files(i).LastIndexOf("\")
                file = files(i). _
                            Substring(lastSlash + 1, _
                            files(i).Length - (lastSlash + 1))
                Try
                    ' A first try without overwrite throws when the target exists. With overWrite
                    ' False, any failure skips the file and the loop goes on.
                    System.IO.File.Copy(files(i), destDir & file, _
                            False)
                    System.Diagnostics.Debug.WriteLine("Copied " & _
                            file & " to " & destDir)
                Catch ex As Exception
                    If overWrite = False Then
                        System.Diagnostics.Debug.WriteLine( _
                            "Skipping..." & ex.Message)
                    Else
                        ' If this retry also fails, the exception leaves the method and the copy
                        ' stops.
                        System.IO.File.Copy(files(i), destDir & _
                            file, True)
                        System.Diagnostics.Debug.WriteLine( _
                            "Overwriting old " & file & " in " & _
                            destDir)
                    End If
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Three lines joined by vbNewLine, for a yes/no prompt.
        ''' </summary>
        Public Const MSG_TASK_WARNING_ON_CLOSING As String = "You have one or more tasks scheduled in Task Scheduler." & vbNewLine & _
                                    "If you close Auto FTP Manager, the scheduled tasks will not be invoked." & vbNewLine & _
                                    "Do you want to run Auto FTP Manager in the background instead?"


        ''' <summary>
        ''' Decimal forms of Win32 message IDs, e.g. 675 is &amp;H2A3 and 512 is &amp;H200.
        ''' </summary>
        Public Const WM_MOUSELEAVE As Integer = 675
        Public Const WM_MOUSEMOVE As Integer = 512
        Public Const WM_MOUSEHOVER As Integer = 673

        Public Const WM_HSCROLL As Integer = 276 ' Horizontal scroll
        Public Const WM_VSCROLL As Integer = 277 ' Vertical scroll

        Public Const WM_PAINT As Integer = 15
        Public Const WM_MOUSEWHEEL As Integer = 522


        Public Const MAX_PROFILE_NAME_LENGTH As Integer = 259
        Public Const MAX_ICONS_LIMIT As Integer = 1000


        Public Const m_iLimit As Integer = 100
        Public Const ACTION_YES = 0
        Public Const ACTION_NO = 1
        Public Const ACTION_YESTOALL = 3
        Public Const ACTION_CANCEL = 4
        Public Const ACTION_RESUME = 5
        Public Const ACTION_RESUMEALL = 6
        Public Const ACTION_APPENDDATETIME = 7
        Public Const ACTION_APPENDDATETIMEALL = 8

    End Module

End Namespace
