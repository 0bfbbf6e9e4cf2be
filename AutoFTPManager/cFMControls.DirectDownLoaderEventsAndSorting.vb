' Handles the events raised by m_oDirectDownLoader and the column clicks of the remote and local
' file lists. The downloader handlers write into shared forms: m_oFrmProgress gets file and
' overall bar values, labels and a window title, and m_oFrmErrorDirectLog gets one row per
' reported error, which is also written to the profile's error log. A file transfer reads as a
' Starting event that resets the file bar to 0, IndividualFileProgress events that move it, and a
' Finished event that may raise the overall bar. Each list keeps its own sorter, created on first
' click, plus its last clicked column; two helpers regroup a list by the first letter of each
' item's fifth column.
Option Strict Off
Option Explicit On 
Imports System.Threading
Imports System.IO
Imports AutoFTPManager.ftpCommands
Imports IxsaZo
Imports Interop.Scripting
Imports acclIconComboBoxLib
Imports AutoFTPManager.AFMLogging
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager

	Partial Public Class cFMControls
		Inherits System.Windows.Forms.Control
		
		#Region "Member Declarations"
		
#End Region
		
#Region "Direct DownLoader Event Subs"
		''' <summary>
		''' Adds a row to the error log list (file name, fixed label, server reason) and writes the
		''' same failure to the error log of m_sProfileName. Every handler in this region follows
		''' one pattern: a ThreadAbortException is swallowed silently, and any other exception opens
		''' frmSendError modally, so the raising code waits until the dialog is closed.
		''' </summary>
		Private Sub m_oDirectDownLoader_ErrorInDownload(ByVal sFileName As String, ByVal sErrorString As String) Handles m_oDirectDownLoader.ErrorInDownload
			
			Try
				Dim lsiCurrent As ListViewItem = m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFileName)
				lsiCurrent.SubItems.Add("Error in download")
				lsiCurrent.SubItems.Add(sErrorString)
				ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server return error in downloading file " & sFileName & ". Reason : " & sErrorString)
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_ErrorInDownload"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' Uses the same row layout and log call as the download error handler, with the folder
		''' path in the first column.
		''' </summary>
		Private Sub m_oDirectDownLoader_ErrorInFolderListing(ByVal sFolder As String, ByVal sErrorString As String) Handles m_oDirectDownLoader.ErrorInFolderListing
			
			Try
				Dim lsiCurrent As ListViewItem = m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFolder)
				lsiCurrent.SubItems.Add("Error in delete")
				lsiCurrent.SubItems.Add(sErrorString)
				ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Unable to get listing of " & sFolder & ". Reason : " & sErrorString)
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_ErrorInFolderListing"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' Only delegates to showNag; an exception from it takes the same dialog path as the other
		''' handlers.
		''' </summary>
		Private Sub m_oDirectDownLoader_EvalLimitExceeded() Handles m_oDirectDownLoader.EvalLimitExceeded
			Try
				showNag()
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_EvalLimitExceeded"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' The overall bar only ever moves forward here: with the bar at 40, an event carrying 35
		''' leaves it at 40, while one carrying 55 sets it to 55.
		''' </summary>
		Private Sub m_oDirectDownLoader_FinishedDownLoadWithCache(ByVal iProgress As Short) Handles m_oDirectDownLoader.FinishedDownLoadWithCache
			Try
				If m_oFrmProgress.prgOverall.Value < iProgress Then
					m_oFrmProgress.prgOverall.Value = iProgress
				End If
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_FinishedDownLoadWithCache"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		''' <summary>
		''' Same forward-only update of the overall bar as the cached variant.
		''' </summary>
		Private Sub m_oDirectDownLoader_FinishedDownLoadWithoutCache(ByVal iProgress As Short) Handles m_oDirectDownLoader.FinishedDownLoadWithoutCache
			Try
				If m_oFrmProgress.prgOverall.Value < iProgress Then
					m_oFrmProgress.prgOverall.Value = iProgress
				End If
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_FinishedDownLoadWithoutCache"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' The file bar is set to a fixed 10 while an item is deleted; SetPerAfterFinishedDelete
		''' later sets it to 100.
		''' </summary>
		Private Sub m_oDirectDownLoader_StartingDeleteOfItem(ByVal sFileOrFolderPath As String) Handles m_oDirectDownLoader.StartingDeleteOfItem
			Try
				m_oFrmProgress.lblFile.Text = "Deleting: " & sFileOrFolderPath
				m_oFrmProgress.prgFile.Value = 10
				setDownloadProgressTitle(sFileOrFolderPath, "Deleting", getoverallProgress(), getFileProgress())
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_StartingDeleteOfItem"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' Same as StartingDeleteOfItem, but the overall label also shows the position of the item
		''' in the delete batch.
		''' </summary>
		Private Sub m_oDirectDownLoader_StartingDeleteOfItemNew(ByVal sFileOrFolderPath As String, ByVal iCurrent As Integer, ByVal iTotal As Integer) Handles m_oDirectDownLoader.StartingDeleteOfItemNew
			Try
				m_oFrmProgress.lblFile.Text = "Deleting: " & sFileOrFolderPath
				m_oFrmProgress.prgFile.Value = 10
				m_oFrmProgress.lblOverall.Text = "Deleting item " & Str(iCurrent) & " of " & Str(iTotal) & " items"
				setDownloadProgressTitle(sFileOrFolderPath, "Deleting", getoverallProgress(), getFileProgress())
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_StartingDeleteOfItemNew"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' Resets the file bar to 0 so the IndividualFileProgress events that follow start from an
		''' empty bar.
		''' </summary>
		Private Sub m_oDirectDownLoader_StartingDownLoadWithCache(ByVal sFileName As String) Handles m_oDirectDownLoader.StartingDownLoadWithCache
			Try
				m_oFrmProgress.lblFile.Text = "Downloading file: " & sFileName
				m_oFrmProgress.prgFile.Value = 0
				setDownloadProgressTitle(sFileName, "Downloading", getoverallProgress(), getFileProgress())
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_StartingDownLoadWithCache"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		
		''' <summary>
		''' Only this variant records the name in m_szDownloadFileAborted; the cached variant leaves
		''' that field unchanged.
		''' </summary>
		Private Sub m_oDirectDownLoader_StartingDownLoadWithoutCache(ByVal sFileName As String) Handles m_oDirectDownLoader.StartingDownLoadWithoutCache
			Try
				m_oFrmProgress.lblFile.Text = "Downloading file: " & sFileName
				m_szDownloadFileAborted = sFileName
				m_oFrmProgress.prgFile.Value = 0
				setDownloadProgressTitle(sFileName, "Downloading", getoverallProgress(), getFileProgress())
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_StartingDownLoadWithoutCache"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' Str leaves a leading space in front of non-negative numbers, which Trim removes; for 3
		''' and 12 the label reads "Downloading item 3 of 12 item(s)".
		''' </summary>
		Private Sub m_oDirectDownLoader_StartingDownLoadOfTopLevelItem(ByVal iNumber As Integer, ByVal iTotalItems As Integer) Handles m_oDirectDownLoader.StartingDownLoadOfTopLevelItem
			Try
				m_oFrmProgress.lblOverall.Text = "Downloading item " & Trim(Str(iNumber)) & " of " & Trim(Str(iTotalItems)) & " item(s)"
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_StartingDownLoadOfTopLevelItem"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		
		''' <summary>
		''' A ProgressBar throws when given a value outside its Minimum..Maximum range, and that
		''' lands in the catch below. Unlike the other handlers, this one only writes failures to
		''' debug output and never opens a dialog.
		''' </summary>
		Private Sub m_oDirectDownLoader_IndividualFileProgress(ByVal iPer As Short, ByVal nBytesCopied As Long, ByVal nTotBytes As Long) Handles m_oDirectDownLoader.IndividualFileProgress
			Try
				m_oFrmProgress.prgFile.Value = iPer
				' The "#,#" format adds group separators, so 1234567 becomes "1,234,567" in a
				' culture that uses commas; a zero count formats as an empty string because the
				' pattern has no 0 placeholder.
				m_oFrmProgress.lblBytes.Text = "Downloaded " & nBytesCopied.ToString("#,#") & " of " & nTotBytes.ToString("#,#") & " bytes"
				modifyFileProgressFromTitle(iPer)
			Catch ex As Exception
				DebugWriteLine("Error in m_oDirectDownLoader_IndividualFileProgress of cFMControls : " & ex.Message, False)
			End Try
		End Sub
		
		'' Set the per after finished delete
		Private Sub m_oDirectDownLoader_SetPerAfterFinishedDelete(ByVal iPer As Short) Handles m_oDirectDownLoader.SetPerAfterFinishedDelete
			' Unlike the Finished handlers, this sets the overall bar directly, so it can also
			' move it backwards.
			Try
				m_oFrmProgress.prgFile.Value = 100
				m_oFrmProgress.prgOverall.Value = iPer
				modifyFileProgressFromTitle(iPer)
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "m_oDirectDownLoader_SetPerAfterFinishedDelete"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' No Try block here, so any exception goes back to the raising code. Everything up to and
		''' including the last "/" is dropped: "pub/docs/a.txt" becomes "a.txt", and a name without
		''' "/" is kept whole because LastIndexOf returns -1.
		''' </summary>
		Private Sub m_oDirectDownLoader_ModifyProgressForSingleDownload(ByVal szFileName As String) Handles m_oDirectDownLoader.ModifyProgressForSingleDownload
			szFileName = szFileName.Substring(szFileName.LastIndexOf("/") + 1)
			m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": " & CStr(getFileProgress) & "% - Downloading: " & szFileName & " (" & getFileProgress() & "%)"
			' For a single download the overall bar mirrors the file progress instead of a batch
			' position.
			m_oFrmProgress.prgOverall.Value = getFileProgress()
		End Sub
