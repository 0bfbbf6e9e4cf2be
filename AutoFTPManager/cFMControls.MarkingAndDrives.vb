' Runs the file-manager control's context-menu actions, view switching, rename and new-folder
' edits, copy or cut and paste, upload marking and the local drive listing. State passes between
' handlers through shared fields. SelLv names the pane that the pasting and new-folder actions
' target, and the remote mouse-up handler sets it to "remote". The copy and cut handlers fill
' lvselitemsarr and szCopyfrmPath, which paste reads later. iRenameFlag and iNewFoldFlag are set
' before a label edit begins, and the after-edit handler reads and clears them to decide between
' renaming and creating a folder. MarkForUpload and MarkForClear walk directory trees and keep
' arLstUploadFiles, where folders are stored as plain paths and files carry a leading "*".
Imports System.Threading
Imports System.IO
Imports vbAccelerator.Components.Controls
Imports System.ComponentModel

Imports System.Runtime.InteropServices


Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

#Region " WinForm Designer Code "
#End Region
#Region "Variable Declarations"

    'Thread for doing all kinds of d/l and u/l Operations:


#End Region


#Region "Assign Subs to Right Click , Drag drop Operations"

    ''' <summary>
    ''' Checks only the details entry among the remote view menu items, then switches the remote
    ''' list to details view if it is not already in it.
    ''' </summary>
    Private Sub MnuDetRem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDetRem.Click
        CMViewRemDet.Checked = True
        CMViewRemLarge.Checked = False
        CMViewRemSmall.Checked = False
        CMViewRemList.Checked = False

        ' When the list is already in details view, nothing is reloaded, so repeated clicks cost
        ' no remote listing.
        If lstFMRemote.View = View.Details Then
        Else
            ' After the view changes, the current remote folder is reloaded by calling the combo's
            ' change handler, so the items are rebuilt for the new view before the main menu's
            ' view state is updated.
            lstFMRemote.View = View.Details
            'Load DetailsView...
            cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs())
            lstFMRemote.Refresh()
            mainMenuViewUpdations(lstFMRemote)
        End If
    End Sub

    ''' <summary>
    ''' Any button release marks the remote pane as the active one. A right-click shows the
    ''' background menu over empty space and the item menu, with the clear entry enabled, over an
    ''' item.
    ''' </summary>
    Private Sub RemotelvRemote_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim myItem As ListViewItem
        myItem = lstFMRemote.GetItemAt(e.X, e.Y)
        Dim ponter_view As Point
        ponter_view.X = e.X
        ponter_view.Y = e.Y
        If myItem Is Nothing Then
        End If
        If e.Button = MouseButtons.Right Then
            If myItem Is Nothing Then
                CMnuRtClickRem.Show(lstFMRemote, ponter_view)
            Else
                cMnuclearrem.Enabled = True
                CMnuRtClicklvItemRem.Show(lstFMRemote, ponter_view)
            End If
        End If
        SelLv = "remote"
    End Sub
    ''' <summary>
    ''' Handles the end of a label edit in the remote list, and the flags set before the edit began
    ''' decide what happens.
    ''' </summary>
    Private Sub RemotelvRemote_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs)
        Try
            Dim iSlashLoc As Integer
            ' An edit that is cancelled gives a Nothing label, which VB compares equal to "", so
            ' both flags are cleared and it returns here.
            If e.Label = "" Then
                iRenameFlag = 0
                iNewFoldFlag = 0
                Exit Sub
            End If
            If iRenameFlag = 1 Then
                Dim szCurPath As String = GetPathFromSelect(Me.cmbRemote)
                szCurPath = "/" & szCurPath
                szCurPath = szCurPath.Replace("\", "/")
                iSlashLoc = InStrRev(szCurPath, "/")
                Dim szDirec As String = Microsoft.VisualBasic.Left(szCurPath, iSlashLoc)
                objFTP.SetFTPTimeOut(50, 50)
                ' The old name is read from the first selected item, which still shows its
                ' previous text at this point.
                objFTP.FileRename(szCurPath & "/" & lstFMRemote.SelectedItems.Item(0).Text, szCurPath & "/" & e.Label)
                lstFMRemote.Refresh()
                iRenameFlag = 0
            ElseIf iNewFoldFlag = 1 Then
                Me.Cursor = m_BusyCursor
                Dim szCurPath As String = GetPathFromSelect(Me.cmbRemote)
                szCurPath = "\" & szCurPath
                objFTP.CreateFTPDirectory(szCurPath & "\" & e.Label)
                iNewFoldFlag = 0
                Me.Cursor = m_NormalCursor

            End If
        Catch ex As Exception
            ' Any failure in either branch is shown in a modal error-report form, together with
            ' the exception's message, stack trace and source.
            Dim rfrm As New frmSendError()
            With rfrm
                .FormNameForBug = "FrmFilesPrev"
                .SubroutineNameForBug = "lvRemote_AfterLabelEdit"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            rfrm.ShowDialog()
        End Try
    End Sub

#End Region




    ''' <summary>
    ''' When the remote list gains focus, it is highlighted and Back and Forward are enabled from
    ''' the remote history lists. A history list that is Nothing counts the same as an empty one.
    ''' </summary>
    Private Sub lstFMRemote_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMRemote.Enter
        Call HighLightRemote()
        If Not sRemoteBackList Is Nothing Then
            If sRemoteBackList.Count > 0 Then
                Call EnableBack(True)
            Else
                Call EnableBack(False)
            End If
        Else
            Call EnableBack(False)
        End If


        If Not sRemoteForwardList Is Nothing Then
            If sRemoteForwardList.Count > 0 Then
                Call EnableForward(True)
            Else
                Call EnableForward(False)
            End If
        Else
            Call EnableForward(False)
        End If
    End Sub

    ''' <summary>
    ''' Does the same for the local list, using the local back and forward history lists.
    ''' </summary>
    Private Sub lstFMLocal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMLocal.Enter
        Call HighLightLocal()
        If Not m_arLstLocalBack Is Nothing Then
            If m_arLstLocalBack.Count > 0 Then
                Call EnableBack(True)
            Else
                Call EnableBack(False)
            End If
        Else
            Call EnableBack(False)
        End If

        If Not m_arLstLocalForward Is Nothing Then
            If m_arLstLocalForward.Count > 0 Then
                Call EnableForward(True)
            Else
                Call EnableForward(False)
            End If
        Else
            Call EnableForward(False)
        End If
    End Sub


    Private Sub cmnuUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuUpload.Click
        Call LocalTB_UpLoad()
    End Sub


    ''' <summary>
    ''' Pastes into the pane that SelLv names, using the source folder and names stored by the copy
    ''' or cut handler. Pasting into the folder the items came from does nothing except refresh the
    ''' list.
    ''' </summary>
    Private Sub cmnupaste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If SelLv = "local" Then
            Dim szCopytoPath As String = GetPathForList()
            ' Doubled backslashes are collapsed on both paths, so "C:\\dir" and "C:\dir" compare
            ' equal.
            szCopytoPath = szCopytoPath.Replace("\\", "\")
            szCopyfrmPath = szCopyfrmPath.Replace("\\", "\")
            If szCopyfrmPath <> szCopytoPath Then
                Dim szitem As String
                For Each szitem In lvselitemsarr
                    ' The copy handler blanks the array and fills it from index 0, so the first
                    ' empty entry marks the end of the current selection.
                    If szitem = "" Then Exit For
                    ' A folder is copied recursively with overwrite. For a file, the user is asked
                    ' before replacing only when a file of that name already exists in the target.
                    If Directory.Exists(szCopyfrmPath & "\" & szitem) Then
                        Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(szCopyfrmPath & "\" & szitem, szCopytoPath & "\" & szitem, True)
                    ElseIf File.Exists(szCopytoPath & "\" & szitem) Then
                        If MsgBox("This folder aldready contains a file called " & szitem & " Would you like to replace the existing one?", _
                         MsgBoxStyle.YesNo, "Confirm File Replace") = MsgBoxResult.Yes Then
                            File.Copy(szCopyfrmPath & "\" & szitem, szCopytoPath & "\" & szitem, True)
                        End If
                    Else
                        File.Copy(szCopyfrmPath & "\" & szitem, szCopytoPath & "\" & szitem, True)
                    End If
                Next
            End If
            cmbLocal_SelectedIndexChanged(sender, e)
        ElseIf SelLv = "remote" Then
            ' The remote path gets the same leading "\" that the cut handler gives szCopyfrmPath,
            ' so pasting back into the source folder is detected.
            Dim szCopytoPath As String = GetPathFromSelect(Me.cmbRemote)
            szCopytoPath = "\" & szCopytoPath
            If szCopyfrmPath <> szCopytoPath Then
                Dim szitem As String
                For Each szitem In lvselitemsarr
                    If Not szitem = "" Then
                        ' A remote paste is a move: each item is renamed from the source folder
                        ' into the current folder. Empty entries are skipped here instead of
                        ' ending the loop.
                        objFTP.FileRename(szCopyfrmPath & "\" & szitem, szCopytoPath & "\" & szitem)
                    End If
                Next
            End If
            cmbRemote_SelectedIndexChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Adds a placeholder "New Folder" item to the active pane and starts editing it. iNewFoldFlag
    ''' tells the after-edit handler to create a folder with the typed name.
    ''' </summary>
    Private Sub cmnunewfold_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lvitem As New ListViewItem
        lvitem.Text = "New Folder"
        lvitem.ImageIndex = 0
        If SelLv = "local" Then
            Me.lstFMLocal.Items.Add(lvitem)
        ElseIf SelLv = "remote" Then
            Me.lstFMRemote.Items.Add(lvitem)
        End If
        lvitem.BeginEdit()
        iNewFoldFlag = 1
    End Sub


    ''' <summary>
    ''' Pending actions are cleared before the delete runs.
    ''' </summary>
    Private Sub cmnuDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDel.Click
        Call LocalTB_CLearAction()
        Call LocalTB_Delete()
    End Sub
    ''' <summary>
    ''' Records a local copy. Every slot of lvselitemsarr is blanked, the source folder is stored,
    ''' and the selected names are written from index 0 onward.
    ''' </summary>
    Private Sub Localcmnucopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim iIndex As Integer
        For iIndex = 0 To UBound(lvselitemsarr)
            lvselitemsarr(iIndex) = ""
        Next
        Dim lvitem As New ListViewItem
        iCopyFlag = 1
        szCopyfrmPath = GetPathForList()
        For Each lvitem In lstFMLocal.SelectedItems
            ' The array only grows. Slots beyond the new selection stay "", which paste treats as
            ' the end marker.
            If i > iArrSelItemsUbound Then ReDim Preserve lvselitemsarr(i)
            lvselitemsarr.SetValue(lvitem.Text, i)
            i = i + 1
        Next
    End Sub


    ''' <summary>
    ''' At least one item must be selected; the flag makes the next label edit count as a rename.
    ''' </summary>
    Private Sub Localcmnurename_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lstFMLocal.SelectedItems.Item(0).BeginEdit()
        iRenameFlag = 1
    End Sub

    Private Sub Remotecmnurenrem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lstFMRemote.SelectedItems.Item(0).BeginEdit()
        iRenameFlag = 1
    End Sub

    ''' <summary>
    ''' Records a remote cut the same way as a local copy. The source is the remote breadcrumb path
    ''' with a leading "\", and paste later turns these entries into remote renames.
    ''' </summary>
    Private Sub Remotecmnucutrem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim iIndex As Integer
        For iIndex = 0 To UBound(lvselitemsarr)
            lvselitemsarr(iIndex) = ""
        Next
        Dim lvitem As New ListViewItem
        iCopyFlag = 1
        szCopyfrmPath = GetPathFromSelect(Me.cmbRemote)
        szCopyfrmPath = "\" & szCopyfrmPath
        For Each lvitem In Me.lstFMRemote.SelectedItems
            If i > iArrSelItemsUbound Then ReDim Preserve lvselitemsarr(i)
            lvselitemsarr.SetValue(lvitem.Text, i)
            i = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Clears pending actions, then updates the start-transfer button to match.
    ''' </summary>
    Private Sub cmnuclearloc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuclearloc.Click
        Call LocalTB_CLearAction()
        Call ChangeButtonOFStartDataTransfer()
    End Sub

    Private Sub FileManagerchkApply_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iCount As Integer
        Dim szuploadfilesitem As String
        For iCount = 0 To arLstUploadFiles.Count - 1
            szuploadfilesitem = szuploadfilesitem & arLstUploadFiles.Item(iCount) & vbCrLf
        Next

        szuploadfilesitem = ""
        For iCount = 0 To m_arLstDeleteLocalFiles.Count - 1
            szuploadfilesitem = szuploadfilesitem & m_arLstDeleteLocalFiles.Item(iCount) & vbCrLf
        Next
        ' Unchecking does nothing. A sender that is not a CheckBox passes this test and starts a
        ' transfer.
        If TypeOf sender Is CheckBox AndAlso Not DirectCast(sender, CheckBox).Checked Then Exit Sub
        ' A click while the transfer thread is still alive is ignored, so this control runs only
        ' one transfer thread at a time.
        If m_threadDataTransfer IsNot Nothing AndAlso m_threadDataTransfer.IsAlive Then Exit Sub
        ' A new thread is started when checked and no transfer is running, so the transfer runs
        ' off the UI thread and must not touch controls directly.
        m_threadDataTransfer = New Thread(AddressOf Me.startDataTransfer)
        m_threadDataTransfer.Name = "Files Preview Data Transfer : " & m_sProfileName
        m_threadDataTransfer.Start()
    End Sub


    Private Function GetPathFromSelect(ByVal combo As ComboBox) As String
        Dim iCount As Integer
        Dim szPath As Object
        For iCount = 0 To combo.SelectedIndex
            szPath += Trim(combo.Items.Item(iCount)) & "\"
        Next
        szPath = Microsoft.VisualBasic.Left(szPath, Len(szPath) - 1)

        Return szPath

    End Function

    ''' <summary>
    ''' Removes every item after the selected one, so the breadcrumb ends at the current folder. For
    ''' example, four items with index 1 selected leave two items. Nothing changes when no item is
    ''' selected.
    ''' </summary>
    Private Function RemoveSubFolders(ByVal combo As ComboBox)
        If combo.SelectedIndex >= 0 Then
            If combo.Items.Count > (combo.SelectedIndex) + 1 Then
                While combo.Items.Count <> (combo.SelectedIndex) + 1
                    combo.Items.RemoveAt(combo.SelectedIndex + 1)
                End While
            End If
        End If
    End Function
    ''' <summary>
    ''' Clears the combo and adds the path through AddToRemoteAddressBar when it is not empty, then
    ''' selects the last item if any items exist.
    ''' </summary>
    Private Function LoadPath(ByVal szPath As String, ByVal combo As ComboBox)
        combo.Items.Clear()
        If Not szPath = "" Then
            Call AddToRemoteAddressBar(0, szPath)
        End If
        If combo.Items.Count > 0 Then
            combo.SelectedIndex = combo.Items.Count - 1
        End If
    End Function

    ''' <summary>
    ''' Removes the parent of szDirName from the upload list. It then walks every subfolder,
    ''' removing its entry and the "*"-prefixed entries of its files, and recurses into it.
    ''' </summary>
    Public Function MarkForClear(ByVal szDirName As String)
        Try
            Dim parentDir As DirectoryInfo = Directory.GetParent(szDirName)
            Dim index As Integer = arLstUploadFiles.IndexOf(parentDir.FullName)

            ' Remove takes out only the first matching entry.
            If index <> -1 Then
                arLstUploadFiles.Remove(parentDir.FullName)

            End If
            Dim szdirList() As String = Directory.GetDirectories(szDirName)
            Dim szdirentry As String
            Dim szFileEntry As String
            Dim szFilesList() As String
            For Each szdirentry In szdirList
                index = arLstUploadFiles.IndexOf(szdirentry)
                If index <> -1 Then
                    arLstUploadFiles.Remove(szdirentry)
                End If
                szFilesList = Directory.GetFiles(szdirentry)

                For Each szFileEntry In szFilesList
                    index = arLstUploadFiles.IndexOf("*" & szFileEntry)
                    If index <> -1 Then
                        arLstUploadFiles.Remove("*" & szFileEntry)
                    End If
                Next
                ' An exception inside a recursive call is handled at that level, so the loop here
                ' goes on with the next sibling folder.
                MarkForClear(szdirentry)
            Next

        Catch ex As Exception
            ' A permissions failure gets its own message, other I/O failures show the raw message,
            ' and anything else opens the error-report form.
            If ex.GetType.Equals(GetType(UnauthorizedAccessException)) = True Then
                Call ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.m_1701_PermissionsMissingForDirectory_s, ex.Message, gfrm_main)
                Exit Function
            End If
            If IsGenIOException(ex) = True Then
                MsgBox(ex.Message)
                Exit Function
            End If

            Dim rfrm As New frmSendError()
            With rfrm
                .FormNameForBug = "frmFilesPrev"
                .SubroutineNameForBug = "markforClear"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            rfrm.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Adds every folder under szDirName, and the "*"-prefixed path of every file inside those
    ''' folders, to the upload list, and drops each one from the local delete list. For example,
    ''' "C:\a" containing folder "b" with "f.txt" adds "C:\a\b" and "*C:\a\b\f.txt". szDirName
    ''' itself and its direct files are not added.
    ''' </summary>
    Public Function MarkForUpload(ByVal szDirName As String)
        Try
            Dim szdirentry As String
            Dim szFileEntry As String
            Dim szFilesList() As String
            Dim szdirList() As String = Directory.GetDirectories(szDirName)
            For Each szdirentry In szdirList
                arLstUploadFiles.Add(szdirentry)
                'removing szdirentry from the m_arLstDeleteLocalFiles:
                removeDeleteEntries(szdirentry)
                szFilesList = Directory.GetFiles(szdirentry)

                For Each szFileEntry In szFilesList
                    arLstUploadFiles.Add("*" & szFileEntry)
                    'removing szFileEntry from the m_arLstDeleteLocalFiles
                    removeDeleteEntries(szFileEntry)
                Next
                ' A failure while walking one subfolder is caught in that call, so its siblings
                ' are still marked.
                MarkForUpload(szdirentry)
            Next
        Catch ex As Exception
            If ex.GetType.Equals(GetType(UnauthorizedAccessException)) = True Then
                Call ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.m_1701_PermissionsMissingForDirectory_s, ex.Message, gfrm_main)
                Exit Function
            End If
            ' General I/O failures are reported with the same permissions message as access
            ' failures.
            If IsGenIOException(ex) = True Then
                Call ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.m_1701_PermissionsMissingForDirectory_s, ex.Message, gfrm_main)
                Exit Function
            End If

            Dim rfrm As New frmSendError
            With rfrm
                .FormNameForBug = "frmFilesPrev"
                .SubroutineNameForBug = "markforUpload"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            rfrm.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Lists only fixed drives in the local pane. Each drive path loses its last character, so
    ''' "C:\" is shown and queried as "C:".
    ''' </summary>
    Private Function showDriveList()
        Dim szDrvPath As String
        Dim di As DirectoryInfo
        Dim icon_1 As System.Drawing.Icon
        Dim lvitem As ListViewItem
        Dim arrDrives() As String = System.IO.Directory.GetLogicalDrives()
        For Each szDrvPath In arrDrives
            If GetDriveType(szDrvPath.Substring(0, szDrvPath.Length - 1)) = "Fixed" Then
                Try
                    lvitem = Me.lstFMLocal.Items.Add(szDrvPath.Substring(0, szDrvPath.Length - 1))
                    di = New DirectoryInfo(szDrvPath)
                    lvitem.SubItems.Add("0")
                    lvitem.SubItems.Add("Local Disk")
                    lvitem.SubItems.Add(" ")
                    lvitem.SubItems.Add(" ")
                    ' The small and large icons are added to their image lists together, so Count
                    ' - 1 indexes the same drive in both lists.
                    icon_1 = getIcon(szDrvPath)
                    Dim bmpSmall As System.Drawing.Bitmap = icon_1.ToBitmap
                    icon_1 = cIconExtractor.GetLargeIcon(di)
                    Dim bmpLarge As System.Drawing.Bitmap = icon_1.ToBitmap
                    Me.imlFMLocalSmall.Images.Add(bmpSmall)
                    Me.imlFMLocalLarge.Images.Add(bmpLarge)

                    lvitem.ImageIndex = imlFMLocalSmall.Images.Count - 1
                Catch ex As Exception
                    ' If building an icon fails, the drive keeps the image at index 0.
                    lvitem.ImageIndex = 0
                End Try

            End If
        Next
    End Function
    ''' <summary>
    ''' Set while GetDriveType retries after registration, so a second failure inside that retry
    ''' returns Nothing instead of registering again.
    ''' </summary>
    Private m_bDriveTypeRetrying As Boolean
    ''' <summary>
    ''' Maps the drive type reported by the Scripting FileSystemObject COM object to a text label.
    ''' </summary>
    Public Function GetDriveType(ByVal drvpath) As String
        Dim szDrvPath As String = drvpath
        Try
            Dim obj As New Scripting.FileSystemObject
            Dim dr As Scripting.Drive = obj.GetDrive(drvpath)
            Dim szdrivetype As String
            ' Any drive type not listed leaves the result as Nothing, and showDriveList then skips
            ' that drive because it is not "Fixed".
            Select Case dr.DriveType
                Case Scripting.DriveTypeConst.UnknownType
                    szdrivetype = "Unknown"
                Case Scripting.DriveTypeConst.Removable
                    szdrivetype = "Removable"
                Case Scripting.DriveTypeConst.Fixed
                    szdrivetype = "Fixed"
                Case Scripting.DriveTypeConst.Remote
                    szdrivetype = "Network"
                Case Scripting.DriveTypeConst.CDRom
                    szdrivetype = "CD-ROM"
                Case Scripting.DriveTypeConst.RamDisk
                    szdrivetype = "RAM Disk"
            End Select
            obj = Nothing
            Return (szdrivetype)
        Catch ex As Exception
            ' When the COM call fails, the lookup is tried once more after registration; if
            ' registration fails, Nothing is returned.
            If Not m_bDriveTypeRetrying AndAlso RegisterDll() Then
                m_bDriveTypeRetrying = True
                Try
                    Return GetDriveType(szDrvPath)
                Finally
                    ' The flag is cleared even when the retry throws, so a later call can retry
                    ' again.
                    m_bDriveTypeRetrying = False
                End Try
            Else
                Exit Function
            End If
        End Try

    End Function
End Class
End Namespace
