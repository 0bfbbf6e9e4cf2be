' Runs one profile's synchronization from connecting to final cleanup, and recreates listed remote
' subfolders on the local side. SynchronizationWrapper reads the profile into class fields and
' connects through ConnectToFTPServer, retrying as the profile allows. It then sets the server
' time bias, builds the transfer lists and calls the upload, download, delete and replace steps
' that those fields select. State passes between members through class fields: objFTP,
' m_oMainSynchThread, the action codes and the aborted-file names are set by
' SynchronizationWrapper before the steps that read them. DownloadDirectories maps each remote
' folder from a saved list into the local root, and uses IsInsideLocalRoot to skip any path that
' resolves outside it.
Imports AutoFTPManager.modFTPDecl
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Namespace AutoFTPManager
Partial Public Class clsSynchronize


    ''' <summary>
    ''' Reads this profile's folder list file and creates each listed remote folder under
    ''' m_szLocalRootFolder. The file name is the startup folder's SynchFile directory, then
    ''' szProfile with every slash and backslash removed, then DD, so profile a/b reads abDD. The
    ''' first two lines are skipped, and each later line is a remote path that starts with
    ''' m_szRemoteRootFolder.
    ''' </summary>
    Private Function DownloadDirectories()
        Dim oSR As System.IO.StreamReader
        Dim szLineRead As String
        Try
            ' A missing list file is turned into an FtpException coded E_FILE_NOT_FOUND; any other
            ' failure to open it is rethrown as is.
            oSR = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\SynchFile\" & szProfile.Replace("\", "").Replace("/", "") & "DD")
        Catch e As Exception
            If e.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
                Throw New FtpException(modFTPDecl.FTPErrors.E_FILE_NOT_FOUND, "One or more temporary file required is missing")
            Else
                Throw
            End If
        End Try

        Try
            szLineRead = oSR.ReadLine()
            szLineRead = oSR.ReadLine()
            ' The loop ends only when ReadLine returns Nothing at end of file, which closes the
            ' reader and returns, or when a folder cannot be created, which reports, closes and
            ' returns without creating the remaining folders.
            While True
                szLineRead = oSR.ReadLine()
                If szLineRead Is Nothing Then
                    'must be eof
                    oSR.Close()
                    Exit Function
                End If
                ' Strips the remote root and the slash after it, then prefixes the local root.
                ' With remote root /site and local root C:\L, the line /site/img/a gives img/a and
                ' then C:\L\img/a, which the next step turns into C:\L\img\a. When the remote root
                ' is just /, only that one character is stripped, so /img gives C:\L\img.
                If m_szRemoteRootFolder <> "/" Then
                    szLineRead = m_szLocalRootFolder & "\" & szLineRead.Substring(Len(m_szRemoteRootFolder) + 1)
                Else
                    szLineRead = m_szLocalRootFolder & "\" & szLineRead.Substring(Len(m_szRemoteRootFolder))
                End If
                szLineRead = szLineRead.Replace("/", "\")
                ' A line that resolves outside the local root, for example through .. segments, is
                ' skipped without being created or reported.
                If Not IsInsideLocalRoot(szLineRead) Then
                    Continue While
                End If
                ' A False result from createLocalDir is reported through m_oMainSynchThread with
                ' the local path and ends the walk.
                If Not createLocalDir(szLineRead) Then
                    m_oMainSynchThread.errorInFileDownload(szProfile, szLineRead, "Unable to create one of sub folders")
                    oSR.Close()
                    Exit Function
                End If
                szLineRead = m_szRemoteRootFolder & "/" & szLineRead.Substring(Len(m_szLocalRootFolder) + 1)
                szLineRead = szLineRead.Replace("\", "/")
                szLineRead = szLineRead.Replace("//", "/")
            End While
        Catch e As Exception
            ' Any failure other than a thread abort is reported for szLineRead, in whatever form
            ' the failing step had left it, and shown in the error dialog; ShowDialog blocks this
            ' thread until the dialog is closed. A thread abort only closes the reader.
            If Not e.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                m_oMainSynchThread.errorInFileDownload(szProfile, szLineRead, "Unable to create one of sub folders")
                Dim frmSendExcepToServer As New frmSendError
                With frmSendExcepToServer
                    .FormNameForBug = "clsSynchronize"
                    .SubroutineNameForBug = "downloadDirectories"
                    .ErrDescriptionForBug = e.Message
                    .Errn = -1
                    .ErrStacktrace = e.StackTrace
                    .Errp = e.Source
                End With
                frmSendExcepToServer.ShowDialog()
            End If
            oSR.Close()
        End Try
    End Function

    ''' <summary>
    ''' Resolves both paths with GetFullPath, which collapses . and .. segments, and compares them
    ''' ordinally without regard to case. A trailing backslash is forced on both, so with root C:\L
    ''' the path C:\L\x passes, C:\Local2\x does not match, and the root itself counts as inside.
    ''' </summary>
    Private Function IsInsideLocalRoot(ByVal szPath As String) As Boolean
        Dim szRoot As String = System.IO.Path.GetFullPath(m_szLocalRootFolder).TrimEnd("\"c) & "\"
        Dim szFull As String = System.IO.Path.GetFullPath(szPath).TrimEnd("\"c) & "\"
        Return szFull.StartsWith(szRoot, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Connects objFTP through the FTPConnect overload that matches the profile's proxy type. A
    ''' proxy type outside the five cases makes no connect call, which the caller then sees as
    ''' IsConnected being False. Afterwards it copies the modification-time option and, if oTime
    ''' already holds a detected bias, applies that bias to objFTP.
    ''' </summary>
    Public Function ConnectToFTPServer(ByVal objProf As udtProfileRec)

        'Connects to an FTP server
        objFTP.SetFTPTimeOut(objProf.m_iOperTimeout, objProf.m_iDataTimeout)
        ' The overloads differ in their argument lists. NOSOCK passes the active-mode flag, SOCK5
        ' adds the authentication flag and proxy login, and DIALUP passes the auto-dial flag and
        ' connection name. SOCK4A is told apart from SOCK4 by a leading True.
        Select Case objProf.m_iProxyType
            Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_iServerPort, szProfile, objProf.m_bActive, False)
            Case FTPConnectionTypes.SOCKTYPE_SOCK4
                objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_sProxyName, objProf.m_iServerPort, objProf.m_iProxyPort, szProfile, False)
            Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                objFTP.FTPConnect(True, objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_sProxyName, objProf.m_iServerPort, objProf.m_iProxyPort, szProfile, False)
            Case FTPConnectionTypes.SOCKTYPE_SOCK5
                objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_sProxyName, objProf.m_bUseAunthentication, objProf.m_iServerPort, objProf.m_iProxyPort, objProf.m_sLoginName, objProf.m_sLoginPassWord, szProfile, False)
            Case FTPConnectionTypes.SOCKTYPE_DIALUP
                objFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_bAutoDialUp, objProf.m_sDialUpConnectionName, objProf.m_iServerPort, szProfile, False, False)
        End Select

        'sets the time bias for server
        objFTP.ChangeModificationTimeAfterUpload = objProf.m_bChangeModificationTimeAfterUpload
        ' The bias is applied only when one was detected earlier; otherwise objFTP keeps its
        ' current bias until SynchronizationWrapper sets one after connecting.
        If oTime.m_bTimeBiasDetected = True Then
            objFTP.SetTimeBias(oTime.getTimeBiasCalculated, True)
        End If
    End Function

    ''' <summary>
    ''' Runs a whole synchronization for szProfile. It connects, sets the time bias, builds the
    ''' transfer lists, then uploads, downloads, deletes and replaces by the profile's actions.
    ''' Every exit path resets the profile icon and reports the outcome to objMainThread, but for a
    ''' stop during the transfer, which clsSynchThreading.stopSynchronization reports.
    ''' </summary>
    Public Function SynchronizationWrapper(ByRef objMainThread As clsSynchThreading)
        Dim objProf As udtProfileRec
        Dim iIndex As Integer
        Dim strTimeBiasDetected As String

        ' Marks the profile active in the main form; the stop control is toggled only for runs
        ' that the scheduler did not start.
        gfrm_main.setActiveProfileIcon(GetProfileDescForName(szProfile))
        If m_bFromScheduler = False Then
            g_oFrmMain.ChangeStopEnablityForTransfer()
        End If

        System.Diagnostics.Debug.WriteLine("At Synch wrapper")

        ' A new engine and directory lister are created for each run, so no connection or listing
        ' state carries over from a previous run of this object.
        objFTP = New CSocksFTPEngine
        objDir = New cFTPDirList

        'work on logging issues at start
        If m_bIsPreview = True Then
            ' Preview runs write a dashed separator and a start line through the error-log writer,
            ' while real runs use the standard start statement for OPER_SYN.
            ModFnWriteErrorStatmtToErrorLog(szProfile, vbCrLf & StrDup(80, "-"))
            ModFnWriteErrorStatmtToErrorLog(szProfile, "Start of log for Preview of " & "Automated Transfer".ToLower() & " operations at " & Now().ToString() & vbCrLf)
        Else
            ModFnWriteStartStatmtToErrorLog(szProfile, Operations.OPER_SYN)
        End If

        ' Stored before any step that can fail, because DownloadDirectories reports its errors
        ' through m_oMainSynchThread.
        m_oMainSynchThread = objMainThread

        objProf = ProfileRead(szProfile)

        ' Copies the profile's action codes into the fields that the transfer steps read. Rfnp and
        ' Lfnp choose new-file upload and download handling, lsize and rsize the size-based
        ' replace actions, LfNewer and RfNewer the newer-file replace actions, and actionrule
        ' which of the two replace rules runs.
        m_iFileUploadAction = objProf.m_iRfnp
        m_iFileDownloadAction = objProf.m_iLfnp

        m_ilsize = objProf.m_ilsize
        m_irsize = objProf.m_irsize
        m_actionrule = objProf.m_actionrule


        ' These two folder values are replaced just below by values derived from the file actions.
        ' Rename-with-date maps to add-date, rename-to-delete maps to delete, and anything else
        ' maps to null.
        m_iFolderUploadAction = objProf.m_iRfoldernp
        m_iFolderDownloadAction = objProf.m_iLfoldernp

        m_iReplaceUploadAction = objProf.m_iLfNewer
        m_iReplaceDownloadAction = objProf.m_iRfNewer
        m_bSafeTransfer = g_FTPSetting.bUseSafeTransfer
        ' The type is fixed here, so the list-building Select below always takes the
        ' NoCacheWithSubDirs branch.
        m_iSynchronizationType = SynchronizationType.NoCacheWithSubDirs

        'set folder actions from file actions
        If m_iFileUploadAction = eFileActions.ACT_UP_RENAME_NEW_DATE Then
            m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_ADD_DATE
        ElseIf m_iFileUploadAction = eFileActions.ACT_UP_RENAME_2_DELETE Then
            m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_DELETE
        Else
            m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_NULL
        End If

        If m_iFileDownloadAction = eFileActions.ACT_DOWN_RENAME_NEW_DATE Then
            m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_ADD_DATE
        ElseIf m_iFileDownloadAction = eFileActions.ACT_DOWN_RENAME_2_DELETE Then
            m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_DELETE
        Else
            m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_NULL
        End If


        'determine whether we have to resume the transfer of files

        If g_FTPSetting.bResumeUpload = True Or g_FTPSetting.bResumeDownload = True Then
            ' Loads the names of files whose transfer was aborted in an earlier run, then blanks
            ' whichever direction has resume turned off. With upload resume on and download resume
            ' off, only the upload name is kept. With both off nothing is read and both names are
            ' blank.
            modFngetPreviouslyAbortedFiles(szProfile, m_szPreviouslyUploadFileAborted, m_szPreviouslyDownloadFileAborted)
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

        ' Connection phase: a thread abort or FtpException here ends the run after disconnecting,
        ' before any transfer list is built.
        Try
            'adds IP address to hash
            m_oMainSynchThread.addIPAddressToHash(szProfile, objProf.m_sHostName)

            ' A missing local folder is raised as an FtpException, so the catch below logs its
            ' message and ends the run.
            If Not System.IO.Directory.Exists(objProf.m_sLocalFolder) Then
                'we might create local folder here itself
                Throw New FtpException(FTPErrors.E_FILE_NOT_FOUND, "Local folder not found : " & objProf.m_sLocalFolder)
            End If

            'Try to connect as per the value set in the Profile 
            For iIndex = 0 To objProf.m_iLoginRetries - 1
                ' Tries up to m_iLoginRetries times and stops at the first attempt that leaves
                ' objFTP connected. An FtpException is swallowed except on the last attempt, where
                ' it is rethrown. With three retries, failures on the first and second attempts
                ' lead to another try, and a failure on the third ends the run. A count of zero or
                ' less makes no attempt.
                Try
                    ConnectToFTPServer(objProf)
                    If objFTP.IsConnected() Then
                        Exit For
                    End If
                Catch e As FtpException
                    If iIndex = objProf.m_iLoginRetries - 1 Then
                        Throw e
                    End If
                End Try
            Next

            'set the remote server path to the path specified while creating profile in the synch profile. Needed on import of older profiles backup 
            'where the remote server path was not specified in the synchprofile table but was specified in parent ftp site root folder directory
            objFTP.FTPChangeDirectory(objProf.m_sRemoteFolder)

            ' When modification times are kept, the bias comes from the chosen source. Detect sets
            ' it to zero, Remote asks oTime to measure it on the server, and User and Manual both
            ' apply m_iTimeZoneDifference. Otherwise the bias is always zero.
            If objProf.m_bChangeModificationTimeAfterUpload = True Then
                'time bias detection is now profile independent
                If objProf.m_iTimeZonetype = TimeZonetype.Detect Then
                    oTime.SetTimeBiasToZero(objFTP, 0)
                ElseIf objProf.m_iTimeZonetype = TimeZonetype.Remote Then
                    strTimeBiasDetected = oTime.getRemoteTimeBias(objFTP, objDir, GetProfileDescForName(szProfile))
                    If Not strTimeBiasDetected Is Nothing Then
                        ModFnWriteErrorStatmtToErrorLog(szProfile, "Can not detect Remote Time Bias from server. You need to have a permission to read and create file on the remote server.")
                    End If
                ElseIf objProf.m_iTimeZonetype = TimeZonetype.User Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, objProf.m_iTimeZoneDifference)
                ElseIf objProf.m_iTimeZonetype = TimeZonetype.Manual Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, objProf.m_iTimeZoneDifference)
                End If
            Else
                oTime.SetTimeBiasToZero(objFTP, 0)
            End If


        Catch tae As System.Threading.ThreadAbortException
            ' A stop during connection disconnects if needed, reports an empty message to the main
            ' thread, and logs the abort in wording that differs for previews.
            System.Diagnostics.Debug.WriteLine("Threading Exception caught at Connection Establishment in Synchronization")
            'In case of threading exception show transfer stopped message
            If objFTP.IsConnected Then DisconnectFTP(False)

            objMainThread.DataTransferError(szProfile, m_bFromScheduler, "")
            If m_bIsPreview = True Then
                ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " aborted by User at " & Now().ToString())
            Else
                ModFnWriteErrorStatmtToErrorLog(szProfile, "Automated Transfer".ToLower() & " aborted by User at " & Now().ToString())
            End If
            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
            Exit Function
        Catch e As FtpException
            ' A connection failure is reported with the exception message and logged with an end
            ' statement; no aborted-file info is written in this phase.
            System.Diagnostics.Debug.WriteLine("Connection Exception caught at Connection Establishment in Synchronization")
            If objFTP.IsConnected Then DisconnectFTP(False)

            objMainThread.DataTransferError(szProfile, m_bFromScheduler, e.Message)
            ModFnWriteErrorStatmtToErrorLog(szProfile, e.Message)
            ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
            Exit Function
        End Try

        'Code for changing threading related changes at the end of Download
        lTotalUpload = 0
        ' Both totals are cleared before list building and are read after it as the run's total
        ' byte count in the progress reset below.
        lTotalDownLoad = 0

        ' Transfer phase: builds the lists and, unless previewing, performs the transfers.
        ' Exceptions that escape the inner Try are handled by the catches at the end.
        Try
            'lets form the list of files and folders which need to be transfer
            Select Case m_iSynchronizationType
                Case SynchronizationType.NoCacheNoSubDirs
                    synchronizeWithNoCacheNoSubDirs()
                Case SynchronizationType.NoCacheWithSubDirs
                    synchronizeWithNoCacheWithSubDirs()
            End Select

            System.Diagnostics.Debug.WriteLine("Completed Synch :" & szProfile)

            confirmDataTransfer()

            'code for changing progressbar related values to 0

            oThreadMutex.WaitOne()
            ' Under oThreadMutex, the shared progress record is zeroed and its total set to the
            ' upload plus download byte count. Interactive runs use frmMain.arUdtSynch and
            ' scheduled runs use oThreading.oThreadInfos. An index of -1 means the profile has no
            ' record, and the bar and label are touched only when the label exists.
            If m_bFromScheduler = False Then
                iIndex = frmMain.getIndexOfProfile(szProfile)
                If iIndex <> -1 Then
                    frmMain.arUdtSynch(iIndex).lTotalDone = 0
                    frmMain.arUdtSynch(iIndex).lTotalLength = lTotalDownLoad + lTotalUpload
                    If Not frmMain.arUdtSynch(iIndex).lblTextProgress Is Nothing Then
                        frmMain.arUdtSynch(iIndex).picProgress.Width = 0
                        frmMain.arUdtSynch(iIndex).lblTextProgress.Text = "0%"
                    End If
                End If
            Else

                iIndex = oThreading.GetIndexOfProfile(szProfile)
                If iIndex <> -1 Then
                    oThreading.oThreadInfos(iIndex).m_lTotDone = 0
                    oThreading.oThreadInfos(iIndex).m_lTotBytes = lTotalDownLoad + lTotalUpload
                End If
            End If
            oThreadMutex.ReleaseMutex()
            ' threadExit runs before the preview check, so preview and real runs both call it.
            objMainThread.threadExit(szProfile, m_bFromScheduler) 'code changed to remove threading related issues
            ' A preview stops after listing without transferring any file. Completion is reported
            ' through DataTransferError with a completion message, and the log is closed with a
            ' dashed line.
            If m_bIsPreview = True Then
                objMainThread.DataTransferError(szProfile, m_bFromScheduler, "Preview of " & "Automated Transfer".ToLower() & " completed")
                ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " operations completed at " & Now().ToString())
                ModFnWriteErrorStatmtToErrorLog(szProfile, StrDup(80, "-"))
                gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
                g_oFrmMain.ChangeStopEnablityForTransfer()
                Exit Function
            End If

            ' Uploads run before downloads. For delete and rename-to-delete actions, the local
            ' copy is removed after uploading and the remote copy after downloading, so each
            ' delete follows its transfer step.
            Try
                If m_iFileUploadAction = eFileActions.ACT_UP_NULL Or m_iFileUploadAction = eFileActions.ACT_UP_RENAME_NEW_DATE Or m_iFileUploadAction = eFileActions.ACT_UP_INFECT_AV Then
                    actualUpload()
                ElseIf m_iFileUploadAction = eFileActions.ACT_UP_DELETE Or m_iFileUploadAction = eFileActions.ACT_UP_RENAME_2_DELETE Then
                    actualUpload()
                    actualLocalDelete()
                End If


                If m_iFileDownloadAction = eFileActions.ACT_DOWN_NULL Or m_iFileDownloadAction = eFileActions.ACT_DOWN_RENAME_NEW_DATE Or m_iFileDownloadAction = eFileActions.ACT_DOWN_INFECT_AV Then
                    actualDownLoad()
                ElseIf m_iFileDownloadAction = eFileActions.ACT_DOWN_DELETE Or m_iFileDownloadAction = eFileActions.ACT_DOWN_RENAME_2_DELETE Then
                    actualDownLoad()
                    actualRemoteDelete()
                End If
                'Start code for folder related actions (folder up add date - folder up null - folder up Del)

                If m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_RENAME_ADD_DATE Or m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_ADD_DATE Then
                    'Do Nothing
                ElseIf m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_RENAME_DELETE Or m_iFolderUploadAction = eFoldernp.ACT_FOLDER_UP_DELETE Then
                    'no need to worry as files will be uploaded as needed

                End If

                'End code for folder related actions
                'Start code for folder related actions (folder down add date - folder down null - folder down Del)

                If m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_RENAME_ADD_DATE Or m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_ADD_DATE Then
                    'Do Nothing
                ElseIf m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_RENAME_DELETE Or m_iFolderDownloadAction = eFoldernp.ACT_FOLDER_DOWN_DELETE Then
                    'no need to worry as files will be downloaded as needed
                End If

                'End code for folder related actions

                'replace files added to FIFO with actions

                If m_actionrule = eAction.If_Less_Size Then
                    ' The size rule reuses the file action codes: m_ilsize chooses between
                    ' replacing by upload and deleting locally, and m_irsize between replacing by
                    ' download and deleting remotely. Any other code skips that direction.
                    If m_ilsize = eFileActions.ACT_UP_NULL Or m_ilsize = eFileActions.ACT_UP_RENAME_NEW_DATE Or m_ilsize = eFileActions.ACT_UP_INFECT_AV Then
                        actualReplaceUpload()
                    ElseIf m_ilsize = eFileActions.ACT_UP_DELETE Or m_ilsize = eFileActions.ACT_UP_RENAME_2_DELETE Then
                        actualReplaceLocalDelete()
                    End If

                    If m_irsize = eFileActions.ACT_DOWN_NULL Or m_irsize = eFileActions.ACT_DOWN_RENAME_NEW_DATE Or m_irsize = eFileActions.ACT_DOWN_INFECT_AV Then
                        actualReplaceDownLoad()
                    ElseIf m_irsize = eFileActions.ACT_DOWN_DELETE Or m_irsize = eFileActions.ACT_DOWN_RENAME_2_DELETE Then
                        actualReplaceRemoteDelete()
                    End If
                End If
                ' The newer rule does the same with the newer-file action codes; since
                ' m_actionrule holds a single value, at most one of the two rules runs.
                If m_actionrule = eAction.If_Newer Then
                    If m_iReplaceUploadAction = eFileActions.ACT_UP_NULL Or m_iReplaceUploadAction = eFileActions.ACT_UP_RENAME_NEW_DATE Or m_iReplaceUploadAction = eFileActions.ACT_UP_INFECT_AV Then
                        actualReplaceUpload()
                    ElseIf m_iReplaceUploadAction = eFileActions.ACT_UP_DELETE Or m_iReplaceUploadAction = eFileActions.ACT_UP_RENAME_2_DELETE Then
                        actualReplaceLocalDelete()
                    End If

                    If m_iReplaceDownloadAction = eFileActions.ACT_DOWN_NULL Or m_iReplaceDownloadAction = eFileActions.ACT_DOWN_RENAME_NEW_DATE Or m_iReplaceDownloadAction = eFileActions.ACT_DOWN_INFECT_AV Then
                        actualReplaceDownLoad()
                    ElseIf m_iReplaceDownloadAction = eFileActions.ACT_DOWN_DELETE Or m_iReplaceDownloadAction = eFileActions.ACT_DOWN_RENAME_2_DELETE Then
                        actualReplaceRemoteDelete()
                    End If
                End If

                ' Empty folders are removed, local first and then remote, only after all transfers
                ' and deletes have finished.
                DeleteLocalEmptyFolder()
                DeleteRemoteEmptyFolder()

            Catch e As FtpException
                ' An FtpException during transfers calls stopSynch(False) and saves the aborted
                ' file names, so a later run with resume on can read them back. It then reports
                ' and logs the message.
                stopSynch(False)
                modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
                objMainThread.DataTransferError(szProfile, m_bFromScheduler, e.Message)
                ModFnWriteErrorStatmtToErrorLog(szProfile, e.Message)
                ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
                gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
                Exit Function
            End Try
            ' On success the saved aborted-file info is deleted, so the next run resumes nothing,
            ' and stopSynch is called with True.
            modFndeleteAbortedFilesInfo(szProfile)
            stopSynch(True)
            objMainThread.DataTransferComplete(szProfile, m_bFromScheduler)
            ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))

        Catch tae As System.Threading.ThreadAbortException
            ' A stop during list building or transfer saves the aborted file names for resume and
            ' logs the abort in wording that differs for previews.
            stopSynch(False)
            modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
            If m_bIsPreview = True Then
                ModFnWriteErrorStatmtToErrorLog(szProfile, "Preview of " & "Automated Transfer".ToLower() & " aborted by User at " & Now().ToString())
            Else
                ModFnWriteErrorStatmtToErrorLog(szProfile, "Automated Transfer" & " aborted by User at " & Now().ToString())
            End If

            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
            Exit Function
        Catch e As FtpException
            ' Handled the same way as the inner FtpException catch, for failures raised during
            ' list building or the progress reset.
            stopSynch(False) 'replace with exit if not working
            modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, e.Message)
            ModFnWriteErrorStatmtToErrorLog(szProfile, e.Message)
            ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
            Exit Function
        Catch ae As UnauthorizedAccessException
            ' An access denial is reported and logged the same way as an FtpException, but no
            ' aborted-file info is saved.
            stopSynch(False)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, ae.Message)
            ModFnWriteErrorStatmtToErrorLog(szProfile, ae.Message)
            ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
            Exit Function
        Catch ae As Exception
            ' Exceptions accepted by IsGenIOException are reported the same way as access denials.
            ' Any other exception saves aborted-file info and shows the frmSendError dialog, which
            ' blocks this thread until it is closed, then reports an empty message.
            If modExceptionHandling.IsGenIOException(ae) Then
                stopSynch(False)
                objMainThread.DataTransferError(szProfile, m_bFromScheduler, ae.Message)
                ModFnWriteErrorStatmtToErrorLog(szProfile, ae.Message)
                ModFnWriteEndStatmtToErrorLog(szProfile, Operations.OPER_SYN)
                gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
                Return 0
            End If
            gfrm_main.setInActiveProfileIcon(GetProfileDescForName(szProfile))
            stopSynch(False)
            modFnwriteAbortedFilesInfo(szProfile, m_szUploadFileAborted, m_szDownloadFileAborted)
            If Not ae.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Dim frmSendExcepToServer As New frmSendError
                With frmSendExcepToServer
                    .FormNameForBug = "clsSynchronize"
                    .SubroutineNameForBug = "Synch.wrapper"
                    .ErrDescriptionForBug = ae.Message
                    .Errn = -1
                    .ErrStacktrace = ae.StackTrace
                    .Errp = ae.Source
                End With
                frmSendExcepToServer.ShowDialog()
            End If

            System.Diagnostics.Debug.WriteLine("At Wrapper : " & ae.Message)
            objMainThread.DataTransferError(szProfile, m_bFromScheduler, "")
        End Try
    End Function
End Class
End Namespace
