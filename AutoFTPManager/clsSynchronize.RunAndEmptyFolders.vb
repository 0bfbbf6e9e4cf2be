' Runs one synchronization pass for a profile. StartActualSynchronization loads the profile's
' totals and file and folder lists from the calling thread object and reads the profile settings.
' It then connects with retries, sets the time bias, and resets the shared progress totals under a
' mutex. Next it dispatches upload, download, replace and delete steps by numeric action codes,
' and last removes folders left empty. AddToLocalDeleteList and AddToRemoteDeleteList turn queued
' file paths into parent folders in m_arrDeleteLocal and m_arrDeleteRemote, which
' DeleteLocalEmptyFolder and DeleteRemoteEmptyFolder consume after every transfer step. Each
' handled failure reports through the calling thread object, writes the log and resets the profile
' icon.
Option Strict Off
Option Explicit On

Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class clsSynchronize

    'Directory variables

    'Synchronization type

    ' File Total details for Transfer % indicator

    'Mutex


    'Action related to find difference

    'list of processed folder to prevent duplicate processing

#Region "Synchronize Common functions"
    '================================================================
    ' Name          : StartActualSynchronization
    ' Inputs        : objMainThread - Object of calling parent
    ' Outputs       : 
    ' Returns       : 
    ' Description   : Function used for starting synchronization
    '================================================================
    Public Function StartActualSynchronization(ByRef objMainThread As clsSynchThreading)

        ' Marks the profile active; each handled exit from the Try blocks below turns it back with
        ' setInActiveProfileIcon.
        gfrm_main.setActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))

        '==============================================================================================
        'changing enable/disable event of Stop button for transfer
        If Not m_bFromScheduler Then
            ' Only interactive runs change the Stop button; scheduled runs leave it alone.
            g_oFrmMain.ChangeStopEnablityForTransfer()
        End If
        '==============================================================================================

        System.Diagnostics.Debug.WriteLine("At Synch wrapper")
        ' A new engine and listing object are created for every run; DisconnectFTP and
        ' DeleteRemoteEmptyFolder later work through objFTP.
        objFTP = New CSocksFTPEngine
        objDir = New cFTPDirList

        modUtilFuns.ModFnWriteStartStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

        ' Stored in a field; every per-profile list and total read next comes from this object.
        m_oMainSynchThread = objMainThread


        ' Reset before being reloaded from the thread object; their sum later becomes the progress
        ' total.
        lTotalDownLoad = 0
        lTotalUpload = 0

        ' Replace lists and folder-delete lists are prepared by the thread object; the
        ' empty-folder steps at the end iterate m_arrDeleteLocal and m_arrDeleteRemote, so those
        ' lists need to exist when reached.
        m_hashDownloadDates = m_oMainSynchThread.GetHashofDownloadFile(szProfile)
        lTotalDownLoad = m_oMainSynchThread.GetTotalDownload(szProfile)
        lTotalUpload = m_oMainSynchThread.GetTotalUpload(szProfile)

        arLstReplaceUpload = m_oMainSynchThread.GetReplaceUploadArray(szProfile)
        arLstReplaceDownload = m_oMainSynchThread.GetReplaceDownloadArray(szProfile)
        m_arrDeleteLocal = m_oMainSynchThread.GetDeleteFolderListForLocal(szProfile)
        m_arrDeleteRemote = m_oMainSynchThread.GetDeleteFolderListForRemote(szProfile)

        Dim udtProfile As udtProfileRec = ProfileRead(szProfile)

        ' The upload action is read from m_iRfnp and the download action from m_iLfnp; keep this
        ' pairing when touching profile fields.
        m_iFileUploadAction = udtProfile.m_iRfnp
        m_iFileDownloadAction = udtProfile.m_iLfnp

        ' Size-based codes, used by the replace steps instead of the newer-file codes only when
        ' m_actionrule is 1.
        m_ilsize = udtProfile.m_ilsize
        m_irsize = udtProfile.m_irsize
        m_actionrule = udtProfile.m_actionrule

        ' These profile values are overwritten just below by the mapping from the file actions.
        m_iFolderUploadAction = udtProfile.m_iRfoldernp
        m_iFolderDownloadAction = udtProfile.m_iLfoldernp

        m_iReplaceUploadAction = udtProfile.m_iLfNewer
        m_iReplaceDownloadAction = udtProfile.m_iRfNewer

        m_bSafeTransfer = g_FTPSetting.bUseSafeTransfer

        m_iSynchronizationType = 1

        'for folder action and file action consistency
        If m_iFileUploadAction = 1 Then
            m_iFolderUploadAction = 15

        ElseIf m_iFileUploadAction = 5 Then
            m_iFolderUploadAction = 13
        Else
            m_iFolderUploadAction = 0
        End If

        ' Same mapping for downloads: 3 gives 11, 7 gives 9, anything else 0.
        If m_iFileDownloadAction = 3 Then
            m_iFolderDownloadAction = 11

        ElseIf m_iFileDownloadAction = 7 Then
            m_iFolderDownloadAction = 9
        Else
            m_iFolderDownloadAction = 0
        End If

        ' Resume Support
        If g_FTPSetting.bResumeUpload Or g_FTPSetting.bResumeDownload Then
            modSynchAborted.modFngetPreviouslyAbortedFiles(szProfile, m_szPreviouslyUploadFileAborted, m_szPreviouslyDownloadFileAborted)
            If g_FTPSetting.bResumeUpload = False Then
                m_szPreviouslyUploadFileAborted = ""
            End If
            If g_FTPSetting.bResumeDownload = False Then
                m_szPreviouslyDownloadFileAborted = ""
            End If
        Else
            m_szPreviouslyUploadFileAborted = ""
            m_szPreviouslyDownloadFileAborted = ""
        End If

        Try
            ' Registers the profile's host name with the thread object before any connection
            ' attempt.
            m_oMainSynchThread.addIPAddressToHash(szProfile, udtProfile.m_sHostName)
            ' For Local Folder existence. - Check for every transfer
            If System.IO.Directory.Exists(udtProfile.m_sLocalFolder) = False Then
                Throw New FtpException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "Local folder not found : " & udtProfile.m_sLocalFolder)
            End If

            ' Connect to Net
            For nRetriesPerformed As Integer = 0 To udtProfile.m_iLoginRetries - 1
                Try
                    ConnectToFTPServer(udtProfile)
                    If objFTP.IsConnected = True Then
                        Exit For
                    End If
                Catch cExp As FtpException
                    If nRetriesPerformed = udtProfile.m_iLoginRetries - 1 Then
                        Throw cExp
                    End If
                End Try
            Next

            ' The remote root becomes the working directory for the transfer steps.
            objFTP.FTPChangeDirectory(udtProfile.m_sRemoteFolder)

            ' With modification-time change off, or type -1, the bias is zero; type 1 asks the
            ' server and only logs a failure, leaving the run going; types 2 and 3 use the user's
            ' value; any other type leaves the bias as it was.
            If udtProfile.m_bChangeModificationTimeAfterUpload Then
                If udtProfile.m_iTimeZonetype = -1 Then
                    oTime.SetTimeBiasToZero(objFTP, 0)
                ElseIf udtProfile.m_iTimeZonetype = 1 Then
                    Dim szError As String = oTime.getRemoteTimeBias(objFTP, objDir, GetProfileDescForName(szProfile))
                    If Not szError Is Nothing Then
                        modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, "Can not detect Remote Time Bias from server. You need to have a permission to read and create file on the remote server.")
                    End If
                ElseIf udtProfile.m_iTimeZonetype = 2 Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, udtProfile.m_iTimeZoneDifference)
                ElseIf udtProfile.m_iTimeZonetype = 3 Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, udtProfile.m_iTimeZoneDifference)
                End If
            Else
                oTime.SetTimeBiasToZero(objFTP, 0)
            End If

        Catch ThreadExp As System.Threading.ThreadAbortException 'thread gets killed when stop button is pressed

            System.Diagnostics.Debug.WriteLine("Threading Exception caught at Connection Establishment in Synchronization")
            If objFTP.IsConnected Then DisconnectFTP(False)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, "")

            If m_bIsPreview Then
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " aborted by User at " & Now.ToString)
            Else
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, "Automated Transfer" & " aborted by User at " & Now.ToString)
            End If

            gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))

            Exit Function

        Catch FtpExp As FtpException

            System.Diagnostics.Debug.WriteLine("Connection Exception caught at Connection Establishment in Synchronization")
            DisconnectFTP(True)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, FtpExp.Message)
            modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, FtpExp.Message)
            modUtilFuns.ModFnWriteEndStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

            gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
            Exit Function
        End Try
        Try
            ' The mutex guards the shared progress records: interactive runs reset their
            ' frmMain.arUdtSynch entry, scheduled runs their oThreadInfos entry, and an index of
            ' -1 leaves nothing reset. E.g. totals of 4000 down and 1000 up give a total of 5000
            ' with 0 done.
            oThreadMutex.WaitOne()
            If m_bFromScheduler = False Then
                Dim indx As Integer = frmMain.getIndexOfProfile(szProfile)
                If indx <> -1 Then
                    frmMain.arUdtSynch(indx).lTotalDone = 0
                    frmMain.arUdtSynch(indx).lTotalLength = lTotalDownLoad + lTotalUpload

                    ' The bar and label are reset only when the label exists.
                    If Not (frmMain.arUdtSynch(indx).lblTextProgress Is Nothing) Then
                        frmMain.arUdtSynch(indx).picProgress.Width = 0
                        frmMain.arUdtSynch(indx).lblTextProgress.Text = "0%"
                    End If
                End If
            Else
                Dim indx As Integer = modThreading.oThreading.GetIndexOfProfile(szProfile)
                If indx <> -1 Then
                    modThreading.oThreading.oThreadInfos(indx).m_lTotDone = 0
                    modThreading.oThreading.oThreadInfos(indx).m_lTotBytes = lTotalDownLoad + lTotalUpload
                End If
            End If
            oThreadMutex.ReleaseMutex()
            ' Called once totals are reset and before any transfer step.
            objMainThread.threadExit(szProfile, m_bFromScheduler)

            'without delete action event for file
            Try
                If m_iFileUploadAction = 2 Or m_iFileUploadAction = 1 Or _
                    m_iFileUploadAction = 18 Then
                    actualUpload()
                ElseIf m_iFileUploadAction = 6 Or m_iFileUploadAction = 5 Then 'Move
                    actualUpload()
                    actualLocalDelete()
                End If

                If m_iFileDownloadAction = 4 Or m_iFileDownloadAction = 3 Or _
                    m_iFileDownloadAction = 17 Then
                    actualDownLoad()
                ElseIf m_iFileDownloadAction = 8 Or m_iFileDownloadAction = 7 Then 'For Move
                    actualDownLoad()
                    actualRemoteDelete()
                End If

                ' Every folder code reachable after the mapping above (15, 13, 11, 9 or 0) leads
                ' to no work here.
                If m_iFolderUploadAction = 16 Or m_iFolderUploadAction = 15 Then
                    'Do Nothing
                ElseIf m_iFolderUploadAction = 14 Or m_iFolderUploadAction = 13 Then
                    'Do Nothing
                End If

                If m_iFolderDownloadAction = 12 Or m_iFolderDownloadAction = 11 Then
                    'Do Nothing
                ElseIf m_iFolderDownloadAction = 10 Or m_iFolderDownloadAction = 9 Then
                    'Do Nothing
                End If

                ' m_actionrule picks the code pair for replacing: 1 uses the size codes, 0 the
                ' newer-file codes, any other value skips replacing. In both pairs, codes 5 or 6
                ' and 7 or 8 only delete, with no transfer.
                If m_actionrule = 1 Then
                    If m_ilsize = 2 Or m_ilsize = 1 Or _
                        m_ilsize = 18 Then
                        actualReplaceUpload()
                    ElseIf m_ilsize = 6 Or m_ilsize = 5 Then
                        actualReplaceLocalDelete()
                    End If

                    If m_irsize = 4 Or m_irsize = 3 Or _
                            m_irsize = 17 Then
                        actualReplaceDownLoad()
                    ElseIf m_irsize = 8 Or m_irsize = 7 Then
                        actualReplaceRemoteDelete()
                    End If
                End If

                If m_actionrule = 0 Then
                    'without delete action event for file
                    If m_iReplaceUploadAction = 2 Or m_iReplaceUploadAction = 1 Or _
                        m_iReplaceUploadAction = 18 Then
                        actualReplaceUpload()
                    ElseIf m_iReplaceUploadAction = 6 Or m_iReplaceUploadAction = 5 Then
                        actualReplaceLocalDelete()
                    End If

                    If m_iReplaceDownloadAction = 4 Or m_iReplaceDownloadAction = 3 Or _
                    m_iReplaceDownloadAction = 17 Then
                        actualReplaceDownLoad()
                    ElseIf m_iReplaceDownloadAction = 8 Or m_iReplaceDownloadAction = 7 Then 'For Move
                        actualReplaceRemoteDelete()
                    End If
                End If


                ' Runs after all transfers so folders emptied by moves and deletes can be removed,
                ' local side first.
                DeleteLocalEmptyFolder()
                DeleteRemoteEmptyFolder()

            Catch ftp_act As FtpException
                stopSynch(False)
                modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
                objMainThread.DataTransferError(szProfile, m_bFromScheduler, ftp_act.Message)
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, ftp_act.Message)
                modUtilFuns.ModFnWriteEndStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

                gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
                Exit Function
            End Try

            ' Aborted-file records are cleared only after a full success, so any failed run keeps
            ' them for resuming.
            modSynchAborted.modFndeleteAbortedFilesInfo(szProfile)

            ' True only on this success path; every failure path passes False.
            stopSynch(True)

            objMainThread.DataTransferComplete(szProfile, m_bFromScheduler)
            'Sends message to calling object for disabling Stop button
            objMainThread.DisableStopButton(szProfile)

            modUtilFuns.ModFnWriteEndStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

            gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
        Catch ThreadExp As System.Threading.ThreadAbortException 'thread gets killed when stop button is pressed
            stopSynch(False)
            modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)

            If m_bIsPreview Then
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview Synchronization aborted by User at " & Now.ToString)
            Else
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, "Synchronization aborted by User at " & Now.ToString)
            End If

            gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))

            Exit Function
        Catch ftp_act As FtpException
            stopSynch(False)
            modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, ftp_act.Message)
            modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, ftp_act.Message)
            modUtilFuns.ModFnWriteEndStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

            gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
            Exit Function
        Catch execptn_InvalidAccess As System.UnauthorizedAccessException
            stopSynch(False)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, execptn_InvalidAccess.Message)
            modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, execptn_InvalidAccess.Message)
            modUtilFuns.ModFnWriteEndStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

            gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
            Exit Function
        Catch ex As Exception
            ' IsGenIOException splits the rest: general IO errors end like the access error, while
            ' others save aborted names, show the send-error dialog (unless the exception is a
            ' thread abort) and report with an empty message.
            Dim blnResult As Boolean
            blnResult = modExceptionHandling.IsGenIOException(ex)

            If blnResult = True Then
                stopSynch(False)
                objMainThread.DataTransferError(szProfile, m_bFromScheduler, ex.Message)
                modUtilFuns.ModFnWriteErrorStatmtToErrorLog(szProfile, ex.Message)
                modUtilFuns.ModFnWriteEndStatmtToErrorLog(szProfile, modFTPDecl.Operations.OPER_SYN)

                gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
                ' The function has no declared return type, so it returns an Object: 0 on this
                ' path and Nothing on every other exit.
                Return 0
            Else
                gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.GetProfileDescForName(szProfile))
            End If
            stopSynch(False)
            modSynchAborted.modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
            If Not ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Dim frmError As New frmSendError
                With frmError
                    .FormNameForBug = "clsSynchronize"
                    .SubroutineNameForBug = "Synch.wrapper"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmError.ShowDialog()

            End If
            System.Diagnostics.Debug.WriteLine("At Wrapper : " & ex.Message)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, "")
        End Try

    End Function
