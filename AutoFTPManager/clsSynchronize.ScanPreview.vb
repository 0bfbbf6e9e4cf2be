Option Strict Off
Option Explicit On

Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class clsSynchronize
	
	'hashes for use in maintaining the previous dates(to prevent the changes in system date and time
	'to effect the creation of cache file and modificaiton time of uploaded and downloaded files
	'cretaes cache file in downnload if the file has not been changed , i.e, if the previously downloaded file has found and rule is used
	
	
	'********** Added for mutiprotocol implementation
	'Now wrapper has both the functionality of connection establishing
	'as well as synch
	'thus earlier connection establishment wrapper is no longer in use
	'***************
	Public Function ScanForSynchronization(ByRef objMainThread As clsSynchThreading)
		' Runs a synchronization preview for szProfile: connects with retries, sets the remote
		' time bias, scans, then hands the results to objMainThread. It returns 0 only on the I/O
		' error path and Nothing otherwise. iCounter is first the retry count and later the
		' profile's index in the progress tables.
		Dim iCounter As Integer
		
		gfrm_main.setActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
		'in case of scheduler no need to enable or disable stop button if not of main form
		If Not m_bFromScheduler Then modScheduler.g_oFrmMain.ChangeStopEnablityForTransfer()
		
		System.Diagnostics.Debug.WriteLine("At Synch wrapper")
		objFTP = New CSocksFTPEngine()
		objDir = New cFTPDirList()
		'Mark the start of log
		ModFnWriteErrorStatmtToErrorLog(szProfile, ControlChars.NewLine & "--------------------------------------------------------------------------------")
		ModFnWriteErrorStatmtToErrorLog(szProfile, "Start of log for Preview of " & "Automated Transfer".ToLower() & " operations" & " at " & Now.ToString & ControlChars.NewLine)
		
		m_oMainSynchThread = objMainThread
		
		Dim udtRecord As modProfile.udtProfileRec
		
		'store all the information of the profile in object
		udtRecord = modProfile.ProfileRead(szProfile)
		
		'FInd out which is upload action and which is download?
		m_iFileUploadAction = udtRecord.m_iRfnp
		m_iFileDownloadAction = udtRecord.m_iLfnp
		m_ilsize = udtRecord.m_ilsize
		m_irsize = udtRecord.m_irsize
		m_actionrule = udtRecord.m_actionrule
		m_iFolderUploadAction = udtRecord.m_iRfoldernp
		m_iFolderDownloadAction = udtRecord.m_iLfoldernp
		m_iReplaceUploadAction = udtRecord.m_iLfNewer
		m_iReplaceDownloadAction = udtRecord.m_iRfNewer
		m_bSafeTransfer = g_FTPSetting.bUseSafeTransfer
		
		' Fixed at 1, so the Select below always takes Case 1.
		m_iSynchronizationType = 1 ' This variable signified the type of the synchronization
		
		' Move folders based on files
		If m_iFileUploadAction = 1 Then
			m_iFolderUploadAction = 15
		ElseIf m_iFileUploadAction = 5 Then
			m_iFolderUploadAction = 13
		Else
			m_iFolderUploadAction = 0
		End If
		If m_iFileDownloadAction = 3 Then
			m_iFolderDownloadAction = 11
		ElseIf m_iFileDownloadAction = 7 Then
			m_iFolderDownloadAction = 9
		Else
			m_iFolderDownloadAction = 0
		End If
		
		If g_FTPSetting.bResumeUpload Or g_FTPSetting.bResumeDownload Then
			ModFngetPreviouslyAbortedFiles(szProfile, m_szPreviouslyUploadFileAborted, m_szPreviouslyDownloadFileAborted)
			' When only one direction resumes, this run's abort list for the other direction is
			' cleared.
			If Not g_FTPSetting.bResumeUpload Then
				m_szUploadFileAborted = ""
			End If
			If Not g_FTPSetting.bResumeDownload Then
				m_szDownloadFileAborted = ""
			End If
		Else
			m_szPreviouslyUploadFileAborted = "" 'contains the path + names of the previously uploaded aborted files
			m_szPreviouslyDownloadFileAborted = "" 'contains the path + names of the previouslt downloaded aborted files
		End If
		
		Try
			m_oMainSynchThread.addIPAddressToHash(szProfile, udtRecord.m_sHostName)
			
			'check whether local directory exists or not
			If Not Directory.Exists(udtRecord.m_sLocalFolder) Then 'if not exists throw the excepiton of file not found
				Dim oException As FtpException
				oException = New FtpException(FTPErrors.E_FILE_NOT_FOUND, "Local folder not found : " & udtRecord.m_sLocalFolder)
				Throw oException
			End If
			
			Dim oException2 As FtpException
			' With m_iLoginRetries zero or less, no connection attempt is made. Failures before
			' the last attempt are swallowed and retried; only the last attempt's exception
			' propagates.
			For iCounter = 0 To udtRecord.m_iLoginRetries - 1
				Try
					' Connection Establishment
					ConnectToFTPServer(udtRecord)
					' If the last attempt returns without an exception but is not connected, the
					' loop ends without throwing.
					If objFTP.IsConnected Then Exit For
				Catch oException2
					If iCounter = udtRecord.m_iLoginRetries - 1 Then
						Throw oException2
					End If
				End Try
			Next iCounter
			
			objFTP.FTPChangeDirectory(udtRecord.m_sRemoteFolder)
			'if the memberflag of change modificaiton date flag is on
			If udtRecord.m_bChangeModificationTimeAfterUpload Then
				' Type -1 sets the bias to zero, 1 detects it from the server, and 2 and 3 both
				' use m_iTimeZoneDifference. Any other value leaves the bias unchanged.
				If udtRecord.m_iTimeZonetype = -1 Then
					oTime.SetTimeBiasToZero(objFTP, 0)
				ElseIf udtRecord.m_iTimeZonetype = 1 Then
					Dim strReturn As String
					strReturn = oTime.getRemoteTimeBias(objFTP, objDir, modProfile.GetProfileDescForName(szProfile))
					' A non-Nothing return means detection failed. It is only logged, and the scan
					' still runs.
					If Not (strReturn Is Nothing) Then
						ModFnWriteErrorStatmtToErrorLog(szProfile, "Can not detect Remote Time Bias from server. You need to have a permission to read and create file on the remote server.")
					End If
				ElseIf udtRecord.m_iTimeZonetype = 2 Then
					oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, udtRecord.m_iTimeZoneDifference)
				ElseIf udtRecord.m_iTimeZonetype = 3 Then
					oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, udtRecord.m_iTimeZoneDifference)
				End If
			Else
				oTime.SetTimeBiasToZero(objFTP, 0) 'added temporarily for setting the bias to zero
			End If
			
			
		Catch threadabort As System.Threading.ThreadAbortException
			System.Diagnostics.Debug.WriteLine("Threading Exception caught at Connection Establishment in Synchronization")
			If objFTP.IsConnected Then DisconnectFTP(False)
			objMainThread.DataTransferError(szProfile, m_bFromScheduler, "")
			If m_bIsPreview Then
				ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " aborted by User at " & Now.ToString)
			Else
				ModFnWriteErrorStatmtToErrorLog(szProfile, "Automated Transfer" & " aborted by User at " & Now.ToString)
			End If
			gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
			Exit Function
		Catch ex As FtpException
			System.Diagnostics.Debug.WriteLine("Connection Exception caught at Connection Establishment in Synchronization")
			If objFTP.IsConnected Then DisconnectFTP(False)
			objMainThread.DataTransferError(szProfile, m_bFromScheduler, ex.Message)
			ModFnWriteErrorStatmtToErrorLog(szProfile, ex.Message)
			ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
			gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
			Exit Function
		End Try
		' Totals start at zero for this run. Together they become the progress length, e.g. 1000
		' download plus 500 upload bytes gives 1500.
		lTotalUpload = 0
		lTotalDownLoad = 0
		
		Try
			Select Case m_iSynchronizationType
				Case 0
					'for now the two functions have been merged.
					synchronizeWithNoCacheNoSubDirs()
					
				Case 1
					'for now the two functions have been merged.
					synchronizeWithNoCacheWithSubDirs()
			End Select
			
			System.Diagnostics.Debug.WriteLine("Completed Synch :" & szProfile)
			
			'Display Nag form if user is not a registered user
			If (gRegStatus <> ModuleMain.registration.Registered And m_bIsPreview = False) And False Then
				showNag()
			End If
			'************** Thread Management Segment ********************
			'Calls the confirmation of the data transferred.
			
			confirmDataTransfer()
			
			'after uploading called to decrement the thread count
			' Decrement the threadcount by 1.
			oThreadMutex.WaitOne()
			
			'added on 20 Jan 2004
			If Not m_bFromScheduler Then
				'reseting the progress bar in case of main form
				iCounter = frmMain.getIndexOfProfile(szProfile)
				' -1 means the profile is not in the list, so there is no progress entry to reset.
				If iCounter <> -1 Then
					frmMain.arUdtSynch(iCounter).lTotalDone = 0
					frmMain.arUdtSynch(iCounter).lTotalLength = lTotalDownLoad + lTotalUpload
					' The bar and label are touched only when the label exists.
					If Not frmMain.arUdtSynch(iCounter).lblTextProgress Is Nothing Then
						frmMain.arUdtSynch(iCounter).picProgress.Width = 0
						frmMain.arUdtSynch(iCounter).lblTextProgress.Text = "0%"
					End If
				End If
			Else
				' Scheduler runs keep their progress in oThreading rather than in frmMain.
				iCounter = oThreading.GetIndexOfProfile(szProfile)
				If iCounter <> -1 Then
					oThreading.oThreadInfos(iCounter).m_lTotDone = 0
					oThreading.oThreadInfos(iCounter).m_lTotBytes = lTotalDownLoad + lTotalUpload
				End If
			End If
			
			' A Mutex is owned by the thread that waited on it, so this release must run on the
			' same thread as the WaitOne above.
			oThreadMutex.ReleaseMutex()
			'************ End of Thread Management Segment ***************
			objMainThread.threadExit(szProfile, m_bFromScheduler)
			' The scan results are handed over here, before the connection is closed.
			objMainThread.ScanningCompleted(szProfile, m_hashDownloadDates, lTotalDownLoad, lTotalUpload, arLstReplaceUpload, arLstReplaceDownload, m_arrDeleteLocal, m_arrDeleteRemote)
			
			DisconnectFTP(False) 'Disconnect the FTP Server
			objMainThread.DataTransferError(szProfile, m_bFromScheduler, "Preview of " & "Automated Transfer".ToLower() & " completed")
			ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " operations completed at " & Now.ToString)
			'Mark the end of the log
			ModFnWriteErrorStatmtToErrorLog(szProfile, "--------------------------------------------------------------------------------")
			gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
			
			'in case the reuest has come form the scheduler than can not do if otherwise
			modScheduler.g_oFrmMain.ChangeStopEnablityForTransfer()
			
		Catch threadstop As System.Threading.ThreadAbortException
			' The lists of aborted files are written for this profile before the abort is logged.
			stopSynch(False)
			modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
			If m_bIsPreview Then
				ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " aborted by User at " & Now.ToString)
			Else
				ModFnWriteErrorStatmtToErrorLog(szProfile, "Automated Transfer" & " aborted by User at " & Now.ToString)
			End If
			gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
			
		Catch ex As FtpException
			stopSynch(False)
			modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
			objMainThread.DataTransferError(szProfile, m_bFromScheduler, ex.Message)
			ModFnWriteErrorStatmtToErrorLog(szProfile, ex.Message)
			'Mark the end of the log
			ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
			gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
		Catch exunauth As System.UnauthorizedAccessException
			stopSynch(False)
			objMainThread.DataTransferError(szProfile, m_bFromScheduler, exunauth.Message)
			'Mark the end of the log
			ModFnWriteErrorStatmtToErrorLog(szProfile, exunauth.Message)
			ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
			gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
		Catch ex As System.Exception
			' On an I/O error the aborted-file lists are not written, and no error report form is
			' shown.
			If IsGenIOException(ex) Then
				stopSynch(False)
				objMainThread.DataTransferError(szProfile, m_bFromScheduler, ex.Message)
				ModFnWriteErrorStatmtToErrorLog(szProfile, ex.Message)
				ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
				gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
				Return 0
			Else
				gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfile))
				stopSynch(False)
				modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
				' The error report form is shown for every exception except a thread abort.
				If Not ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
					Dim frm As frmSendError
					frm = New frmSendError
					With frm
						.FormNameForBug = "clsSynchronize"
						.SubroutineNameForBug = "Synch.wrapper"
						.ErrDescriptionForBug = ex.Message
						.Errn = -1
						.ErrStacktrace = ex.StackTrace
						.Errp = ex.Source
					End With
					' ShowDialog blocks this worker thread until the user closes the form, so the
					' transfer error below is reported only after that.
					frm.ShowDialog()
				End If
				System.Diagnostics.Debug.WriteLine("At Wrapper : " & ex.Message)
				objMainThread.DataTransferError(szProfile, m_bFromScheduler, "")
			End If
		End Try
		
	End Function
	
End Class
End Namespace
