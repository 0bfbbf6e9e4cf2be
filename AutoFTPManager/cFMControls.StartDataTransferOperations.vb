Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control
    'To find the time difference between client and server
    'Download info previously created in operationNotifier_evntStartFinalDownload()
    'The file to be deleted from the ftp server.Used in Notify dialog handlers
    'Profile information for the profile set up by the user
    'The upload file that gets aborted uploading 
    'The Download file that gets aborted downloading 
    'The list of the files and folders to be uploaded
    'The list of all the remote directories created successfully
    ' Resume Upload

    Public Sub DeleteLocalFileForStartDataTransfer()
        ' Even local deletions need a live queued connection. If connecting fails, nothing is
        ' deleted and nothing is logged here.
        If ConnectToServerForQueuedTransfer() = False Then
            Exit Sub
        End If

        Dim iCtr As Integer
        Dim ex As Exception

        ' Each entry is tried as a directory first, then as a file. A path that is neither is
        ' skipped without any log entry.
        For iCtr = 0 To m_arLstDeleteLocalFiles.Count - 1
            Try
                m_oFrmTransferProgress.Label1.Text = "Deleting : " & m_arLstDeleteLocalFiles(iCtr)

                ' Success is judged by whether the path still exists after LocalFileDelete, not by
                ' whether that call throws.
                If System.IO.Directory.Exists(m_arLstDeleteLocalFiles(iCtr)) = True Then
                    LocalFileDelete(m_arLstDeleteLocalFiles(iCtr))
                    'Checking if the file still exists
                    If System.IO.Directory.Exists(m_arLstDeleteLocalFiles(iCtr)) = True Then
                        ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Error in deleting file : " & m_arLstDeleteLocalFiles(iCtr) & " . Reason : " & GetSTString(AFM_Message.AFM_Messages.FILE_UNABLE_TOBE_DELETED))
                        ' Error-log rows hold three columns: the path, a summary, and the reason.
                        m_oFrmErrorLog.lvErrorLog.Items.Add(m_arLstDeleteLocalFiles(iCtr))
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(GetSTString(AFM_Message.AFM_Messages.FILE_UNABLE_TOBE_DELETED))
                    End If
                ElseIf System.IO.File.Exists(m_arLstDeleteLocalFiles(iCtr)) = True Then
                    LocalFileDelete(m_arLstDeleteLocalFiles(iCtr))
                    'Checking if the file still exists
                    If System.IO.File.Exists(m_arLstDeleteLocalFiles(iCtr)) = True Then
                        ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Error in deleting file : " & m_arLstDeleteLocalFiles(iCtr) & " . Reason : " & GetSTString(AFM_Message.AFM_Messages.FILE_UNABLE_TOBE_DELETED))
                        m_oFrmErrorLog.lvErrorLog.Items.Add(m_arLstDeleteLocalFiles(iCtr))
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(GetSTString(AFM_Message.AFM_Messages.FILE_UNABLE_TOBE_DELETED))
                    End If
                End If
            Catch ex
                ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Error in deleting file : " & m_arLstDeleteLocalFiles(iCtr) & " . Reason : " & ex.Message)
                m_oFrmErrorLog.lvErrorLog.Items.Add(m_arLstDeleteLocalFiles(iCtr))
                m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in deleting file")
                m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(ex.Message)
            End Try

        Next

    End Sub
    ''' <summary>
    ''' Unlike the upload and local-delete paths, this one does not call
    ''' ConnectToServerForQueuedTransfer first.
    ''' </summary>
    Public Sub DeleteRemoteFileforStartDataTransfer()

        Try
            m_oFrmTransferProgress.ProgressBar1.Value = 0

            If Not arLstUploadFiles Is Nothing Then
                If arLstUploadFiles.Count > 100 And gRegStatus <> registration.Registered And False Then
                    Exit Sub
                Else
                    ' Passes the upload list's count, or 0 when that list is Nothing.
                    m_oDownLoader = New cDownLoader(False, m_sProfileName, oDownloadList, oRemoteDeleteList, arLstUploadFiles.Count, Nothing, trvRemote, oTime)
                End If
            Else
                m_oDownLoader = New cDownLoader(False, m_sProfileName, oDownloadList, oRemoteDeleteList, 0, Nothing, trvRemote, oTime)
            End If
            m_oDownLoader.PerformDelete()

            ' Cleared only after PerformDelete returns. If it throws, the list is kept.
            oRemoteDeleteList = Nothing

        Catch exTA As System.Threading.ThreadAbortException
        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "DeleteRemoteFileforStartDataTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try

    End Sub
    Public Sub UploadFileForStartDataTransfer()
        Dim bContinue As Boolean
        Dim iCtr As Integer
        Dim szFileName As String
        Dim sDirectory As String
        Dim szLocalFileName As String
        Dim iFiletype As Integer

        Try

            If ConnectToServerForQueuedTransfer() = False Then
                Exit Sub
            End If

            ' The shared upload list is sorted in place. Callers see the new order, and the
            ' progress percentage follows it.
            arLstUploadFiles.Sort()

            If (gRegStatus <> registration.Registered) And False Then
                removeExceededUploadItems()
            End If

            For iCtr = 0 To arLstUploadFiles.Count - 1

                If (m_iProceed >= 100) And (gRegStatus <> registration.Registered) And False Then
                    Exit Sub
                End If

                bContinue = True

                szFileName = arLstUploadFiles(iCtr)
                m_szUploadFileAborted = szFileName
                ' Entries starting with "*" are files to upload. All other entries are folders to
                ' create remotely. The "*" is only a marker and is stripped before any path is
                ' built.
                If szFileName.StartsWith("*") Then
                    m_oFrmTransferProgress.Label1.Text = "Uploading: " & szFileName.Substring(1)
                Else
                    m_oFrmTransferProgress.Label1.Text = "Creating Remote Directory: " & szFileName
                End If
                Try

                    If szFileName.StartsWith("*") Then
                        szFileName = szFileName.Substring(1)
                        m_szUploadFileAborted = szFileName
                        If objProf.m_sLocalFolder.EndsWith("\") = False Then
                            ' Maps a local path to the remote one by cutting the local folder
                            ' prefix and adding the remote folder. With local folder "C:\data" and
                            ' item "C:\data\sub\a.txt", Substring(8) gives "sub\a.txt", so the
                            ' result is "/remote/sub\a.txt" before the separators are swapped.
                            szFileName = objProf.m_sRemoteFolder & "/" & szFileName.Substring(Len(objProf.m_sLocalFolder) + 1)
                        Else
                            ' When the local folder already ends in "\", such as "C:\data\", its
                            ' length alone skips the separator, so the same item again yields
                            ' "sub\a.txt".
                            szFileName = objProf.m_sRemoteFolder & "/" & szFileName.Substring(Len(objProf.m_sLocalFolder))
                        End If
                        szFileName = szFileName.Replace("\", "/")
                        'In case the file upload failed, the last proper directory name has to be stored

                        sDirectory = szFileName.Substring(0, szFileName.LastIndexOf("/"))
                    Else
                        ' Clearing the aborted name marks this entry as a folder, so the upload
                        ' branch below is skipped and only the directory is created.
                        m_szUploadFileAborted = ""
                        If objProf.m_sLocalFolder.EndsWith("\") = False Then
                            szFileName = objProf.m_sRemoteFolder & "/" & szFileName.Substring(Len(objProf.m_sLocalFolder) + 1)
                        Else
                            szFileName = objProf.m_sRemoteFolder & "/" & szFileName.Substring(Len(objProf.m_sLocalFolder))
                        End If
                        szFileName = szFileName.Replace("\", "/")
                        'if the iCtr'th item in the upload list is not a folder
                        sDirectory = szFileName
                    End If

                    'Check if the directory szFilename has already been created  
                    If arLstDirsUploaded.IndexOf(sDirectory) = -1 Then
                        Debug.Write(System.Threading.Thread.CurrentThread.Name & "au2")
                        bContinue = createRemoteDir(sDirectory)
                        If bContinue = True Then
                            ' Only folders created successfully are remembered. A failed folder is
                            ' tried again for each later entry under it, and each failure is
                            ' logged again.
                            arLstDirsUploaded.Add(sDirectory)
                        End If
                    End If

                    If (bContinue = True) And (Not m_szUploadFileAborted = "") Then
                        'full name of the file on the local system

                        szLocalFileName = objProf.m_sLocalFolder & "\" & szFileName.Substring(Len(objProf.m_sRemoteFolder) + 1)
                        szLocalFileName = szLocalFileName.Replace("/", "\")
                        ' With a local folder ending in "\", the line above gives "C:\data\" & "\"
                        ' & "sub\a.txt"; collapsing "\\" turns that into "C:\data\sub\a.txt". The first
                        ' character is left out, so the leading "\\" of a network path stays.
                        szLocalFileName = szLocalFileName.Substring(0, 1) & szLocalFileName.Substring(1).Replace("\\", "\")

                        ' Counts every file handed to the FTP engine, including resumes. It is
                        ' never reset in this method, so it accumulates across calls.
                        m_iProceed += 1
                        'This equals is case insenstive
                        If (m_szPreviouslyUploadFileAborted.ToLower = szFileName.ToLower) Or (m_szPreviouslyUploadFileAborted & "$SafeTransfer$").ToLower = szFileName.ToLower Then
                            m_QueueObjFTP.FileResumeUpLoad(szLocalFileName, szFileName)
                        Else
                            'If the file extension is found in the list then get
                            'the type of upload (binary or image)
                            iFiletype = getfileTransferType(szLocalFileName)
                            ' A result of -1 means the extension is not in the transfer-type list.
                            ' Such files go in image mode.
                            If iFiletype <> -1 Then
                                ' TrimFilename is applied only to fresh uploads. A resumed upload
                                ' keeps the untrimmed remote name.
                                szFileName = TrimFilename(szFileName)
                                m_QueueObjFTP.FileUpLoad(szLocalFileName, szFileName, CType(iFiletype, modFTPDecl.FTPTransferType))
                            Else
                                szFileName = TrimFilename(szFileName)
                                m_QueueObjFTP.FileUpLoad(szLocalFileName, szFileName, modFTPDecl.FTPTransferType.TRANSFER_IMAGE)
                            End If
                        End If
                    ElseIf bContinue = False Then
                        'Log the error
                        ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server returned error is creating directory : " & sDirectory)
                        m_oFrmErrorLog.lvErrorLog.Items.Add(sDirectory)
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in creating remote directory")
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Unknown error")
                    End If
                Catch exTA As Threading.ThreadAbortException
                    ' Caught first so an abort skips the logging handlers below. The runtime
                    ' re-raises ThreadAbortException at the end of any catch anyway.
                    Throw exTA
                Catch ex As FtpException
                    ' This one error code is rethrown. It reaches the outer catch, which
                    ' logs it and ends the remaining uploads. Every other FtpException is
                    ' logged and the loop goes on.
                    If ex.m_nNumber = -2147220367 Then
                        Debug.WriteLine(vbCrLf & ex.Message)
                        Throw ex
                    End If
                    ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server returned error in uploading file : " & m_szUploadFileAborted & ". Reason : " & ex.Message)
                    m_oFrmErrorLog.lvErrorLog.Items.Add(m_szUploadFileAborted)
                    m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                    m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(ex.Message)
                Catch ex As Exception
                    ' The cursor is restored before deciding whether to log the error or rethrow
                    ' it.
                    Cursor = m_NormalCursor

                    'If the error is Access is denied - due to security_permission - then just log the error in errorlog 
                    'and continue uploading rest of the files.
                    If ex.GetType().Equals(GetType(System.UnauthorizedAccessException)) = True Then
                        ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server returned error in uploading file : " & m_szUploadFileAborted & ". Reason : " & ex.Message)
                        m_oFrmErrorLog.lvErrorLog.Items.Add(m_szUploadFileAborted)
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
                        m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(ex.Message)
                    Else
                        Debug.WriteLine(vbCrLf & ex.Message)
                        ' A rethrow here stops all remaining items, because the outer catch
                        ' logs it and does not resume the loop. In that case the bar is not set to 100 and
                        ' m_szUploadFileAborted keeps the failing file's name.
                        Throw ex
                    End If
                End Try

                'make this as percentage multiply by 100 then divide by None.of items
                m_oFrmTransferProgress.ProgressBar1.Value = CInt((100 * (iCtr + 1)) / (arLstUploadFiles.Count))
                ' The percentage above is computed in Double and rounded by CInt. With 3 items it
                ' shows 33, 67 and then 100.
                m_szUploadFileAborted = ""

            Next
            m_szUploadFileAborted = ""
            m_oFrmTransferProgress.ProgressBar1.Value = 100
        Catch exTA As Threading.ThreadAbortException
        Catch ex As Exception
            ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Server returned error in uploading file : " & m_szUploadFileAborted & ". Reason : " & ex.Message)
            m_oFrmErrorLog.lvErrorLog.Items.Add(m_szUploadFileAborted)
            m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add("Error in uploading file")
            m_oFrmErrorLog.lvErrorLog.Items(m_oFrmErrorLog.lvErrorLog.Items.Count - 1).SubItems.Add(ex.Message)
        End Try

    End Sub
    Public Sub DownloadFileForStartDataTransfer()

        Try
            m_oFrmTransferProgress.ProgressBar1.Value = 0

            If Not arLstUploadFiles Is Nothing Then
                If arLstUploadFiles.Count > 100 And gRegStatus <> registration.Registered And False Then
                    Exit Sub
                Else
                    m_oDownLoader = New cDownLoader(False, m_sProfileName, oDownloadList, oRemoteDeleteList, arLstUploadFiles.Count, Nothing, trvRemote, oTime)
                End If
            Else
                m_oDownLoader = New cDownLoader(False, m_sProfileName, oDownloadList, oRemoteDeleteList, 0, Nothing, trvRemote, oTime)
            End If

            m_oDownLoader.PerformDownLoad()
            ' Cleared only after PerformDownLoad returns. A thrown error leaves the download list
            ' in place.
            oDownloadList = Nothing

        Catch exTA As Threading.ThreadAbortException
        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = Me.Name
                .SubroutineNameForBug = "DownloadFileForStartDataTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try

    End Sub
    ''' <summary>
    ''' Only the label is updated here. The bar moves in m_oDownLoader_SetPerAfterFinishedDelete.
    ''' </summary>
    Private Sub m_oDownLoader_StartingDeleteOfItemNew(ByVal sFileOrFolderPath As String, ByVal iCurrent As Integer, ByVal iTotal As Integer) Handles m_oDownLoader.StartingDeleteOfItemNew
        m_oFrmTransferProgress.Label1.Text = "Deleting : " & sFileOrFolderPath

    End Sub

    Private Sub m_oDownLoader_FinishedDelete(ByVal sFileOrFolderPath As String) Handles m_oDownLoader.FinishedDelete

    End Sub
    ''' <summary>
    ''' iPer becomes the bar value directly, so it must stay within the bar's Minimum to Maximum
    ''' range (0 to 100 by default). Otherwise ProgressBar throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub m_oDownLoader_SetPerAfterFinishedDelete(ByVal iPer As Short) Handles m_oDownLoader.SetPerAfterFinishedDelete
        m_oFrmTransferProgress.ProgressBar1.Value = iPer
        m_szDownloadFileAborted = ""

    End Sub
    Private Sub cmbLocal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLocal.Click

    End Sub
    Private Sub cmbRemote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRemote.Click

    End Sub
    ''' <summary>
    ''' True only while the remote pane has focus. The back and forward state follows this flag.
    ''' </summary>
    Public Function IsRemotefocus() As Boolean
        If bIsRemoteFocused = True Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The pane with the highlighted heading is the one the toolbar and the menus act on.
    ''' </summary>
    Private Sub HighLightLocal()
        bIsRemoteFocused = False
        lblLocalHeading.BackColor = SystemColors.Highlight
        lblLocalHeading.ForeColor = SystemColors.HighlightText
        lblRemoteHeading.BackColor = SystemColors.Control
        lblRemoteHeading.ForeColor = SystemColors.ControlText
        showLocalStatus()
    End Sub
    Private Sub HighLightRemote()
        bIsRemoteFocused = True
        lblRemoteHeading.BackColor = SystemColors.Highlight
        lblRemoteHeading.ForeColor = SystemColors.HighlightText
        lblLocalHeading.BackColor = SystemColors.Control
        lblLocalHeading.ForeColor = SystemColors.ControlText
        showRemoteStatus()
    End Sub
    Private Sub DisableActions()
        gfrm_main.disableFileManagerControls()
    End Sub
    Private Sub EnableActions()
        gfrm_main.enableFileManagerControls()
    End Sub
    ''' <summary>
    ''' Text shown on the overlay that hides the remote list while it is filled.
    ''' </summary>
    Private Sub WriteToRemoteLVHide(ByVal sText As String)
        lblRemoteListHideChild.Text = sText
    End Sub
    Public ReadOnly Property Profilename() As String
        Get
            Return m_sProfileName
        End Get
    End Property
    Public Sub EnableDisableRemote()
        Try
            ' A list that is Nothing leaves the button's state unchanged. Only the toolbar buttons
            ' are set here, not the View menu items.
            If Not sRemoteBackList Is Nothing Then

                If sRemoteBackList.Count > 0 Then
                    g_oFrmMain.tbBack.Enabled = True
                Else
                    g_oFrmMain.tbBack.Enabled = False
                End If
            End If

            If Not sRemoteForwardList Is Nothing Then
                If sRemoteForwardList.Count > 0 Then
                    g_oFrmMain.tbForward.Enabled = True
                Else
                    g_oFrmMain.tbForward.Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub EnableDisableLocal()
        Try
            ' Local and remote share tbBack and tbForward, so whichever of these two methods runs
            ' last decides their state.
            If Not m_arLstLocalBack Is Nothing Then

                If m_arLstLocalBack.Count > 0 Then
                    g_oFrmMain.tbBack.Enabled = True
                Else
                    g_oFrmMain.tbBack.Enabled = False
                End If
            End If

            If Not m_arLstLocalForward Is Nothing Then
                If m_arLstLocalForward.Count > 0 Then
                    g_oFrmMain.tbForward.Enabled = True
                Else
                    g_oFrmMain.tbForward.Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    'When on the local portion if we navigate to a folder 
    'which is equal to the last item in the remote portion 
    'of the backlist then we remove out that last item in the 
    'remote portion beforehand. This enables the control to navigate
    'correctly and rempves the extra item from the backlist
    Private Function checkForRemoteOneLevelBack(ByVal szLocalDir As String)
        ' Returns no value. Every exit yields Nothing, and errors are shown in a modal report
        ' dialog.
        Try
            'Check the value of the "AutoNavigation" feature 
            If gfrm_main.mnuToolsAutoNavigation.Checked = False Then Exit Function
            ' A path ending in "\", such as a drive root "C:\", has no leaf folder name to
            ' compare, so nothing is done.
            If szLocalDir.EndsWith("\") Then Exit Function
            Dim szTmp As String

            '.. Extract the last trailing string which would be
            '.. like ("folder2")
            szTmp = szLocalDir.Substring(szLocalDir.LastIndexOfAny("\/".ToCharArray) + 1)
            'Make this lower case since the remote Dir are all in lower case
            szTmp = szTmp.ToLower
            ' For "C:\data\Folder2" the leaf is "folder2". A remote address ending in "/folder2"
            ' steps remote back one level. The leading "/" keeps "/pub/xfolder2" from matching.
            If GetLastItemFromRemoteAddressbar.ToLower.EndsWith("/" & szTmp) Then
                RemoteTB_Back()
            End If

        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "checkForRemoteOneLevelBack"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try
    End Function
    'When on the remote portion if we navigate to a folder 
    'which is equal to the last item in the local portion 
    'of the backlist then we remove out that last item in the 
    'local portion beforehand. This enables the control to navigate
    'correctly and rempves the extra item from the backlist
    Private Function checkForLocalOneLevelBack(ByVal szRemoteDir As String)
        Try
            'Check the value of the "AutoNavigation" feature 
            If gfrm_main.mnuToolsAutoNavigation.Checked = False Then Exit Function
            ' "My Computer" is the local root entry and has no path to compare.
            If GetPathForList() = "My Computer" Then Exit Function
            If szRemoteDir.EndsWith("/") Then Exit Function
            Dim szTmp As String

            '.. Extract the last trailing string which would be
            '.. like ("folder2")
            szTmp = szRemoteDir.Substring(szRemoteDir.LastIndexOf("/") + 1)
            'Make this lower case since the remote Dir are all in lower case
            szTmp = szTmp.ToLower
            Dim szLocalPath As String = GetPathForList().ToLower
            If szLocalPath.EndsWith("\" & szTmp) Or szLocalPath.EndsWith("/" & szTmp) Then
                LocalTB_Back()
            End If

        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "checkForLocalOneLevelBack"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try
    End Function
    'When on the local portion if we navigate to a folder 
    'which is equal to the last item in the remote portion 
    'of the FwdList then we remove out that last item in the 
    'remote portion beforehand. This enables the control to navigate
    'correctly and removes one item from the FwdList
    Private Function checkForRemoteOneLevelForward(ByVal szLocalDir As String)
        Try
            'Check the value of the "AutoNavigation" feature 
            If gfrm_main.mnuToolsAutoNavigation.Checked = False Then Exit Function
            If szLocalDir.EndsWith("\") Then Exit Function
            If sRemoteForwardList Is Nothing = False Then
                If sRemoteForwardList.Count > 0 Then
                    Dim szTmp As String

                    '.. Extract the last trailing string which would be
                    '.. like ("folder2")
                    szTmp = szLocalDir.Substring(szLocalDir.LastIndexOfAny("\/".ToCharArray) + 1)
                    'Make this lower case since the remote Dir are all in lower case
                    szTmp = szTmp.ToLower
                    Dim sRecord As String
                    ' The last element is the top of the forward stack.
                    sRecord = sRemoteForwardList(sRemoteForwardList.Count - 1)
                    ' The root "/" has no leaf name, so it can never match.
                    If String.Compare(sRecord, "/") = 0 Then Exit Function
                    sRecord = sRecord.Substring(sRecord.LastIndexOf("/") + 1)
                    sRecord = sRecord.ToLower
                    ' Both sides are lowercased first, so the match ignores case.
                    If String.Compare(sRecord, szTmp) = 0 Then
                        RemoteTB_Forward()
                    End If
                End If
            End If

        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "checkForRemoteOneLevelForward"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try
    End Function
    'When on the remote portion if we navigate to a folder 
    'which is equal to the last item in the local portion 
    'of the FwdList then we remove out that last item in the 
    'local portion beforehand. This enables the control to navigate
    'correctly and removes one item from the FwdList
    Private Function checkForLocalOneLevelForward(ByVal szRemoteDir As String)
        Try
            'Check the value of the "AutoNavigation" feature 
            If gfrm_main.mnuToolsAutoNavigation.Checked = False Then Exit Function
            If m_arLstLocalForward Is Nothing = False Then
                If m_arLstLocalForward.Count > 0 Then
                    Dim szTmp As String

                    '.. Extract the last trailing string which would be
                    '.. like ("folder2")
                    szTmp = szRemoteDir.Substring(szRemoteDir.LastIndexOf("/") + 1)
                    'Make this lower case since the FwdList Dir are all in lower case
                    szTmp = szTmp.ToLower
                    Dim sRecord As String
                    sRecord = m_arLstLocalForward(m_arLstLocalForward.Count - 1)
                    ' "My Computer" as the next forward entry has no folder name to compare.
                    If String.Compare(sRecord, "My Computer") = 0 Then Exit Function
                    sRecord = sRecord.Substring(sRecord.LastIndexOfAny("\/".ToCharArray) + 1)
                    sRecord = sRecord.ToLower
                    If String.Compare(sRecord, szTmp) = 0 Then
                        LocalTB_Forward()
                    End If
                End If
            End If

        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "checkForLocalOneLevelForward"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try
    End Function
    'Enables the Forward/back Control accordingly 
    Private Sub EnableBack(ByVal flg As Boolean)
        Try
            ' The toolbar button and the View menu item are always set together.
            If flg = True Then
                g_oFrmMain.tbBack.Enabled = True
                g_oFrmMain.mnuViewGoBack.Enabled = True
            Else
                g_oFrmMain.tbBack.Enabled = False
                g_oFrmMain.mnuViewGoBack.Enabled = False
            End If
        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "EnableBack"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try


    End Sub
    'Enables the Forward/back Control accordingly 
    Private Sub EnableForward(ByVal flg As Boolean)
        Try
            If flg = True Then
                g_oFrmMain.tbForward.Enabled = True
                g_oFrmMain.mnuViewGoForward.Enabled = True
            Else
                g_oFrmMain.tbForward.Enabled = False
                g_oFrmMain.mnuViewGoForward.Enabled = False
            End If
        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "EnableForward"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try

    End Sub
    'Enable/Disable the Forward/Back buttons on selection change 
    'of the ts here we need to Enable the forward/back acc to 
    'the member variable count
    Public Function EnableForSChange()
        Try
            ' Unlike EnableDisableRemote and EnableDisableLocal, a list that is Nothing disables
            ' the button here. The menu items are set through EnableBack and EnableForward as
            ' well.
            If bIsRemoteFocused = True Then
                If Not sRemoteBackList Is Nothing Then

                    If sRemoteBackList.Count > 0 Then
                        EnableBack(True)
                    Else
                        EnableBack(False)
                    End If
                Else
                    EnableBack(False)
                End If


                If Not sRemoteForwardList Is Nothing Then

                    If sRemoteForwardList.Count > 0 Then
                        EnableForward(True)
                    Else
                        EnableForward(False)
                    End If
                Else
                    EnableForward(False)
                End If
            Else

                If Not m_arLstLocalBack Is Nothing Then
                    If m_arLstLocalBack.Count > 0 Then
                        EnableBack(True)
                    Else
                        EnableBack(False)
                    End If
                Else
                    EnableBack(False)
                End If

                If Not m_arLstLocalForward Is Nothing Then
                    If m_arLstLocalForward.Count > 0 Then
                        EnableForward(True)
                    Else
                        EnableForward(False)
                    End If
                Else
                    EnableForward(False)
                End If
            End If
        Catch ex As Exception
            Dim objSndErr As New frmSendError
            With objSndErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "EnableForSChange"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSndErr.ShowDialog()
        End Try
    End Function
End Class
End Namespace
