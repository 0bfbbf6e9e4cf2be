' Lists a local folder into the local file list, with icons held in two image lists kept in step,
' and handles the remote side: connecting an FTP engine with retries, listing its current
' directory, and deleting selected local items with progress and an error log. The shared field
' objFTP is replaced by ConnectToFTPServer and then read by fnRemoteFolder and
' refreshRemoteListing, so a connect must come before any remote listing. The local listing keeps
' the first entries of imlFMLocalSmall/imlFMLocalLarge between calls and trims the rest, so
' indexes stored in list items are only valid until the next listing.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports Ras.Utils
Imports Ras.Controls
Imports System.Runtime.InteropServices
Imports Interop.Scripting
Imports vbAccelerator.Components.Controls
Imports AutoFTPManager.AFMProfileFunctions.modProfile

Namespace AutoFTPManager
Partial Public Class cFMControls
	Inherits System.Windows.Forms.Control


	Private Function ShowLastLevelLocal(ByVal szFullPath As String)
		Dim fldr As Icon
		Dim oIconHashtable As Hashtable
		Dim oLvItem As ListViewItem
		Dim sExtension As String
		Dim iItemIndex As Integer

		oIconHashtable = New Hashtable
		' Static, so it survives between calls: -1 until a folder icon has been added, then the
		' small-list index of that icon, reused for every later folder.
		Static j As Integer = -1
		Dim smallImageList As ImageList
		Dim largeImageList As ImageList

		smallImageList = New ImageList
		largeImageList = New ImageList

		Try
			'Added for updating the checkboxes
			If m_bIsStartOfFilesPrev = False Then
				'Added to change the state of the mark checkbox
				CheckLocalMarkVisibility(szFullPath)
			End If

			' A failure to clear is swallowed so the listing still goes on.
			Try
				lstFMLocal.Items.Clear()
			Catch ex As Exception
			End Try


			lstFMLocal.SmallImageList = imlFMLocalSmall
			lstFMLocal.LargeImageList = imlFMLocalLarge


			' The "My Computer" pseudo-path shows drives instead of a folder and returns at once;
			' the Finally below still runs.
			If String.Compare(GetPathForList(), "My Computer") = 0 Then
				showDriveList()
				Exit Function
			End If
			Dim oCurrentFolder As DirectoryInfo
			oCurrentFolder = New DirectoryInfo(szFullPath)

			Dim i As Integer = 2

			' Trims both image lists back to two entries, dropping the per-file icons of the
			' previous listing; index 0 is the fallback icon used on every failure and index 1 is
			' expected to hold the folder icon.
			While imlFMLocalSmall.Images.Count() > 2
				imlFMLocalSmall.Images.RemoveAt((imlFMLocalSmall.Images.Count() - 1))
				If imlFMLocalLarge.Images.Count <> 0 Then imlFMLocalLarge.Images.RemoveAt((imlFMLocalLarge.Images.Count() - 1))
				i = i + 1
			End While

			' First call only: trims to one entry so the folder icon about to be added lands at
			' index 1. Example: a list starting with 2 images drops to 1, the folder icon is
			' added, and j becomes 1; later calls trim to 2 and keep it.
			If j = -1 And imlFMLocalSmall.Images.Count() > 1 Then 'If updated to -1, it indicates that we have changed the folder
				i = 1

				While imlFMLocalSmall.Images.Count <> 1

					imlFMLocalSmall.Images.RemoveAt(imlFMLocalSmall.Images.Count - 1)
					imlFMLocalLarge.Images.RemoveAt(imlFMLocalLarge.Images.Count - 1)
					i = i + 1
				End While
			End If

			' The list is drawn once, when the listing is done (EndUpdate below): Mono's list view
			' lays out all its items again at every Add, which takes minutes for a folder of some
			' thousand entries.
			lstFMLocal.BeginUpdate()
			For Each objDirIte As DirectoryInfo In oCurrentFolder.GetDirectories("*")
				' Folders with the System attribute are left out of the list.
				If (objDirIte.Attributes And FileAttributes.System) = FileAttributes.System Then Continue For
				oLvItem = lstFMLocal.Items.Add(objDirIte.Name)

				'<added for multiple delete option>
				If (IndexOfLocalPath(m_arLstDeleteLocalFiles, objDirIte.FullName) <> -1) Then
					oLvItem.StateImageIndex = 2
				ElseIf IndexOfLocalPath(arLstUploadFiles, objDirIte.FullName) <> -1 Then
					oLvItem.StateImageIndex = 0
				End If
				'</added for multiple delete option>

				oLvItem.SubItems.Add("")
				oLvItem.SubItems.Add("File Folder")
				oLvItem.SubItems.Add(objDirIte.LastWriteTime.ToString)
				oLvItem.SubItems.Add(objDirIte.Attributes.ToString)

				' Only the first folder of the first listing fetches an icon; if that fails the
				' item gets index 0 and j stays -1, so the next folder tries again.
				If j = -1 Then ' If j variable is not updated it will not check for the folder icon because it is already updated.
					Try
						'This code gets the first time folder icon and loads it
						fldr = getIcon(objDirIte.FullName)

						imlFMLocalSmall.Images.Add(fldr.ToBitmap)

						fldr = cIconExtractor.GetLargeIcon(objDirIte)
						imlFMLocalLarge.Images.Add(fldr.ToBitmap)

						j = imlFMLocalSmall.Images.Count - 1
						oLvItem.ImageIndex = imlFMLocalSmall.Images.Count - 1
					Catch ex As Exception
						oLvItem.ImageIndex = 0
					End Try
				Else
					oLvItem.ImageIndex = j
				End If
			Next

			' The filter text is lowered and used as the search pattern; fInfo ends up holding the
			' last file listed.
			For Each fInfoIte As IO.FileInfo In oCurrentFolder.GetFiles(sFilterText.ToLower())

				fInfo = fInfoIte

				oLvItem = lstFMLocal.Items.Add(fInfoIte.Name)

				'<added for multiple delete option>
				If (IndexOfLocalPath(m_arLstDeleteLocalFiles, fInfoIte.FullName) <> -1) Then
					oLvItem.StateImageIndex = 2
				ElseIf IndexOfLocalPath(arLstUploadFiles, "*" & fInfoIte.FullName) <> -1 Then
					oLvItem.StateImageIndex = 0
				End If
				'</added for multiple delete option>

				oLvItem.Tag = fInfoIte.FullName
				oLvItem.SubItems.Add(fInfoIte.Length)
				oLvItem.SubItems.Add(GetExtDescFromFileName(fInfoIte.Name))
				oLvItem.SubItems.Add(FileDateTime(fInfoIte.FullName))
				oLvItem.SubItems.Add(fInfoIte.Attributes.ToString)

				' A local declared without an initializer inside a loop body keeps its value
				' across iterations, so iLen counts files: from the 1001st file on, the item gets
				' icon 0 with no icon lookup.
				Dim iLen As Integer

				iLen = iLen + 1

				If iLen > 1000 Then
					oLvItem.ImageIndex = 0
					Continue For
				End If

				'Added to reduce the scanning time of .exe file.
				If fInfoIte.FullName.IndexOf(".") <> -1 And Not fInfoIte.FullName.EndsWith(".") Then

					sExtension = fInfoIte.FullName.Substring(fInfoIte.FullName.LastIndexOf("."))

					' Icons are cached per lowercase extension as a small-list index. Example:
					' three ".txt" files cost one getIcon call, and the other two reuse the same
					' index. .ani, .ico, .cur and .exe files always fetch their own icon and are
					' never cached.
					If oIconHashtable(sExtension.ToLower()) Is Nothing Or sExtension.ToLower() = ".ani" Or sExtension.ToLower() = ".ico" _
					 Or sExtension.ToLower() = ".cur" Or sExtension.ToLower() = ".exe" Then
						' The compare is case-sensitive, so ".LNK" goes through getIcon rather
						' than the fixed shortcut icon.
						If String.Compare(sExtension, ".lnk") = 0 Then
							fldr = GetIconForLnkfile() 'not use users setting for lnk icon
						Else
							fldr = getIcon(fInfoIte.FullName)
						End If

						' No icon gives the fallback, and nothing is cached, so the next file with
						' this extension tries again.
						If fldr Is Nothing Then
							oLvItem.ImageIndex = 0
						Else
							Try
								imlFMLocalSmall.Images.Add(fldr.ToBitmap)

								fldr = cIconExtractor.GetLargeIcon(fInfoIte)
								imlFMLocalLarge.Images.Add(fldr.ToBitmap)

								oLvItem.ImageIndex = imlFMLocalSmall.Images.Count - 1

								' The cached index points into the small list; the large list gets
								' its image in the same step, so the same index is used for both
								' views.
								If (sExtension.ToLower() <> ".ani") And (sExtension.ToLower() <> ".ico") _
								 And (sExtension.ToLower() <> ".cur") And (sExtension.ToLower() <> ".exe") Then oIconHashtable.Add(sExtension.ToLower(), imlFMLocalSmall.Images.Count - 1)
							Catch ex As Exception
								oLvItem.ImageIndex = 0
							End Try
						End If
					Else
						oLvItem.ImageIndex = oIconHashtable(sExtension.ToLower())
					End If

				Else

					' Files without a usable extension get no caching: every such file fetches its
					' own icon.
					Try
						fldr = getIcon(fInfoIte.FullName)
						imlFMLocalSmall.Images.Add(fldr.ToBitmap)

						fldr = cIconExtractor.GetLargeIcon(fInfoIte)
						imlFMLocalLarge.Images.Add(fldr.ToBitmap)

						oLvItem.ImageIndex = imlFMLocalSmall.Images.Count - 1
					Catch ex As Exception
						oLvItem.ImageIndex = 0
					End Try
				End If
			Next

		Catch ex As Exception
			' A thread abort exits quietly; denied access or a missing folder shows message 120
			' and exits; general I/O errors go back to the caller; anything else opens the
			' error-report dialog.
			If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
				Exit Function
			ElseIf ex.GetType.Equals(GetType(System.UnauthorizedAccessException)) Then
				ShowMsgBoxWithOneString(120, ex.Message, gfrm_main)
				Exit Function
			ElseIf ex.GetType.Equals(GetType(System.IO.DirectoryNotFoundException)) Then
				ShowMsgBoxWithOneString(120, ex.Message, gfrm_main)
				Exit Function
			ElseIf IsGenIOException(ex) Then
				Throw (ex)
			Else
				Dim oFrmSendError As New frmSendError
				With oFrmSendError
					.FormNameForBug = "frmFilePrev"
					.SubroutineNameForBug = "showLastLevelLocal"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				oFrmSendError.ShowDialog()
			End If
		Finally
			' In Finally so the list is redrawn after success, early exit or error alike.
			lstFMLocal.EndUpdate()
		End Try
	End Function

	''' <summary>
	''' The index of a local path in a mark list, -1 when it is not there. The marks join paths
	''' with "\", while this host's file system gives its paths with "/"; both spellings of one
	''' path match.
	''' </summary>
	Private Function IndexOfLocalPath(ByVal arList As ArrayList, ByVal sPath As String) As Integer
		' Linear scan, case-sensitive after the separator swap; the first matching entry's index
		' is returned.
		For i As Integer = 0 To arList.Count - 1
			If CStr(arList(i)).Replace("/", "\") = sPath.Replace("/", "\") Then Return i
		Next
		Return -1
	End Function

	Private Function ShowLastLevelRemote(ByVal szFullPath As String)
	End Function

	Private Function ConnectToFTPServer(ByVal objProfile As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec)
		Dim iTry As Integer
		Dim oERRFtpException As FtpException
		Dim errthrdexp As ThreadAbortException
		Try

			' A new engine replaces the shared objFTP on every call, discarding any earlier
			' connection object.
			objFTP = Nothing
			objFTP = New CSocksFTPEngine

			Dim oGeneralSettingData As frmSettings.udtGeneralSettings = RegGetGeneralSettings()
			' Keep-alive comes from the general settings, timeouts from the profile being
			' connected.
			objFTP.SetFTPKeepAliveSettings(oGeneralSettingData.m_bEnableKeepAlive, oGeneralSettingData.m_iKeepAliveIntervalSecs, oGeneralSettingData.m_sKeepAliveCommand)

			objFTP.SetFTPTimeOut(objProfile.m_iOperTimeout, objProfile.m_iDataTimeout)
			objFTP.ChangeModificationTimeAfterUpload = objProf.m_bChangeModificationTimeAfterUpload

			If IsactivedProfile() = True Then gfrm_main._statusBar.Panels(0).Text = "Trying to Connect. Attempt 1"

			' Only FtpException is retried; any other error leaves at once. With iLoginRetries = 3
			' the status shows attempts 1 to 3, and the third failure is rethrown. With zero
			' retries one login is still attempted, and its failure is rethrown.
			For iTry = 0 To Math.Max(g_FTPSetting.iLoginRetries, 1) - 1
				Try
					' The proxy type picks which FTPConnect overload runs; the dial-up case also
					' passes the auto-dial flag and connection name.
					Select Case objProfile.m_iProxyType

						Case FTPConnectionTypes.SOCKTYPE_NOSOCK

							objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, _
							objProfile.m_iServerPort, m_sProfileName, objProfile.m_bActive, True)

						Case FTPConnectionTypes.SOCKTYPE_SOCK4

							objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, _
							 objProfile.m_iServerPort, objProfile.m_iProxyPort, , True)

						Case FTPConnectionTypes.SOCKTYPE_SOCK4A

							objFTP.FTPConnect(True, objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, _
							objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, , True)

						Case FTPConnectionTypes.SOCKTYPE_SOCK5

							objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, _
							objProfile.m_sProxyName, objProfile.m_bUseAunthentication, _
							objProfile.m_iServerPort, objProfile.m_iProxyPort, objProfile.m_sLoginName, objProfile.m_sLoginPassWord, , True)

						Case FTPConnectionTypes.SOCKTYPE_DIALUP

							objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, _
							objProfile.m_bAutoDialUp, objProfile.m_sDialUpConnectionName, objProfile.m_iServerPort, , False, True)

					End Select
					Exit For

				Catch Ex As FtpException

					oERRFtpException = Ex
					If iTry >= g_FTPSetting.iLoginRetries - 1 Then Throw oERRFtpException

					' iTry is zero-based, so the next attempt shown is iTry + 2. Example: after
					' the first failure (iTry 0) the status reads "Attempt 2".
					If IsactivedProfile() = True Then gfrm_main._statusBar.Panels(0).Text = "Trying to Connect. Attempt " & (iTry + 2).ToString

				End Try

			Next
			' Reached once the loop has been left without an exception.
			If IsactivedProfile() = True Then gfrm_main._statusBar.Panels(0).Text = "Connected"

		Catch errthrdexp

			' errthrdexp is typed ThreadAbortException, so only that exception is caught here and
			' rethrown; others pass through unchanged.
			Throw errthrdexp

		End Try
	End Function

	''' <summary>
	''' True when the selected main tab belongs to this control's profile; it gates every status-bar
	''' update during connect.
	''' </summary>
	Public Function IsactivedProfile() As Boolean
		Try
			Dim strCaption As String
			Dim strProfileName As String
			strCaption = gfrm_main._filler.SelectedTab.Title
			If strCaption.ToLower.IndexOf("file manager") >= 0 Then
				' The title is expected as "<description> [File Manager]"; cutting one character
				' before the bracket drops the space. Example: "Site A [File Manager]" gives "Site
				' A", which is then mapped from description to profile name.
				strProfileName = strCaption.Substring(0, strCaption.IndexOf("[File Manager]") - 1)
				strProfileName = GetProfileNameForDesc(strProfileName)
				If (String.Compare(strProfileName.ToLower, m_sProfileName.ToLower) = 0) Then
					Return True
				End If
			End If
			Return False
		Catch ex As Exception
			' Any exception, such as a title with "file manager" in other casing but without the
			' exact "[File Manager]" tag, gives False.
			Return False
		End Try
	End Function

	''' <summary>
	''' Reads the profile, connects, then changes to its remote folder (or, for a quick-connect
	''' folder, to the current directory) before clearing the remote combo and listing. Every
	''' failure is rethrown to the caller.
	''' </summary>
	Function fnRemoteFolder()

		Dim oProf As AutoFTPManager.AFMProfileFunctions.modProfile.udtProfileRec

		Try
			oProf = ProfileRead(m_sProfileName)

			Try
				ConnectToFTPServer(oProf)
			Catch ex As FtpException
				Throw ex
			End Try

			Try
				If IsRemoteFolderForQuickConnect(oProf.m_sRemoteFolder) = False Then
					objFTP.FTPChangeDirectory((oProf.m_sRemoteFolder))
				Else
					objFTP.FTPChangeDirectory(objFTP.GetFTPCurrentDirectory())
				End If
			Catch ex As FtpException
				Throw ex
			End Try

			cmbRemote.Items.Clear()
			cmbRemote.Text = ""

			refreshRemoteListing()

		Catch ex As FtpException
			Throw ex
		Catch ex As Exception
			Throw ex

		End Try

	End Function

	Public Sub refreshRemoteListing()

		' The hiding label covers the remote list while it is being filled.
		m_llblRemoteListHide.Show()

		Dim sRemotePath As String = objFTP.GetFTPCurrentDirectory

		AddToRemoteAddressBar(-1, sRemotePath)

		SetRemoteAddressBarText()

		objDir = objFTP.GetDirectoryListing("")

		If lstFMRemote.View = View.LargeIcon Then
			' The sorter is detached during the fill so items are not sorted on every add;
			' reassigning it afterwards sorts the filled list once.
			lstFMRemote.ListViewItemSorter = Nothing
			showRemoteFolder(objDir, sRemotePath, lstFMRemote, m_imlRemoteLargeList, m_hashFMTblImg, True)
			lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
		Else
			lstFMRemote.ListViewItemSorter = Nothing
			showRemoteFolder(objDir, sRemotePath, lstFMRemote, m_imlRemoteList, m_hashFMTblImg, False)
			lstFMRemote.ListViewItemSorter = m_lstFMRemoteSorter
		End If

		m_llblRemoteListHide.Hide()

	End Sub

	''' <summary>
	''' Adds a path to the remote combo only if an exactly equal entry is not already there.
	''' </summary>
	Private Sub addItemToRemoteCombo(ByVal szPath As String)
		Dim iItem As Integer
		For iItem = 0 To cmbRemote.Items.Count - 1
			If cmbRemote.Items(iItem) = szPath Then Exit Sub
		Next
		cmbRemote.Items.Add(szPath)
	End Sub

	Private Function checkfordir(ByVal oLVRemoteItem As ListViewItem) As Boolean
		' Column 4 holds the attribute text; any "d" in it marks a folder. Example: "drwxr-xr-x"
		' gives True.
		If InStr(oLVRemoteItem.SubItems(4).Text, "d") > 0 Then
			Return True
		Else
			Return False
		End If
	End Function

	Private Sub DirectLocalDelete()
		Dim i As Integer
		Dim sFileName As String

		Try

			' Names are copied out of the selection first, since the local list is refreshed after
			' the deletes.
			m_arlstDeleteLocalList = New ArrayList

			For i = 0 To lstFMLocal.SelectedItems.Count - 1
				m_arlstDeleteLocalList.Add(lstFMLocal.SelectedItems.Item(i).Text)
			Next

			m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ":" & "Deleting Local items"

			For i = 0 To m_arlstDeleteLocalList.Count - 1
				' Overall percentage after each item: with 4 items, the second one gives 2 * 100 /
				' 4 = 50.
				updateOverallProgress(((i + 1) * 100 / m_arlstDeleteLocalList.Count), "Deleting - " & (i + 1) & " of " & m_arlstDeleteLocalList.Count)

				sFileName = GetPathForList() & "\" & m_arlstDeleteLocalList.Item(i)
				m_oFrmProgress.lblFile.Text = "Deleting : " & sFileName
				setUploadProgressTitle(sFileName, "Deleting", getoverallProgress, getFileProgress())

				' A missing item is logged as "File Not Exists"; it still goes through the Else
				' branch below, which calls LocalFileDelete but logs nothing more because the file
				' check is false.
				If Directory.Exists(sFileName) = False And File.Exists(sFileName) = False Then
					m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFileName)
					m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
					m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("File Not Exists")

				End If

				Try
					If Directory.Exists(sFileName) Then

						LocalFileDelete((sFileName))

						' Success is judged only by whether the path still exists afterwards; if
						' it does, message 143 is logged.
						If Directory.Exists(sFileName) Then

							m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFileName)
							m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
							m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add(GetSTString(143))
						End If
					Else

						LocalFileDelete((sFileName))

						If File.Exists(sFileName) Then
							m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFileName)
							m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
							m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add(GetSTString(143))
						End If
					End If

				Catch ex As Exception
					' A thread abort during one item resets the abort flag, closes the progress
					' form and leaves; the Finally still clears the name list.
					If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
						m_oFrmProgress.m_bAbortThread = False
						m_oFrmProgress.Close()
						Exit Sub
					Else
						m_oFrmErrorDirectLog.lvErrorLog.Items.Add(sFileName)
						m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
						m_oFrmErrorDirectLog.lvErrorLog.Items.Item(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add(ex.Message)
					End If
				End Try

			Next

			m_oFrmProgress.m_bAbortThread = False

			m_oFrmProgress.lblFile.Text = ""
			m_oFrmProgress.prgOverall.Value = 100
			m_oFrmProgress.lblOverall.Text = "Deletion Complete"
			m_oFrmProgress.prgFile.Value = 100

			' With auto-close unticked the form stays open, retitled as complete, with Cancel
			' relabelled Close, and its window flashes.
			If m_oFrmProgress.chkAutoClose.Checked = True Then
				m_oFrmProgress.Close()
			Else
				m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": " & "Operation" & " " & "Complete"
				m_oFrmProgress.btnCancel.Text = "&Close"
				FlashWnd((m_oFrmProgress.Handle.ToInt32))
			End If

			' Runs the local combo's change handler to list the folder again after the deletes.
			cmbLocal_SelectedIndexChanged(cmbLocal, New EventArgs)

			' With errors logged, message 134 asks whether to show the log; retransfer is disabled
			' while it is shown, and the log is cleared only if it was shown.
			If m_oFrmErrorDirectLog.lvErrorLog.Items.Count > 0 Then
				m_oFrmErrorDirectLog.enableReTransferButton(False)
				If ShowMsgBox(134, gfrm_main) = MsgBoxResult.Yes Then
					m_oFrmErrorDirectLog.ShowDialog(gfrm_main)
					m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
				End If
				m_oFrmErrorDirectLog.enableReTransferButton(True)
			End If

		Catch ex As Exception
			m_oFrmErrorDirectLog.enableReTransferButton(True)
			If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
				m_oFrmProgress.m_bAbortThread = False
				m_oFrmProgress.Close()
				m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()

				cmbLocal_SelectedIndexChanged(cmbLocal, New EventArgs)
			Else
				m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
				Dim oFrmSendError As New frmSendError
				With oFrmSendError
					.FormNameForBug = "cFMControls"
					.SubroutineNameForBug = "DirectLocalDelete"
					.ErrDescriptionForBug = ex.Message
					.Errn = -1
					.ErrStacktrace = ex.StackTrace
					.Errp = ex.Source
				End With
				oFrmSendError.ShowDialog()

			End If
		Finally
			' Runs on every exit path, so the list never outlives one delete run.
			m_arlstDeleteLocalList.Clear()
			m_arlstDeleteLocalList = Nothing
		End Try
	End Sub

End Class
End Namespace
