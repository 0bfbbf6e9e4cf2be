' Implements copy and paste between a remote FTP listing (lstFMRemote) and a local folder listing
' (lstFMLocal) through the system clipboard. Copying from the remote side stores one
' star-separated text record per selected item under a clipboard format named after the current
' profile, while copying from the local side stores ordinary FileDrop paths. Paste checks which of
' the two formats is present and starts a single-apartment worker thread. Pasting into the remote
' side uploads the local files and, for a cut, deletes the sources afterwards; pasting into the
' local side either copies or moves local files or downloads the remote records into the current
' local folder. The two transfer threads, the progress form and bIsDataTransferUnderWay are shared
' between the UI thread and the worker, so a paste is refused while either thread is alive.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports System.Threading
Imports System.IO
Imports System.Windows.Forms

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

    'Variables for the copy/cut/paste b/w remote and local


    Private Function areFilesPresentInClipboard() As Boolean
        ' Mono gives Nothing for an empty clipboard, where Windows gives an empty data object.
        Dim iData As IDataObject = If(Clipboard.GetDataObject(), New DataObject)
        ' True when the clipboard holds either local paths or remote records for this profile;
        ' records copied under another profile use a different format name and count as absent.
        If (iData.GetDataPresent(DataFormats.FileDrop)) Then
            Return True
        ElseIf (iData.GetDataPresent("AFM Remote Format " & m_sProfileName)) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same test restricted to FileDrop; LocalTB_Paste uses it to tell a local-to-local paste,
    ''' which runs without a progress form, from a download.
    ''' </summary>
    Private Function areLocalFilesPresentInClipboard() As Boolean
        Dim iData As IDataObject = If(Clipboard.GetDataObject(), New DataObject)
        If (iData.GetDataPresent(DataFormats.FileDrop)) Then
            Return True


        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Routes paste to whichever listing has focus: the remote side uploads what is on the
    ''' clipboard, the local side downloads or copies it.
    ''' </summary>
    Public Function operationPaste()
        If bIsRemoteFocused = True Then
            RemoteTB_Paste()
        Else
            LocalTB_Paste()
        End If
    End Function

    ''' <summary>
    ''' Puts the focused listing's selection on the clipboard, either in the remote record format or
    ''' as FileDrop paths; nothing happens when no item is selected.
    ''' </summary>
    Public Function operationCopy()
        Dim iData As DataObject
        Dim szFilesToCopyOnRemote() As String

        Dim i As Integer
        Dim iFormatRemoteToCopy As System.Windows.Forms.DataFormats.Format
        Dim iDataObj As DataObject
        Dim szFilesToCopyOnLocal() As String

        Dim j As Integer
        If bIsRemoteFocused = True Then
            If lstFMRemote.SelectedItems.Count = 0 Then
                Exit Function
            End If

            For i = 0 To lstFMRemote.SelectedItems.Count - 1
                ReDim Preserve szFilesToCopyOnRemote(i)
                szFilesToCopyOnRemote(i) = lstFMRemote.SelectedItems(i).Text
                'Copy the name of the parent dir of the file also 
                szFilesToCopyOnRemote(i) = szFilesToCopyOnRemote(i) & "*" & GetLastItemFromRemoteAddressbar()

                ' Items whose column 4 text starts with d, or with l (the prefix IsLinkItem treats
                ' as a link), are marked True the same way folders are.
                If (lstFMRemote.SelectedItems(i).SubItems(4).Text.StartsWith("d") Or lstFMRemote.SelectedItems(i).SubItems(4).Text.StartsWith("l")) Then
                    szFilesToCopyOnRemote(i) = szFilesToCopyOnRemote(i) & "*" & "True" 'Flag the file as dir "True"
                Else
                    szFilesToCopyOnRemote(i) = szFilesToCopyOnRemote(i) & "*" & "False" 'Flag the file as file "False"
                End If
                szFilesToCopyOnRemote(i) = szFilesToCopyOnRemote(i) & "*" & lstFMRemote.SelectedItems(i).SubItems(3).Text
                ' Val keeps only the leading number of the size column, so "1024" stays 1024 and
                ' text with no leading digits becomes 0.
                szFilesToCopyOnRemote(i) = szFilesToCopyOnRemote(i) & "*" & CStr(Val(lstFMRemote.SelectedItems(i).SubItems(1).Text))

            Next
            ' Blanks any FileDrop list on the current clipboard object before the remote records
            ' are placed, so the two formats are not offered together.
            clearLocalClipboardData()


            ' Because the format name includes the profile name, checkFilesInClipboard under
            ' another profile does not recognise these records.
            iFormatRemoteToCopy = DataFormats.GetFormat("AFM Remote Format " & m_sProfileName)
            iData = New DataObject(iFormatRemoteToCopy.Name, szFilesToCopyOnRemote)
            Clipboard.SetDataObject(iData)
        Else
            If lstFMLocal.SelectedItems.Count = 0 Then
                Exit Function
            End If

            For j = 0 To lstFMLocal.SelectedItems.Count - 1
                ReDim Preserve szFilesToCopyOnLocal(j)
                ' Joins folder and item name, then collapses doubled backslashes; for a drive root
                ' C:\ and item x.txt, "C:\\x.txt" becomes "C:\x.txt".
                szFilesToCopyOnLocal(j) = GetPathForList() & "\" & lstFMLocal.SelectedItems(j).Text
                szFilesToCopyOnLocal(j) = szFilesToCopyOnLocal(j).Replace("\\", "\")

            Next

            ' Blanks this profile's remote records before the local paths replace them, mirroring
            ' the remote branch.
            clearRemoteClipboardData()
            iDataObj = New DataObject(DataFormats.FileDrop, szFilesToCopyOnLocal)
            Clipboard.SetDataObject(iDataObj)


        End If
    End Function


    ''' <summary>
    ''' Blanks the FileDrop entry if present; operationCopy calls it before storing remote records.
    ''' </summary>
    Private Function clearLocalClipboardData()
        Dim iCBDataObj As IDataObject
        iCBDataObj = If(Clipboard.GetDataObject(), New DataObject)
        If iCBDataObj.GetDataPresent(DataFormats.FileDrop) Then
            iCBDataObj.SetData(DataFormats.FileDrop, "")
        End If

    End Function
    ''' <summary>
    ''' Counterpart for the profile's remote format, called before local paths are stored.
    ''' </summary>
    Private Function clearRemoteClipboardData()
        Dim iCBDataObj As IDataObject
        iCBDataObj = If(Clipboard.GetDataObject(), New DataObject)
        If iCBDataObj.GetDataPresent("AFM Remote Format " & m_sProfileName) Then
            iCBDataObj.SetData("AFM Remote Format " & m_sProfileName, "")
        End If

    End Function

    ''' <summary>
    ''' Upload entry point on the UI thread. After the guards it builds the upload list, then
    ''' creates the progress form around the new thread before starting it, because
    ''' directRemotePaste writes to m_oFrmProgress as its first step.
    ''' </summary>
    Private Sub RemoteTB_Paste()
        Try
            ' A busy cursor means another operation is running on this control, so the paste is
            ' ignored without a message.
            If Cursor = m_BusyCursor Then
                Exit Sub
            End If
            If Not (m_oDirectTransferThread Is Nothing) Then
                ' A paste is refused while the other transfer thread is still alive.
                If m_oDirectTransferThread.IsAlive Then
                    ShowMsgBox(AFM_Message.AFM_Messages.errCopyMoveUnderway, gfrm_main)

                    Exit Sub
                End If
            End If
            If Not m_threadDataTransfer Is Nothing Then
                If m_threadDataTransfer.IsAlive Then
                    ShowMsgBox(AFM_Message.AFM_Messages.errCopyMoveUnderway, gfrm_main)
                    Exit Sub
                End If
            End If
            If Not (gRegStatus = registration.Registered) And False Then
                showNag()
            End If

            ' True means the paste must stop (a drive was selected, or the clipboard holds remote
            ' records), so no thread is created.
            If fillDirectPasteList() = True Then
                Exit Sub
            End If

            'Provision to start a Copy Thread

            m_oDirectTransferThread = New Thread(AddressOf directRemotePaste)
            m_oDirectTransferThread.Name = "Direct transfer for File Manager"
            ' The worker reads the clipboard in checkForLocalMoveToRemote, and Windows Forms
            ' clipboard calls need a single-threaded apartment.
            m_oDirectTransferThread.SetApartmentState(ApartmentState.STA)


            ' Any earlier progress form is closed and disposed, so only one form is bound to a
            ' transfer thread at a time.
            If Not (m_oFrmProgress Is Nothing) Then
                m_oFrmProgress.Close()
                m_oFrmProgress.Dispose()
                m_oFrmProgress = Nothing
            End If
            m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, AFMProfileFunctions.modProfile.GetProfileDescForName(m_sProfileName))

            m_oFrmProgress.lblFile.Text = "Starting upload operations, please wait..."
            m_oFrmProgress.lblOverall.Text = "Preparing for upload operations..."
            m_oFrmProgress.Owner = gfrm_main
            m_oFrmProgress.Show()
            m_oDirectTransferThread.Start()
        Catch thExc As ThreadAbortException
            m_bDragUpload = False
            bIsDataTransferUnderWay = False

        Catch exc As Exception
            m_bDragUpload = False
            bIsDataTransferUnderWay = False
            Dim frmErr As New frmSendError
            With frmErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Paste"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            frmErr.ShowDialog()
        End Try

    End Sub
    ''' <summary>
    ''' Worker body for upload: connects with retries, uploads, deletes local sources for a cut,
    ''' then runs post operations; each failure path closes the progress form and reports the error.
    ''' </summary>
    Private Sub directRemotePaste()
        Try
            m_oFrmProgress.Text = AFMProfileFunctions.modProfile.GetProfileDescForName(m_sProfileName) & ":Uploading items"

            Dim iRetry As Integer
            ' Tries up to m_iLoginRetries connections; an FtpException on an earlier attempt is
            ' swallowed and the loop retries, while one on the final attempt goes to the outer
            ' FtpException handler.
            For iRetry = 0 To objProf.m_iLoginRetries - 1
                Try

                    ConnectToFTPServerForDataTransfer(objProf)
                    If m_oDataFTP.IsConnected() = True Then


                        Exit For
                    End If
                Catch exFTP As FtpException
                    If iRetry = objProf.m_iLoginRetries - 1 Then
                        Throw exFTP
                    End If

                End Try
            Next
            ' iRetry ends equal to the retry count only when every attempt returned without an
            ' exception yet left m_oDataFTP unconnected; with 3 retries, three such attempts leave
            ' iRetry at 3 and show the not-connected message.
            If iRetry > 0 AndAlso iRetry = objProf.m_iLoginRetries Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_N_CONNECTED_MSG, objProf.m_sHostName, gfrm_main)
                bIsDataTransferUnderWay = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                Exit Sub
            End If

            m_bConnected = True
            ' The order matters: sources of a cut are deleted only after performDirectUpload has
            ' returned and m_bDoNotContinue is still False, and post operations run last.
            performDirectUpload(False)
            If m_bDoNotContinue = False Then checkForLocalMoveToRemote()
            performPostOperations(False)

        Catch exFTP As FtpException
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.errRestoreFromDBFail, exFTP.Message, gfrm_main)
            bIsDataTransferUnderWay = False

            m_oFrmProgress.m_bAbortThread = False
            m_oFrmProgress.Close()

            Exit Sub
        Catch ex As Exception
            bIsDataTransferUnderWay = False

            ' Exceptions are told apart by exact type or by message text: a thread abort still
            ' runs performPostOperations(True), socket and general I/O errors get a message box,
            ' and anything else opens the error report form.
            If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                performPostOperations(True)

            ElseIf ex.Message.IndexOf("System.Net.Sockets.Socket") <> -1 Then
                ' Socket failures are recognised by the message text containing
                ' System.Net.Sockets.Socket and are reported as a closed connection.
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                bIsDataTransferUnderWay = False
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.errRestoreFromDBFail, "Connection closed by remote host", gfrm_main)


            ElseIf IsGenIOException(ex) = True Then
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                bIsDataTransferUnderWay = False
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.errRestoreFromDBFail, ex.Message, gfrm_main)

            Else
                m_bDragUpload = False
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                Dim frmErr As New frmSendError
                With frmErr
                    .FormNameForBug = "cFMControls"
                    .SubroutineNameForBug = "directRemotePaste"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmErr.ShowDialog()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' After an upload, turns a cut into a move: when the shell drop effect is Move (isCutOrCopy
    ''' returns 2), each clipboard path is deleted, folders recursively.
    ''' </summary>
    Private Function checkForLocalMoveToRemote()
        Dim iCBData As IDataObject = Clipboard.GetDataObject
        If iCBData.GetDataPresent(DataFormats.FileDrop) Then


            Dim iCutOrCopy As Integer = isCutOrCopy()
            If iCutOrCopy = 2 Then

                Dim outList() As String = CType(iCBData.GetData(DataFormats.FileDrop, False), String())
                Dim ex As Exception
                For Each o As String In outList

                    ' A failure on one path is ignored so the remaining sources are still deleted;
                    ' the failed item simply stays on disk.
                    Try
                        If Directory.Exists(o) = True Then
                            Directory.Delete(o, True)

                        Else
                            File.Delete(o)
                        End If

                    Catch ex
                    End Try

                Next
            End If

        End If
    End Function
    ''' <summary>
    ''' Prepares an upload from FileDrop paths: records the remote target folder and the local
    ''' parent folder, and collects the paths into m_arLstConfirmList. Returns True to stop the
    ''' paste, False to let RemoteTB_Paste start the thread.
    ''' </summary>
    Private Function fillDirectPasteList() As Boolean
        Dim iRet As Boolean
        ' 0 means local paths, 1 means remote records, -1 means neither.
        Dim iR As Integer = checkFilesInClipboard()
        If iR = 0 Then
            Dim iCBData As IDataObject = Clipboard.GetDataObject

            If iCBData.GetDataPresent(DataFormats.FileDrop) Then
                Dim outList As String() = CType(iCBData.GetData(DataFormats.FileDrop, False), String())
                Dim szFilePath As String

                Dim szLocalPath As String

                m_szRemoteCurDir = GetLastItemFromRemoteAddressbar()

                m_oFrmConfirmFileUpload = New frmOverWriteFile

                m_oFrmConfirmFolderUpload = New frmOverWriteFolder
                m_arLstConfirmList = New ArrayList

                m_arLstDirectUpload.Clear()

                For Each sz As String In outList
                    szFilePath = sz

                    szLocalPath = szFilePath
                    ' A whole drive cannot be uploaded; one drive in the list stops the entire
                    ' paste with a message, even though items before it are already collected.
                    If checkIsDrive(szLocalPath) = True Then

                        ShowMsgBox(AFM_Message.AFM_Messages.errNoCopyDrives, Me)
                        iRet = True
                        GoTo Exit_Function
                    End If


                    ' Keeps the text before the last backslash, so "C:\data\a.txt" gives "C:\data"
                    ' and "C:\a.txt" gives "C:"; it is overwritten per item, so the last item's
                    ' folder remains.
                    m_szLocalCurDir = szLocalPath.Substring(0, szLocalPath.LastIndexOf("\"))
                    If m_szLocalCurDir.EndsWith("\") Then
                        m_szLocalCurDir = m_szLocalCurDir.Substring(0, m_szLocalCurDir.Length - 1)
                    End If

                    If Directory.Exists(szFilePath) = True Then
                        ' Folders are added only once even if listed twice, while files are added
                        ' every time they appear.
                        If m_arLstConfirmList.IndexOf(szFilePath) = -1 Then
                            m_arLstConfirmList.Add(szFilePath)

                        End If
                    Else
                        m_arLstConfirmList.Add(szFilePath)
                    End If

                Next


            End If


            ' For -1 (nothing usable) iRet keeps its default False as well, so the caller still
            ' starts the upload thread.
            iRet = False
        ElseIf iR = 1 Then
            ' Remote records cannot be pasted onto the remote side, so the paste stops without a
            ' message.
            iRet = True
            GoTo Exit_Function
        Else

        End If
Exit_Function:
        fillDirectPasteList = iRet
    End Function
    ''' <summary>
    ''' FileDrop is tested first, so if both formats were present the local paths win.
    ''' </summary>
    Private Function checkFilesInClipboard() As Integer
        Dim iData As IDataObject = If(Clipboard.GetDataObject(), New DataObject)
        If (iData.GetDataPresent(DataFormats.FileDrop)) Then
            Return 0
        ElseIf (iData.GetDataPresent("AFM Remote Format " & m_sProfileName)) Then
            Return 1
        Else

            Return -1
        End If
    End Function
    ''' <summary>
    ''' Download and local-paste entry point on the UI thread, with the same guards as
    ''' RemoteTB_Paste plus a check on the local folder; the thread is started in every case, but
    ''' the progress form only when the clipboard lacks local files.
    ''' </summary>
    Private Sub LocalTB_Paste()
        Try
            If Cursor = m_BusyCursor Then
                Exit Sub
            End If
            If Not (m_oDirectTransferThread Is Nothing) Then
                If m_oDirectTransferThread.IsAlive Then
                    ShowMsgBox(AFM_Message.AFM_Messages.errCopyMoveUnderway, gfrm_main)
                    Exit Sub
                End If
            End If
            If Not m_threadDataTransfer Is Nothing Then
                If m_threadDataTransfer.IsAlive Then
                    ShowMsgBox(AFM_Message.AFM_Messages.errCopyMoveUnderway, gfrm_main)
                    Exit Sub
                End If
            End If
            ' "My Computer" is the listing's top level with no folder path, so nothing can be
            ' pasted into it.
            If GetPathForList() = "My Computer" Then
                ShowMsgBox(AFM_Message.AFM_Messages.errLocalCurrentFolderCantbe_myComputer, gfrm_main)
                Exit Sub
            End If
            'Provision to start a Copy Thread

            m_oDirectTransferThread = New Thread(AddressOf directLocalPaste)
            m_oDirectTransferThread.Name = "Direct transfer for File Manager"
            m_oDirectTransferThread.SetApartmentState(ApartmentState.STA)
            ' Local-to-local copies and moves run without the progress form; only a download gets
            ' one.
            If areLocalFilesPresentInClipboard() = False Then

                If Not m_oFrmProgress Is Nothing Then
                    m_oFrmProgress.Close()
                    m_oFrmProgress.Dispose()
                    m_oFrmProgress = Nothing
                End If
                m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, AFMProfileFunctions.modProfile.GetProfileDescForName(m_sProfileName))
                m_oFrmProgress.Text = AFMProfileFunctions.modProfile.GetProfileDescForName(m_sProfileName) & ":Downloading items"
                m_oFrmProgress.Show()
            End If

            m_oDirectTransferThread.Start()
        Catch thExc As ThreadAbortException
            m_bDragUpload = False
            bIsDataTransferUnderWay = False

        Catch exc As Exception
            m_bDragUpload = False
            bIsDataTransferUnderWay = False
            Dim frmErr As New frmSendError
            With frmErr
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Paste"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            frmErr.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Worker for local paste: first tries a local copy or move, and only if the clipboard holds
    ''' remote records does it convert them to download records for ExecuteRemotePaste.
    ''' </summary>
    Private Sub directLocalPaste()
        Try
            bIsDataTransferUnderWay = True

            ' True means the local operation ran or there was nothing to paste; the local listing
            ' is refreshed so new items show.
            If fillDirectLocalPasteList() = True Then
                cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs)


                bIsDataTransferUnderWay = False
                Exit Sub

            End If
            Dim iCBData As IDataObject = Clipboard.GetDataObject


            Dim iFormatRemoteFileData As System.Windows.Forms.DataFormats.Format
            Dim outList() As String

            Dim aDownloadList() As AFMProfileFunctions.modProfile.udtDownLoadRec

            iFormatRemoteFileData = DataFormats.GetFormat("AFM Remote Format " & m_sProfileName)
            ' Reads back the string array that operationCopy stored under this profile's format.
            outList = CType(iCBData.GetData(iFormatRemoteFileData.Name, False), String())

            aDownloadList = getArrayOfDownloadFiles(outList)
            ExecuteRemotePaste(aDownloadList)

            bIsDataTransferUnderWay = False

        Catch exFTP As FtpException
            bIsDataTransferUnderWay = False
            m_bDragUpload = False
            m_oFrmProgress.m_bAbortThread = False
            m_oFrmProgress.Close()

            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.errRestoreFromDBFail, exFTP.Message, gfrm_main)
            bIsDataTransferUnderWay = False
        Catch ex As Exception
            bIsDataTransferUnderWay = False
            ' An aborted download still closes the progress form, refreshes the remote listing and
            ' offers the direct-transfer error log when it holds entries.
            If ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                m_bDragUpload = False
                If Not m_oFrmProgress Is Nothing Then
                    m_oFrmProgress.m_bAbortThread = False
                    m_oFrmProgress.Close()
                End If
                'It is being called only for the remote panel. We need to call from here for the remote cmbRemote_SelectedIndexChanged.
                bRefreshRemoteListing = True
                cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
                bRefreshRemoteListing = False
                'Check if the error log list has any errors.
                If m_oFrmErrorDirectLog.lvErrorLog.Items.Count > 0 Then
                    If (ShowMsgBox(AFM_Message.AFM_Messages.errError_ViewErrorLog, gfrm_main) = MsgBoxResult.Yes) Then
                        m_oFrmErrorDirectLog.ShowDialog(gfrm_main)


                    End If


                End If
                bIsDataTransferUnderWay = False

            Else
                bIsDataTransferUnderWay = False
                m_bDragUpload = False
                If Not m_oFrmProgress Is Nothing Then
                    m_oFrmProgress.m_bAbortThread = False
                    m_oFrmProgress.Close()
                End If
                Dim frmErr As New frmSendError
                With frmErr
                    .FormNameForBug = "cFMControls"
                    .SubroutineNameForBug = "directUpload"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmErr.ShowDialog()
            End If
        End Try

    End Sub
    Private Function getArrayOfDownloadFiles(ByVal str() As String) As AFMProfileFunctions.modProfile.udtDownLoadRec()


        Dim iCount As Integer

        Dim aDwn() As AFMProfileFunctions.modProfile.udtDownLoadRec
        Dim tmpArr(4) As String
        ReDim aDwn(str.Length - 1)
        For iCount = 0 To str.Length - 1
            ' Each record from operationCopy splits into exactly five fields; the Split result
            ' replaces tmpArr on every pass.
            tmpArr = str(iCount).Split("*"c)
            ' m_sName is first the bare name and two lines later becomes the full remote path.
            aDwn(iCount).m_sName = tmpArr(0)
            aDwn(iCount).m_sParentDir = tmpArr(1)
            aDwn(iCount).m_sName = (tmpArr(1) & "/" & tmpArr(0)).Replace("//", "/")

            If tmpArr(2) = "True" Then
                aDwn(iCount).m_bIsDirectory = True
            Else
                aDwn(iCount).m_bIsDirectory = False
            End If
            aDwn(iCount).m_sDestDir = GetPathForList()
            aDwn(iCount).m_sDate = tmpArr(3)
            ' Val turns the size field back into a number; a non-numeric field gives 0.
            aDwn(iCount).m_nFileSize = Val(tmpArr(4))

        Next
        Return aDwn
    End Function
    ''' <summary>
    ''' Copies or moves local paths into the current folder. Returns True when the paste is finished
    ''' here (local paths, or nothing usable) and False when remote records must be downloaded.
    ''' </summary>
    Private Function fillDirectLocalPasteList() As Boolean
        Dim iR As Integer = checkFilesInClipboard()
        If iR = 0 Then
            If Not (gRegStatus = registration.Registered) And False Then
                showNag()
            End If
            Dim iCBData As IDataObject = Clipboard.GetDataObject

            If iCBData.GetDataPresent(DataFormats.FileDrop) Then
                Dim outList As String()
                Dim szFilePath As String
                Dim szLocalPath As String

                Dim iCutOrCopy As Integer = isCutOrCopy()

                ' For a copy only plain files are copied; a folder path fails File.Exists and
                ' shows errLocalCopyWithNoFile instead.
                If iCutOrCopy = 1 Then
                    outList = CType(iCBData.GetData(DataFormats.FileDrop, False), String())


                    For Each sz As String In outList
                        szFilePath = sz
                        szLocalPath = szFilePath

                        If File.Exists(szLocalPath) = True Then


                            modFnFileCopy(Me.Handle, szLocalPath, GetPathForList, False)
                        Else
                            ShowMsgBox(AFM_Message.AFM_Messages.errLocalCopyWithNoFile, gfrm_main)

                        End If
                    Next

                ElseIf iCutOrCopy = 2 Then
                    ' For a cut every path, file or folder, goes to modFnFileMove; a result of 0
                    ' from isCutOrCopy copies and moves nothing.
                    outList = CType(iCBData.GetData(DataFormats.FileDrop, False), String())
                    For Each sz As String In outList
                        szFilePath = sz
                        szLocalPath = szFilePath
                        modFnFileMove(szLocalPath, GetPathForList, False)
                    Next
                Else
                End If
            End If
            Return True
        ElseIf iR = 1 Then
            Return False

        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Reads the shell's "Preferred DropEffect" clipboard entry, a 4-byte DragDropEffects value,
    ''' and maps it to 1 for copy, 2 for move and 0 otherwise. Copy is tested first, so a value with
    ''' both bits set (3) counts as copy. Without that entry, plain FileDrop data, which is what
    ''' operationCopy stores, counts as copy.
    ''' </summary>
    Private Function isCutOrCopy() As Integer
        Dim iR As Integer
        Try
            Dim iDataObj As IDataObject = Clipboard.GetDataObject()
            Dim dwData As Object = iDataObj.GetData("Preferred DropEffect")
            If TypeOf dwData Is System.IO.MemoryStream Then
                Dim msCopyOrMove As System.IO.MemoryStream
                Dim dwFlag As Integer
                msCopyOrMove = dwData

                ' Example: a stored value of 2 (DragDropEffects.Move) fails the Copy test and
                ' returns 2.
                dwFlag = BitConverter.ToInt32(msCopyOrMove.ToArray(), 0)
                If (dwFlag And DragDropEffects.Copy) <> 0 Then

                    iR = 1
                    GoTo Exit_Function
                End If

                ' Check if the Data-Object has the Move effect set
                '(by testing the dwEffect data for the DragDropEffects.Move bit set)
                If (dwFlag And DragDropEffects.Move) <> 0 Then
                    iR = 2
                    GoTo Exit_Function
                End If
                ' Check if the Data-Object has the None effect set
                '(by testing the dwEffect data for the DragDropEffects.None bit set)
                If (dwFlag And DragDropEffects.None) <> 0 Then
                    iR = 0
                    GoTo Exit_Function
                End If


            ElseIf iDataObj.GetDataPresent(DataFormats.FileDrop) Then
                iR = 1
                GoTo Exit_Function
            End If
            iR = 0
            GoTo Exit_Function

        Catch ex As Exception
            ' Any exception, such as a missing clipboard object or a stream shorter than four
            ' bytes, gives 0, so callers then neither copy, move nor delete.
            iR = 0
        End Try
