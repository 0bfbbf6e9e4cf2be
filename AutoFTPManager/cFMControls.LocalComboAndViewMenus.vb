' Manages the file-manager panes. It keeps the queues of direct downloads and remote deletes in
' step with renames, and reports failed direct operations with an offer to retry. It opens a
' separate FTP connection for queued transfers and saves and restores column widths. It also
' drives the local path combo box and list view: owner-drawn combo items, navigation on selection
' and double-click, right-click menus, and view-mode menus for both panes. The bdropdown flag is
' shared between the combo handlers, and the double-click handler clears it before changing the
' selected index so that the selection handler runs. ExecuteRemotePaste must assign
' oDirectDownloadList before ExecuteDirectOperations runs, because that list is what the direct
' download reads.
Imports System.IO
Imports AutoFTPManager.AFMFTPCommon
Imports AutoFTPManager.FMWorker_Home
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Appends a copy of six fields of oDownloadRec to oDirectDownloadList, growing the array by
    ''' one slot, and returns the new slot's index. For example, Nothing becomes a 1-element array
    ''' and 0 is returned; a 1-element array is grown to 2 and 1 is returned; a 3-element array is
    ''' grown to 4 and 3 is returned. Any other fields of the new slot keep their default values.
    ''' </summary>
    Private Function AddDirectDownLoadItem(ByVal oDownloadRec As modProfile.udtDownLoadRec) As Integer

        If oDirectDownloadList Is Nothing Then
            ReDim oDirectDownloadList(0)
        ElseIf oDirectDownloadList.Length = 1 Then
            ReDim Preserve oDirectDownloadList(1)
        Else
            ReDim Preserve oDirectDownloadList(oDirectDownloadList.Length)
        End If
        ' UBound is read again for each assignment, so every field lands in the slot created just
        ' above.
        oDirectDownloadList(UBound(oDirectDownloadList)).m_bIsDirectory = oDownloadRec.m_bIsDirectory
        oDirectDownloadList(UBound(oDirectDownloadList)).m_sName = oDownloadRec.m_sName
        oDirectDownloadList(UBound(oDirectDownloadList)).m_nFileSize = oDownloadRec.m_nFileSize
        oDirectDownloadList(UBound(oDirectDownloadList)).m_sDestDir = oDownloadRec.m_sDestDir
        oDirectDownloadList(UBound(oDirectDownloadList)).m_sParentDir = oDownloadRec.m_sParentDir
        oDirectDownloadList(UBound(oDirectDownloadList)).m_sDate = oDownloadRec.m_sDate
        Return UBound(oDirectDownloadList)
    End Function

    ''' <summary>
    ''' Rewrites the path of a queued remote delete after the remote item was renamed. Only the
    ''' first entry whose m_sPath equals sOldFullPath exactly (a case-sensitive string compare) is
    ''' changed. Nothing happens if the queue is Nothing or holds no match.
    ''' </summary>
    Private Sub ChangeItemOfRemoteDeleteListAfterRename(ByVal sOldFullPath As String, ByVal sNewFullPath As String)
        Dim nLoopIndex As Integer
        If oRemoteDeleteList Is Nothing Then Exit Sub
        Dim nIndexInQueue As Integer
        nIndexInQueue = -1
        Dim oDeleteRec As modProfile.udtDeleteRec
        oDeleteRec.m_sPath = sOldFullPath
        ' A zero-length array has UBound -1, so the loop body never runs and the method exits as
        ' not found.
        For nLoopIndex = LBound(oRemoteDeleteList) To UBound(oRemoteDeleteList)
            If oRemoteDeleteList(nLoopIndex).m_sPath = sOldFullPath Then
                nIndexInQueue = nLoopIndex
                Exit For
            End If
        Next
        If nIndexInQueue = -1 Then Exit Sub
        oRemoteDeleteList(nIndexInQueue).m_sPath = sNewFullPath
    End Sub

    ''' <summary>
    ''' Same lookup as the delete-queue version, but it matches on the bare name rather than the
    ''' full path. When several queued downloads share a name in different folders, only the first
    ''' one is renamed.
    ''' </summary>
    Private Sub ChangeItemOfRemoteDownLoadListAfterRename(ByVal sOldName As String, ByVal sNewName As String)
        Dim nLoopIndex As Integer
        If oDownloadList Is Nothing Then Exit Sub
        Dim nIndexInQueue As Integer
        nIndexInQueue = -1
        Dim oDownloadRec As modProfile.udtDownLoadRec
        oDownloadRec.m_sName = sOldName
        For nLoopIndex = LBound(oDownloadList) To UBound(oDownloadList)
            If oDownloadList(nLoopIndex).m_sName = sOldName Then
                nIndexInQueue = nLoopIndex
                Exit For
            End If
        Next
        If nIndexInQueue = -1 Then Exit Sub
        oDownloadList(nIndexInQueue).m_sName = sNewName
    End Sub

    ''' <summary>
    ''' Runs only when the error log dialog holds entries from the last direct operation. The user
    ''' is asked first, and then the log dialog is shown. Only a Yes on both triggers a retry:
    ''' Delete retries the remote delete, and any other operation type retries the download.
    ''' </summary>
    Private Sub ShowRemoteErrorLog(ByVal OperationType As RemoteOperation)
        If m_oFrmErrorDirectLog.lvErrorLog.Items.Count > 0 Then
            If modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.ERROR_OPERATION_DIRECTLY, gfrm_main) = MsgBoxResult.Yes Then
                If m_oFrmErrorDirectLog.ShowDialog(gfrm_main) = DialogResult.Yes Then
                    If OperationType = RemoteOperation.Delete Then
                        RetryRemoteDelete()
                    Else
                        RetryDownload()
                    End If
                End If
            End If
            ' Cleared after any retry has returned and whatever the user answered, so the next
            ' operation starts with an empty log.
            m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh engine in m_QueueObjFTP on every call, replacing any earlier one. The engine
    ''' gets keep-alive, modification-time and timeout settings before it connects. It then connects
    ''' through the overload that matches the profile's proxy type, changes to the profile's remote
    ''' folder and sets the time bias. Returns True on success. Only FtpException is caught: it is
    ''' shown to the user and False is returned, while any other exception reaches the caller.
    ''' </summary>
    Public Function ConnectToServerForQueuedTransfer() As Boolean
        Try
            m_QueueObjFTP = New CSocksFTPEngine
            Dim oGeneralSettings As frmSettings.udtGeneralSettings
            oGeneralSettings = modUtilFuns.RegGetGeneralSettings
            ' Keep-alive values come from the general settings, not from the profile, so they
            ' apply to every profile alike.
            m_QueueObjFTP.SetFTPKeepAliveSettings(oGeneralSettings.m_bEnableKeepAlive, oGeneralSettings.m_iKeepAliveIntervalSecs, oGeneralSettings.m_sKeepAliveCommand)
            m_QueueObjFTP.ChangeModificationTimeAfterUpload = objProf.m_bChangeModificationTimeAfterUpload
            m_QueueObjFTP.SetFTPTimeOut(objProf.m_iOperTimeout, objProf.m_iDataTimeout)
            ' If m_iProxyType matches none of these cases, no FTPConnect call is made, yet the
            ' directory change and time-bias steps below still run.
            Select Case objProf.m_iProxyType
                Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK
                    m_QueueObjFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_iServerPort, Nothing, objProf.m_bActive, False)
                Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4
                    m_QueueObjFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, _
                    objProf.m_sProxyName, objProf.m_iServerPort, objProf.m_iProxyPort, Nothing, False)
                Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4A
                    ' The leading True argument is the only difference from the SOCKS4 call and
                    ' picks the SOCKS4A overload.
                    m_QueueObjFTP.FTPConnect(True, objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, _
                    objProf.m_sProxyName, objProf.m_iServerPort, objProf.m_iProxyPort, Nothing, False)
                Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK5
                    m_QueueObjFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, _
                    objProf.m_sProxyName, objProf.m_bUseAunthentication, objProf.m_iServerPort, _
                    objProf.m_iProxyPort, objProf.m_sLoginName, objProf.m_sLoginPassWord, Nothing, False)
                Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP
                    m_QueueObjFTP.FTPConnect(objProf.m_sHostName, objProf.m_sUserName, objProf.m_sPassWord, objProf.m_bAutoDialUp, _
                    objProf.m_sDialUpConnectionName, objProf.m_iServerPort, Nothing, False, False)
            End Select

            m_QueueObjFTP.FTPChangeDirectory(objProf.m_sRemoteFolder)
            ' A bias already detected for this pane is reused as is. Otherwise the profile's time
            ' zone setting decides: -1 means zero bias, REMOTE_TIMEZONE probes the server, and the
            ' GMT and site-location choices both apply m_iTimeZoneDifference.
            If oTime.m_bTimeBiasDetected = True Then
                m_QueueObjFTP.SetTimeBias(oTime.getTimeBiasCalculated, True)
            Else
                If objProf.m_iTimeZonetype = -1 Then
                    oTime.SetTimeBiasToZero(m_QueueObjFTP, 0)
                ElseIf objProf.m_iTimeZonetype = cTimeZone.TimeZoneCalculationType.REMOTE_TIMEZONE Then
                    Dim sRemoteBias As String = oTime.getRemoteTimeBias(m_QueueObjFTP, objDir, modProfile.GetProfileDescForName(m_sProfileName))
                    If sRemoteBias IsNot Nothing Then
                        modUtilFuns.ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Can not detect Remote Time Bias from server. You need to have a permission to read and create file on the remote server.")
                    End If
                ElseIf objProf.m_iTimeZonetype = cTimeZone.TimeZoneCalculationType.SELECT_GMT Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(m_QueueObjFTP, objProf.m_iTimeZoneDifference)
                ElseIf objProf.m_iTimeZonetype = cTimeZone.TimeZoneCalculationType.SELECT_SITE_LOCATION Then
                    oTime.SetTimeBiasToUSerSpecifiedValue(m_QueueObjFTP, objProf.m_iTimeZoneDifference)
                End If

            End If
            ConnectToServerForQueuedTransfer = True
        Catch objEx As FtpException
            modAFMMessages.ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.ERROR_CONNECTING_SERVER, objEx.Message, gfrm_main)
            ConnectToServerForQueuedTransfer = False
        End Try
    End Function

    ''' <summary>
    ''' Each of these three handlers echoes the objOpenFileFTP protocol traffic to debug output
    ''' only; nothing is shown to the user.
    ''' </summary>
    Private Sub objFTP_eCommandSent(ByVal sCommandSent As String) Handles objOpenFileFTP.eCommandSent
        Diagnostics.Debug.WriteLine(sCommandSent)
    End Sub

    Private Sub objFTP_eCtrlMsgArrival(ByVal sControl As String) Handles objOpenFileFTP.eCtrlMsgArrival
        Diagnostics.Debug.WriteLine(sControl)
    End Sub

    Private Sub objFTP_StatusMessage(ByVal sStatusMessage As String) Handles objOpenFileFTP.StatusMessage
        Diagnostics.Debug.WriteLine(sStatusMessage)
    End Sub

    ''' <summary>
    ''' Returns at once when given Nothing. DoEvents lets pending window messages, such as progress
    ''' form painting, be processed before the transfer starts.
    ''' </summary>
    Private Sub ExecuteRemotePaste(ByVal oFileList() As modProfile.udtDownLoadRec)
        If oFileList Is Nothing Then Exit Sub
        System.Windows.Forms.Application.DoEvents()
        ' Replaces the direct-download queue with the caller's array, so any entries queued before
        ' are dropped.
        oDirectDownloadList = oFileList
        ExecuteDirectOperations(RemoteOperation.Download)
        m_oFrmProgress.lblFile.Text = ""
        m_oFrmProgress.lblOverall.Text = "Data Transfer Complete"
        ' The abort flag is reset after the transfer so that it does not carry over into the next
        ' operation that uses this progress form.
        m_oFrmProgress.m_bAbortThread = False
        ' With auto-close unchecked, the form stays open, shows completion in its title, turns
        ' Cancel into Close and flashes its window.
        If m_oFrmProgress.chkAutoClose.Checked = True Then
            m_oFrmProgress.Close()
        Else
            m_oFrmProgress.Text = modProfile.GetProfileDescForName(m_sProfileName) & ": " & "Operation Complete"
            m_oFrmProgress.btnCancel.Text = "&Close"
            FlashWnd(m_oFrmProgress.Handle.ToInt32)
        End If
    End Sub

    ''' <summary>
    ''' Collects the current widths of the local and remote list view columns, in column order, into
    ''' two arrays and passes both to RegSaveFMColumnWidths. A list view with no columns leaves its
    ''' array as Nothing. The arrays grow one slot per column, using the same growth pattern as
    ''' AddDirectDownLoadItem.
    ''' </summary>
    Private Sub SaveColumnSettings()
        Dim oLVColArray() As Integer
        Dim oRVColArray() As Integer

        Dim oColHeader As ColumnHeader
        For Each oColHeader In lstFMLocal.Columns
            If oLVColArray Is Nothing Then
                ReDim oLVColArray(0)
            ElseIf oLVColArray.Length = 1 Then
                ReDim Preserve oLVColArray(1)
            Else
                ReDim Preserve oLVColArray(oLVColArray.Length)
            End If
            oLVColArray(UBound(oLVColArray)) = oColHeader.Width
        Next
        For Each oColHeader In lstFMRemote.Columns
            If oRVColArray Is Nothing Then
                ReDim oRVColArray(0)
            ElseIf oRVColArray.Length = 1 Then
                ReDim Preserve oRVColArray(1)
            Else
                ReDim Preserve oRVColArray(oRVColArray.Length)
            End If
            oRVColArray(UBound(oRVColArray)) = oColHeader.Width
        Next
        RegSaveFMColumnWidths(oLVColArray, oRVColArray)
    End Sub

    ''' <summary>
    ''' Applies the saved widths by position: column n gets element n. Each array returned by
    ''' RegGetFMColumnWidths needs at least as many elements as its list view has columns, or
    ''' indexing throws.
    ''' </summary>
    Private Sub InitColumnWidths()
        Dim oColHeader As ColumnHeader
        Dim nIndex As Integer = 0
        Dim oLVColArray() As Integer
        Dim oRVColArray() As Integer
        RegGetFMColumnWidths(oLVColArray, oRVColArray)
        For Each oColHeader In lstFMLocal.Columns
            oColHeader.Width = oLVColArray(nIndex)
            nIndex += 1
        Next
        ' The index is reset so that the remote columns start again from element 0 of their own
        ' array.
        nIndex = 0
        For Each oColHeader In lstFMRemote.Columns
            oColHeader.Width = oRVColArray(nIndex)
            nIndex += 1
        Next

    End Sub

    ''' <summary>
    ''' Returns True when a bias was already detected and has been applied to m_oDataFTP. Otherwise
    ''' it changes to the folder shown in cmbRemote, runs the remote bias probe and returns False.
    ''' </summary>
    Private Function InitChangeOfLocalModTime() As Boolean
        If oTime.m_bTimeBiasDetected = True Then
            m_oDataFTP.SetTimeBias(oTime.getTimeBiasCalculated, True)
            Return True
        Else
            m_oDataFTP.FTPChangeDirectory(cmbRemote.Text)
            Dim sBiasRemote As String = oTime.getRemoteTimeBias(m_oDataFTP, m_oDataDirFTP, GetProfileDescForName(m_sProfileName))
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ensures a local folder exists before downloading into it. Paths already in
    ''' arLstDirsDownloaded skip the file-system check entirely. The cache uses exact string
    ''' matching, so "C:\a" and "C:\a\" count as different paths. Returns True whether the folder
    ''' was created or already existed, and False only when an exception is thrown. In that case the
    ''' path is not recorded, so a later call tries again.
    ''' </summary>
    Private Function createLocalDir(ByVal szCreateLocalDir As String) As Boolean
        Try
            If arLstDirsDownloaded.IndexOf(szCreateLocalDir) = -1 Then
                If Not Directory.Exists(szCreateLocalDir) Then
                    Dim DirectoryInformation As DirectoryInfo = Directory.CreateDirectory(szCreateLocalDir)
                End If
                arLstDirsDownloaded.Add(szCreateLocalDir)
            End If
            Return True
        Catch ex As System.Exception
            ' The directory could not be created.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the transfer type of the first association whose extension text, minus its first
    ''' character, ends the file name. The comparison ignores case. For an entry of "*.txt" the
    ''' suffix compared is ".txt", so "README.TXT" matches. Returns -1 when there are no
    ''' associations or none match.
    ''' </summary>
    Private Function getfileTransferType(ByVal szFileName As String) As Integer
        If arUdtAssoc Is Nothing Then Return -1
        Dim nIndex As Integer
        For nIndex = 0 To arUdtAssoc.Length - 1
            If szFileName.ToLower.EndsWith(arUdtAssoc(nIndex).m_sExtensions.Substring(1).ToLower) Then
                Return arUdtAssoc(nIndex).m_iTransferType
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Draws each combo item as an icon plus its text. The whole body is skipped while bdropdown is
    ''' True, and the flag is always cleared at the end.
    ''' </summary>
    Private Sub cmbLocal_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbLocal.DrawItem
        Dim oBrush As Brush = Brushes.Black
        Dim szPath As String

        Dim ICon As System.Drawing.Icon
        If bdropdown = False Then
            Try
                ' Index -1 exits without drawing. The check below it therefore only handles other
                ' negative values, which get just the background and focus rectangle.
                If e.Index = -1 Then
                    Exit Sub
                End If
                If e.Index < 0 Then
                    e.DrawBackground()
                    e.DrawFocusRectangle()
                    Exit Sub
                End If
                ' When the combo text is shorter than szLastlevelLoc, the path comes from
                ' GetPathFromSelect instead of the text. Doubled backslashes are then collapsed to
                ' one.
                If Len(cmbLocal.Text) < Len(szLastlevelLoc) Then
                    szPath = GetPathFromSelect(cmbLocal)
                Else
                    szPath = cmbLocal.Text
                End If
                szPath = szPath.Replace("\\", "\")
                Dim oinfo As DirectoryInfo = New DirectoryInfo(szPath)

                Dim oStringFormat As StringFormat = StringFormat.GenericTypographic
                Dim iconWidth As Integer
                Dim iconHeight As Integer
                ' Get the Item and main DrawDetails aspects
                iconHeight = cmbLocal.ItemHeight
                e.DrawBackground()
                e.DrawFocusRectangle()
                ' The icon is taken from the combo's current path rather than from the item at
                ' e.Index. It is drawn at x = 3 and centred vertically: with an ItemHeight of 20
                ' and a 16-pixel image, it sits 2 pixels below the item top. The icon is disposed
                ' right after drawing.
                ICon = GetIcon(szPath)
                If Not ICon Is Nothing Then
                    e.Graphics.DrawIcon(ICon, 3, e.Bounds.Top + ((iconHeight - imlFMLocalSmall.Images(0).Height) \ 2))
                    ICon.Dispose()
                End If
                ' Bit 1 of the state is DrawItemState.Selected, so highlighted items get white
                ' text. The text is drawn from x = 22, to the right of the icon, and centred
                ' vertically on the item.
                If (e.State And 1) = 1 Then
                    oBrush = Brushes.White
                End If
                oStringFormat.LineAlignment = StringAlignment.Center
                e.Graphics.DrawString(cmbLocal.Items.Item(e.Index).Text, cmbLocal.Font, _
                oBrush, 22, e.Bounds.Top + e.Bounds.Height \ 2, oStringFormat)

            Catch ex As System.Exception
                Dim oSend As New frmSendError
                With oSend
                    .FormNameForBug = "FrmFilesPrev"
                    .SubroutineNameForBug = "CmbLocal_drawItem"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                oSend.ShowDialog()
            End Try
        End If
        bdropdown = False
    End Sub

    ''' <summary>
    ''' Resolves the chosen path, shows it in the combo, loads it through ShowLastLevelLocal and
    ''' records it in the traversal history. The whole body is skipped while bdropdown is True.
    ''' </summary>
    Private Sub cmbLocal_SelectedIndexChanged(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs) Handles cmbLocal.SelectedIndexChanged
        If bdropdown = False Then
            Try
                Dim szPath As String
                Dim iNullflag As Integer
                ' With no selected index, GetPathForList is tried first, and the typed combo text
                ' is used only when it returns an empty string.
                If cmbLocal.SelectedIndex >= 0 Then
                    szPath = GetCompletePath(cmbLocal.SelectedIndex)
                Else
                    szPath = GetPathForList()
                    If szPath = "" Then
                        szPath = cmbLocal.Text
                    End If
                End If
                ' A bare drive such as "C:" becomes "C:\" so that it names the drive root.
                If szPath.EndsWith(":") Then
                    szPath = szPath & "\"
                End If
                cmbLocal.Text = szPath
                ' The sorter is detached around the ShowLastLevelLocal call and reattached
                ' afterwards, which makes the list sort once at the end.
                lstFMLocal.ListViewItemSorter = Nothing
                m_llblLocalListHide.Show()
                szPath = szPath.Replace("\\", "\")
                If szPath.Trim <> "" Then
                    m_previousfolderpath = szPath
                End If
                ShowLastLevelLocal(szPath)
                ' A pending copy is cancelled once the pane moves away from the folder it was
                ' copied from.
                If iCopyFlag = 1 And szCopyfrmPath <> szPath Then
                    iCopyFlag = 0
                End If
                ' Setting iNoLoad to 1 keeps this one change out of the history, and the counter
                ' is reset to 0 just after. The array only grows when iTotTraverse > 0, so slot 0
                ' must already exist. Starting from 0, the path goes to slot 0 and the count
                ' becomes 1; on the next change the array grows to 2 slots and the path goes to
                ' slot 1.
                If iNoLoad <> 1 Then
                    If iTotTraverse > 0 Then
                        ReDim Preserve szTraverseArr(iTotTraverse)
                    End If
                    szTraverseArr(iTotTraverse) = Trim(szPath)
                    iTravIndex = iTotTraverse
                    iTotTraverse = iTotTraverse + 1
                End If
                iNoLoad = 0
                m_llblLocalListHide.Hide()
                lstFMLocal.ListViewItemSorter = m_lstFMLocalSorter
                ' The upload and delete marking buttons are disabled when the selected profile
                ' node is a direct child of the first root node.
                If g_oFrmMain.trvProfiles.SelectedNode.Parent Is g_oFrmMain.trvProfiles.Nodes.Item(0) Then
                    g_oFrmMain.tbMarkForUpload.Enabled = False
                    g_oFrmMain.tbMarkForDelete.Enabled = False
                End If
            Catch ex As System.Exception
                m_llblLocalListHide.Hide()
                ' A thread abort is swallowed silently. General I/O errors are shown as local
                ' file-system errors and exit before the final reset of bdropdown, while other
                ' exceptions open the error report dialog.
                If ex.GetType.Equals(GetType(Threading.ThreadAbortException)) Then
                    bdropdown = False
                    Exit Sub
                End If
                If modExceptionHandling.IsGenIOException(ex) = True Then
                    modAFMMessages.ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.ERROR_LOCAL_FILESYSTEM, ex.Message, gfrm_main)
                    Exit Sub
                End If
                Dim oSend As New frmSendError
                With oSend
                    .FormNameForBug = "frmFilePrev"
                    .SubroutineNameForBug = "cmbLocal_SelectedIndexChanged"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                oSend.ShowDialog()
            End Try
        End If
        bdropdown = False
    End Sub

    Private Sub cmbLocal_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLocal.DropDown
        Try
        Catch ex As System.Exception
            Dim oSend As New frmSendError
            With oSend
                .FormNameForBug = "frmFilesPrev"
                .SubroutineNameForBug = "cmbLocal_DropDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSend.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Handles a double-click on the local list. A folder is entered by adding it to the combo and
    ''' selecting it there, a file is opened, and a double-click in the "My Computer" view moves to
    ''' a drive. Each navigation clears the forward history and pushes onto the back history.
    ''' </summary>
    Private Sub lstFMLocal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMLocal.DoubleClick
        Dim Index As Integer
        Dim j As Integer
        Dim iLoop As Integer
        Dim iComboIndex As Integer = -1
        Try
            Dim szPath As String
            ' With no combo selection, the index returned by SetSelectedIndex and the last loaded
            ' folder are used instead.
            If cmbLocal.SelectedIndex >= 0 Then
                szPath = GetCompletePath(cmbLocal.SelectedIndex)
                cmbLocal.Text = szPath
            Else
                iComboIndex = SetSelectedIndex()
                szPath = m_previousfolderpath
            End If

            If lstFMLocal.SelectedItems.Count <> 0 Then
                If szPath <> "My Computer" Then
                    ' selitem is filled from the first selected item only when it is Nothing. An
                    ' item already held in selitem is used in preference to the current selection.
                    If selitem Is Nothing Then
                        m_lvLocCurrentItem = lstFMLocal.SelectedItems(0)
                        selitem = m_lvLocCurrentItem
                    End If
                    ' An item whose StateImageIndex is 2 is never entered as a folder, even when a
                    ' directory with that name exists. It falls through to the file check.
                    If Directory.Exists(szPath & "\" & selitem.Text) And lstFMLocal.SelectedItems(0).StateImageIndex <> 2 Then
                        If m_arLstLocalForward IsNot Nothing Then
                            If m_arLstLocalForward.Count > 0 Then
                                m_arLstLocalForward.Clear()
                                EnableForward(False)
                            End If
                        End If

                        ' The back list receives the folder being left. The new folder is inserted
                        ' into the combo after position Index, so selecting Index + 1 loads it
                        ' through the selection-changed handler.
                        AddToLocalBackList(m_previousfolderpath)
                        EnableBack(True)
                        Index = cmbLocal.SelectedIndex
                        If Index = -1 Then Index = iComboIndex
                        If szPath.EndsWith("\") = False Then
                            AddToIconCombobox(szPath, Index, False)

                        Else
                            AddToIconCombobox(szPath, Index, True)
                        End If
                        ' bdropdown is cleared first so that the selection-changed handler does
                        ' not skip its work.
                        bdropdown = False
                        cmbLocal.SelectedIndex = Index + 1
                        ' When the local pane has focus, the remote pane gets the chance to follow
                        ' into a folder of the same name.
                        If Not bIsRemoteFocused Then
                            If selitem Is Nothing Then
                            Else
                                checkForSameRemoteFolder(selitem.Text)
                            End If
                        End If
                    Else
                        If File.Exists(szPath & "\" & selitem.Text) Then
                            operationOpen()
                            Exit Sub
                        End If
                    End If
                Else
                    If m_arLstLocalForward IsNot Nothing Then
                        If m_arLstLocalForward.Count > 0 Then
                            m_arLstLocalForward.Clear()
                            EnableForward(False)
                        End If
                    End If

                    AddToLocalBackList(szPath)

                    EnableBack(True)
                    bdropdown = False
                    SetActiveIndexForDrive()
                End If
            End If
        Catch ex As System.Exception
            Dim oSend As New frmSendError
            With oSend
                .FormNameForBug = "FrmFilesPtrev"
                .SubroutineNameForBug = "lvLocal_doubleClick"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oSend.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the local list's context menus from what lies under the cursor and records that the
    ''' local list was the last one clicked. The handler has no Handles clause here.
    ''' </summary>
    Private Sub LocallvLocal_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim lviLoc As ListViewItem
        Dim prop As System.Drawing.Point
        lviLoc = lstFMLocal.GetItemAt(e.X, e.Y)
        prop.X = e.X
        prop.Y = e.Y
        ' Properties is disabled when more than one item is selected. This runs for every mouse
        ' button, not only for a right-click.
        If lstFMLocal.SelectedItems.Count > 1 Then
            cmnuprops.Enabled = False
        Else
            cmnuprops.Enabled = True
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If lviLoc Is Nothing Then
                cmnuUpload.Enabled = False
                cmnuDel.Enabled = False
                cmnuclearloc.Enabled = False
                CMnuRtClicklv.Show(lstFMLocal, prop)
            Else
                ' StateImageIndex -1 enables Upload and Delete; 0 enables Delete and Clear; 2
                ' enables Upload and Clear. Any other value leaves these items as the previous
                ' click set them.
                If lviLoc.StateImageIndex = -1 Then
                    cmnuUpload.Enabled = True
                    cmnuDel.Enabled = True
                    cmnuclearloc.Enabled = False
                ElseIf lviLoc.StateImageIndex = 0 Then
                    cmnuUpload.Enabled = False
                    cmnuDel.Enabled = True
                    cmnuclearloc.Enabled = True
                ElseIf lviLoc.StateImageIndex = 2 Then
                    cmnuUpload.Enabled = True
                    cmnuDel.Enabled = False
                    cmnuclearloc.Enabled = True
                End If
                CMnuRtClicklvItemLoc.Show(lstFMLocal, prop)
            End If
        End If
        SelLv = "local"
    End Sub

    ''' <summary>
    ''' In the four local view handlers below, the check marks are set before the early exit, so the
    ''' menu stays consistent even when the view does not change.
    ''' </summary>
    Private Sub MnuLargeIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLargeIcon.Click
        cmnudetails.Checked = False
        cmnusmall.Checked = False
        cmnularge.Checked = True
        cmnulist.Checked = False
        If lstFMLocal.View = View.LargeIcon Then Exit Sub
        ' Only the large-icon mode assigns an image list, and it uses imlFMLocalLarge.
        lstFMLocal.LargeImageList = imlFMLocalLarge
        lstFMLocal.View = View.LargeIcon
        lstFMLocal.ArrangeIcons()
    End Sub

    Private Sub MnuSmIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSmIcon.Click
        cmnudetails.Checked = False
        cmnusmall.Checked = True
        cmnularge.Checked = False
        cmnulist.Checked = False
        If lstFMLocal.View = View.SmallIcon Then Exit Sub
        lstFMLocal.View = View.SmallIcon
        lstFMLocal.ArrangeIcons()
    End Sub

    Private Sub MnuLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLst.Click
        cmnudetails.Checked = False
        cmnusmall.Checked = False
        cmnularge.Checked = False
        cmnulist.Checked = True
        If lstFMLocal.View = View.List Then Exit Sub
        lstFMLocal.View = View.List
        lstFMLocal.ArrangeIcons()
    End Sub

    Private Sub MnuDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDetails.Click
        cmnudetails.Checked = True
        cmnusmall.Checked = False
        cmnularge.Checked = False
        cmnulist.Checked = False
        If lstFMLocal.View = View.Details Then Exit Sub
        lstFMLocal.View = View.Details
        lstFMLocal.ArrangeIcons()
    End Sub

    ''' <summary>
    ''' In the remote view handlers below, after the view changes, cmbRemote_SelectedIndexChanged is
    ''' called directly to reload the remote listing in the new mode. mainMenuViewUpdations then
    ''' brings the main menu into line with the remote list.
    ''' </summary>
    Private Sub mnuSmIcRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSmIcRem.Click
        CMViewRemDet.Checked = False
        CMViewRemLarge.Checked = False
        CMViewRemSmall.Checked = True
        CMViewRemList.Checked = False
        If lstFMRemote.View = View.SmallIcon Then Exit Sub
        lstFMRemote.View = View.SmallIcon
        cmbRemote_SelectedIndexChanged(cmbRemote, New EventArgs)
        lstFMRemote.Refresh()
        mainMenuViewUpdations(lstFMRemote)

    End Sub

    ''' <summary>
    ''' Same steps as the small-icon handler, except that no explicit Refresh follows the reload.
    ''' </summary>
    Private Sub MnuLargeIcRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLargeIcRem.Click
        CMViewRemDet.Checked = False
        CMViewRemLarge.Checked = True
        CMViewRemSmall.Checked = False
        CMViewRemList.Checked = False
        If lstFMRemote.View = View.LargeIcon Then Exit Sub
        lstFMRemote.View = View.LargeIcon
        cmbRemote_SelectedIndexChanged(cmbRemote, New EventArgs)
        mainMenuViewUpdations(lstFMRemote)
    End Sub

    ''' <summary>
    ''' Switches the remote pane to list mode by the same reload-and-sync sequence.
    ''' </summary>
    Private Sub MnuLstRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLstRem.Click
        CMViewRemDet.Checked = False
        CMViewRemLarge.Checked = False
        CMViewRemSmall.Checked = False
        CMViewRemList.Checked = True
        If lstFMRemote.View = View.List Then Exit Sub
        lstFMRemote.View = View.List
        cmbRemote_SelectedIndexChanged(cmbRemote, New EventArgs)
        lstFMRemote.Refresh()
        mainMenuViewUpdations(lstFMRemote)
    End Sub


End Class
End Namespace