#End Region

    '================================================================
    ' Name          : DisconnectFTP
    ' Inputs        : 
    ' Outputs       : 
    ' Returns       : 
    ' Description   : Function for disconnecting FTP
    '================================================================
    Private Function DisconnectFTP(Optional ByVal bDisconnect As Boolean = False)
        ' File readers are closed first so no handles stay open; then False aborts the session
        ' (the Stop path) and True sends a disconnect. Errors from either call are swallowed, and
        ' False is the default.
        If Not objUploadFileReader Is Nothing Then
            objUploadFileReader.Close()
        End If

        If Not objDownloadFileReader Is Nothing Then
            objDownloadFileReader.Close()
        End If

        If Not objFTP Is Nothing Then
            If bDisconnect = False Then
                Try
                    objFTP.Abort()
                Catch ex As Exception
                    'Do nothing
                End Try
            Else
                Try
                    objFTP.FTPDisconnect()
                Catch ex As Exception
                    'Do nothing
                End Try
            End If
        End If
    End Function

    '================================================================
    ' Name          : AddToLocalDeleteList
    ' Inputs        : 
    ' Outputs       : 
    ' Returns       : 
    ' Description   : Function for Adding Folder to local delete list
    '================================================================
    Private Function AddToLocalDeleteList(ByVal arLstQUF As ArrayList)
        Try

            Dim strSubFolderName As String

            ' Created on demand, since the list taken from the thread object may be Nothing.
            If m_arrDeleteLocal Is Nothing Then
                m_arrDeleteLocal = New ArrayList
            End If

            Dim nCounter As Integer

            ' Walks the queue from the end. Slashes become backslashes, the text through the local
            ' root is cut off along with a leading backslash, and only the parent folder is kept.
            ' E.g. root "C:\Data" and "C:\Data\a\b\f.txt" give "a\b\f.txt" and add "a\b".
            ' "C:\Data\f.txt" gives "f.txt", which has no backslash, so nothing is added.
            For nCounter = arLstQUF.Count - 1 To 0 Step -1
                ' The queue holds local paths with "\" (the host's "/" too), so both sides are
                ' compared in that form.
                strSubFolderName = CType(arLstQUF(nCounter), String).Replace("/", "\")
                If strSubFolderName.IndexOf(m_szLocalRootFolder.Replace("/", "\")) >= 0 Then
                    ' Cutting by m_szLocalRootFolder.Length still matches the replaced root,
                    ' because swapping "/" for "\" keeps the length.
                    strSubFolderName = strSubFolderName.Substring(strSubFolderName.IndexOf(m_szLocalRootFolder.Replace("/", "\")) + m_szLocalRootFolder.Length)
                    If strSubFolderName.StartsWith("\") Then
                        strSubFolderName = strSubFolderName.Substring(strSubFolderName.IndexOf("\") + 1)
                    End If
                End If
                If strSubFolderName.IndexOf("\") >= 0 Then
                    m_arrDeleteLocal.Add(strSubFolderName.Substring(0, strSubFolderName.LastIndexOf("\")))
                End If
            Next
            ' Sort then Reverse gives descending order, so a child such as "a\b" comes before its
            ' prefix parent "a" and is emptied first.
            m_arrDeleteLocal.Sort()
            m_arrDeleteLocal.Reverse()
        Catch ThreadExp As System.Threading.ThreadAbortException 'thread gets killed when stop button is pressed
            ' Stop is rethrown to the caller; other errors only show the send-error dialog and
            ' leave the list partly filled.
            Throw ThreadExp
        Catch execp As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "clsSynchronize"
                .SubroutineNameForBug = "AddToLocalDeleteList"
                .ErrDescriptionForBug = execp.Message
                .Errn = -1
                .ErrStacktrace = execp.StackTrace
                .Errp = execp.Source
            End With
            frmError.ShowDialog()
            frmError = Nothing
        End Try

    End Function

    '================================================================
    ' Name          : AddToRemoteDeleteList
    ' Inputs        : 
    ' Outputs       : 
    ' Returns       : 
    ' Description   : Function for Adding Folder to Remote delete list
    '================================================================
    Private Function AddToRemoteDeleteList(ByVal arLstQDF As ArrayList)
        Try
            Dim szSubFolderName As String
            If m_arrDeleteRemote Is Nothing Then
                m_arrDeleteRemote = New ArrayList
            End If
            Dim nCounter As Integer

            ' Same steps as the local list but with "/" and no slash conversion; the root is
            ' matched at its first occurrence anywhere in the path. E.g. root "/pub" and
            ' "/pub/x/y/f.dat" give "x/y/f.dat" and add "x/y".
            For nCounter = arLstQDF.Count - 1 To 0 Step -1
                szSubFolderName = CType(arLstQDF(nCounter), String)
                If szSubFolderName.IndexOf(m_szRemoteRootFolder) >= 0 Then
                    szSubFolderName = szSubFolderName.Substring(szSubFolderName.IndexOf(m_szRemoteRootFolder) + m_szRemoteRootFolder.Length)
                    If szSubFolderName.StartsWith("/") Then
                        szSubFolderName = szSubFolderName.Substring(szSubFolderName.IndexOf("/") + 1)
                    End If
                End If
                If szSubFolderName.IndexOf("/") >= 0 Then
                    m_arrDeleteRemote.Add(szSubFolderName.Substring(0, szSubFolderName.LastIndexOf("/")))
                End If
            Next
            ' Descending order again puts deeper remote folders ahead of their parents.
            m_arrDeleteRemote.Sort()
            m_arrDeleteRemote.Reverse()
        Catch ThreadExp As System.Threading.ThreadAbortException 'thread gets killed when stop button is pressed
            Throw ThreadExp
        Catch execp As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "clsSynchronize"
                .SubroutineNameForBug = "AddToRemoteDeleteList"
                .ErrDescriptionForBug = execp.Message
                .Errn = -1
                .ErrStacktrace = execp.StackTrace
                .Errp = execp.Source
            End With
            frmError.ShowDialog()
            frmError = Nothing
        End Try

    End Function


#Region "post synchronization - delete empty folder"
    '================================================================
    ' Name          : DeleteLocalEmptyFolder
    ' Inputs        : 
    ' Outputs       : 
    ' Returns       : 
    ' Description   : Function for deleting empty folder
    '================================================================
    Private Function DeleteLocalEmptyFolder()
        Try
            ' Starts a fresh processed list; entries are joined to the local root and doubled
            ' backslashes collapsed. E.g. root "C:\Data\" and "a" give "C:\Data\\a", then
            ' "C:\Data\a".
            szLocalProcessedFolder = New ArrayList
            Dim iterator As Integer

            For iterator = 0 To m_arrDeleteLocal.Count - 1
                Try
                    Dim szFolder As String = CType(m_arrDeleteLocal(iterator), String)
                    ' Nothing entries are skipped rather than joined to the root.
                    If szFolder Is Nothing Then
                        Continue For
                    End If

                    szFolder = m_szLocalRootFolder & "\" & szFolder
                    szFolder = szFolder.Replace("\\", "\")

                    If szLocalProcessedFolder.Contains(szFolder) = False Then

                        Dim objFolder As New System.IO.DirectoryInfo(szFolder)
                        ' A folder is deleted only when it has no subfolders and no files;
                        ' RecursiveDeleteLocal is then given the deleted path.
                        If objFolder.GetDirectories("*").Length = 0 And objFolder.GetFiles("*").Length = 0 Then
                            System.IO.Directory.Delete(szFolder)
                            szLocalProcessedFolder.Add(szFolder)
                            RecursiveDeleteLocal(szFolder)
                        End If

                    End If
                Catch ex As Exception
                    'ignore the exception due to missing directory handling
                End Try
            Next
        Catch execp As Exception
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "clsSynchronize"
                .SubroutineNameForBug = "DeleteLocalEmptyFolder"
                .ErrDescriptionForBug = execp.Message
                .Errn = -1
                .ErrStacktrace = execp.StackTrace
                .Errp = execp.Source
            End With
            frmError.ShowDialog()
        End Try
    End Function

    '================================================================
    ' Name          : DeleteRemoteEmptyFolder
    ' Inputs        : 
    ' Outputs       : 
    ' Returns       : 
    ' Description   : Function for deleting Remote empty folder
    '================================================================
    Private Function DeleteRemoteEmptyFolder()

        Dim arLstRemoteEmptyDir As New ArrayList

        ' Holds both removed folders and failed removals, so each remote folder is tried at most
        ' once per call.
        szProcessedFolder = New ArrayList

        For iterator As Integer = 0 To m_arrDeleteRemote.Count - 1
            Try
                Dim szFolder As String = CType(m_arrDeleteRemote(iterator), String)
                If szFolder Is Nothing Then
                    Continue For
                End If
                ' The entry is joined to the remote root and doubled slashes collapsed, e.g.
                ' "/pub/" and "x" give "/pub/x".
                szFolder = m_szRemoteRootFolder & "/" & szFolder
                szFolder = szFolder.Replace("//", "/")

                If szProcessedFolder.Contains(szFolder) = True Then
                    Continue For
                End If

                ' Reconnects with a freshly read profile if the session dropped during earlier
                ' steps.
                If objFTP.IsConnected() = False Then
                    Dim pRec As udtProfileRec = ProfileRead(szProfile)
                    ConnectToFTPServer(pRec)
                End If
                ' The folder counts as empty when the listing has no entries, or two entries that
                ' are both "." or ".." directories; those two are read at Item(1) and Item(2),
                ' with Item(0) required to be Nothing.
                objFTP.FTPChangeDirectory(szFolder)
                objDir = objFTP.GetDirectoryListing("")
                If objDir.Count() = 0 Or objDir.Count() = 2 Then
                    If objDir.Count() = 2 Then
                        If objDir.Item(0) Is Nothing Then
                            If ((objDir.Item(1).m_bDirectory And (objDir.Item(1).m_sFileName = "." Or objDir.Item(1).m_sFileName = ".."))) And (objDir.Item(2).m_bDirectory And (objDir.Item(2).m_sFileName = "." Or objDir.Item(2).m_sFileName = "..")) Then
                                Try
                                    ' Marked before removing, so a rejected removal still counts
                                    ' as processed and is not retried.
                                    szProcessedFolder.Add(szFolder)
                                    objFTP.RemoveFTPDirectory(szFolder)
                                    RecursiveDeleteRemote(szFolder)
                                Catch ex As FtpException
                                    szProcessedFolder.Add(szFolder)
                                End Try
                            End If
                        End If
                    ElseIf objDir.Count() = 0 Then
                        Try
                            szProcessedFolder.Add(szFolder)
                            objFTP.RemoveFTPDirectory(szFolder)
                            RecursiveDeleteRemote(szFolder)
                        Catch ex As FtpException
                            szProcessedFolder.Add(szFolder)
                        End Try

                    End If
                End If
            Catch frp As FtpException
                Throw frp
            Catch ThreadExp As System.Threading.ThreadAbortException 'thread gets killed when stop button is pressed
                Throw ThreadExp
            Catch execp As Exception
                Dim frmError As New frmSendError
                With frmError
                    .FormNameForBug = "clsSynchronize"
                    .SubroutineNameForBug = "DeleteRemoteEmptyFolder"
                    .ErrDescriptionForBug = execp.Message
                    .Errn = -1
                    .ErrStacktrace = execp.StackTrace
                    .Errp = execp.Source
                End With
                frmError.ShowDialog()
            End Try
        Next
    End Function
#End Region
End Class
End Namespace
