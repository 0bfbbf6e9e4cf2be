' Drives the remote pane of the FTP file manager control. It lists a remote directory into a
' ListView with cached icons, and creates and renames remote entries through the shared FTP
' object. It also runs the direct delete and download operations behind a progress form.
' StartFilesPrev is the entry sequence: it prepares icons and views, reads the profile into the
' shared root and path fields, then fetches the remote listing while an overlay label covers the
' remote list. Remote calls reconnect through ConnectToServer when the FTP object reports no
' connection. FtpException failures surface as a message box owned by the main form, and the retry
' routines rebuild the progress form, run a cDownLoader over the direct lists, refresh both panes
' and clear the lists.
#Region " Imports "

Imports System.IO
Imports System.Threading
Imports IxsaZo.Module1
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMProfileFunctions.modDeclarations

#End Region

Namespace AutoFTPManager
    Partial Public Class cFMControls
        Inherits Control

#Region " Private Function Declarations "

        ''' <summary>
        ''' Returns True when the folder was created or when there is no FTP object at all, and
        ''' False when reconnecting fails or the server raises an FtpException. Exceptions of any
        ''' other type propagate to the caller.
        ''' </summary>
        Private Function CreateRemoteFolder(ByVal sRemotePath As String) As Boolean
            Try
                ' With no FTP object the request is treated as done, so callers see success
                ' without any server call.
                If objFTP Is Nothing = False Then
                    If Not objFTP.IsConnected Then
                        'try reconnecting
                        If ConnectToServer() = False Then Return False
                    End If
                    ' The connection is checked first, so a dropped session gets one reconnect
                    ' attempt before the directory is created.
                    objFTP.CreateFTPDirectory(sRemotePath)
                    Return True
                Else
                    'do nothing
                    Return True
                End If

            Catch ftpE As FtpException
                ' The server's own message is passed along, so the user sees why creation failed.
                ShowMsgBoxWithOneString(AFM_Messages._MsgCouldNotCreateFolder, ftpE.Message, gfrm_main)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Unlike CreateRemoteFolder, this expects objFTP to exist; it reconnects once if needed
        ''' and returns False on reconnect failure or on an FtpException.
        ''' </summary>
        Private Function RenameFileOrFolder(ByVal sOldName As String, ByVal sNewName As String) As Boolean
            Try
                If Not objFTP.IsConnected Then
                    'try reconnecting
                    If ConnectToServer() = False Then Return False
                End If
                objFTP.FileRename(sOldName, sNewName)
                Return True
            Catch ftpE As FtpException
                ShowMsgBoxWithOneString(AFM_Messages._MsgCouldNotRenameFileDir, ftpE.Message, gfrm_main)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Builds the direct delete list, runs it as a remote delete, then reselects the remote
        ''' combo so the listing reflects the removal. The error log is cleared first so it only
        ''' shows failures from this run.
        ''' </summary>
        Private Sub DirectDelete()
            Try
                m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
                AddDirectDeleteItems()
                ExecuteDirectOperations(RemoteOperation.Delete)
                SetSelectedIndexOfRemoteCombo()
            Catch ex As Threading.ThreadAbortException
                ' When the whole file manager is being aborted, no error log or refresh is shown.
                ' The Finally block still runs after this Exit Sub.
                If bIsFMAborted = True Then Exit Sub
                oDirectRemoteDeleteList = Nothing
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
                ShowRemoteErrorLog(RemoteOperation.Delete)
                refreshRemoteListing()
            Finally
                ' Runs on every path, including success and abort, so the delete list never
                ' survives into the next operation and the progress form's abort flag is always
                ' reset.
                oDirectRemoteDeleteList = Nothing
                m_oFrmProgress.m_bAbortThread = False
                If m_oFrmProgress.chkAutoClose.Checked = True Then m_oFrmProgress.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Applies one cursor to the main form, the tab page and both list overlay labels. It does
        ''' nothing before the main form exists.
        ''' </summary>
        Private Sub ChangeFMCursor(ByRef oCursor As Cursor)
            If gfrm_main Is Nothing Then Exit Sub
            gfrm_main.Cursor = oCursor
            m_oTabPage.Cursor = oCursor
            m_llblRemoteListHide.Cursor = oCursor
            m_llblLocalListHide.Cursor = oCursor
            ' Lets the window process pending messages so the new cursor appears at once, even
            ' when a long blocking call follows on the same thread.
            Application.DoEvents()
        End Sub

#End Region

