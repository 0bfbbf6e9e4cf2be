' Keeps the file manager's marks and progress display in step with the queued work. Upload and
' local-delete marks live in ArrayLists, while the download and remote-delete marks live in
' objects that are set to Nothing when cleared. ExecuteQueue reads all four to decide whether
' there is anything to run, and if so starts the transfer on a worker thread behind a non-modal
' progress window. The byte-copied handler and the title helpers share one title format ending in
' " (N%)", which modifyFileProgressFromTitle depends on. Other methods fill the local path combo
' from the drive list and a folder's ancestors, and sync menu check and enable states with the
' active pane.
Option Strict Off
Option Explicit On
Imports vbAccelerator.Components.Controls
Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control
#Region "Methods"

    ''' <summary>
    ''' Drops the remote mark collections by setting them to Nothing, not by emptying them, because
    ''' ExecuteQueue treats Nothing as "no remote work"; the error log is emptied as well.
    ''' </summary>
    Private Function clearAllRemoteMarks()

        'collection for marks of the remote
        oDownloadList = Nothing
        oRemoteDeleteList = Nothing
        m_oFrmErrorLog.lvErrorLog.Items.Clear()

        For idx As Integer = 0 To lstFMRemote.Items.Count - 1
            ' A StateImageIndex of -1 shows no state image, which removes the mark icon from every
            ' remote row.
            lstFMRemote.Items(idx).StateImageIndex = -1
        Next

    End Function

    ''' <summary>
    ''' Unlike the remote side, the local lists are emptied in place, because ExecuteQueue tests
    ''' their Count rather than comparing them to Nothing.
    ''' </summary>
    Private Function clearAllLocalMarks()

        'collection for marks of the local
        m_arLstDeleteLocalFiles.Clear()
        arLstUploadFiles.Clear()
        m_oFrmErrorLog.lvErrorLog.Items.Clear()

        For idx As Integer = 0 To lstFMLocal.Items.Count - 1
            lstFMLocal.Items(idx).StateImageIndex = -1
        Next

    End Function

    ''' <summary>
    ''' Does everything clearAllLocalMarks does, then runs the local combo handler again and finally
    ''' clears the remote marks too, so neither pane keeps any marks afterwards.
    ''' </summary>
    Private Function clearAllLocalContents()

        'collection for marks of the local
        m_arLstDeleteLocalFiles.Clear()
        arLstUploadFiles.Clear()
        m_oFrmErrorLog.lvErrorLog.Items.Clear()

        For idx As Integer = 0 To lstFMLocal.Items.Count - 1
            lstFMLocal.Items(idx).StateImageIndex = -1
        Next

        ' Calls the combo's selection handler directly, with cmbLocal as the sender, so whatever
        ' it does for the current selection runs again once the marks are gone.
        cmbLocal_SelectedIndexChanged(cmbLocal, New EventArgs)

        'collection for marks of the remote
        clearAllRemoteMarks()

    End Function

    ''' <summary>
    ''' Removes every upload entry that lies below the folder szUploadFile, whether it is stored
    ''' plain or with a leading "*". For "C:\a" it removes "C:\a\b.txt" and "*C:\a\sub\x", but not
    ''' "C:\a" itself or "C:\ab\x". The prefix tests are case-sensitive.
    ''' </summary>
    Private Function removeUploadEntries(ByVal szUploadFile As String)

        Dim idx As Integer = 0

        While (idx <= arLstUploadFiles.Count - 1)

            Dim szCurrent As String = CType(arLstUploadFiles.Item(idx), String)

            If (szCurrent.StartsWith(szUploadFile + "\")) Then

                ' Remove takes the first equal string. Any earlier copy would already have matched
                ' and been removed, so this is the entry at idx. The decrement makes the increment
                ' below land on the item that shifted into this slot.
                arLstUploadFiles.Remove(szCurrent)
                idx = idx - 1

            Else If (szCurrent.StartsWith("*" + szUploadFile + "\")) Then

                arLstUploadFiles.Remove(szCurrent)
                idx = idx - 1

            End If

            idx = idx + 1
        End While

    End Function

    ''' <summary>
    ''' Removes the folder's own delete entry and every entry below it, after stripping a leading
    ''' "*". For "*C:\Data", "c:\data" goes (equality ignores case) and so does "C:\Data\f.txt", but
    ''' "c:\data\f.txt" stays, because the child-prefix test keeps case.
    ''' </summary>
    Private Function removeDeleteEntries(ByVal szUploadFile As String)

        Dim idx As Integer = 0

        If (szUploadFile.StartsWith("*")) Then
            szUploadFile = szUploadFile.Substring(1)
        End If

        While (idx <= m_arLstDeleteLocalFiles.Count - 1)

            Dim szCurrent As String = CType(m_arLstDeleteLocalFiles.Item(idx), String)

            ' Remove compares by exact value, so it takes szCurrent or an identical earlier
            ' string. Such a string would already have matched here, so the index step-back stays
            ' correct.
            If (szCurrent.ToLower() = szUploadFile.ToLower()) Then

                m_arLstDeleteLocalFiles.Remove(szCurrent)
                idx = idx - 1

            ElseIf (szCurrent.StartsWith(szUploadFile + "\")) Then

                m_arLstDeleteLocalFiles.Remove(szCurrent)
                idx = idx - 1
            End If
            idx = idx + 1
        End While

    End Function

    ''' <summary>
    ''' Enter is passed to the remote double-click handler with the local list as sender, so that
    ''' handler sees the local pane as its source. Backspace returns early when the list already
    ''' shows the profile's local folder.
    ''' </summary>
    Private Sub LocallvLocal_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)

        If (e.KeyCode = Keys.Enter) Then

            'instead of nexting the change fucntion to double click
            'the current function is just being "reproduced" to a very little extent

            'and now it calls a work around FTP folder funciton
            'so this is the implementation for the fix

            lstFMRemote_DoubleClick(lstFMLocal, New EventArgs)
        ElseIf (e.KeyCode = Keys.Back) Then

            ' change path functionality

            If (GetPathForList() = objProf.m_sLocalFolder) Then
                Exit Sub
            Else

            End If
        End If

    End Sub

    ''' <summary>
    ''' Needs at least one selected local item and warns otherwise. The shell Properties sheet opens
    ''' only when exactly one item is selected; with several selected, nothing happens.
    ''' </summary>
    Private Sub PropertiesLocal()
        Try
            If lstFMLocal.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_SELECT_CONTENT_AT_LEAST, gfrm_main)
                Exit Sub
            End If
            If lstFMLocal.SelectedItems.Count = 1 Then
                Dim shInfo As SHELLEXECUTEINFO
                ' ShellExecuteEx requires cbSize to hold the size of the structure it receives.
                shInfo.cbSize = Len(shInfo)
                shInfo.fMask = &H44C
                shInfo.lpVerb = "properties"
                ' In the "My Computer" view the item text is already a drive name, so it is passed
                ' alone; anywhere else it is joined to the current path with "\".
                If GetPathForList() <> "My Computer" Then
                    shInfo.lpFile = GetPathForList() & "\" & lstFMLocal.SelectedItems(0).Text
                Else
                    shInfo.lpFile = lstFMLocal.SelectedItems(0).Text
                End If
                ShellExecuteEx(shInfo)
            End If
        Catch ex As Exception
            ' Any exception is reported through the send-error dialog, carrying the class and
            ' routine names, -1 as the number, and the exception's message, stack trace and
            ' source.
            Dim objEx As New frmSendError
            With objEx
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "PropertiesLocal"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objEx.ShowDialog()
        End Try

    End Sub

    Private Function showNag()
        ' just hide the function for the time being the the reg serv thing
        ' is isolated

    End Function

    ''' <summary>
    ''' Caps the upload list at 100 entries, keeping the first 100 in insertion order. With 130
    ''' entries, RemoveAt(100) runs 30 times; with exactly 100, the loop body never runs.
    ''' </summary>
    Private Function removeExceededUploadItems()

        Dim uppLimit As Integer

        uppLimit = 100

        If (arLstUploadFiles.Count >= uppLimit) Then

            While (uppLimit <= arLstUploadFiles.Count - 1)

                arLstUploadFiles.RemoveAt(uppLimit)

            End While
        End If

    End Function

    ''' <summary>
    ''' Starts a run of everything marked, but only when the control is not showing its busy cursor
    ''' and neither transfer thread is active.
    ''' </summary>
    Private Sub ExecuteQueue()

        If Cursor Is m_BusyCursor Then
            Exit Sub
        Else
            ' Only the exact Running or WaitSleepJoin values block the run, so a thread in another
            ' state, such as Stopped after an earlier run, lets a new run start.
            If (Not (m_oDirectTransferThread Is Nothing)) Then
                If ((m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Running) Or (m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.WaitSleepJoin)) Then
                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_DATATRANS_WAIT, gfrm_main)
                    Exit Sub
                End If
            End If
            If (Not (m_threadDataTransfer Is Nothing)) Then
                If ((m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running) Or (m_threadDataTransfer.ThreadState = System.Threading.ThreadState.WaitSleepJoin)) Then
                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_DATATRANS_WAIT, gfrm_main)
                    Exit Sub
                End If
            End If

            ' A download or remote-delete object that exists but holds no items still counts as
            ' work here, because only Nothing means empty for those two.
            If ((oDownloadList Is Nothing) And _
                 (oRemoteDeleteList Is Nothing) And _
                 (m_arLstDeleteLocalFiles.Count = 0) And _
                 (arLstUploadFiles.Count = 0)) Then

                modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MSG_NO_PREVIEW_FOUND, gfrm_main)

            Else

                If (gRegStatus <> registration.Registered) And (0) Then
                    showNag()
                End If

                ' Emptied before each run, so the new run starts with no folders recorded from an
                ' earlier one.
                arLstDirsUploaded.Clear()

                ' The thread is created first because the progress window takes the thread as an
                ' argument, and started only after the window is shown, because the worker writes
                ' to it.
                m_threadDataTransfer = New Thread(AddressOf startDataTransfer)
                ' The name carries the profile name, so this worker can be told apart from other
                ' transfer threads.
                m_threadDataTransfer.Name = "Files Preview Data Transfer : " & m_sProfileName

                m_oFrmTransferProgress = New frmBackupProgress(Nothing)
                m_oFrmTransferProgress.Label2.Text = "Data transfer in progress..."
                m_oFrmTransferProgress.Text = "File Manager"
                m_oFrmTransferProgress.Label1.Text = "Preparing..."
                m_oFrmTransferProgress.setProgressWindowForFileManager(m_threadDataTransfer)
                ' Show is non-modal, so the UI thread keeps running while the worker reports into
                ' the window; setting Owner keeps the window above the main form.
                m_oFrmTransferProgress.Owner = gfrm_main
                m_oFrmTransferProgress.Show()
                m_threadDataTransfer.Start()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Both arguments are ignored. The call starts StartFilesPrev and the result is True whatever
    ''' that does.
    ''' </summary>
    Public Function startFilesPreview(ByVal szProfileName As String, ByRef lstProfile As ListView) As Boolean

        'This function is called to preview the data scheduled in the profile "szProfileName"

        StartFilesPrev()

        Return True

    End Function

    ''' <summary>
    ''' Puts all four view menus into Details mode: the local and remote context menus, the main
    ''' View menu and the main form's file manager context menu. In each group exactly one item is
    ''' left checked.
    ''' </summary>
    Private Function initializeLocalAndRemoteViews()

        ' following lines of code were heavily reused

        'Initially Make the View Of FileManager Details

        cmnudetails.Checked = True
        cmnusmall.Checked = False
        cmnularge.Checked = False
        cmnulist.Checked = False

        CMViewRemDet.Checked = True
        CMViewRemLarge.Checked = False
        CMViewRemSmall.Checked = False
        CMViewRemList.Checked = False

        gfrm_main.mnuViewDetails.Checked = True
        gfrm_main.mnuViewSmallIcons.Checked = False
        gfrm_main.mnuViewLarge.Checked = False
        gfrm_main.mnuViewList.Checked = False

        gfrm_main.cmnuFMDetails.Checked = True
        gfrm_main.cmnuFMSmall.Checked = False
        gfrm_main.cmnuFMLarge.Checked = False
        gfrm_main.cmnuFMList.Checked = False

    End Function

    ''' <summary>
    ''' Fills the local combo with "My Computer" first, then each listed drive. The drive holding
    ''' szDirName is expanded into its folder chain down to szDirName, and the combo selects the
    ''' last folder of that chain.
    ''' </summary>
    Private Function initializeLocalCombo(ByVal szDirName As String)
        Try
            'declare the application drive and get the drive from the profile.
            Dim Drives() As String
            Dim x As Integer
            Dim currentdirindex As Integer

            Dim tempdirnamedatastring As String
            Dim tempdirnamevalue As String

            Dim arrdirs As ArrayList
            arrdirs = New ArrayList

            cmbLocal.TextBoxIcon = True
            cmbLocal.DrawMode = 2
            cmbLocal.ImageList = imgIconCombolist
            cmbLocal.AutoComplete = True
            cmbLocal.DropDownStyle = ComboBoxStyle.DropDown

            ' For "C:\Data\Logs" the list becomes "C:\Data\Logs", "C:\Data", "C:\", ordered
            ' deepest first, so the drive root is the last entry.
            Call fillLocalComboInitially(szDirName, arrdirs) ' dirs should be full names that are to be passed...

            ' A bare drive such as "C:" gets a "\" so it compares equal to the "C:\" form that
            ' GetLogicalDrives returns.
            Dim comparevalue As String = arrdirs(arrdirs.Count - 1)
            If comparevalue.EndsWith(":") Then comparevalue = comparevalue & "\"

            Drives = Environment.GetLogicalDrives()

            'Remove all items from combo box
            imgIconCombolist.Images.Clear()
            ' Images and items are cleared together, so every item's Icon index below points at
            ' the image added just before that item.
            cmbLocal.Items.Clear()

            'Add Drive items To drop downlist
            Dim oComboItemMyComputer As New IconComboItem()
            Dim igIcon As Drawing.Icon = ModExtractIcon.GetIconOfMyComputer()
            If (Not igIcon Is Nothing) Then
                imgIconCombolist.Images.Add(igIcon)
                igIcon.Dispose()
            End If

            oComboItemMyComputer.Text = "My Computer"
            ' If no My Computer icon was found, this index works out to -1.
            oComboItemMyComputer.Icon = imgIconCombolist.Images.Count - 1
            cmbLocal.Items.Add(oComboItemMyComputer)

            ' Only drives for which GetDriveType reports "Fixed" or "Network" are added. If
            ' szDirName sits on any other drive, its chain is never added and currentdirindex
            ' stays 0, which selects "My Computer".
            For x = 0 To Drives.Length - 1

                'Note that only fixed and network drives are displayed.
                If GetDriveType(Drives(x).ToString.Trim()) = "Fixed" Or GetDriveType(Drives(x).ToString.Trim()) = "Network" Then

                    If (String.Compare(Drives(x).ToLower(), comparevalue.ToLower()) = 0) Then

                        ' Walks the chain from the root toward szDirName, adding one combo item
                        ' per folder.
                        For currentdirindex = arrdirs.Count - 1 To 0 Step -1

                            Dim oComboItemForDrives As New IconComboItem()

                            Dim oComboItemAtComboDepth As New IconComboItem()

                            ' The last item already in the combo is the parent of the folder being
                            ' added, so its Indentation sets this item's depth.
                            oComboItemAtComboDepth = cmbLocal.Items.Item(cmbLocal.Items.Count - 1)

                            tempdirnamedatastring = arrdirs(currentdirindex)

                            If tempdirnamedatastring.EndsWith(":") Then
                                tempdirnamedatastring = tempdirnamedatastring & "\"
                            End If

                            ' If any folder in the chain is missing, the function leaves after the
                            ' message, with the combo only partly filled and no selection made.
                            If Not System.IO.Directory.Exists(tempdirnamedatastring) Then
                                modAFMMessages.ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.MSG_DIR_NOT_EXIST, tempdirnamedatastring, Me)
                                Exit Function
                            End If

                            Dim img As System.Drawing.Icon = getDirIcon(tempdirnamedatastring, False)
                            imgIconCombolist.Images.Add(img)
                            img.Dispose()

                            tempdirnamevalue = arrdirs(currentdirindex)

                            ' A drive root such as "C:\" keeps its full text, while deeper folders
                            ' show only their last part. For "C:\Data\Logs" the item text is
                            ' "Logs".
                            If Not (tempdirnamevalue.IndexOf("\") >= 0 And (tempdirnamevalue.IndexOf("\") <> tempdirnamevalue.LastIndexOf("\") Or Not tempdirnamevalue.EndsWith("\"))) Then
                                oComboItemForDrives.Text = tempdirnamevalue
                            Else
                                oComboItemForDrives.Text = tempdirnamevalue.Substring(tempdirnamevalue.LastIndexOf("\") + 1)
                            End If

                            oComboItemForDrives.Icon = imgIconCombolist.Images.Count - 1

                            ' The root keeps its default indentation and each deeper folder is one
                            ' step further in, so "Data" sits one level in and "Logs" two.
                            If currentdirindex <> arrdirs.Count - 1 Then
                                oComboItemForDrives.Indentation = oComboItemAtComboDepth.Indentation + 1
                            End If

                            oComboItemAtComboDepth.Dispose()

                            cmbLocal.Items.Add(oComboItemForDrives)

                        Next
                        ' The For leaves currentdirindex at -1, so it is reset to the index of the
                        ' item just added for szDirName. Drives added after it do not change that
                        ' index.
                        currentdirindex = cmbLocal.Items.Count - 1

                    Else
                        Dim oComboItemForDrives As New IconComboItem()
                        Dim igImage As System.Drawing.Icon = getDirIcon(Drives(x), False)
                        imgIconCombolist.Images.Add(igImage)
                        igImage.Dispose()
                        oComboItemForDrives.Text = Drives(x)
                        oComboItemForDrives.Icon = imgIconCombolist.Images.Count - 1
                        cmbLocal.Items.Add(oComboItemForDrives)
                    End If
                End If

            Next

            cmbLocal.SelectedIndex = currentdirindex

        Catch ex As Exception
            Dim objEx As New frmSendError
            With objEx
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "initializeLocalCombo"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objEx.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Adds szDirName as given, then each parent's FullName, recursing until DirectoryInfo reports
    ''' no parent. The list therefore runs from deepest to root, and a relative path is first
    ''' resolved against the current directory.
    ''' </summary>
    Private Function fillLocalComboInitially(ByVal szDirName As String, ByRef arLstDirs As ArrayList)
        'reccurence is on
        Dim objDirInfo As New System.IO.DirectoryInfo(szDirName)
        arLstDirs.Add(szDirName)

        If objDirInfo.Parent Is Nothing Then

        Else
            Call fillLocalComboInitially(objDirInfo.Parent.FullName, arLstDirs)
        End If

    End Function

    ''' <summary>
    ''' Finds the active pane by checking whether its heading label is painted in the system
    ''' highlight color. The local pane is checked first, and when neither is highlighted nothing
    ''' happens.
    ''' </summary>
    Public Function showPropertiesFromMenu()

        If lblLocalHeading.BackColor.Equals(Drawing.SystemColors.Highlight) Then
            cmnuprops_Click(cmnuprops, New System.EventArgs())
        ElseIf lblRemoteHeading.BackColor.Equals(Drawing.SystemColors.Highlight) Then
            cmnupropsrem_Click(cmnupropsrem, New System.EventArgs())
        End If

    End Function

    ''' <summary>
    ''' Works like showPropertiesFromMenu, but also requires a selected item in the highlighted
    ''' pane.
    ''' </summary>
    Public Function renameFromMenu()

        If (lblLocalHeading.BackColor.Equals(Drawing.SystemColors.Highlight) And Not (lstFMLocal.SelectedItems.Count = 0)) Then
            CMnuRtClicklvItemLocRename_Click(CMnuRtClicklvItemLocRename, New System.EventArgs())
        ElseIf (lblRemoteHeading.BackColor.Equals(Drawing.SystemColors.Highlight) And Not (lstFMRemote.SelectedItems.Count = 0)) Then
            CMnuRtClicklvItemRemRename_Click(CMnuRtClicklvItemRemRename, New System.EventArgs())
        End If

    End Function

    ''' <summary>
    ''' Unlike renaming, creating a folder needs no selection, only a highlighted pane.
    ''' </summary>
    Public Function createNewFolderFromMenu()

        If lblLocalHeading.BackColor.Equals(Drawing.SystemColors.Highlight) Then
            CMnuRtClicklvItemLocCreateFolder_Click(CMnuRtClicklvItemLocCreateFolder, New System.EventArgs())
        ElseIf (lblRemoteHeading.BackColor.Equals(Drawing.SystemColors.Highlight)) Then
            CMnuRtClicklvItemRemCreateFolder_Click(CMnuRtClicklvItemRemCreateFolder, New System.EventArgs())
        End If

    End Function

    ''' <summary>
    ''' Copies a list's view mode onto the main View menu and the main file manager context menu. A
    ''' view not named in these cases, such as Tile, leaves both menus unchanged.
    ''' </summary>
    Private Function mainMenuViewUpdations(ByRef lstFM As ListView)

        Select Case lstFM.View

            Case View.Details

                gfrm_main.mnuViewDetails.Checked = True
                gfrm_main.mnuViewSmallIcons.Checked = False
                gfrm_main.mnuViewLarge.Checked = False
                gfrm_main.mnuViewList.Checked = False

                gfrm_main.cmnuFMDetails.Checked = True
                gfrm_main.cmnuFMSmall.Checked = False
                gfrm_main.cmnuFMLarge.Checked = False
                gfrm_main.cmnuFMList.Checked = False

            Case View.LargeIcon
                gfrm_main.mnuViewDetails.Checked = False
                gfrm_main.mnuViewSmallIcons.Checked = False
                gfrm_main.mnuViewLarge.Checked = True
                gfrm_main.mnuViewList.Checked = False

                gfrm_main.cmnuFMDetails.Checked = False
                gfrm_main.cmnuFMSmall.Checked = False
                gfrm_main.cmnuFMLarge.Checked = True
                gfrm_main.cmnuFMList.Checked = False

            Case View.List
                gfrm_main.mnuViewDetails.Checked = False
                gfrm_main.mnuViewSmallIcons.Checked = False
                gfrm_main.mnuViewLarge.Checked = False
                gfrm_main.mnuViewList.Checked = True

                gfrm_main.cmnuFMDetails.Checked = False
                gfrm_main.cmnuFMSmall.Checked = False
                gfrm_main.cmnuFMLarge.Checked = False
                gfrm_main.cmnuFMList.Checked = True

            Case View.SmallIcon
                gfrm_main.mnuViewDetails.Checked = False
                gfrm_main.mnuViewSmallIcons.Checked = True
                gfrm_main.mnuViewLarge.Checked = False
                gfrm_main.mnuViewList.Checked = False

                gfrm_main.cmnuFMDetails.Checked = False
                gfrm_main.cmnuFMSmall.Checked = True
                gfrm_main.cmnuFMLarge.Checked = False
                gfrm_main.cmnuFMList.Checked = False
        End Select

    End Function

    ''' <summary>
    ''' The percentage must lie within the bar's Minimum and Maximum, or ProgressBar throws; the
    ''' same applies to updateOverallProgress.
    ''' </summary>
    Private Function updateFileProgress(ByVal iPercentage As Integer, ByVal szText As String)

        m_oFrmProgress.lblFile.Text = szText
        m_oFrmProgress.prgFile.Value = iPercentage

    End Function

    Private Function updateOverallProgress(ByVal iPercentage As Integer, ByVal szText As String)

        m_oFrmProgress.lblOverall.Text = szText
        m_oFrmProgress.prgOverall.Value = iPercentage

    End Function

    ''' <summary>
    ''' Builds the title as "&lt;profile description&gt;: 40% - Uploading: a.txt (75%)", taking the
    ''' file name after the last "\" of a local path.
    ''' </summary>
    Private Function setUploadProgressTitle(ByVal szFilePath As String, ByVal szOperation As String, ByVal iTotalPercentage As Integer, ByVal iFilePercentage As Integer)

        Dim szFileName As String

        szFileName = szFilePath.Substring(szFilePath.LastIndexOf("\") + 1)
        m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": " & iTotalPercentage & "% - " & szOperation & ": " & szFileName & " (" & iFilePercentage & "%)"

    End Function

    ''' <summary>
    ''' Same title layout, but the name is cut after the last "/" because the path here is a remote
    ''' one.
    ''' </summary>
    Private Function setDownloadProgressTitle(ByVal szFilePath As String, ByVal szOperation As String, ByVal iTotalPercentage As Integer, ByVal iFilePercentage As Integer)

        Dim szFileName As String

        szFileName = szFilePath.Substring(szFilePath.LastIndexOf("/") + 1)
        m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": " & iTotalPercentage & "% - " & szOperation & ": " & szFileName & " (" & iFilePercentage & "%)"

    End Function

    ''' <summary>
    ''' Replaces only the trailing " (N%)" part of the title, so the title must already contain "
    ''' (". Without it, LastIndexOf returns -1 and Substring throws.
    ''' </summary>
    Private Function modifyFileProgressFromTitle(ByVal iFilePercentage As Integer)

        Dim szTitle As String

        szTitle = m_oFrmProgress.Text
        szTitle = szTitle.Substring(0, szTitle.LastIndexOf(" ("))
        szTitle = szTitle & " (" & iFilePercentage & "%)"
        m_oFrmProgress.Text = szTitle

    End Function

    ''' <summary>
    ''' Runs for each eBytesCopied event from m_oDataFTP and refreshes the file bar, the byte label
    ''' and the title.
    ''' </summary>
    Private Sub m_oDataFTP_eBytesCopied(ByVal nLastBytesCopied As Long, _
                                  ByVal nBytesCopied As Long, ByVal nTotBytes As Long, _
                                  ByVal lBytesPerSec As Long) Handles m_oDataFTP.eBytesCopied

        ' With Option Strict Off the division yields a Double, which is rounded to Integer, so
        ' 1,500 of 4,000 gives 37.5 and shows 38. A zero total makes that conversion throw.
        m_oFrmProgress.prgFile.Value = 100 * nBytesCopied / nTotBytes
        ' The label always says "Uploaded". With the "#,#" format, a count of zero prints as an
        ' empty string.
        m_oFrmProgress.lblBytes.Text = "Uploaded " & nBytesCopied.ToString("#,#") & " of " & nTotBytes.ToString("#,#") & " bytes"

        modifyFileProgressFromTitle(m_oFrmProgress.prgFile.Value)

        ' When the confirm list holds one existing local file, the whole job is that file, so the
        ' overall bar and the title's total both take the file's percentage.
        If m_arLstConfirmList.Count = 1 Then
            If System.IO.File.Exists(m_arLstConfirmList.Item(0)) Then
                Dim szPath As String

                szPath = m_arLstConfirmList.Item(0)
                szPath = szPath.Substring(szPath.LastIndexOf("\") + 1)
                m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": " & getFileProgress() & "% - Uploading: " & szPath & " (" & getFileProgress() & "%)"
                m_oFrmProgress.prgOverall.Value = getFileProgress()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads back the value last set on the file bar, not a value computed from bytes;
    ''' getoverallProgress does the same for the overall bar.
    ''' </summary>
    Private Function getFileProgress() As Integer

        getFileProgress = m_oFrmProgress.prgFile.Value

    End Function

    Private Function getoverallProgress() As Integer

        getoverallProgress = m_oFrmProgress.prgOverall.Value

    End Function

    ''' <summary>
    ''' The Down arrow opens a closed dropdown. A ThreadAbortException is re-raised by the runtime
    ''' after its catch, so the empty handler only keeps it out of the error dialog.
    ''' </summary>
    Private Sub cmbLocal_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmbLocal.KeyUp
        Try
            If e.KeyCode.Equals(Keys.Down) And Not cmbLocal.DroppedDown Then
                cmbLocal.DroppedDown() = True
            End If
        Catch lException As System.Threading.ThreadAbortException
            'Catch the threadabort here.
        Catch lException As Exception
            Dim objEx As New frmSendError
            With objEx
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmbLocal_KeyUp"
                .ErrDescriptionForBug = lException.Message
                .Errn = -1
                .ErrStacktrace = lException.StackTrace
                .Errp = lException.Source
            End With
            objEx.ShowDialog()
        End Try
    End Sub

    Private Sub cmbRemote_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmbRemote.KeyUp

        Try
            If e.KeyCode.Equals(Keys.Down) And Not cmbRemote.DroppedDown Then
                cmbRemote.DroppedDown() = True
            End If
        Catch lException As System.Threading.ThreadAbortException
            'Catch the threadabort here.
        Catch lException As Exception
            Dim objEx As New frmSendError
            With objEx
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmbRemote_KeyUp"
                .ErrDescriptionForBug = lException.Message
                .Errn = -1
                .ErrStacktrace = lException.StackTrace
                .Errp = lException.Source
            End With
            objEx.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when szPath is the local root folder or lies inside it. Otherwise it shows the
    ''' one-time notice, unless the user has already opted out, and returns True.
    ''' </summary>
    Private Function showLocalMarkMessage(ByVal szPath As String) As Boolean

        Dim tempLocal As String
        tempLocal = m_szLocalRootFolder

        If tempLocal.EndsWith("\") Then
            tempLocal = tempLocal.Substring(0, tempLocal.Length - 1)
        End If

        ' The root is compared without its trailing "\", and the test ignores case, so with root
        ' "C:\Sync\" the path "C:\Sync\a.txt" counts as inside.
        If (Len(m_szLocalRootFolder) <= Len(szPath)) And (szPath.ToLower().IndexOf(tempLocal.ToLower() & "\") <> -1 Or szPath.ToLower() = m_szLocalRootFolder.ToLower()) Then
            Return False
        Else
            ' Clearing "show again" in the notice turns the notice off for later calls and
            ' disables the local mark commands at once.
            If (m_bShowMsgAgain) Then
                m_oFrmOneTimeMsg.ShowDialog(gfrm_main)
                If (m_oFrmOneTimeMsg.optShowAgain.Checked = False) Then
                    m_bShowMsgAgain = False
                    disableLocalMarkOptions()
                Else
                    m_bShowMsgAgain = True
                End If
            Else
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Inside the local root, the mark commands are always enabled. Outside it, they stay enabled
    ''' only until the user turns off the notice in showLocalMarkMessage.
    ''' </summary>
    Private Sub CheckLocalMarkVisibility(ByVal szPath As String)

        If (Len(m_szLocalRootFolder) <= Len(szPath)) And (szPath.ToLower().IndexOf(m_szLocalRootFolder.TrimEnd("\"c).ToLower() & "\") <> -1 Or szPath.ToLower() = m_szLocalRootFolder.ToLower()) Then
            enableLocalMarkOptions()
        Else
            If (m_bShowMsgAgain) = False Then
                disableLocalMarkOptions()
            Else
                enableLocalMarkOptions()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enables and disables the same six controls as disableLocalMarkOptions: the main menu items,
    ''' the local context menu items and the toolbar buttons.
    ''' </summary>
    Private Sub enableLocalMarkOptions()
        gfrm_main.mnuFileMUpload.Enabled = True
        gfrm_main.mnuFileMDelete.Enabled = True
        CMnuRtClicklvItemLocMarkDelete.Enabled = True
        CMnuRtClicklvItemLocMarkUpload.Enabled = True
        gfrm_main.tbMarkForUpload.Enabled = True
        gfrm_main.tbMarkForDelete.Enabled = True
    End Sub

    Private Sub disableLocalMarkOptions()
        gfrm_main.mnuFileMUpload.Enabled = False
        gfrm_main.mnuFileMDelete.Enabled = False
        CMnuRtClicklvItemLocMarkDelete.Enabled = False
        CMnuRtClicklvItemLocMarkUpload.Enabled = False
        gfrm_main.tbMarkForUpload.Enabled = False
        gfrm_main.tbMarkForDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables only the three delete-related controls, and the context item it uses is the local
    ''' one.
    ''' </summary>
    Private Sub enableMarkDeleteForRemote()

        gfrm_main.mnuFileMDelete.Enabled = True
        CMnuRtClicklvItemLocMarkDelete.Enabled = True
        gfrm_main.tbMarkForDelete.Enabled = True

    End Sub

    ''' <summary>
    ''' Paste is first set from whether the clipboard holds any files; when the remote pane has
    ''' focus, that result is replaced by the local-files check.
    ''' </summary>
    Public Function checkEditOpeartionsVisibility()

        If areFilesPresentInClipboard() Then
            gfrm_main.mnuEditPaste.Enabled = True
        Else
            gfrm_main.mnuEditPaste.Enabled = False
        End If
        ' Copy follows whether the focused pane has a selection.
        If bIsRemoteFocused Then
            If lstFMRemote.SelectedItems.Count <> 0 Then
                gfrm_main.mnuEditCopy.Enabled = True
            Else
                gfrm_main.mnuEditCopy.Enabled = False
            End If
            If areLocalFilesPresentInClipboard() Then
                gfrm_main.mnuEditPaste.Enabled = True
            Else
                gfrm_main.mnuEditPaste.Enabled = False
            End If
        Else
            If lstFMLocal.SelectedItems.Count <> 0 Then
                gfrm_main.mnuEditCopy.Enabled = True
            Else
                gfrm_main.mnuEditCopy.Enabled = False
            End If
            ' In the "My Computer" view, copy and paste are both disabled whatever the selection
            ' or clipboard holds.
            If GetPathForList() = "My Computer" Then
                gfrm_main.mnuEditCopy.Enabled = False
                gfrm_main.mnuEditPaste.Enabled = False
            End If
        End If
    End Function

#End Region


End Class
End Namespace