Exit_Function:
        Return iR

    End Function
    'Return true if TBPaste is active else return false
    Public Function IsAnyDataTransferOn() As Boolean
        ' ThreadState is compared with =, so only a thread exactly Running or Suspended counts;
        ' one blocked in a wait reports WaitSleepJoin and is not counted.
        If Not (m_oDirectTransferThread Is Nothing) Then
            If m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Suspended Or m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Running Then
                Return True
            End If
        End If
        If Not (m_threadDataTransfer Is Nothing) Then
            If m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Suspended Or m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running Then
                Return True
            Else
                Return False
            End If

        End If
    End Function

    ''' <summary>
    ''' Sets the name used in the remote clipboard format, so records copied before a change are no
    ''' longer recognised as remote data afterwards.
    ''' </summary>
    Public Function setProfileName(ByVal szName As String)
        m_sProfileName = szName
    End Function

    ''' <summary>
    ''' Builds the full remote path of a listed folder: "/pub" plus "docs" gives "/pub/docs", and
    ''' root "/" plus "docs" gives "/docs". An index past the last item returns Nothing.
    ''' </summary>
    Private Function GetDblClickRemoteFolderName(ByVal iSelectedItemIndex As Integer) As String
        If lstFMRemote.Items.Count - 1 < iSelectedItemIndex Then
            Exit Function
        End If



        If Not lstFMRemote.Items(iSelectedItemIndex).SubItems(4).Text.StartsWith("l") Then
            If GetLastItemFromRemoteAddressbar.Trim = "/" Then
                Return GetLastItemFromRemoteAddressbar.Trim & lstFMRemote.Items(iSelectedItemIndex).Text
            Else
                Return GetLastItemFromRemoteAddressbar.Trim & "/" & lstFMRemote.Items(iSelectedItemIndex).Text
            End If
        Else
            ' Link entries go through ResolveLink, which joins the same way and collapses "//".
            Return ResolveLink(lstFMRemote.Items(iSelectedItemIndex).Text)


        End If
    End Function
    ''' <summary>
    ''' Joins the current remote folder and the given name and collapses a doubled slash, so "/" and
    ''' "docs" give "/docs".
    ''' </summary>
    Private Function ResolveLink(ByVal sRelativeRemotePath As String) As String
        Dim sRemoteAbsPath As String
        Dim iLength As Integer
        sRemoteAbsPath = GetLastItemFromRemoteAddressbar() + "/" + sRelativeRemotePath
        sRemoteAbsPath = sRemoteAbsPath.Replace("//", "/")
        Return sRemoteAbsPath
    End Function
    ''' <summary>
    ''' True for items whose column 4 text starts with l, the same test operationCopy and
    ''' GetDblClickRemoteFolderName apply.
    ''' </summary>
    Private Function IsLinkItem(ByVal oLvItem As ListViewItem) As Boolean
        If oLvItem.SubItems(4).Text.StartsWith("l") Then
            Return True
        Else
        End If
    End Function

    ''' <summary>
    ''' Local and remote menu items call the same operations; which side they act on is decided by
    ''' bIsRemoteFocused, not by the menu clicked.
    ''' </summary>
    Private Sub CMnuRtClicklvItemLocCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocCopy.Click
        operationCopy()
    End Sub

    Private Sub CMnuRtClicklvItemLocPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocPaste.Click
        operationPaste()
    End Sub

    Private Sub CMnuRtClicklvItemRemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemCopy.Click
        operationCopy()
    End Sub

    Private Sub CMnuRtClicklvItemRemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemPaste.Click
        operationPaste()
    End Sub


End Class

End Namespace
