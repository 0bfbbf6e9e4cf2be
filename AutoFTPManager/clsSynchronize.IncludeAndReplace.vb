Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.IO

Namespace AutoFTPManager
Partial Public Class clsSynchronize

#Region "Variable declarations "
    ' to track the progress in progress bar
#End Region

#Region "Scanning progress of the remote directory"
    ''' <summary>
    ''' Looks up the profile's slot on every call: the main form's array for manual runs, the
    ''' scheduler's thread infos for scheduled runs. An iPercentage of -1 only resets the total to
    ''' 100.
    ''' </summary>
    Private Sub objRemote_eScanningDirectory(ByVal szRemoteDir As String, ByVal iPercentage As Integer) Handles objRemote.eScanningDirectory
        Dim iIndex As Integer
        If m_bFromScheduler = False Then
            iIndex = frmMain.getIndexOfProfile(szProfile)
            If iIndex <> -1 Then
                m_iProfileThreadIndex = iIndex
                frmMain.arUdtSynch(iIndex).lTotalLength = 100
            End If
        Else
            iIndex = modThreading.oThreading.GetIndexOfProfile(szProfile)
            If iIndex <> -1 Then
                m_iProfileThreadIndex = iIndex
                modThreading.oThreading.oThreadInfos(iIndex).m_lTotBytes = 100
            End If
        End If
        If iPercentage <> -1 Then
            ' The mutex serialises progress writes to the shared per-profile arrays; it is
            ' released in the Finally block.
            oThreadMutex.WaitOne()
            Try
            If m_bFromScheduler = False Then
                If m_iProfileThreadIndex <> -1 Then
                    frmMain.arUdtSynch(m_iProfileThreadIndex).lTotalDone = iPercentage
                    Dim iProgress As Integer = iPercentage
                    ' lTotalDone keeps the raw value while the bar is clamped to 100. Example: 50%
                    ' of a 200-pixel lblProgress gives picProgress a width of 100.
                    If iProgress > 100 Then iProgress = 100
                    If Not frmMain.arUdtSynch(m_iProfileThreadIndex).lblTextProgress Is Nothing Then
                        frmMain.arUdtSynch(m_iProfileThreadIndex).picProgress.Width = CInt(iProgress * frmMain.arUdtSynch(m_iProfileThreadIndex).lblProgress.Width / 100)
                        frmMain.arUdtSynch(m_iProfileThreadIndex).lblTextProgress.Text = CStr(iProgress) & "%"
                    End If
                End If
            Else
                If m_iProfileThreadIndex <> -1 Then modThreading.oThreading.oThreadInfos(m_iProfileThreadIndex).m_lTotDone = iPercentage
            End If
            Finally
                oThreadMutex.ReleaseMutex()
            End Try
        End If
        m_oMainSynchThread.scanningDirectory(szProfile, szRemoteDir, m_bFromScheduler, iPercentage)
    End Sub
#End Region

#Region "Count of items to be synchronized"
    ''' <summary>
    ''' Total of queued uploads, downloads and folders still to create on both sides.
    ''' </summary>
    Private Function getCount() As Integer
        Return arLstUploadFiles.Count + arLstDownloadFiles.Count + arLstLocalDirsToCreate.Count + arLstRemoteDirsToCreate.Count
    End Function
#End Region

#Region "Show Nag screen if Evaluation period exceeded"
    Private Function showNag() As Object
        ' Scheduled runs never show this modal dialog.
        If m_bFromScheduler = False Then

            Dim oNag As New frmEvaluationExceed("Synchronization")
            oNag.ShowDialog()
        End If
    End Function
#End Region

#Region "Show Nag screen if Data Transfer Exceeded"
    Private Function showDataTransferExceeded() As Object
        ' As with showNag, the dialog appears only for runs not started by the scheduler.
        If m_bFromScheduler = False Then

            Dim oData As New frmDataTransferExceeded()
            oData.ShowDialog()
        End If
    End Function
#End Region

#Region "Function to update scanning of progress till percentage 99"
    Private Function updateScanningProgress() As Object
        Dim iPercentage As Integer

        m_iCurrentRemoteItem = m_iCurrentRemoteItem + 1
        If objDir.Count > 0 Then

            ' Assigning the Double result to an Integer rounds it: 2 of 3 items -> 66.67 -> 67.
            ' Four of four would be 100 and is held at 99.
            iPercentage = (100 * m_iCurrentRemoteItem) / objDir.Count()
            If iPercentage > 99 Then ' since scanning is complete only after uploading
                iPercentage = 99
            End If
            objRemote_eScanningDirectory(objDir.Item(1).m_sParentDir, iPercentage)
        End If

    End Function
#End Region