#End Region
		
		''' <summary>
		''' The clicked column is stored first, so m_ilstRemoteSortColumn changes even when the view
		''' check below returns without sorting.
		''' </summary>
		Private Sub lstFMRemote_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstFMRemote.ColumnClick
			
			Try
				m_ilstRemoteSortColumn = e.Column
				If m_lstFMRemoteSorter Is Nothing Then
					' Create a sorter object the first time this event handler is called.
					m_lstFMRemoteSorter = New ListViewItemSorterClass
					' The list is left without a sorter at creation time, so the Is Nothing test
					' below attaches this one on the first sorting click.
					lstFMRemote.ListViewItemSorter = Nothing
				End If
				If lstFMRemote.View <> View.Details Then
					Debug.WriteLine("Info: The ColumnClick sort code only works if .View=View.Details.")
					Return
				End If
				' Column and detected type are set on every click before InvertSortOrder, so each
				' sort compares by the column just clicked.
				m_lstFMRemoteSorter.Column = e.Column
				m_lstFMRemoteSorter.ColumnType = m_lstFMRemoteSorter.DetectColumnType(lstFMRemote, e.Column)
				m_lstFMRemoteSorter.InvertSortOrder()
				' Set the ListViewItemSorter property to the sorter
				' object. Setting this property immediately sorts the
				' ListView using the sorter object.
				If lstFMRemote.ListViewItemSorter Is Nothing Then
					lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
				Else
					' Once the sorter is attached, assigning it again would not re-sort, so Sort
					' is called explicitly to apply the updated column and order.
					lstFMRemote.Sort()
				End If
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "lstFMRemote_ColumnClick"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		''' <summary>
		''' Works like the remote handler, with an extra guard after the column is stored.
		''' </summary>
		Private Sub lstFMLocal_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstFMLocal.ColumnClick
			
			Try
				m_ilstLocalSortColumn = e.Column
				' If the first item has fewer than two subitems, the method leaves before any
				' sorter work. An empty list passes this check.
				If lstFMLocal.Items.Count > 0 Then
					If lstFMLocal.Items(0).SubItems.Count < 2 Then
						Exit Sub
					End If
				End If
				If m_lstFMLocalSorter Is Nothing Then
					' Create a sorter object the first time this event handler is called.
					m_lstFMLocalSorter = New ListViewItemSorterClass
					lstFMLocal.ListViewItemSorter = Nothing
				End If
				If lstFMLocal.View <> View.Details Then
					Debug.WriteLine("Info: The ColumnClick sort code only works if .View=View.Details.")
					Return
				End If
				m_lstFMLocalSorter.Column = e.Column
				m_lstFMLocalSorter.ColumnType = m_lstFMLocalSorter.DetectColumnType(lstFMLocal, e.Column)
				m_lstFMLocalSorter.InvertSortOrder()
				' Set the ListViewItemSorter property to the sorter
				' object. Setting this property immediately sorts the
				' ListView using the sorter object.
				If lstFMLocal.ListViewItemSorter Is Nothing Then
					lstFMLocal.ListViewItemSorter = m_lstFMLocalSorter
				Else
					lstFMLocal.Sort()
				End If
			Catch ex As ThreadAbortException
			Catch ex As Exception
				Dim frmBug As New frmSendError
				With frmBug
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "lstFMRemote_ColumnClick"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				frmBug.ShowDialog()
			End Try
		End Sub
		
		'''sort the first column by type
		Private Sub SortRemoteFirstColumn(ByVal bAscending As Boolean)
			' Every item must have at least five subitems, because SubItems(4) is read without a
			' check; an item with fewer raises an exception, and since this method has no handler
			' it goes to the caller.
			Dim liRemote() As System.Windows.Forms.ListViewItem
			
			' store all the items on the remote list in an array
			If lstFMRemote.Items.Count > 0 Then
				' The array grows by one slot per item: ReDim (0) gives length 1, Preserve (1)
				' gives length 2, and after that Preserve (Length) adds one more. With three items
				' the lengths go 1, 2, 3, and each item lands at the new UBound, in list order.
				For Each itmRemote As System.Windows.Forms.ListViewItem In lstFMRemote.Items
					If liRemote Is Nothing Then
						ReDim liRemote(0)
					ElseIf liRemote.Length = 1 Then
						ReDim Preserve liRemote(1)
					Else
						ReDim Preserve liRemote(liRemote.Length)
					End If
					liRemote(UBound(liRemote)) = itmRemote
				Next
				' The items are held only in the array while the list is empty, and each is added
				' back exactly once by the two loops of the chosen branch.
				lstFMRemote.Items.Clear()
				' Ascending puts items whose fifth column starts with lowercase "d" first, then
				' all others. Each loop runs from UBound down, so within each group the previous
				' order is reversed: A, B, C become C, B, A.
				If bAscending Then
					For iCount As Integer = UBound(liRemote) To LBound(liRemote) Step -1
						If CType(liRemote(iCount), ListViewItem).SubItems(4).Text.StartsWith("d") Then
							lstFMRemote.Items.Add(liRemote(iCount))
						End If
					Next
					For iCount As Integer = UBound(liRemote) To LBound(liRemote) Step -1
						If Not CType(liRemote(iCount), ListViewItem).SubItems(4).Text.StartsWith("d") Then
							lstFMRemote.Items.Add(liRemote(iCount))
						End If
					Next
				Else
					' Descending reverses the grouping: non-"d" items first, then the "d" items,
					' each group again in reversed order.
					For iCount As Integer = UBound(liRemote) To LBound(liRemote) Step -1
						If Not CType(liRemote(iCount), ListViewItem).SubItems(4).Text.StartsWith("d") Then
							lstFMRemote.Items.Add(liRemote(iCount))
						End If
					Next
					For iCount As Integer = UBound(liRemote) To LBound(liRemote) Step -1
						If CType(liRemote(iCount), ListViewItem).SubItems(4).Text.StartsWith("d") Then
							lstFMRemote.Items.Add(liRemote(iCount))
						End If
					Next
				End If
			End If
		End Sub
		
		''' <summary>
		''' Same array collection and two-pass regrouping as SortRemoteFirstColumn, but the test is
		''' on an uppercase "D". The match is case-sensitive, so a lowercase "d" counts as any other
		''' item here.
		''' </summary>
		Private Sub SortLocalFirstColumn(ByVal bAscending As Boolean)
			Dim liLocal() As System.Windows.Forms.ListViewItem
			
			' store all the items on the local list in an array
			If lstFMLocal.Items.Count > 0 Then
				For Each itmLocal As System.Windows.Forms.ListViewItem In lstFMLocal.Items
					If liLocal Is Nothing Then
						ReDim liLocal(0)
					ElseIf liLocal.Length = 1 Then
						ReDim Preserve liLocal(1)
					Else
						ReDim Preserve liLocal(liLocal.Length)
					End If
					liLocal(UBound(liLocal)) = itmLocal
				Next
				lstFMLocal.Items.Clear()
				If bAscending Then
					For iCount As Integer = UBound(liLocal) To LBound(liLocal) Step -1
						' Ascending adds the "D" items first, then the rest, each group in reverse
						' of its previous order.
						If CType(liLocal(iCount), ListViewItem).SubItems(4).Text.StartsWith("D") Then
							lstFMLocal.Items.Add(liLocal(iCount))
						End If
					Next
					For iCount As Integer = UBound(liLocal) To LBound(liLocal) Step -1
						If Not CType(liLocal(iCount), ListViewItem).SubItems(4).Text.StartsWith("D") Then
							lstFMLocal.Items.Add(liLocal(iCount))
						End If
					Next
				Else
					' Descending puts non-"D" items first and the "D" items last.
					For iCount As Integer = UBound(liLocal) To LBound(liLocal) Step -1
						If Not CType(liLocal(iCount), ListViewItem).SubItems(4).Text.StartsWith("D") Then
							lstFMLocal.Items.Add(liLocal(iCount))
						End If
					Next
					For iCount As Integer = UBound(liLocal) To LBound(liLocal) Step -1
						If CType(liLocal(iCount), ListViewItem).SubItems(4).Text.StartsWith("D") Then
							lstFMLocal.Items.Add(liLocal(iCount))
						End If
					Next
				End If
				
			End If
		End Sub
	End Class

End Namespace
