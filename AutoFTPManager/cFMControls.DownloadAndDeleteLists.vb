' Keeps the pending download list and the pending remote delete list as module arrays that grow
' and shrink one entry at a time, and marks the matching rows in the remote list view. Entries are
' keyed by the current remote address-bar path joined with "/" and the item text. StartDownLoad
' hands both arrays to a cDownLoader, runs the download before the delete, and then clears both.
' The file also opens the FTP connection from the loaded profile, filters the remote view by a
' file mask, maps remote paths to local destinations, builds large icons, and routes keyboard and
' view-menu events.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.Ras.RasEntry
Imports AutoFTPManager.UILegacy

Namespace AutoFTPManager
Partial Public Class cFMControls
	Inherits Control

	''' <summary>
	''' Appends a copy of the record's fields to oDownloadList and returns the new entry's index,
	''' which is the array's upper bound.
	''' </summary>
	Private Function AddDownLoadItem(ByVal oDownloadRec As udtDownLoadRec) As Integer
		If oDownloadList Is Nothing Then
			ReDim oDownloadList(0)
		ElseIf oDownloadList.Length = 1 Then
			ReDim Preserve oDownloadList(1)
		Else
			' Each branch adds exactly one slot: Nothing becomes one element, one element becomes
			' two, and otherwise the new upper bound equals the old length (for example, 3
			' elements become indices 0 to 3).
			ReDim Preserve oDownloadList(oDownloadList.Length)
		End If
		oDownloadList(UBound(oDownloadList)).m_bIsDirectory = oDownloadRec.m_bIsDirectory
		oDownloadList(UBound(oDownloadList)).m_sName = oDownloadRec.m_sName
		oDownloadList(UBound(oDownloadList)).m_nFileSize = oDownloadRec.m_nFileSize
		oDownloadList(UBound(oDownloadList)).m_sDestDir = oDownloadRec.m_sDestDir
		oDownloadList(UBound(oDownloadList)).m_sParentDir = oDownloadRec.m_sParentDir
        oDownloadList(UBound(oDownloadList)).m_sDate = oDownloadRec.m_sDate

		AddDownLoadItem = UBound(oDownloadList)
	End Function

	''' <summary>
	''' Removes the entry whose name matches the record's name by shifting later entries left and
	''' then dropping the last slot.
	''' </summary>
	Private Function RemoveFromDownloadList(ByVal oDownloadRec As udtDownLoadRec) As Boolean
		Dim i As Integer
		Dim index As Integer
		If oDownloadList Is Nothing Then
			RemoveFromDownloadList = False
			Exit Function
		End If
		' Matching is by m_sName only, and the first match wins.
		For i = LBound(oDownloadList) To UBound(oDownloadList)
			If oDownloadList(i).m_sName = oDownloadRec.m_sName Then index = i : Exit For
		Next
		' Shifts each later entry down one place, so the last slot holds a duplicate that the
		' resize below discards.
		For i = index To UBound(oDownloadList) - 1
			oDownloadList(i) = oDownloadList(i + 1)
		Next

		' Shrinks by one element: a single element becomes Nothing, two become one, and otherwise
		' the upper bound becomes Length-2 (for example, 5 elements become 4).
		If oDownloadList.Length = 1 Then
			oDownloadList = Nothing
		ElseIf oDownloadList.Length = 2 Then
			ReDim Preserve oDownloadList(1 - 1)
		Else
			ReDim Preserve oDownloadList(oDownloadList.Length - 2)
		End If
	End Function

	''' <summary>
	''' Sets state image 1 on each remote list row whose path is already queued for download; it
	''' does nothing when the download list is empty.
	''' </summary>
	Private Function SelectItemsAlreadyInList()
		Dim oListItem As ListViewItem
		Dim oLstItems As ListView.ListViewItemCollection
		Dim oDownloadRec As udtDownLoadRec
		If Not oDownloadList Is Nothing Then
			oLstItems = lstFMRemote.Items
			For Each oListItem In oLstItems
				oDownloadRec.m_sName = GetLastItemFromRemoteAddressbar() + "/" + oListItem.Text
				' A row counts as a directory when its fifth column contains "d".
				If InStr(oListItem.SubItems(4).Text, "d") > 0 Then
					oDownloadRec.m_bIsDirectory = True
				Else
					oDownloadRec.m_bIsDirectory = False
				End If
				If IsDownLoadItemPresent(oDownloadRec) Then oListItem.StateImageIndex = 1
			Next
        End If
    End Function
    ''' <summary>
    ''' Holds the downloader that StartDownLoad creates. WithEvents lets its events be handled with
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents m_oDownLoader As cDownLoader

    ''' <summary>
    ''' Applies the general keep-alive settings and the profile's upload-time option, then connects
    ''' using the FTPConnect overload that fits the profile's proxy type. It returns True once
    ''' connected, and FTP errors propagate to the caller.
    ''' </summary>
    Public Function ConnectToServer() As Boolean
        Dim GS As frmSettings.udtGeneralSettings

		Try

			GS = RegGetGeneralSettings()
            objFTP.SetFTPKeepAliveSettings(GS.m_bEnableKeepAlive, GS.m_iKeepAliveIntervalSecs, GS.m_sKeepAliveCommand)

			objFTP.ChangeModificationTimeAfterUpload = objProf.m_bChangeModificationTimeAfterUpload

            ' Both timeouts are set before connecting so that they apply to the connect call.
            objFTP.SetFTPTimeOut(50, 50)
            ' A proxy type that matches none of these cases makes no connect call, and the method
            ' still goes on to the directory change.
            Select Case objProf.m_iProxyType
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_iServerPort, Nothing, objProf.m_bActive, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_sProxyName, objProf.m_iServerPort, objProf.m_iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    objFTP.FTPConnect(True, objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_sProxyName, objProf.m_iServerPort, objProf.m_iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_sProxyName, objProf.m_bUseAunthentication, objProf.m_iServerPort, objProf.m_iProxyPort, objProf.m_sLoginName, objProf.m_sLoginPassWord, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_bAutoDialUp, objProf.m_sDialUpConnectionName, objProf.m_iServerPort, Nothing, False, False)
            End Select
            'end of connection
			If IsRemoteFolderForQuickConnect(objProf.m_sRemoteFolder) = False Then
				objFTP.FTPChangeDirectory(objProf.m_sRemoteFolder)
            Else
            End If

        Catch f_Ex As FtpException
            Throw (f_Ex)
        End Try
        Return True

	End Function

    ''' <summary>
    ''' When the whole remote folder is selected, every row is marked for download. Otherwise only
    ''' the rows already queued in either list are marked, with state 1 for download and 2 for
    ''' delete.
    ''' </summary>
    Private Function SelectRemoteItems()
        Dim iLoop As Integer
        If bIsRemoteFolderSelected Then
            For iLoop = 0 To lstFMRemote.Items.Count - 1
                lstFMRemote.Items(iLoop).StateImageIndex = 1
            Next
        Else
            SelectItemsAlreadyInList()
            SelectDeleteItemsAlreadyInList()
        End If

    End Function

		''' <summary>
		''' Drops every queued download that lies under sFolderName at any depth and returns how
		''' many were dropped. On an empty list, no match or an exception, it returns 0.
		''' </summary>
		Private Function RemoveFilesOfFoldersFromList(ByVal sFolderName As String) As Integer
		Dim iCount As Integer
		Dim oDownloadRec As udtDownLoadRec
		Dim oRemoveList() As udtDownLoadRec
		Try
			If oDownloadList Is Nothing Then
				RemoveFilesOfFoldersFromList = 0
				Exit Function
			End If
            ' Example: for folder "/pub" with entries "/pub/a.txt", "/pub" and "/pubx/b", only
            ' "/pub/a.txt" is collected, and the function returns 1.
            For iCount = LBound(oDownloadList) To UBound(oDownloadList)
				' The left test is a prefix test on the folder name followed by a separator.
				' The right test reads as (name = folder) = False, so the folder's own entry is
				' kept. Both sides are always evaluated because And does not short-circuit.
				If oDownloadList(iCount).m_sName.StartsWith(sFolderName + "/") And _
					oDownloadList(iCount).m_sName = sFolderName = False Then
                    'delete and add to new List

                    oDownloadRec.m_bIsDirectory = oDownloadList(iCount).m_bIsDirectory
                    ' Only the directory flag and the name are copied, because
                    ' RemoveFromDownloadList matches on the name alone.
                    oDownloadRec.m_sName = oDownloadList(iCount).m_sName
                    If oRemoveList Is Nothing Then
                        ReDim oRemoveList(0)
                    ElseIf oRemoveList.Length = 1 Then
                        ReDim Preserve oRemoveList(1)
                    Else
                        ReDim Preserve oRemoveList(oRemoveList.Length)
                    End If
                    oRemoveList(UBound(oRemoveList)) = oDownloadRec
                End If
			Next
			' Matches are gathered first and removed afterwards, because removing during the loop
			' above would resize the array it is walking.
			If oRemoveList Is Nothing Then
				RemoveFilesOfFoldersFromList = 0
				Exit Function
			End If

            For iCount = LBound(oRemoveList) To UBound(oRemoveList)
                RemoveFromDownloadList(oRemoveList(iCount))
            Next
            RemoveFilesOfFoldersFromList = oRemoveList.Length
		Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = Me.Name
				.SubroutineNameForBug = "RemoveFilesOfFoldersFromList"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Function
		End Try
	End Function

	''' <summary>
	''' Runs the queued downloads and then the queued remote deletes through a new cDownLoader, and
	''' empties both queues after both calls return.
	''' </summary>
	Private Sub StartDownLoad()

		Try
			m_oFrmTransferProgress.ProgressBar1.Value = 0
			If Not arLstUploadFiles Is Nothing Then
				' When more than 100 upload files are listed, it returns without starting anything
				' and leaves both queues intact.
				If arLstUploadFiles.Count > 100 Then Exit Sub
				' The upload-file count is passed as a Short, so the check above keeps it at 100
				' or below.
				m_oDownLoader = New cDownLoader(False, m_sProfileName, oDownloadList, _
					oRemoteDeleteList, CType(arLstUploadFiles.Count, Short), Nothing, trvRemote, oTime)
			Else
				m_oDownLoader = New cDownLoader(False, m_sProfileName, oDownloadList, _
					oRemoteDeleteList, 0, Nothing, trvRemote, oTime)
			End If
			m_oDownLoader.PerformDownLoad()
			m_oDownLoader.PerformDelete()
			' The queues are cleared only after a normal return. If an exception is raised, they
			' keep their entries.
			oDownloadList = Nothing
			oRemoteDeleteList = Nothing
		Catch th_Ex As Threading.ThreadAbortException
		Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = Me.Name
				.SubroutineNameForBug = "startDownLoad"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Sub
		End Try
	End Sub

	''' <summary>
	''' Appends the delete record using the same grow-by-one scheme as AddDownLoadItem. Unlike that
	''' function, it stores the whole record.
	''' </summary>
	Private Function AddToRemoteDelete(ByVal oDeleteRec As udtDeleteRec) As Integer
		If oRemoteDeleteList Is Nothing Then
			ReDim oRemoteDeleteList(0)
		ElseIf oRemoteDeleteList.Length = 1 Then
			ReDim Preserve oRemoteDeleteList(1)
		Else
			ReDim Preserve oRemoteDeleteList(oRemoteDeleteList.Length)
		End If
		oRemoteDeleteList(UBound(oRemoteDeleteList)) = oDeleteRec
	End Function

	''' <summary>
	''' Removes the entry whose m_sPath matches, using the same shift-left and shrink-by-one steps
	''' as RemoveFromDownloadList.
	''' </summary>
	Private Function RemoveFromRemoteDeleteList(ByVal oDeleteRec As udtDeleteRec) As Boolean
		Dim i As Integer
		Dim index As Integer
		If oRemoteDeleteList Is Nothing Then
			RemoveFromRemoteDeleteList = False
			Exit Function
		End If
		For i = LBound(oRemoteDeleteList) To UBound(oRemoteDeleteList)
			If oRemoteDeleteList(i).m_sPath = oDeleteRec.m_sPath Then index = i : Exit For
		Next
		For i = index To UBound(oRemoteDeleteList) - 1
			oRemoteDeleteList(i) = oRemoteDeleteList(i + 1)
		Next

		If oRemoteDeleteList.Length = 1 Then
			oRemoteDeleteList = Nothing
		ElseIf oRemoteDeleteList.Length = 2 Then
			ReDim Preserve oRemoteDeleteList(1 - 1)
		Else
			ReDim Preserve oRemoteDeleteList(oRemoteDeleteList.Length - 2)
		End If
	End Function

	''' <summary>
	''' Sets state image 2 on each remote row whose path is queued for remote deletion.
	''' </summary>
	Private Sub SelectDeleteItemsAlreadyInList()
		Dim oListItem As ListViewItem
		Dim oLstItems As ListView.ListViewItemCollection
		Dim oDeleteRec As udtDeleteRec
		If Not oRemoteDeleteList Is Nothing Then
			oLstItems = lstFMRemote.Items
			For Each oListItem In oLstItems
				oDeleteRec.m_sPath = GetLastItemFromRemoteAddressbar() + "/" + oListItem.Text
				If InStr(oListItem.SubItems(4).Text, "d") > 0 Then
					oDeleteRec.m_bIsDirectory = True
				Else
					oDeleteRec.m_bIsDirectory = False
				End If
				If IsRemoteDeleteItemPresent(oDeleteRec) Then oListItem.StateImageIndex = 2
			Next
		End If
	End Sub

	''' <summary>
	''' Reports whether a path is queued for remote deletion. The comparison is by m_sPath only.
	''' </summary>
	Private Function IsRemoteDeleteItemPresent(ByVal oDeleteRec As udtDeleteRec) As Boolean
		Dim i As Integer
		Try
			If oRemoteDeleteList Is Nothing Then
				IsRemoteDeleteItemPresent = False
				Exit Function

			End If
			Dim j As Integer
            If Not bstdownload Then 'do not delete file during download if false
                For i = LBound(oRemoteDeleteList) To UBound(oRemoteDeleteList)
                    If oRemoteDeleteList(i).m_sPath = oDeleteRec.m_sPath Then
                        IsRemoteDeleteItemPresent = True
                        Exit Function
                    End If
                Next
            Else
                ' While bstdownload is set, a matching entry is removed from the delete queue
                ' instead of being reported, and the function returns False. A row found this way
                ' is therefore unqueued and left unmarked.
                For i = LBound(oRemoteDeleteList) To UBound(oRemoteDeleteList)
                    If oRemoteDeleteList(i).m_sPath = oDeleteRec.m_sPath Then
                        For j = i To UBound(oRemoteDeleteList) - 1
                            oRemoteDeleteList(j) = oRemoteDeleteList(j + 1)
                        Next
                        If oRemoteDeleteList.Length = 1 Then
                            oRemoteDeleteList = Nothing
                        Else
                            ' For two elements this gives upper bound 0, one element, so no
                            ' separate two-element case is needed here.
                            ReDim Preserve oRemoteDeleteList(oRemoteDeleteList.Length - 2)
                        End If
                        IsRemoteDeleteItemPresent = False
                        Exit Function
                    End If
                Next

            End If

        Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = Me.Name
				.SubroutineNameForBug = "IsRemoteDeleteItemPresent"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Function
		End Try
	End Function

	''' <summary>
	''' Removes remote rows that do not match the mask. An empty mask is treated as "*.*", which
	''' keeps every row.
	''' </summary>
	Private Sub ApplyRemoteFileMask()
		Dim oListViewItem As ListViewItem
		If sRemoteFileMask = "" Then sRemoteFileMask = "*.*"
		If sRemoteFileMask = "*.*" Then
        Else
            ' The items are walked in a copy of the collection, as .NET's enumerator does (Mono's
            ' walks the list itself, and skips the item after each one removed).
            For Each oListViewItem In New ArrayList(lstFMRemote.Items)
                ' The mask is compared as a literal suffix with no wildcard expansion: with
                ' ".txt", "a.txt" stays and "a.log" is removed. Rows that checkfordir reports as
                ' directories are always kept.
                If (oListViewItem.Text.EndsWith(sRemoteFileMask) = False) And (checkfordir(oListViewItem) = False) Then
                    oListViewItem.Remove()
                End If
            Next
        End If


    End Sub

	''' <summary>
	''' Maps a remote path under the profile's remote folder to the same relative path under its
	''' local folder, with "/" turned into "\".
	''' </summary>
	Private Function GetDownLoadDestn(ByVal sRemotePath As String) As String
		Dim sTemp As String
		Try
			If objProf.m_sRemoteFolder = "/" Then
				sTemp = objProf.m_sLocalFolder + "\" + Mid(sRemotePath, objProf.m_sRemoteFolder.Length + 1).Replace("/", "\")
			Else
				' For any folder other than "/", the extra character skips the separator after the
				' folder. With folder "/pub", local "C:\dl" and path "/pub/x/y.txt", Mid starts at
				' 6 and yields "x/y.txt", so the result is "C:\dl\x\y.txt".
				sTemp = objProf.m_sLocalFolder + "\" + Mid(sRemotePath, objProf.m_sRemoteFolder.Length + 2).Replace("/", "\")
			End If
			' Collapses doubled backslashes, such as those from a local folder that ends in "\",
			' while keeping the first character apart. Because of that, a leading "\\" in a UNC
			' local folder is left intact.
			sTemp = sTemp.Substring(0, 1) + sTemp.Substring(1).Replace("\\", "\")
			GetDownLoadDestn = sTemp
		Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = "frmFilesPrev"
				.SubroutineNameForBug = "GetDownLoadDestn"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Function
		End Try
	End Function

	''' <summary>
	''' Rebuilds the large-icon image list from scratch, with one image per row in row order. It
	''' runs only in LargeIcon view.
	''' </summary>
	Private Sub AddlargeIconsToRemote()
		Dim oItem As ListViewItem
		Dim IconExtracted As Boolean
		Dim IconPath As IntPtr
		Dim myIcon As Icon
		Dim fileName As String

		Try


			If Not lstFMRemote.View = View.LargeIcon Then Exit Sub
			
			imlFMRemoteLarge.Images.Clear()
			For Each oItem In lstFMRemote.Items

				IconExtracted = False

				If InStr(oItem.SubItems(4).Text, "d") > 0 Then
					myIcon = getDirIcon(Application.StartupPath, True)
				Else
					Try
						fileName = oItem.Text
						' The text after the last dot is used as the extension. A name with no dot
						' is used whole, so "README" is looked up as ".README".
						fileName = fileName.Split(".")(fileName.Split(".").Length() - 1)
						IconPath = getHndToIcon("." + fileName, True)
						myIcon = Icon.FromHandle(IconPath)
						IconExtracted = True

					Catch ex As Exception
						' Any failure in the extension lookup falls back to the default file icon,
						' so every row still gets an image.
						If Not IconExtracted Then myIcon = getDefaultIcon(False)

					End Try

				End If
				imlFMRemoteLarge.Images.Add(myIcon)
				' Each row points at the image just added, which keeps row and image indices
				' aligned.
				oItem.ImageIndex = imlFMRemoteLarge.Images.Count() - 1
			Next

		Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = Me.Name
				.SubroutineNameForBug = "AddlargeIconsToRemote"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Sub
		End Try
	End Sub


	''' <summary>
	''' Enter opens the item only when exactly one row is selected. Backspace goes up one folder,
	''' and Delete is ignored while any transfer is running.
	''' </summary>
	Private Sub lstFMRemote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFMRemote.KeyDown
		selitem = m_lvRemCurrentItem

		Select Case e.KeyCode
			Case Keys.Enter
				If lstFMRemote.SelectedItems.Count = 1 Then
					lstFMRemote_DoubleClick(lstFMRemote, New System.EventArgs)
				End If

			Case Keys.Back
				RemoteTB_Up()

			Case Keys.Delete
				If IsAnyDataTransferOn() Then Exit Sub
				RemoteTB_Delete()
		End Select

	End Sub

	''' <summary>
	''' Behaves like the remote handler, applied to the local list and its toolbar actions.
	''' </summary>
	Private Sub lstFMLocal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFMLocal.KeyDown
		selitem = m_lvLocCurrentItem

		Select Case e.KeyCode
			Case Keys.Enter
				If lstFMLocal.SelectedItems.Count = 1 Then
					lstFMLocal_DoubleClick(lstFMLocal, New System.EventArgs)
				End If

			Case Keys.Back
				LocalTB_Up()

			Case Keys.Delete
				If IsAnyDataTransferOn() Then Exit Sub
				LocalTB_Delete()
		End Select

	End Sub

	''' <summary>
	''' Keeps the four view menu checks mutually exclusive. It delegates to the main menu handler
	''' only when the view actually changes, and a thread abort ends it without an error dialog.
	''' </summary>
	Private Sub CMViewRemLarge_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMViewRemLarge.Click
		Try
			CMViewRemLarge.Checked = True
			CMViewRemSmall.Checked = False
			CMViewRemList.Checked = False
			CMViewRemDet.Checked = False
			If lstFMRemote.View = View.LargeIcon Then Exit Sub
            MnuLargeIcRem_Click(MnuLargeIcRem, New EventArgs)

        Catch th_Ex As Threading.ThreadAbortException
        Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = "cFMControls"
				.SubroutineNameForBug = "CMViewRemLarge_Click"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Sub
		End Try
	End Sub

	''' <summary>
	''' Works like CMViewRemLarge_Click, for the small-icon view.
	''' </summary>
	Private Sub CMViewRemSmall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMViewRemSmall.Click
		Try
			CMViewRemSmall.Checked = True
			CMViewRemLarge.Checked = False
			CMViewRemList.Checked = False
			CMViewRemDet.Checked = False
			If lstFMRemote.View = View.SmallIcon Then Exit Sub

            mnuSmIcRem_Click(mnuSmIcRem, New EventArgs)
        Catch th_Ex As Threading.ThreadAbortException
        Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = "cFMControls"
				.SubroutineNameForBug = "CMViewRemSmall_Click"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Sub
		End Try
	End Sub
	''' <summary>
	''' Works like CMViewRemLarge_Click, for the list view.
	''' </summary>
	Private Sub CMViewRemList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMViewRemList.Click
		Try
			CMViewRemList.Checked = True
			CMViewRemSmall.Checked = False
			CMViewRemLarge.Checked = False
			CMViewRemDet.Checked = False
			If lstFMRemote.View = View.List Then Exit Sub

            MnuLstRem_Click(MnuLstRem, New EventArgs)
        Catch th_Ex As Threading.ThreadAbortException
        Catch ex As Exception
			Dim myError As New frmSendError
			With myError
				.FormNameForBug = "cFMControls"
				.SubroutineNameForBug = "CMViewRemList_Click"
				.ErrDescriptionForBug = ex.Message
				.Errn = - 1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			myError.ShowDialog()
			Exit Sub
		End Try
    End Sub

End Class

End Namespace