#Region "Function to check for Include list for synchronization and create list of lTotal size of local and remote dirs to be included"
    ''' <summary>
    ''' Returns True when the profile has no include list or has an extension list; otherwise it
    ''' returns the default False. The local and remote include flags are only ever set to True
    ''' here, never cleared.
    ''' </summary>
    Private Function checkForIncludeList() As Boolean
        ''check local files list
        Dim arSzLocalIncludeList() As String
        Dim arSzRemoteIncludeList() As String
        Dim arSzExtensionIncludeList() As String
        ReDim arSzLocalIncludeList(0), arSzRemoteIncludeList(0), arSzExtensionIncludeList(0)

        ''create the dummy array 
        arSzLocalIncludeList(0) = (arSzRemoteIncludeList(0) = arSzExtensionIncludeList(0) = "-1")

        Dim sProfileRec As AFMProfileFunctions.modProfile.udtProfileRec

        ' Reading the sProfileRecord for the secific profile passed as argument
        sProfileRec = AFMProfileFunctions.modProfile.ProfileRead(szProfile)
        ''check if the include list for this profile is null
        If sProfileRec.m_oIncludeList Is Nothing Then
            ''no includelist, so disable include list stuff and return
            m_bIncludeExtensions = False
            m_bIncludeLocalFiles = False
            m_bIncludeRemoteFiles = False
            Return True
        End If

        arSzLocalIncludeList = sProfileRec.m_oIncludeList.GetLocalFileIncludeList()
        arSzRemoteIncludeList = sProfileRec.m_oIncludeList.GetRemoteIncludeList()
        arSzExtensionIncludeList = sProfileRec.m_oIncludeList.GetExtensionIncludeList()
        If Not arSzLocalIncludeList Is Nothing Then
            m_bIncludeLocalFiles = True
            fillLocalIncludeList(arSzLocalIncludeList)
        End If
        ''check for remote files

        If Not arSzRemoteIncludeList Is Nothing Then
            m_bIncludeRemoteFiles = True
            fillRemoteIncludeList(arSzRemoteIncludeList)
        End If
        If Not arSzExtensionIncludeList Is Nothing Then
            m_bIncludeExtensions = True
            Return True
        End If
    End Function
#End Region

#Region "Fill the Local Include List for synchronization and write to log file"
    ''' <summary>
    ''' Every include file adds to lTotalUpload, its size when it exists and 1 when it is missing,
    ''' but only files under the local root are queued, converted to remote form.
    ''' </summary>
    Private Function fillLocalIncludeList(ByVal arSzLocalIncludeList() As String) As Object
        Dim i As Integer
        Dim szLocalFile As String
        For i = 0 To arSzLocalIncludeList.Length - 1
            szLocalFile = arSzLocalIncludeList.GetValue(i)
            If File.Exists(szLocalFile) Then
                ''file size
                lTotalUpload += FileLen(szLocalFile)
            Else
                lTotalUpload += 1
            End If

            'Remove the path of local root folder from the file path 
            ' to convert it to a file path with m_szRemoteRootFolder as root dir 
            If szLocalFile.IndexOf(m_szLocalRootFolder) >= 0 Then
                ' Len + 1 also skips the separator after the root. Example: local "C:\Data",
                ' remote "/site", "C:\Data\sub\a.txt" -> "/site/sub/a.txt"; with remote root "/"
                ' the "//" collapse turns "//sub/a.txt" into "/sub/a.txt".
                szLocalFile = m_szRemoteRootFolder & "/" & szLocalFile.Substring(Len(m_szLocalRootFolder) + 1)
                szLocalFile = szLocalFile.Replace("\", "/")
                szLocalFile = szLocalFile.Replace("//", "/")
                'write the important messages to the log file
                writeSynchrItem(szProfile & "UF", szLocalFile)

                arLstUploadFiles.Add(szLocalFile)
            End If

        Next
    End Function
#End Region

#Region "Fill Remote Include List for synchronization and write to log file"
    Private Function fillRemoteIncludeList(ByVal arSzRemoteIncludeList() As String) As Object
        Dim i As Integer
        Dim szRemoteFile As String
        Dim lSizeOfRemoteFile As Long

        For i = 0 To arSzRemoteIncludeList.Length - 1
            szRemoteFile = arSzRemoteIncludeList.GetValue(i)
            ' -1 only sets the total to 100 and passes the folder name on; the progress values are
            ' left as they are.
            objRemote_eScanningDirectory(szRemoteFile, -1)
            lSizeOfRemoteFile = getDownloadSize(szRemoteFile)
            writeSynchrItem(szProfile & "DF", szRemoteFile & "*" & lSizeOfRemoteFile)
            arLstDownloadFiles.Add(szRemoteFile)
            lTotalDownLoad += lSizeOfRemoteFile
        Next
    End Function
#End Region

#Region "Get Download Size Of Any Remote File"
    ''' <summary>
    ''' Treats the path as a file only when the first listing entry's parent dir equals the path
    ''' (case-insensitive); then it records the remote date and returns the listed size. Folders and
    ''' FtpExceptions give 1.
    ''' </summary>
    Private Function getDownloadSize(ByVal szRemoteFile As String) As Long
        Try
            ' This overwrites the shared objDir, which updateScanningProgress also reads.
            objDir = objFTP.GetDirectoryListing(szRemoteFile)
            If Not objDir.Count = 0 Then
                If objDir.Item(1).m_sParentDir.ToLower = szRemoteFile.ToLower Then
                    'add the remote date of the file
                    addRemoteDate(objDir.Item(1).m_sParentDir, objDir.Item(1).m_dtDate)
                    Return objDir.Item(1).m_lSize
                End If
            End If
            ''it is not a file
        Catch t As ThreadAbortException
            Throw t
        Catch ftpEx As FtpException
        End Try

        Return 1
    End Function
