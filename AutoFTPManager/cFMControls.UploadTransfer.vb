' Uploads local files and folders from the file manager control to an FTP server along two paths:
' a drag-and-drop direct upload, and a queued data transfer. For the drop, fillDragUploadList
' checks the drop and builds the confirmation list, and traverseLocalForDirect walks folders
' recursively, creating remote directories and uploading files. Local paths are mapped to remote
' ones through m_szLocalCurDir and m_szRemoteCurDir, which fillDragUploadList sets. On the queued
' path, actualUpload deletes marked local items, creates missing remote folders one level at a
' time through createRemoteDir, and then uploads or resumes each queued file. Failures are mostly
' written as rows to the error log list views so the run can go on. startDataTransfer runs the
' delete, upload and download phases in a fixed order, then offers the error log and refreshes the
' view.
Imports System.IO
Imports System.Threading

Namespace AutoFTPManager
Partial Public Class cFMControls
	Inherits Control
	'used to display the progress of file upload and download

	'cursors used in the application


	Private WithEvents m_QueueObjFTP As CSocksFTPEngine

	'Checks if any file / folder is dragged and droped to FtpServerControl  
	Private Function fillDragUploadList(ByRef e As DragEventArgs) As Boolean
		' A busy cursor returns False, the same value as a successful fill, and leaves both lists
		' untouched.
		If Me.Cursor Is m_BusyCursor Then
			Return False
		End If
		' Only Running or WaitSleepJoin count as active, so an unstarted or finished thread does
		' not block the drop. True is returned after the message, and the list is not filled.
		If Not m_oDirectTransferThread Is Nothing Then
			If (m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Running) Or (m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.WaitSleepJoin) Then
				modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_CLOSE_PREVIOUS_FILE_OPERATION, gfrm_main)
				Return True
			End If
		End If
		' The same check is made for the queued data transfer thread.
		If Not m_threadDataTransfer Is Nothing Then
			If (m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running) Or (m_threadDataTransfer.ThreadState = System.Threading.ThreadState.WaitSleepJoin) Then
				modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_CLOSE_PREVIOUS_FILE_OPERATION, gfrm_main)
				Return True
			End If
		End If

		m_arLstDirectUpload.Clear()
        ' With autoConvert False, GetData returns Nothing when the drop holds no file list, such
        ' as plain text. That case returns True with an empty confirm list.
        Dim szDroppedList() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        If szDroppedList Is Nothing Then
            Return True
        End If

        ' The upload target is the last entry of the remote address bar.
        m_szRemoteCurDir = GetLastItemFromRemoteAddressbar()
        m_oFrmConfirmFileUpload = New frmOverWriteFile
        m_oFrmConfirmFolderUpload = New frmOverWriteFolder

        Dim strLct As String
        Dim strRmt As String
		Dim actDir As String
		m_arLstConfirmList = New ArrayList
		For Each actDir In szDroppedList
			strLct = actDir

			' Check that drag drop has not taken place for a drive or drop to a local drive
			If checkIsDrive(strLct) Then
                ' A bare root such as "C:\" stops the whole drop. Entries already added to
                ' m_arLstConfirmList stay in it.
                modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_CANNOT_DOWNLOAD_DIR_LOCAL, Me)
                Return True
            End If

            ' "C:\Data\a.txt" gives "C:\Data". Each entry overwrites the field, so after the loop
            ' it holds the parent of the last entry. Trimming a trailing backslash keeps the later
            ' "+ 1" skipping exactly one separator.
            m_szLocalCurDir = strLct.Substring(0, strLct.LastIndexOf("\"))
            If m_szLocalCurDir.EndsWith("\") Then
                m_szLocalCurDir = m_szLocalCurDir.Substring(0, m_szLocalCurDir.Length - 1)
            End If

            If Directory.Exists(strLct) Then
                strRmt = m_szRemoteCurDir & "/" & strLct.Substring(Len(m_szLocalCurDir) + 1)
                strRmt = strRmt.Replace("\", "/")
                ' Folders are added only once, but files at the Add below are added with no
                ' duplicate check.
                If m_arLstConfirmList.IndexOf(strLct) = -1 Then
                    m_arLstConfirmList.Add(strLct)
                End If
                Continue For
            End If

            m_arLstConfirmList.Add(strLct)
        Next actDir

        ' False means the confirm list is ready for the caller.
        Return False

    End Function

    'checks if the drag and drop happens on a drive
    Private Function checkIsDrive(ByVal szFolderName As String) As Boolean
        Dim iCount As Integer
        Dim arDrives() As String = Directory.GetLogicalDrives
        Dim iLen As Integer = arDrives.Length - 1

        For iCount = 0 To iLen
            ' This is an exact string match against entries such as "C:\", so any path with a
            ' folder after the root does not match.
            If arDrives(iCount) = szFolderName Then
                Return True
            End If
        Next

        Return False

    End Function

    'this is used if to just create the directories onthe FTP server 
    'the current remote address will be the address where the folder will be created 
    'and the directory traversed will be created in it
    Private Function traverseLocalForDirect(ByVal szLocalDir As String) As Boolean
        ' Works depth first: each subfolder is created and fully recursed before the files of the
        ' current folder are sent. False travels back up every recursion level.
        Dim objDirInfo As DirectoryInfo
        Dim objSubDirs As DirectoryInfo
        Dim szNewFolder As String
        Dim szFullFilename As String
        Try
            objDirInfo = New DirectoryInfo(szLocalDir)

            ' The stop flag is checked once, on entry to each folder.
            If m_bDoNotContinue Then  'recheck that click on button stop was not clicked while creating directory
                Return False
            End If

            ' Reconnects with objProf before listing, so a dropped link is restored between
            ' folders.
            If Not m_oDataFTP.IsConnected Then
                ConnectToFTPServerForDataTransfer(objProf)
            End If

            'for each directory in the current folder 
            For Each objSubDirs In objDirInfo.GetDirectories("*")
                'create the folder at FTP server
                szNewFolder = m_szRemoteCurDir & "/" & objSubDirs.FullName.Substring(Len(m_szLocalCurDir) + 1)
                ' Example: m_szLocalCurDir "C:\Data", subfolder "C:\Data\Pics", remote "/" gives
                ' "//Pics". The double-slash replace below turns it into "/Pics".
                szNewFolder = szNewFolder.Replace("\", "/")
                szNewFolder = szNewFolder.Replace("//", "/")

                m_oFrmProgress.lblFile.Text = "Creating Directory : " & szNewFolder
                setUploadProgressTitle(szNewFolder, "Creating Directory", getoverallProgress, getFileProgress)
                ' Creating a directory has no byte progress, so the file bar is set full.
                m_oFrmProgress.prgFile.Value = 100

                ' Counts each directory and file handled. In the shown code it feeds only the
                ' debug lines.
                New9m_iUploadLimit = New9m_iUploadLimit + 1

                Try
                    m_oDataFTP.CreateFTPDirectory(szNewFolder)
                    Debug.WriteLine(New9m_iUploadLimit & " File Uploaded Dir: " & objSubDirs.FullName)
                Catch oFtpEx As FtpException
                    'it is not a fatal error
                End Try

                ' The recursion still runs when the create failed, so files below an existing
                ' remote folder are still uploaded. A stop in it ends this folder too.
                If Not traverseLocalForDirect(objSubDirs.FullName) Then Return False
            Next

            'for each file in the current folder
            For Each fInfo In objDirInfo.GetFiles("*")
                ' The count also rises for a file that matches none of the m_iConfirm modes below;
                ' such a file is silently not sent.
                New9m_iUploadLimit = New9m_iUploadLimit + 1
                Try
                    ' TransferProgress window reopen when reconnection occurs.
                    ' The Success or failured message for file transfer will appear at the end.
                    If Not m_oDataFTP.IsConnected Then
                        ConnectToFTPServerForDataTransfer(objProf)
                    End If

                    ' m_iConfirm values 0, 3, 7 and 8 do a plain upload, and 7 and 8 also
                    ' timestamp the name. Values 5 and 6 resume. Any other value uploads nothing.
                    If m_iConfirm = 0 Or _
                        m_iConfirm = 3 Or _
                        m_iConfirm = 7 Or _
                        m_iConfirm = 8 Then

                        m_oFrmProgress.lblFile.Text = "Uploading: " & fInfo.FullName
                        setUploadProgressTitle(fInfo.FullName, "Uploading", getoverallProgress, getFileProgress)

                        ' Example: file "C:\Data\Pics\a.jpg", local dir "C:\Data", remote "/home"
                        ' gives "/home/Pics\a.jpg", which becomes "/home/Pics/a.jpg" after the
                        ' replace. The double-slash collapse used for folders is not applied here.
                        szNewFolder = m_szRemoteCurDir & "/" & fInfo.FullName.Substring(Len(m_szLocalCurDir) + 1)

                        szNewFolder = szNewFolder.Replace("\", "/")
                        Debug.WriteLine(New9m_iUploadLimit & " File Uploaded : " & fInfo.FullName)
                        'upload the file

                        Dim intFileTransferType As Integer = getFileTransferTypeForDirect(fInfo.FullName)

                        If m_iConfirm = 7 Or _
                             m_iConfirm = 8 Then
                            ' The timestamp is appended before TrimFilename, so trimming acts on
                            ' the stamped name.
                            szNewFolder = AppendDateAndtime(szNewFolder)
                        End If

                        szNewFolder = TrimFilename(szNewFolder) 'to resolve problem occured while file uploading

                        m_oDataFTP.FileUpLoad(fInfo.FullName, szNewFolder, intFileTransferType)

                    ElseIf m_iConfirm = 5 Or _
                           m_iConfirm = 6 Then
                        m_oFrmProgress.lblFile.Text = "Resuming Upload : " & fInfo.FullName
                        setUploadProgressTitle(fInfo.FullName, "Resuming Upload", getoverallProgress, getFileProgress)

                        ' The resume path skips the timestamp, TrimFilename and the transfer type.
                        ' It sends to the plain mapped path.
                        szNewFolder = m_szRemoteCurDir & "/" & fInfo.FullName.Substring(Len(m_szLocalCurDir) + 1)

                        szNewFolder = szNewFolder.Replace("\", "/")
                        Debug.WriteLine(New9m_iUploadLimit & " File- Resume Uploaded : " & fInfo.FullName)
                        'upload the file
                        m_oDataFTP.FileResumeUpLoad(fInfo.FullName, szNewFolder)
                    End If
                Catch oFtpEx As FtpException
                    ' Each error row has three columns: the local path, a fixed action text and
                    ' the exception message.
                    m_oFrmErrorDirectLog.lvErrorLog.Items.Add(fInfo.FullName)
                    m_oFrmErrorDirectLog.lvErrorLog.Items(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                    m_oFrmErrorDirectLog.lvErrorLog.Items(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add(oFtpEx.Message)
                    If Not getFlagContinueOnError() Then
                        ' Setting the flag makes every outer recursion level also return False.
                        m_bDoNotContinue = True
                        Return False
                    End If
                End Try
            Next
        Catch oEx As Exception
            ' Only UnauthorizedAccessException, for example from GetDirectories or GetFiles on an
            ' unreadable folder, is logged here. Any other exception goes to the caller. When
            ' continue-on-error is on, True is returned so the parent carries on with its
            ' siblings.
            If (oEx.GetType.Equals(GetType(System.UnauthorizedAccessException))) Then
                m_oFrmErrorDirectLog.lvErrorLog.Items.Add(szLocalDir)
                m_oFrmErrorDirectLog.lvErrorLog.Items(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                m_oFrmErrorDirectLog.lvErrorLog.Items(m_oFrmErrorDirectLog.lvErrorLog.Items.Count - 1).SubItems.Add(oEx.Message)
                If Not getFlagContinueOnError() Then
                    m_bDoNotContinue = True
                    Return False
                End If
            Else
                Throw oEx
            End If
        End Try
        Return True
    End Function
	'Function to do the actual upload of files to server
	Public Sub actualUpload()
		Dim bRetVal As Boolean
		Dim szFromFolder As String, szToFolder As String, szRemoteFolder As String
		Dim szLocalFileAbsoulate As String
		Dim iType As Integer
		Dim iCount As Integer

		' The outer handler logs what is rethrown inside, which ends the remaining entries, except
		' ThreadAbortException, which the runtime raises again at the end of its handler.
		Try

			' If the connection fails, the sub returns before any delete or upload.
			If Not ConnectToServerForQueuedTransfer() Then
				Exit Sub
			End If

			' Local deletions run before any upload. Each failure is logged and the loop moves to
			' the next item.
			For iCount = 0 To m_arLstDeleteLocalFiles.Count - 1
				Try
					m_oFrmTransferProgress.Label1.Text = "Deleting : " & m_arLstDeleteLocalFiles(iCount)
					If Directory.Exists(m_arLstDeleteLocalFiles(iCount)) Then
						'deleting the directories and files inside
						LocalFileDelete(m_arLstDeleteLocalFiles(iCount))
						' Success is judged by the path being gone after LocalFileDelete. A path
						' that still exists is logged with the stock reason.
						If Directory.Exists(m_arLstDeleteLocalFiles(iCount)) Then
							ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Error in deleting file : " & m_arLstDeleteLocalFiles(iCount) & " . Reason : " & GetSTString(AFM_Message.AFM_Messages.MSG_UNABLETO_DELETE_FILE))
							m_oFrmErrorLog.lvErrorLog.Items.Add(m_arLstDeleteLocalFiles(iCount))
							m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
							m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(GetSTString(AFM_Message.AFM_Messages.MSG_UNABLETO_DELETE_FILE))
						End If
					ElseIf File.Exists(m_arLstDeleteLocalFiles(iCount)) Then
						'deleting the files inside
						LocalFileDelete(m_arLstDeleteLocalFiles(iCount))
						If File.Exists(m_arLstDeleteLocalFiles(iCount)) Then
							ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Error in deleting file : " & m_arLstDeleteLocalFiles(iCount) & " . Reason : " & GetSTString(AFM_Message.AFM_Messages.MSG_UNABLETO_DELETE_FILE))
							m_oFrmErrorLog.lvErrorLog.Items.Add(m_arLstDeleteLocalFiles(iCount))
							m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
							m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(GetSTString(AFM_Message.AFM_Messages.MSG_UNABLETO_DELETE_FILE))
						End If
					End If
				Catch oEx As Exception
					ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Error in deleting file : " & m_arLstDeleteLocalFiles(iCount) & " . Reason : " & oEx.Message)
					m_oFrmErrorLog.lvErrorLog.Items.Add(m_arLstDeleteLocalFiles(iCount))
					m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
					m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(oEx.Message)

				End Try

			Next


			' Entries are absolute local paths. A leading "*" marks a file to upload, and no
			' marker marks a directory to create.
			arLstUploadFiles.Sort()

			Dim p As Integer
			For p = 0 To arLstUploadFiles.Count - 1
				bRetVal = True
				szLocalFileAbsoulate = arLstUploadFiles(p)
				' Holds the file currently in progress, so error rows and the abort handler can
				' name it. It is cleared after each entry.
				m_szUploadFileAborted = szLocalFileAbsoulate
				If szLocalFileAbsoulate.StartsWith("*") Then
					m_oFrmTransferProgress.Label1.Text = "Uploading: " & szLocalFileAbsoulate.Substring(1)
				Else
					m_oFrmTransferProgress.Label1.Text = "Creating Remote Directory: " & szLocalFileAbsoulate
				End If
				Try
					If szLocalFileAbsoulate.StartsWith("*") Then
						szLocalFileAbsoulate = szLocalFileAbsoulate.Substring(1)
						m_szUploadFileAborted = szLocalFileAbsoulate
						' Example: local folder "C:\Sync", remote "/pub", entry
						' "*C:\Sync\docs\a.txt" gives "/pub/docs/a.txt" with szFromFolder
						' "/pub/docs". When the local folder ends in "\", its length already
						' covers the separator, so no +1 is used.
						If Not objProf.m_sLocalFolder.EndsWith("\") Then
							szLocalFileAbsoulate = objProf.m_sRemoteFolder & "/" & szLocalFileAbsoulate.Substring(Len(objProf.m_sLocalFolder) + 1)
						Else
							szLocalFileAbsoulate = objProf.m_sRemoteFolder & "/" & szLocalFileAbsoulate.Substring(Len(objProf.m_sLocalFolder))
						End If

						szLocalFileAbsoulate = szLocalFileAbsoulate.Replace("\", "/")
						szFromFolder = szLocalFileAbsoulate.Substring(0, szLocalFileAbsoulate.LastIndexOf("/"))
					Else
						' A directory entry clears the marker, so the check below creates the
						' folder and uploads nothing.
						m_szUploadFileAborted = ""
						If Not objProf.m_sLocalFolder.EndsWith("\") Then
							szLocalFileAbsoulate = objProf.m_sRemoteFolder & "/" & szLocalFileAbsoulate.Substring(Len(objProf.m_sLocalFolder) + 1)
						Else
							szLocalFileAbsoulate = objProf.m_sRemoteFolder & "/" & szLocalFileAbsoulate.Substring(Len(objProf.m_sLocalFolder))
						End If

						szLocalFileAbsoulate = szLocalFileAbsoulate.Replace("\", "/")
						szFromFolder = szLocalFileAbsoulate
					End If

					' arLstDirsUploaded keeps remote folders already created in this run, so each
					' is created once. A failed create is not stored, so the next entry in that
					' folder tries again.
					If arLstDirsUploaded.IndexOf(szFromFolder) = -1 Then
						Debug.Write(Thread.CurrentThread.Name & "au2")
						bRetVal = createRemoteDir(szFromFolder)

						If bRetVal Then
							arLstDirsUploaded.Add(szFromFolder)
						End If
					End If

					If bRetVal And Not (m_szUploadFileAborted = "") Then
						' szLocalFileAbsoulate now holds the remote path. The local source is
						' rebuilt from it: "/pub/docs/a.txt" gives "C:\Sync\docs\a.txt", and the
						' "\\" replace covers a local folder that ends in "\".
						szToFolder = objProf.m_sLocalFolder & "\" & szLocalFileAbsoulate.Substring(Len(objProf.m_sRemoteFolder) + 1)
						szToFolder = szToFolder.Replace("/", "\")
						szToFolder = szToFolder.Replace("\\", "\")

						m_iProceed = m_iProceed + 1

						'Check if previous upload should resume or not
						If (m_szPreviouslyUploadFileAborted.ToLower() = szLocalFileAbsoulate.ToLower()) Or ((m_szPreviouslyUploadFileAborted & "$SafeTransfer$").ToLower() = szLocalFileAbsoulate.ToLower()) Then
							m_QueueObjFTP.FileResumeUpLoad(szToFolder, szLocalFileAbsoulate)
						Else
							'check if the transfer type is ascii/binary
							iType = getfileTransferType(szToFolder)
							' A type of -1 from getfileTransferType falls back to TRANSFER_IMAGE.
							If iType <> -1 Then
								m_QueueObjFTP.FileUpLoad(szToFolder, szLocalFileAbsoulate, iType)
							Else
								m_QueueObjFTP.FileUpLoad(szToFolder, szLocalFileAbsoulate, FTPTransferType.TRANSFER_IMAGE)
							End If

						End If
					Else
						' A failed folder create is logged as "Unknown error", and the file that
						' needed the folder is skipped.
						If Not bRetVal Then
							ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server returned error is creating directory : " & szFromFolder)
							m_oFrmErrorLog.lvErrorLog.Items.Add(szFromFolder)
							m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in creating remote directory")
							m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Unknown error")
						End If
					End If

				Catch oThrdEx As System.Threading.ThreadAbortException
					Throw oThrdEx

				Catch oFtpEx As FtpException
					' This error number is rethrown and ends the remaining entries through the
					' outer handler. Other FTP errors are logged, and the loop goes on.
					If oFtpEx.m_nNumber = -2147220367 Then
						Debug.WriteLine(vbCrLf & oFtpEx.Message)
						Throw oFtpEx
					Else
						ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server return error in uploading file : " & m_szUploadFileAborted & ". Reason : " & oFtpEx.Message)
						m_oFrmErrorLog.lvErrorLog.Items.Add(m_szUploadFileAborted)
						m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
						m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(oFtpEx.Message)
					End If
				Catch oEx As Exception
					Cursor = m_NormalCursor
                    ' UnauthorizedAccessException is logged and the loop goes on. Anything else is
                    ' rethrown and ends the run.
                    If (oEx.GetType.Equals(GetType(System.UnauthorizedAccessException))) Then
                        ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server return error in uploading file : " & m_szUploadFileAborted & ". Reason : " & oEx.Message)
                        m_oFrmErrorLog.lvErrorLog.Items.Add(m_szUploadFileAborted)
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(oEx.Message)
                    Else
                        Debug.WriteLine(vbCrLf & oEx.Message)
                        Throw oEx
                    End If
                End Try
				' Example: with 3 entries, after the first the value is 100 * 1 / 3 = 33.3, stored
				' as 33.
				m_oFrmTransferProgress.ProgressBar1.Value = 100 * (p + 1) / arLstUploadFiles.Count
				m_szUploadFileAborted = ""
			Next
			m_szUploadFileAborted = ""
			m_oFrmTransferProgress.ProgressBar1.Value = 100
		Catch oThrdEx As System.Threading.ThreadAbortException
		Catch oEx As Exception
			' If the failure came on a directory entry or before the loop, m_szUploadFileAborted
			' is empty, so the row has an empty path.
			ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server return error in uploading file : " & m_szUploadFileAborted & ". Reason : " & oEx.Message)
			m_oFrmErrorLog.lvErrorLog.Items.Add(m_szUploadFileAborted)
			m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
			m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(oEx.Message)
		End Try

	End Sub

	'this procedure is called to create the remote directory for uploading files remotely
	Private Function createRemoteDir(ByVal szCreateRemoteDir As String) As Boolean
		Dim bParent As Boolean = False
		Dim bCreate As Boolean = False
		Dim szRemaining, szRemoteParMoveTo As String
		Dim szRemoteCustomParMoveTo As String
		Dim szRemoteNewFolderName As String
		Dim rtnNode As cRemoteTreeNode

		szRemaining = szCreateRemoteDir
		szRemoteParMoveTo = szCreateRemoteDir
		createRemoteDir = False
		' The profile root itself is treated as already present, ignoring case.
		If szCreateRemoteDir.ToLower = objProf.m_sRemoteFolder.ToLower Then
			Return True
		Else
			' Expects the target to start with the profile's remote folder followed by one "/".
			szRemaining = (szCreateRemoteDir.Substring(objProf.m_sRemoteFolder.Length + 1))
			szRemoteCustomParMoveTo = objProf.m_sRemoteFolder
			' Builds one level per pass. Root "/pub" and target "/pub/a/b" create "/pub/a" first
			' and then "/pub/a/b". The loop ends when the built path equals the target, ignoring
			' case.
			While Not szRemoteCustomParMoveTo.ToLower = szCreateRemoteDir.ToLower
				If szRemaining.IndexOf("/") = -1 Then
					szRemoteNewFolderName = szRemaining
				Else
					szRemoteNewFolderName = szRemaining.Substring(0, szRemaining.IndexOf("/"))
					szRemaining = szRemaining.Substring(szRemaining.IndexOf("/") + 1)
				End If
				Try
					' The counter rises for each attempt and falls again when an FTP error is
					' swallowed, so only successful creates stay counted.
					m_iProceed = m_iProceed + 1
					objFTP.CreateFTPDirectory(szRemoteCustomParMoveTo & "/" & szRemoteNewFolderName)
					' The listing is fetched into objDir right after the create, and its errors go
					' through the same handlers.
					objDir = objFTP.GetDirectoryListing(szRemoteCustomParMoveTo & "/" & szRemoteNewFolderName)
				Catch oThrdEx As System.Threading.ThreadAbortException
					Throw oThrdEx
				Catch oEx As FtpException
					' This number is rethrown as in actualUpload. Other FTP errors, such as for a
					' folder that already exists, let the walk go on to the next level.
					If (oEx.m_nNumber = -2147220367) Then
						createRemoteDir = False
						Throw oEx
					End If
					m_iProceed = m_iProceed - 1
				Catch oEx As Exception
					' Any other error returns False, and deeper levels are left uncreated.
					createRemoteDir = False
					Exit Function
				End Try
				szRemoteCustomParMoveTo = szRemoteCustomParMoveTo & "/" & szRemoteNewFolderName
			End While
			createRemoteDir = True
		End If
	End Function
	Private Sub startDataTransfer()
		'clear the error log file contents
		ModFnWriteStartStatmtToErrorLog(m_sProfileName, Operations.OPER_FILESPREVIEW)
		' DoEvents lets the busy cursor paint before the long work runs on this thread.
		Cursor = m_BusyCursor
		Application.DoEvents()
		Try
			' m_iProceed counts operations for this run and is reset before every phase.
			m_iProceed = 0

			' The phases run as local delete, remote delete, upload, then download.
			DeleteLocalFileForStartDataTransfer()

			DeleteRemoteFileforStartDataTransfer()

			'upload the files
			UploadFileForStartDataTransfer()

			'download the files
			DownloadFileForStartDataTransfer()

			m_oFrmTransferProgress.Close()
			'disable the re transfer button
			m_oFrmErrorLog.enableReTransferButton(False)
			'show the error log form
			If (m_oFrmErrorLog.lvErrorLog.Items.Count > 0) Then
				Cursor = m_NormalCursor
				Select Case modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_DATA_TRANSFER_ERRORS_DUCCUR, gfrm_main)
					Case MsgBoxResult.Yes
						m_oFrmErrorLog.ShowDialog(gfrm_main)
						m_oFrmErrorLog.lvErrorLog.Items.Clear()
				End Select
			End If
			ModFnWriteEndStatmtToErrorLog(m_sProfileName, Operations.OPER_FILESPREVIEW)
			'clear all check marks before refreshing
			clearAllMarks()
			Cursor = m_NormalCursor
			' Refresh the FM window
			Me.RefreshFileManager()
		Catch oThrdEx As System.Threading.ThreadAbortException
			' On abort, the time is logged along with m_szUploadFileAborted, which still names the
			' file in progress if the abort hit an upload.
			Cursor = m_NormalCursor
			'called when the datatransfer is aborted by the user
			ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Data transfer aborted by User at " & Now.ToString)
			modFnwriteAbortedFilesInfo(m_sProfileName, m_szUploadFileAborted, String.Empty) 'to check show aborted file message

            clearAllMarks()
			RefreshFileManager()

		Catch oEx As Exception
			Cursor = m_NormalCursor
			' Any other error clears local contents and opens the bug-report form with the
			' message, stack trace and source, and Errn set to -1.
			clearAllLocalContents()
			Dim oFrm As New frmSendError
			With oFrm
				.FormNameForBug = "cFMControls"
				.SubroutineNameForBug = "startDataTransfer"
				.ErrDescriptionForBug = oEx.Message
				.Errn = -1
				.ErrStacktrace = oEx.StackTrace
				.Errp = oEx.Source
			End With
			oFrm.ShowDialog()
		End Try
	End Sub

	'This sub clears all the Markings in the FtpServerControl
	Public Function clearAllMarks()

		' Local marks are cleared before remote marks. The function has no return statement, so it
		' returns Nothing.
		clearAllLocalMarks()

		clearAllRemoteMarks()

	End Function

End Class
End Namespace