#Region " Public Functions "

        ''' <summary>
        ''' Setting Cursor here, for example to m_BusyCursor in StartFilesPrev, also pushes the
        ''' cursor to the surrounding controls through ChangeFMCursor.
        ''' </summary>
        Public Overrides Property Cursor() As System.Windows.Forms.Cursor
            Get
                Return MyBase.Cursor
            End Get
            Set(ByVal Value As System.Windows.Forms.Cursor)
                MyBase.Cursor = Value
                Call ChangeFMCursor(Value)
            End Set
        End Property

        ''' <summary>
        ''' Fills lstRemote from objDir in two passes, folders first and then files, so folders
        ''' always appear above files. The dot entries are skipped, and icons come from a
        ''' per-extension cache of image-list indices.
        ''' </summary>
        Public Function ShowFMRemoteFolder(ByRef objDir As cFTPDirList, ByVal szRemoteFolder As String, ByRef lstRemote As ListView, Optional ByVal blarge As Boolean = False)
            ' The list, the icon cache and both image lists are cleared together, so every cached
            ' index points into a freshly built image list.
            lstRemote.Items.Clear()
            m_hashFMTblImg.Clear()
            ' Only one image list is attached per call, matching the view mode the caller asked
            ' for.
            If blarge = True Then
                lstRemote.LargeImageList = m_imlRemoteLargeList
            Else
                lstRemote.SmallImageList = m_imlRemoteList
            End If
            m_imlRemoteList.Images.Clear()
            m_imlRemoteLargeList.Images.Clear()
            Dim icoTempIcon As Icon
            Dim iIndex As Integer
            Dim iCount As Integer
            Dim szMyFileNName, szLoc, szActual As String
            Dim iPos As Integer
            Dim iCtr As Integer = 0
            ' A missing listing leaves the list empty, because the clearing above has already run.
            If objDir Is Nothing = True Then
                Exit Function
            End If
            Try
            Catch ex As Exception

            End Try
            ' objDir is indexed from 1. iCtr counts only the rows actually added, so
            ' lstRemote.Items(iCtr) is always the row just added.
            For iCount = 1 To objDir.Count
                If objDir.Item(iCount).m_sFileName <> "." And objDir.Item(iCount).m_sFileName <> ".." Then
                    If objDir.Item(iCount).m_bDirectory = True Then
                        lstRemote.Items.Add(objDir.Item(iCount).m_sFileName)
                        ' Folder rows carry the remote folder path in Tag; file rows get no Tag.
                        lstRemote.Items(iCtr).Tag = szRemoteFolder
                        lstRemote.Items(iCtr).SubItems.Add(objDir.Item(iCount).m_lSize)
                        lstRemote.Items(iCtr).SubItems.Add(objDir.Item(iCount).m_sDate + " " + objDir.Item(iCount).m_sTime)
                        lstRemote.Items(iCtr).SubItems.Add(objDir.Item(iCount).m_sAttrib)
                        ' All folders share one icon stored under the key "*". Only the first
                        ' folder loads it, and later folders reuse the cached index.
                        If m_hashFMTblImg.Contains("*") = False Then

                            If blarge = True Then
                                icoTempIcon = getDirIcon(Application.UserAppDataPath, True)
                            Else
                                icoTempIcon = getDirIcon(Application.UserAppDataPath, False)
                            End If
                            If blarge = True Then
                                m_imlRemoteLargeList.Images.Add(icoTempIcon)
                                lstRemote.Items(iCtr).ImageIndex = m_imlRemoteLargeList.Images.Count - 1
                                m_hashFMTblImg.Add("*", m_imlRemoteLargeList.Images.Count - 1)
                            Else
                                m_imlRemoteList.Images.Add(icoTempIcon)
                                lstRemote.Items(iCtr).ImageIndex = m_imlRemoteList.Images.Count - 1
                                m_hashFMTblImg.Add("*", m_imlRemoteList.Images.Count - 1)
                            End If
                        Else
                            lstRemote.Items(iCtr).ImageIndex = m_hashFMTblImg.Item("*")
                        End If
                        iCtr += 1
                    End If
                End If
            Next

            ' The second pass continues with the same iCtr, so file rows follow the folder rows.
            For iCount = 1 To objDir.Count
                If objDir.Item(iCount).m_sFileName <> "." And objDir.Item(iCount).m_sFileName <> ".." Then
                    If objDir.Item(iCount).m_bDirectory = False Then
                        lstRemote.Items.Add(objDir.Item(iCount).m_sFileName)
                        lstRemote.Items(iCtr).SubItems.Add(objDir.Item(iCount).m_lSize)
                        lstRemote.Items(iCtr).SubItems.Add(objDir.Item(iCount).m_sDate + " " + objDir.Item(iCount).m_sTime)
                        lstRemote.Items(iCtr).SubItems.Add(objDir.Item(iCount).m_sAttrib)
                        szMyFileNName = objDir.Item(iCount).m_sFileName
                        ' Finds the last dot by searching the reversed name. For "report.tar.gz"
                        ' the reversed name is "zg.rat.troper", so iPos is 3.
                        iPos = InStr(1, StrReverse(szMyFileNName), ".")
                        If iPos <> 0 Then
                            ' Keeps the extension with its dot. In the example, Substring(13 - 3)
                            ' gives ".gz", which becomes the cache key.
                            szActual = szMyFileNName.Substring(Len(szMyFileNName) - iPos)
                            If m_hashFMTblImg.Contains(szActual) = False Then
                                If blarge = True Then
                                    associateIcon(szActual, lstRemote, m_imlRemoteLargeList, m_hashFMTblImg, iCtr, True)
                                    ' After associateIcon runs, the index of the last image in the
                                    ' list is recorded, so later files with the same extension
                                    ' reuse that icon.
                                    m_hashFMTblImg.Add(szActual, m_imlRemoteLargeList.Images.Count - 1)
                                Else
                                    associateIcon(szActual, lstRemote, m_imlRemoteList, m_hashFMTblImg, iCtr)
                                    m_hashFMTblImg.Add(szActual, m_imlRemoteList.Images.Count - 1)
                                End If
                            Else
                                lstRemote.Items(iCtr).ImageIndex = m_hashFMTblImg.Item(szActual)
                            End If
                        Else
                            ' Names without a dot are handled by associateIcon with the key
                            ' ".-123" rather than by the cache lookup above.
                            If blarge = False Then
                                associateIcon(".-123", lstRemote, m_imlRemoteList, m_hashFMTblImg, iCtr)
                            Else
                                associateIcon(".-123", lstRemote, m_imlRemoteLargeList, m_hashFMTblImg, iCtr)
                            End If
                        End If
                        iCtr += 1
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' Docks a link label over the whole remote ListView to act as a cover. Its link colours
        ''' are set to ControlText and it never underlines, so it reads as plain text.
        ''' </summary>
        Private Sub AttachLinkLabelToRemoteLV()
            m_llblRemoteListHide.LinkBehavior = LinkBehavior.NeverUnderline
            m_llblRemoteListHide.Cursor = Cursors.Arrow
            m_llblRemoteListHide.ActiveLinkColor = SystemColors.ControlText
            m_llblRemoteListHide.LinkColor = SystemColors.ControlText
            lblRemoteListHideChild.Dock = DockStyle.Fill
            m_llblRemoteListHide.Controls.Add(lblRemoteListHideChild)
            lblRemoteListHideChild.Show()
            ' The label is added to the ListView's own controls, so it covers the list area and
            ' moves and resizes with it.
            lstFMRemote.Controls.Add(m_llblRemoteListHide)
            m_llblRemoteListHide.Dock = DockStyle.Fill
        End Sub

        ''' <summary>
        ''' A LinkLabel shows the hand over its text; the overlay keeps the cursor of the control.
        ''' </summary>
        Private Sub m_llblRemoteListHide_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_llblRemoteListHide.MouseMove
            m_llblRemoteListHide.Cursor = Me.Cursor
        End Sub

        ''' <summary>
        ''' The local pane gets the same fill-docked overlay, without the styling used for the
        ''' remote one.
        ''' </summary>
        Private Sub AttachLinkLabelToLocalLV()
            lstFMLocal.Controls.Add(m_llblLocalListHide)
            m_llblLocalListHide.Dock = DockStyle.Fill
        End Sub

        ''' <summary>
        ''' Opens the file manager for m_sProfileName. It sets up icons and views, loads the profile
        ''' paths and aborted-transfer state, fetches the remote listing, then sets the back and
        ''' forward buttons. Errors close this profile's file manager, except during a global abort.
        ''' </summary>
        Private Sub StartFilesPrev()
            Try
                ' The flag stays True for the whole setup and is reset only on the success path.
                m_bIsStartOfFilesPrev = True
                DisableActions()
                initializeLocalAndRemoteViews()
                m_llblRemoteListHide.Show()
                Dim icoDefault As System.Drawing.Icon
                Try
                    ' The default 16x16 and 32x32 icons are added to the temporary lists, and
                    ' their first images are copied into the local small and large image lists.
                    icoDefault = getDefaultIcon(False) 'for list view , icon of size 16*16
                    iml16Temp.Images.Add(icoDefault.ToBitmap())
                    icoDefault = getDefaultIcon(True) 'for list view , icon of size 32*32
                    iml32Temp.Images.Add(icoDefault.ToBitmap())
                    imlFMLocalSmall.Images.Add(iml16Temp.Images(0))
                    imlFMLocalLarge.Images.Add(iml32Temp.Images(0))
                Catch ex As Exception
                    Throw ex
                End Try
                ' Going through the overridden Cursor property also shows the busy cursor on the
                ' main form and overlays.
                Cursor = m_BusyCursor
                Me.Show()
                Application.DoEvents()
                ' The profile supplies both root folders. Including subfolders selects
                ' synchronization type 1, otherwise 0.
                objProf = ProfileRead(m_sProfileName)
                m_szRemoteRootFolder = objProf.m_sRemoteFolder
                m_szLocalRootFolder = objProf.m_sLocalFolder
                If objProf.m_bInclSubFol = True Then
                    m_iSynchronizationType = 1 'synch with subfolders enabled
                ElseIf objProf.m_bInclSubFol = False Then
                    m_iSynchronizationType = 0
                End If
                ' A missing local folder is raised as an FtpException, so it takes the
                ' connection-error path below: a message box, then the file manager closes.
                If Not Directory.Exists(objProf.m_sLocalFolder) Then
                    Throw New FtpException(FTPErrors.E_FILE_NOT_FOUND, "Local folder not found : " & objProf.m_sLocalFolder)
                End If
                modFngetPreviouslyAbortedFiles(m_sProfileName, m_szPreviouslyUploadFileAborted, m_szPreviouslyDownloadFileAborted)
                Me.Text = "File Manager : " & m_sProfileName
                bSouldUseCache = False
                Dim iPos As Integer
                szLocPath = objProf.m_sLocalFolder
                szRemPath = objProf.m_sRemoteFolder
                ' Keeps the local path up to and including its last backslash. For "C:\Data\Site",
                ' iPos is 8 and szLastlevelLoc is "C:\Data\"; with no backslash the result is
                ' empty.
                iPos = InStrRev(szLocPath, "\")
                szLastlevelLoc = Microsoft.VisualBasic.Left(szLocPath, iPos)
                szLastlevelRem = szRemPath
                initializeLocalCombo(szLocPath)
                ' The overlay shows progress text while fnRemoteFolder fetches the listing, and it
                ' is hidden once the listing returns.
                WriteToRemoteLVHide("Retrieving remote listing...")
                cmbRemote.Text = objProf.m_sRemoteFolder
                fnRemoteFolder()
                m_llblRemoteListHide.Hide()
                HighLightLocal()
                EnableActions()
                m_bIsStartOfFilesPrev = False
                Cursor = m_NormalCursor

                ' Back and Forward are enabled only when their history list exists and holds at
                ' least one entry.
                If m_arLstLocalBack Is Nothing = False Then
                    If m_arLstLocalBack.Count > 0 Then
                        EnableBack(True)
                    Else
                        EnableBack(False)
                    End If
                Else
                    EnableBack(False)
                End If

                If m_arLstLocalForward Is Nothing = False Then
                    If m_arLstLocalForward.Count > 0 Then
                        EnableForward(True)
                    Else
                        EnableForward(False)
                    End If
                Else
                    EnableForward(False)
                End If
            Catch Ftpe As FtpException
                ' The normal cursor is restored before anything else, so an error never leaves the
                ' busy cursor in place.
                Cursor = m_NormalCursor
                If bIsFMAborted = True Then Exit Sub
                If Not Ftpe.GetType().Equals(GetType(Threading.ThreadAbortException)) Then
                    ' Reports the connection error with the exception text, then closes this
                    ' profile's file manager.
                    ShowMsgBoxWithOneString(AFM_Messages._MsgErrorWhileConnecting, Ftpe.Message, gfrm_main)
                    gfrm_main.CloseFMOnError(m_sProfileName)
                End If
            Catch ex As Threading.ThreadAbortException
                ' An aborted thread only restores the cursor and removes the overlay; no message
                ' is shown.
                Cursor = m_NormalCursor
                m_llblRemoteListHide.Hide()
            Catch ex As Exception
                Cursor = m_NormalCursor
                m_llblRemoteListHide.Hide()
                ' Any other error, unless a global abort is under way, opens the bug report dialog
                ' with the message, stack trace and source, then closes this profile's file
                ' manager.
                If bIsFMAborted = True Then Exit Sub
                Dim frmSendErrorReportForBug As frmSendError
                frmSendErrorReportForBug = New frmSendError()
                With frmSendErrorReportForBug
                    .FormNameForBug = Name
                    .SubroutineNameForBug = "startFilesPreview"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmSendErrorReportForBug.ShowDialog()
                gfrm_main.CloseFMOnError(m_sProfileName)
            End Try
        End Sub

        ''' <summary>
        ''' Reruns the direct delete list, then the direct download list, with the same cDownLoader.
        ''' A fresh progress form shows the work, and the affected panes are refreshed afterwards.
        ''' </summary>
        Private Function RetryRemoteDelete()
            Try
                m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
                ' The previous progress form is closed and disposed first, so only one progress
                ' window exists for the direct transfer thread.
                If m_oFrmProgress Is Nothing = False Then
                    m_oFrmProgress.m_bAbortThread = False

                    m_oFrmProgress.Close()
                    m_oFrmProgress.Dispose()
                    m_oFrmProgress = Nothing
                End If

                ' The new form is bound to the direct transfer thread and owned by the main form,
                ' which keeps it above the main window.
                m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, GetProfileDescForName(m_sProfileName))
                m_oFrmProgress.Owner = gfrm_main
                m_oFrmProgress.Show()

                Application.DoEvents()

                If oRemoteDeleteList Is Nothing = False And gRegStatus <> registration.Registered And 0 Then
                    showNag()
                End If
                ' The downloader receives both direct lists, so PerformDelete and PerformDownLoad
                ' below work from the same instance.
                m_oDirectDownLoader = New cDownLoader(True, _
                                                      m_sProfileName, _
                                                      oDirectDownloadList, _
                                                      oDirectRemoteDeleteList, 0, _
                                                      , _
                                                      trvRemote, _
                                                      oTime)
                m_oFrmProgress.lblFile.Text = "Starting delete operations, please wait..."
                m_oFrmProgress.lblOverall.Text = "Preparing for delete operations..."
                ' PerformDelete returns a list. When it is not Nothing, the remote pane is
                ' refreshed by raising the combo's change handler with bRefreshRemoteListing set.
                oDirectRemoteDeleteList = m_oDirectDownLoader.PerformDelete()
                If oDirectRemoteDeleteList Is Nothing = False Then
                    'this is to refresh the remote listing after deleting some of the files or folder
                    bRefreshRemoteListing = True
                    cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs())
                    bRefreshRemoteListing = False
                    'end of refresh
                End If
                Application.DoEvents()
                ' Downloads run after deletes; a non-Nothing result triggers a refresh of the
                ' local pane.
                oDirectDownloadList = m_oDirectDownLoader.PerformDownLoad()
                'this is to refresh the remote listing after downloading some of the files or folder
                If oDirectDownloadList Is Nothing = False Then
                    cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs())
                End If
                cmbLocal.SelectedIndex = cmbLocal.SelectedIndex
                'end of refresh
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.lblFile.Text = ""
                m_oFrmProgress.lblOverall.Text = "Deletion Complete"
                m_oFrmProgress.m_bAbortThread = False
                'autoclose the progress window
                If m_oFrmProgress.chkAutoClose.Checked = True Then
                    ' With auto-close checked the window closes. Otherwise it is retitled, its
                    ' Cancel button becomes Close, and it flashes to draw attention.
                    m_oFrmProgress.m_bAbortThread = False
                    m_oFrmProgress.Close()
                Else
                    m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": Operation Complete"
                    m_oFrmProgress.btnCancel.Text = "&Close"
                    FlashWnd(m_oFrmProgress.Handle.ToInt32)
                End If
                ' The error log is shown after the progress window is settled, listing any items
                ' from this delete run.
                ShowRemoteErrorLog(RemoteOperation.Delete)
                m_oFrmProgress.prgOverall.Value = 100
                ' The delete list is cleared so a later retry starts empty.
                oDirectRemoteDeleteList = Nothing
            Catch ex As Threading.ThreadAbortException
            End Try
        End Function

        ''' <summary>
        ''' Download-only counterpart of RetryRemoteDelete. It has no exception handling, and the
        ''' local pane is refreshed after every run, whether or not a list was returned.
        ''' </summary>
        Private Function RetryDownload()
            m_oFrmErrorDirectLog.lvErrorLog.Items.Clear()
            If m_oFrmProgress Is Nothing = False Then
                m_oFrmProgress.m_bAbortThread = False

                m_oFrmProgress.Close()
                m_oFrmProgress.Dispose()
                m_oFrmProgress = Nothing
            End If

            m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, GetProfileDescForName(m_sProfileName))
            m_oFrmProgress.Owner = gfrm_main
            m_oFrmProgress.Show()

            If oDirectDownloadList Is Nothing = False And gRegStatus <> registration.Registered And 0 Then
                showNag()
            End If
            ' Built with the current delete list as well, but only PerformDownLoad is called on it
            ' here.
            m_oDirectDownLoader = New cDownLoader(True, _
                                                  m_sProfileName, _
                                                  oDirectDownloadList, _
                                                  oDirectRemoteDeleteList, 0, _
                                                  , _
                                                  trvRemote, _
                                                  oTime)

            m_oFrmProgress.lblFile.Text = "Starting download operations, please wait..."
            m_oFrmProgress.lblOverall.Text = "Preparing for download operations..."
            Application.DoEvents()
            ' The returned list replaces oDirectDownloadList until it is cleared at the end of the
            ' method.
            oDirectDownloadList = m_oDirectDownLoader.PerformDownLoad()
            'this is to refresh the remote listing after downloading some of the files or folder
            cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs())
            cmbLocal.SelectedIndex = cmbLocal.SelectedIndex
            'end of refresh
            m_oFrmProgress.m_bAbortThread = False
            m_oFrmProgress.lblFile.Text = ""
            m_oFrmProgress.lblOverall.Text = "Data Transfer Complete"
            m_oFrmProgress.m_bAbortThread = False
            'autoclose the progress window
            If m_oFrmProgress.chkAutoClose.Checked = True Then
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
            Else
                m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": Operation Complete"
                m_oFrmProgress.btnCancel.Text = "&Close"
                FlashWnd(m_oFrmProgress.Handle.ToInt32)
            End If
            ShowRemoteErrorLog(RemoteOperation.Download)
            m_oFrmProgress.prgOverall.Value = 100
            ' The list is cleared so the next direct download starts empty.
            oDirectDownloadList = Nothing
        End Function

        ''' <summary>
        ''' Matches entries by m_sName only. With bstDelete False, it returns True when any entry
        ''' matches. With bstDelete True, it removes the first match from oDownloadList and returns
        ''' False either way. A missing list, or any caught exception, gives False.
        ''' </summary>
        Private Function IsDownLoadItemPresent(ByVal oDownloadRec As udtDownLoadRec) As Boolean
            Try
                ' Without this check, LBound and UBound would fail on an unallocated array.
                If oDownloadList Is Nothing = True Then
                    Return False
                End If
                Dim i, j As Integer
                If bstDelete = False Then
                    For i = LBound(oDownloadList) To UBound(oDownloadList)
                        If oDownloadList(i).m_sName = oDownloadRec.m_sName Then

                            Return True
                        End If
                    Next
                Else
                    For i = LBound(oDownloadList) To UBound(oDownloadList)
                        If oDownloadList(i).m_sName = oDownloadRec.m_sName Then
                            ' Shifts later entries down one slot over the match. With three
                            ' entries and a match at 0, slots 0 and 1 take the old 1 and 2.
                            For j = i To UBound(oDownloadList) - 1
                                oDownloadList(j) = oDownloadList(j + 1)
                            Next
                            ' A single-entry array becomes Nothing, because ReDim Preserve to an
                            ' upper bound of -1 is not used. Longer arrays shrink by one, for
                            ' example from 3 entries to 2.
                            If oDownloadList.Length = 1 Then
                                oDownloadList = Nothing
                            Else
                                ReDim Preserve oDownloadList(oDownloadList.Length - 2)
                            End If
                            ' The entry was removed rather than found, so the caller is told it is
                            ' not present.
                            Return False
                        End If
                    Next
                    Return False
                End If
            Catch ex As Exception
                Dim frmSendErrorReportForBug As frmSendError
                frmSendErrorReportForBug = New frmSendError()
                With frmSendErrorReportForBug
                    .FormNameForBug = Name
                    .SubroutineNameForBug = "IsDownLoadItemPresent"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmSendErrorReportForBug.ShowDialog()
            End Try
        End Function

#End Region

    End Class

End Namespace