#End Region

#Region "Function to check for Include Extensions of the files to be synchronized"
    ''' <summary>
    ''' Removes from the four work lists every file whose name does not end with an included
    ''' extension (case-insensitive) and that is not named one by one in the include list. Nothing
    ''' is filtered when the profile has no include list or no extension list.
    ''' </summary>
    Private Function checkForIncludeExtensions() As Object

        ''check local files list
        Dim arSzIncludeExtensionList() As String
        Dim arSzDefinedLocalFILES() As String
        Dim arSzDefinedRemoteFILES() As String
        Dim bIncludeExt As Boolean

        ReDim arSzDefinedLocalFILES(0), arSzDefinedRemoteFILES(0), arSzIncludeExtensionList(0)

        ''create the dummy array 
        arSzDefinedLocalFILES(0) = (arSzDefinedRemoteFILES(0) = arSzIncludeExtensionList(0) = "-1")

        Dim sProfileRec As AFMProfileFunctions.modProfile.udtProfileRec

        ' Reading the sProfileRecord for the secific profile passed as argument 
        ' This function read the ini of the profile and provies a AFMProfileFunctions.modProfile.udtProfileRec strcture 
        ' that contains the desired ini setting
        sProfileRec = AFMProfileFunctions.modProfile.ProfileRead(szProfile)
        ''check if the include list for this profile is null
        If sProfileRec.m_oIncludeList Is Nothing Then
            ''no includelist, so disable include list stuff and return
        Else
            arSzIncludeExtensionList = sProfileRec.m_oIncludeList.GetExtensionIncludeList()
            ''get include description
            If Not arSzIncludeExtensionList Is Nothing Then

                'get the include list and see if by some chance any specific file was specified to be uploaded
                arSzDefinedLocalFILES = sProfileRec.m_oIncludeList.GetLocalFileIncludeList()
                ' The include flags are recomputed only when an extension list exists; otherwise
                ' they keep the values set earlier.
                If Not arSzDefinedLocalFILES Is Nothing Then
                    m_bIncludeLocalFiles = True
                Else
                    m_bIncludeLocalFiles = False
                End If
                arSzDefinedRemoteFILES = sProfileRec.m_oIncludeList.GetRemoteIncludeList()
                If Not arSzDefinedRemoteFILES Is Nothing Then
                    m_bIncludeRemoteFiles = True
                Else
                    m_bIncludeRemoteFiles = False
                End If

                Dim szTempFile As String
                'now traverse local file arraylist
                Dim j, i As Integer
                ' When an item is removed, i is stepped back so that the item which moves into
                ' slot i is checked on the next pass.
                While i <= arLstUploadFiles.Count - 1
                    szTempFile = arLstUploadFiles.Item(i)
                    bIncludeExt = False
                    For j = 0 To arSzIncludeExtensionList.Length - 1
                        ' Blank extensions are skipped; a blank would otherwise match every file
                        ' through EndsWith(""). The list must hold no Nothing elements, because
                        ' Trim would throw on them.
                        If arSzIncludeExtensionList(j).Trim <> "" Then
                            If (szTempFile.ToLower.EndsWith(arSzIncludeExtensionList(j).ToLower)) Then
                                bIncludeExt = True
                                Exit For
                            End If
                        End If
                    Next
                    If bIncludeExt = False Then
                        ' Upload entries hold remote-form paths, so isAnIncludeFile is told
                        ' bRemote = False and maps the path back to the local form before
                        ' comparing.
                        If isAnIncludeFile(arSzDefinedLocalFILES, szTempFile, False) = False Then
                            ''remove the file from the list
                            arLstUploadFiles.RemoveAt(i)
                            i -= 1
                        End If
                    End If
                    i += 1
                End While

                i = 0
                While i <= arLstDownloadFiles.Count - 1
                    szTempFile = arLstDownloadFiles.Item(i)
                    bIncludeExt = False
                    For j = 0 To arSzIncludeExtensionList.Length - 1
                        If arSzIncludeExtensionList(j).Trim <> "" Then
                            If (szTempFile.ToLower.EndsWith(arSzIncludeExtensionList(j).ToLower)) Then
                                bIncludeExt = True
                                Exit For
                            End If
                        End If
                    Next
                    If bIncludeExt = False Then
                        If isAnIncludeFile(arSzDefinedRemoteFILES, szTempFile, True) = False Then
                            ''remove the file from the list
                            arLstDownloadFiles.RemoveAt(i)
                            i -= 1
                        End If
                    End If
                    i += 1
                End While
                '' do the same for replace local and remote arraylists
                'now replace upload arraylist 
                i = 0
                Dim m As Integer
                While i <= arLstReplaceUpload.Count - 1
                    szTempFile = arLstReplaceUpload.Item(i)
                    bIncludeExt = False
                    For m = 0 To arSzIncludeExtensionList.Length - 1
                        If arSzIncludeExtensionList(m).Trim <> "" Then
                            If (szTempFile.ToLower.EndsWith(arSzIncludeExtensionList(m).ToLower)) Then
                                bIncludeExt = True
                                Exit For
                            End If
                        End If
                    Next
                    If bIncludeExt = False Then
                        If isAnIncludeFile(arSzDefinedLocalFILES, szTempFile, True) = False Then
                            ''remove the file from the list
                            arLstReplaceUpload.RemoveAt(i)
                            i -= 1
                        End If
                    End If
                    i += 1
                End While
                'now replace download arraylist 
                i = 0
                Dim szTempFileName As String
                While i <= arLstReplaceDownload.Count - 1
                    szTempFile = arLstReplaceDownload.Item(i)
                    ' Replace-download entries are "path*size", so only the part before "*" is
                    ' tested against the extensions and the include list.
                    szTempFileName = szTempFile.Substring(0, szTempFile.IndexOf("*"))
                    bIncludeExt = False
                    For m = 0 To arSzIncludeExtensionList.Length - 1
                        If arSzIncludeExtensionList(m).Trim <> "" Then
                            If (szTempFileName.ToLower.EndsWith(arSzIncludeExtensionList(m).ToLower)) Then
                                bIncludeExt = True
                                Exit For
                            End If
                        End If
                    Next
                    If bIncludeExt = False Then
                        If isAnIncludeFile(arSzDefinedRemoteFILES, szTempFileName, True) = False Then
                            ''remove the file from the list
                            arLstReplaceDownload.RemoveAt(i)
                            i -= 1
                        End If
                    End If
                    i += 1
                End While
            End If

        End If
    End Function
#End Region

#Region "Function to test if a given file is included in the synchronization list"

    ''' <summary>
    ''' Returns False for a Nothing list. The whole path is compared case-insensitively, after a
    ''' remote-form path has been turned into the local form when bRemote is False.
    ''' </summary>
    Private Function isAnIncludeFile(ByVal szArFileList() As String, ByVal szFileName As String, ByVal bRemote As Boolean) As Boolean
        Dim i As Integer

        If szArFileList Is Nothing Then Return False

        'change file name by appending the application's root dir and checking if included
        If bRemote = False Then
            ' Example: remote root "/site", local root "C:\Data": "/site/sub/a.txt" ->
            ' "C:\Data\sub\a.txt". With remote root "/" only the leading "/" is skipped.
            If m_szRemoteRootFolder <> "/" Then
                szFileName = m_szLocalRootFolder & "/" & szFileName.Substring(Len(m_szRemoteRootFolder) + 1)
            Else
                szFileName = m_szLocalRootFolder & "/" & szFileName.Substring(Len(m_szRemoteRootFolder))
            End If
            szFileName = szFileName.Replace("/", "\")
        End If
        For i = 0 To szArFileList.Length - 1
            ' Compared with "\" for "/" on both sides: a local path may hold the host's "/".
            If (szFileName.ToLower.Replace("/", "\") = szArFileList(i).ToLower.Replace("/", "\")) Then ''check if the main file is specified to be downloaded
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#Region "delegate changes for replace uploade"
    ' manage the uploading of files WITHOUT scanning of directories whose file are replace uploadfiles and with the delegate
    ' set by user
    Public Function actualReplaceUpload() As Object

        Debug.Write(Thread.CurrentThread.Name + "au1")
        Dim arTransferModes() As modFileAssoc.udtFileAssoc = modFileAssoc.GetAssociationList()

        Dim bFileCheck As Boolean
        Dim bChanged As Boolean
        Dim bproceed As Boolean

        Dim i As Integer
        Dim sRemoteDir As String
        Dim szLocalFileName As String
        Dim szRemoteFileName As String
        Dim szTempFileName As String
        Dim szTempLocal As String
        Dim iResult As Integer

        Dim oProfile As AFMProfileFunctions.modProfile.udtProfileRec

        For i = 0 To arLstReplaceUpload.Count - 1
            bFileCheck = True
            ' get local file name
            szLocalFileName = arLstReplaceUpload.Item(i)
            'replacing the local root dir with the remote root dir 
            ' to convert the local file name into file name to be uploaded

            szRemoteFileName = m_szRemoteRootFolder & "/" & szLocalFileName.Substring(Len(m_szLocalRootFolder) + 1)

            'replacing the windows \ with unix's /
            szRemoteFileName = szRemoteFileName.Replace("\", "/")
            'replacing // with /
            szRemoteFileName = szRemoteFileName.Replace("//", "/")

            ' populating the file abort variable With the file which is going To upload
            m_szUploadFileAborted = szRemoteFileName


            bproceed = True
            Try


                ' Rule 0 takes the replace code from m_iReplaceUploadAction, any other rule takes
                ' it from m_ilsize; only codes 1, 2 and 18 upload, and 18 also deletes the local
                ' file afterwards.
                If m_actionrule = 0 Then
                    If m_iReplaceUploadAction = 2 Or m_iReplaceUploadAction = 1 Or m_iReplaceUploadAction = 18 Then
                        bproceed = True
                    Else
                        bproceed = False
                    End If
                Else

                    If m_ilsize = 2 Or m_ilsize = 1 Or m_ilsize = 18 Then
                        bproceed = True
                    Else
                        bproceed = False
                    End If
                End If

                'proceed is true that means act as the user determine either user manully choose duplacate,overwrite or replace.. 
                'or he select the rule that for replace always what he has to do..

                If bproceed Then

                    ' checking that if the ftp session Is Not disconnected
                    If Not objFTP.IsConnected Then
                        Debug.WriteLine(("trying to reconnect while replace uploading file " & szLocalFileName))

                        ' Reading the sProfileRecord for the secific profile passed as argument
                        oProfile = AFMProfileFunctions.modProfile.ProfileRead(szProfile)

                        ' Connecting to ftp server again if it is disconnected
                        ConnectToFTPServer(oProfile)

                        Debug.WriteLine("reconnected")
                    End If


                    'create the remote dir
                    sRemoteDir = szRemoteFileName.Substring(0, szRemoteFileName.LastIndexOf("/"))

                    ' A file directly under "/" gives an empty parent, e.g. "/a.txt" -> "", so it
                    ' is mapped back to "/".
                    If sRemoteDir = "" Then
                        sRemoteDir = "/"
                    End If

                    'check if the dir has already been checked for freq db file (see CreateRemoteDir)
                    If m_arLstDirsUploaded.IndexOf(sRemoteDir) = -1 Then
                        Debug.Write(Thread.CurrentThread.Name + "au2")
                        bFileCheck = createRemoteDir(sRemoteDir)
                    End If
                    If bFileCheck Then
                        ' Just putting the remote Directory Name in the arraylist so that the file Upload For same directory doesn't check 

                        m_arLstDirsUploaded.Add(sRemoteDir)

                        'if switch is on in scheduler options, upload files in safe mode
                        If m_bSafeTransfer Then
                            szTempLocal = szRemoteFileName
                            ' In safe mode the file goes up under a temporary "$SafeTransfer$"
                            ' name and is renamed to the real name only after the transfer and
                            ' permission step, so the real name never shows a half-written file.
                            szRemoteFileName = szRemoteFileName & "$SafeTransfer$"
                        End If

                        ' Getting the file type over here
                        Dim bDefined As Integer
                        Dim iFileTransType As Integer
                        iFileTransType = getfileTransferType(szLocalFileName, bDefined)
                        'goal: Replace upload should resume transfer if applicable
                        'check the name of the file
                        If m_szPreviouslyUploadFileAborted.ToLower = szRemoteFileName.ToLower Or _
                            (m_szPreviouslyUploadFileAborted & "$SafeTransfer$").ToLower = szRemoteFileName.ToLower Then

                            objFTP.FileResumeUpLoad(szLocalFileName, szRemoteFileName)
                        Else
                            ' checking the transfer type defined for the file

                            iFileTransType = getfileTransferType(szLocalFileName, bDefined)
                            ' -1 means no transfer association for this file, so it falls back to
                            ' binary (TRANSFER_IMAGE).
                            If iFileTransType <> -1 Then
                                objFTP.FileUpLoad(szLocalFileName, szRemoteFileName, iFileTransType)
                            Else
                                objFTP.FileUpLoad(szLocalFileName, szRemoteFileName, FTPTransferType.TRANSFER_IMAGE)
                            End If
                        End If
                        ' Calling the setunixpermissions function for setting permissions For the file uploaded
                        setUnixPermissions(szRemoteFileName, bDefined)
                        If m_bSafeTransfer Then
                            Try
                                objFTP.FileRename(szRemoteFileName, szTempLocal)
                            Catch ftpEx As FtpException
                                ' If the rename fails, usually because the target already exists,
                                ' the old remote file is deleted and the rename is tried once
                                ' more; a second failure goes to the outer FtpException handler.
                                objFTP.FileDelete(szTempLocal)
                                objFTP.FileRename(szRemoteFileName, szTempLocal)
                            End Try

                            szRemoteFileName = szTempLocal
                        End If
                        ' writting a message in log window For successfully uploaded
                        m_oMainSynchThread.fileUploaded(szProfile, szLocalFileName)

                        Try

                            'If replace Delete's Action is on Remove the local file
                            If m_actionrule = 0 Then
                                If m_iReplaceUploadAction = 18 Then
                                    modLocalCopyFiles.LocalFileDelete(szLocalFileName)
                                    'if file was not deleted
                                    If File.Exists(szLocalFileName) Then
                                        ' writing the delete local file into log file if it is unable to do so
                                        m_oMainSynchThread.errorInLocalDeletion(szProfile, szLocalFileName, GetSTString(AFM_Message.AFM_Messages.perm))
                                    Else

                                        m_oMainSynchThread.deletedLocalFile(szProfile, szLocalFileName)
                                        ' writing the delete local file into log file 
                                    End If

                                End If
                            ElseIf m_actionrule = 1 Then
                                If m_ilsize = 18 Then
                                    modLocalCopyFiles.LocalFileDelete(szLocalFileName)
                                    'if file was not deleted
                                    If File.Exists(szLocalFileName) Then
                                        ' writing the delete local file into log file if it is unable to do so
                                        m_oMainSynchThread.errorInLocalDeletion(szProfile, szLocalFileName, GetSTString(AFM_Message.AFM_Messages.perm))
                                    Else

                                        m_oMainSynchThread.deletedLocalFile(szProfile, szLocalFileName)
                                        ' writing the delete local file into log file 
                                    End If

                                End If

                            End If
                        Catch ftpEx As FtpException
                            ''check if user has aborted
                            If ftpEx.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                                Throw ftpEx
                            End If
                            '' writing the delete local file into log file
                            szLocalFileName = szLocalFileName.Replace("\", "/")
                            m_oMainSynchThread.errorInRemoteDeletion(szProfile, szLocalFileName, ftpEx.Message)
                        End Try
                    Else 'bFileCheck=true
                        'f folder was not created properly
                        If bFileCheck = False Then

                            ' getting the file to be aborted 
                            If m_szRemoteRootFolder <> "/" Then
                                szTempFileName = m_szLocalRootFolder & "\" & m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder) + 1)
                            Else
                                szTempFileName = m_szLocalRootFolder & "\" & m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder))
                            End If
                            ' verifing it in Unix to windows format..(/----> \)
                            szTempFileName = szTempFileName.Replace("/", "\")
                            m_oMainSynchThread.errorInFileUpload(szProfile, szTempFileName, "Unable to create one of sub folders")

                        End If

                    End If
                End If
            Catch ftpEx As FtpException

                'check if user has aborted
                If ftpEx.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    Debug.WriteLine(vbCrLf & ftpEx.Message)
                    Throw ftpEx
                End If
                ' wriritng a message in log window about the file which unable to exicute for uploading

                If m_szRemoteRootFolder <> "/" Then
                    szTempFileName = m_szLocalRootFolder & "\" & m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder) + 1)
                Else
                    szTempFileName = m_szLocalRootFolder & "\" & m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder))
                End If
                ' verifing it in Unix to windows format..(/----> \)
                szTempFileName = szTempFileName.Replace("/", "\")
                m_oMainSynchThread.errorInFileUpload(szProfile, szTempFileName, ftpEx.Message)

            Catch ex As System.Exception
                Debug.WriteLine(vbCrLf & ex.Message)
                ' Only a file-in-use error is logged per file; every other non-FTP exception is
                ' rethrown and ends the loop.
                If ex.Message.StartsWith("The process cannot access the file") Then
                    'get proper remote file name
                    If m_szRemoteRootFolder <> "/" Then
                        szTempFileName = m_szLocalRootFolder & "\" & m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder) + 1)
                    Else
                        szTempFileName = m_szLocalRootFolder & "\" & m_szUploadFileAborted.Substring(Len(m_szRemoteRootFolder))
                    End If
                    ' verifing it in Unix to windows format..(/----> \)  
                    szTempFileName = szTempFileName.Replace("/", "\")
                    m_oMainSynchThread.errorInFileUpload(szProfile, szTempFileName, ex.Message)
                Else
                    Throw ex
                End If
            End Try

        Next i

    End Function
#End Region

#Region "DownLoad according to user requirement delete acording to user set flag for Replace Download "
    ' manage the downloading functions without scanning the files which are replace download and with the specific delegate set 

    Public Function actualReplaceDownLoad() As Object

        Dim bFileCheck As Boolean
        Dim bproceed As Boolean
        Dim szLocalfile As String
        Dim szRemotefile As String
        Dim lSize As Long
        Dim sDownDir As String
        Dim oProfile As AFMProfileFunctions.modProfile.udtProfileRec

        For i As Integer = 0 To arLstReplaceDownload.Count - 1
            Try
                ' get the remote filename
                szRemotefile = arLstReplaceDownload.Item(i)
                bFileCheck = True
                bproceed = True


                ' Same split as for uploads: codes 3, 4 and 17 download, and 17 also deletes the
                ' remote file once the download succeeds.
                If m_actionrule = 0 Then
                    If m_iReplaceDownloadAction = 4 Or m_iReplaceDownloadAction = 3 Or m_iReplaceDownloadAction = 17 Then
                        bproceed = True
                    Else
                        bproceed = False
                    End If
                Else

                    If m_irsize = 4 Or m_irsize = 3 Or m_irsize = 17 Then
                        bproceed = True
                    Else
                        bproceed = False
                    End If
                End If

                If bproceed Then

                    'check if the ftp Is Not disconnected
                    If Not objFTP.IsConnected Then
                        Debug.WriteLine("trying to reconnect while downloading file " & szRemotefile)
                        ' Reading the sProfileRecord for the secific profile passed as argument
                        oProfile = AFMProfileFunctions.modProfile.ProfileRead(szProfile)
                        ' Connecting to ftp server again if it is disconnected
                        ConnectToFTPServer(oProfile)
                        Debug.WriteLine("reconnected")
                    End If


                    ''get the local file name by replacing the remote root dir with local root dir
                    'in this local file name extract the local path
                    If m_szRemoteRootFolder <> "/" Then
                        ' The "*size" suffix is still on the path here and is cut off below.
                        ' Example: remote root "/site", local root "C:\Data", entry
                        ' "/site/sub/a.txt*1200" -> "C:\Data\sub/a.txt" -> "C:\Data\sub\a.txt",
                        ' size 1200.
                        szLocalfile = m_szLocalRootFolder & "\" & szRemotefile.Substring(Len(m_szRemoteRootFolder) + 1)

                    Else
                        szLocalfile = m_szLocalRootFolder & "\" & szRemotefile.Substring(Len(m_szRemoteRootFolder))
                    End If
                    'Remove the file size from this file name
                    szLocalfile = szLocalfile.Substring(0, szLocalfile.IndexOf("*"))
                    'get remote file's size
                    lSize = Val(szRemotefile.Substring(szRemotefile.IndexOf("*") + 1))
                    'get remote filename (excluding file size)
                    szRemotefile = szRemotefile.Substring(0, szRemotefile.IndexOf("*"))
                    'populate the file abort variable with the file which is going to dowload 
                    m_szDownloadFileAborted = szRemotefile.Replace("\", "/") & "*" & lSize

                    ''verify it in unix to windows format..(/---->\)
                    szLocalfile = szLocalfile.Replace("/", "\")
                    sDownDir = szLocalfile.Substring(0, szLocalfile.LastIndexOf("\"))
                    'sub procedure to create the dirs 
                    bFileCheck = createLocalDir(sDownDir)

                    If bFileCheck Then

                        szRemotefile = szRemotefile.Replace("\", "/")
                        'goal: replace download should resume transfer...

                        If m_actionrule = 0 Then
                            ' With action rule 0 the remote date comes from m_hashDownloadDates;
                            ' getRemotDate gives the default DateTime when the path was never
                            ' recorded.
                            If m_szDownloadFileAborted.ToLower = m_szPreviouslyDownloadFileAborted.ToLower Then
                                objFTP.FileResumeDownLoad(szLocalfile, szRemotefile, getRemotDate(szRemotefile))
                            Else
                                objFTP.FileDownLoad(szRemotefile, szLocalfile, lSize, True, CType(0, FTPTransferType), getRemotDate(szRemotefile))
                            End If

                        Else
                            ' With any other action rule a fixed date is passed in place of the
                            ' listed remote date.
                            If m_szDownloadFileAborted.ToLower = m_szPreviouslyDownloadFileAborted.ToLower Then
                                objFTP.FileResumeDownLoad(szLocalfile, szRemotefile, New DateTime(1857, 1, 1, 1, 1, 0))
                            Else
                                objFTP.FileDownLoad(szRemotefile, szLocalfile, lSize, True, CType(0, FTPTransferType), New DateTime(1857, 1, 1, 1, 1, 0))
                            End If

                        End If
                        ' writing the success of downloade file into the window
                        m_oMainSynchThread.fileDownloaded(szProfile, szRemotefile)

                        Try
                            'If delete on replace is on
                            If m_actionrule = 0 Then
                                If m_iReplaceDownloadAction = 17 Then

                                    objFTP.FileDelete(szRemotefile)
                                    'writing the delete remote file into log file 
                                    m_oMainSynchThread.deletedRemoteFile(szProfile, szRemotefile)
                                End If
                            ElseIf m_actionrule = 1 Then
                                If m_irsize = 17 Then

                                    objFTP.FileDelete(szRemotefile)
                                    'writing the delete remote file into log file 
                                    m_oMainSynchThread.deletedRemoteFile(szProfile, szRemotefile)
                                End If

                            End If

                        Catch ftpEx As FtpException

                            'check if user has aborted
                            If ftpEx.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                                Throw ftpEx
                            End If

                            'writing the delete remote file into log file 
                            szRemotefile = szRemotefile.Replace("\", "/")
                            m_oMainSynchThread.errorInRemoteDeletion(szProfile, szRemotefile, ftpEx.Message)
                        End Try

                    Else ' BFileCheck =true
                        'creating the sub folders is not being create properly 
                        szRemotefile = szRemotefile.Replace("\", "/")
                        m_oMainSynchThread.errorInFileDownload(szProfile, szRemotefile, "Unable to create one of sub folders")

                    End If
                End If

            Catch ftpEx As FtpException
                'check if user has aborted
                If ftpEx.m_nNumber = FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    Throw ftpEx
                End If
                'wriritng a message in log window about the file which unable to exicute for downloading
                szRemotefile = szRemotefile.Replace("\", "/")
                m_oMainSynchThread.errorInFileDownload(szProfile, szRemotefile, ftpEx.Message)
            Catch ex As System.Exception
                Throw ex
            End Try
        Next i
    End Function
#End Region

    Public Function actualReplaceLocalDelete() As Object
        Dim szTempLocalAborted As String
        For i As Integer = 0 To arLstReplaceUpload.Count - 1
            Try
                ' Deletes every replace-upload entry without checking an action code, so the
                ' caller decides whether this runs. A file that still exists after the delete is
                ' logged as a permission failure.
                szTempLocalAborted = arLstReplaceUpload.Item(i)
                modLocalCopyFiles.LocalFileDelete(szTempLocalAborted)
                If File.Exists(szTempLocalAborted) Then
                    ' writing the delete local file into log file
                    m_oMainSynchThread.errorInLocalDeletion(szProfile, szTempLocalAborted, GetSTString(AFM_Message.AFM_Messages.perm))
                Else
                    m_oMainSynchThread.deletedLocalFile(szProfile, szTempLocalAborted)
                End If
            Catch ftpEx As FtpException
                ' FTP and thread-abort exceptions pass through to stop the run; any other error is
                ' logged for this file and the loop goes on.
                Throw ftpEx
            Catch ta As ThreadAbortException
                Throw ta
            Catch ex As Exception
                ' writing the delete local file into log file
                m_oMainSynchThread.errorInLocalDeletion(szProfile, szTempLocalAborted, ex.Message)

            End Try
        Next
    End Function

    ''' <summary>
    ''' Entries are "path*size"; the size is stripped and the path normalised to single forward
    ''' slashes before the remote delete.
    ''' </summary>
    Private Function actualReplaceRemoteDelete() As Object
        For i As Integer = 0 To arLstReplaceDownload.Count - 1
            Dim szTempRemoteAborted As String
            Dim lSize As Long
            Try

                szTempRemoteAborted = arLstReplaceDownload.Item(i)
                'check if the ftp is not disconnected
                If Not objFTP.IsConnected Then
                    Debug.WriteLine("trying to reconnect while deleting file " & szTempRemoteAborted)
                    ' Reading the sProfileRecord for the secific profile passed as argument
                    Dim oProfile As AFMProfileFunctions.modProfile.udtProfileRec = AFMProfileFunctions.modProfile.ProfileRead(szProfile)
                    ' Connecting to ftp server again if it is disconnected
                    ConnectToFTPServer(oProfile)
                    Debug.WriteLine("reconnected")
                End If

                'get remote file's size
                lSize = Val(szTempRemoteAborted.Substring(szTempRemoteAborted.IndexOf("*") + 1))
                'get remote filename (excluding file size)
                szTempRemoteAborted = szTempRemoteAborted.Substring(0, szTempRemoteAborted.IndexOf("*"))
                'verify it in windows to unix format..(\---->/)
                szTempRemoteAborted = szTempRemoteAborted.Replace("\", "/")
                szTempRemoteAborted = szTempRemoteAborted.Replace("//", "/")

                ' If user select delete specified on replace........


                objFTP.FileDelete(szTempRemoteAborted)

                'writing the delete remote file into log file
                m_oMainSynchThread.deletedRemoteFile(szProfile, szTempRemoteAborted)

            Catch ftpEx As FtpException
                'check if user has aborted
                If ftpEx.m_nNumber <> FTPErrors.E_CONTROL_CONNECTION_CLOSED Then
                    'writing the delete remote file into log file
                    m_oMainSynchThread.errorInRemoteDeletion(szProfile, szTempRemoteAborted, ftpEx.Message)
                Else
                    Throw ftpEx
                End If
            Catch ex As Exception
                Throw ex
            End Try
        Next
    End Function

#Region "    Hash table functions "
    ''' <summary>
    ''' Keys are paths with "\" turned into "/" and "//" collapsed, so lookups must normalise the
    ''' same way; the first date stored for a path wins and later ones are ignored.
    ''' </summary>
    Private Function addRemoteDate(ByVal szRemoteFileName As String, ByVal dtRemote As DateTime) As Object
        szRemoteFileName = szRemoteFileName.Replace("\", "/")
        szRemoteFileName = szRemoteFileName.Replace("//", "/")
        If Not m_hashDownloadDates.Contains(szRemoteFileName) Then
            m_hashDownloadDates.Add(szRemoteFileName, dtRemote)
        End If
    End Function

    ''' <summary>
    ''' Same rule as the other overload, with the date parsed from the listing's date and time
    ''' strings by oTime.
    ''' </summary>
    Private Function addRemoteDate(ByVal szRemoteFileName As String, ByVal szDate As String, ByVal szTime As String) As Object
        szRemoteFileName = szRemoteFileName.Replace("\", "/")
        szRemoteFileName = szRemoteFileName.Replace("//", "/")
        If Not m_hashDownloadDates.Contains(szRemoteFileName) Then
            Dim odtRemote As DateTime = oTime.getFormatedDate(szDate, szTime)
            m_hashDownloadDates.Add(szRemoteFileName, odtRemote)
        End If

    End Function

    ''' <summary>
    ''' Returns the default DateTime when the path was never recorded.
    ''' </summary>
    Private Function getRemotDate(ByVal szRemoteFileName As String) As DateTime
        szRemoteFileName = szRemoteFileName.Replace("\", "/")
        szRemoteFileName = szRemoteFileName.Replace("//", "/")
        If m_hashDownloadDates.Contains(szRemoteFileName) Then
            Return CType(m_hashDownloadDates.Item(szRemoteFileName), DateTime)
        End If
    End Function
#End Region

#Region " Function to write Import Messages to Debug file "
    Private Sub WriteToDebugFile(ByVal sMessage As String)
        'Write to text file for debugging

        Dim writer As New StreamWriter(New FileStream("Synchro_File_List_Build.rep", FileMode.Append))
        writer.WriteLine(sMessage)

        writer.Close()
    End Sub
#End Region

#Region " Function to check the limit of transfers while not registered "
    ''' <summary>
    ''' Returns True once an unregistered copy has made 100 transfers; otherwise it counts this
    ''' transfer. Example: unregistered, calls 1-100 return False and leave the count at 100, call
    ''' 101 returns True. Registered copies still increment the count.
    ''' </summary>
    Private Function CheckForSynchLimitCrossed() As Boolean
        If m_iTransferCount >= 100 And Not (ModuleMain.gRegStatus = ModuleMain.registration.Registered) Then
            Return True
        Else
            m_iTransferCount = m_iTransferCount + 1
            Return False
        End If
    End Function
#End Region
End Class
End Namespace
