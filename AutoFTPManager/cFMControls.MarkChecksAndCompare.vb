' Helpers for the file manager control that report whether items in the local and remote list
' views are selected or marked, keep the remote address combo and the toolbar and menu states in
' step, and select files that differ between the two sides. A marked item is one whose
' StateImageIndex is above -1. Selection is used as the output of the comparison: the compare menu
' handler clears every selection, then two passes select unmatched files and matched pairs whose
' dates differ. Remote and local refreshes go through the combos' SelectedIndexChanged handlers,
' with bRefreshRemoteListing raised only around the remote call. Most methods catch their
' exceptions and report them through a modal frmSendError form instead of rethrowing.
Option Strict Off
Option Explicit On

Imports AutoFTPManager.cSocksFTPEngine
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.modAFMSplash
Imports AutoFTPManager.modRas
Imports System.IO
Imports System.Threading.Thread
Imports vbAccelerator.Components.Controls
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions


Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control


    ''' <summary>
    ''' Puts the text of the first combo entry, not the selected one, into the editable box. With an
    ''' empty list Items(0) throws and the error form is shown instead. It is declared without a
    ''' return type, so it returns Object, always Nothing.
    ''' </summary>
    Private Function SetRemoteAddressBarText()
        Try
            Dim objItem As New IconComboItem()
            objItem = CType(cmbRemote.Items(0), IconComboItem)
            cmbRemote.Text = objItem.Text
        Catch ex As Exception
            ' The error form receives the class name, this routine's name, the message, the stack
            ' trace and the source, with Errn fixed at -1. ShowDialog blocks until the form
            ' closes, and the routine then ends with its default return value.
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "SetRemoteAddressBarText"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Selects the last address bar entry; an empty list leaves the selection unchanged.
    ''' </summary>
    Private Function SetSelectedIndexOfRemoteCombo()
        Try
            If cmbRemote.Items.Count > 0 Then
                cmbRemote.SelectedIndex = cmbRemote.Items.Count - 1
            End If
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "SetSelectedIndexOfRemoteCombo"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Reloads the remote listing by calling the combo's SelectedIndexChanged handler directly
    ''' rather than changing the index. bRefreshRemoteListing is True only for the duration of that
    ''' call.
    ''' </summary>
    Private Function RefreshRemoteListForStartDataTransfer()
        Try
            bRefreshRemoteListing = True
            cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs())
            bRefreshRemoteListing = False
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RefreshRemoteListForStartDataTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' The local list is checked first, and the remote list only when the local one has no
    ''' selection. On an exception the error form is shown and the function returns False.
    ''' </summary>
    Public Function CheckForSelectedItem() As Boolean
        'checks if user have selected any items
        'from ListViews

        Try
            If lstFMLocal.SelectedItems.Count > 0 Then
                CheckForSelectedItem = True ' user have selected item
                Exit Function
            ElseIf lstFMRemote.SelectedItems.Count > 0 Then
                CheckForSelectedItem = True 'user have selected item
                Exit Function
            End If

            CheckForSelectedItem = False ' no item have been selected
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CheckForSelectedItem"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' A marked item is any item with a state image (StateImageIndex greater than -1), whether or
    ''' not it is selected. The scan stops at the first one found, local before remote, and returns
    ''' False when both lists are empty.
    ''' </summary>
    Public Function CheckForMarkedItem() As Boolean
        Dim i As Integer
        Try
            For i = 0 To lstFMLocal.Items.Count - 1
                If lstFMLocal.Items(i).StateImageIndex > -1 Then
                    CheckForMarkedItem = True ' marked item is available
                    Exit Function
                End If
            Next i
            For i = 0 To lstFMRemote.Items.Count - 1
                If lstFMRemote.Items(i).StateImageIndex > -1 Then
                    CheckForMarkedItem = True ' marked item is available
                    Exit Function
                End If
            Next i
            CheckForMarkedItem = False ' no item is marked
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CheckForMarkedItem"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function

#Region "Combo Focus"
    'if the focus is in combo then disable the shortcut key of delete base menu item
    Private Sub cmbRemote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRemote.GotFocus
        ' Removing the shortcut lets the Delete key edit the typed address instead of triggering
        ' the main form's file delete command.
        gfrm_main.mnuFileDelete.Shortcut = Shortcut.None
    End Sub

    Private Sub cmbRemote_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRemote.LostFocus
        ' Restored to Del unconditionally when the combo loses focus, so this pair of handlers
        ' must stay balanced.
        gfrm_main.mnuFileDelete.Shortcut = Shortcut.Del
    End Sub


#End Region

#Region "Navigation in Address Bar"
    Private Sub cmbRemote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbRemote.KeyDown
        Try
            '##### If user enter any value in combo and press enter
            If e.KeyCode = Keys.Enter Then
                '##### change the remote directory
                If GetFolderNameFromIndex(cmbRemote.Items.Count - 1).Trim = cmbRemote.Text Then
                Else
                    ' Reached only when the typed text differs from the folder name of the last
                    ' entry, after that name is trimmed. Pressing Enter on the folder already
                    ' shown therefore does nothing.
                    AddToRemoteAddressBar(-1, cmbRemote.Text)
                    ' Setting SelectedIndex raises SelectedIndexChanged when the index actually
                    ' changes, so that handler runs before the directory check below.
                    cmbRemote.SelectedIndex = cmbRemote.Items.Count - 1
                    ' If the server's current directory still differs from the typed text
                    ' afterwards, the typed text is replaced by the first combo entry's text.
                    If objFTP.GetFTPCurrentDirectory.Trim <> cmbRemote.Text.Trim Then
                        SetRemoteAddressBarText()
                    End If
                End If
            End If

        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmbRemote_KeyDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try

    End Sub
#End Region

#Region "Check for marked item "
    ''' <summary>
    ''' Only selected items count: it returns True when at least one selected local item also
    ''' carries a state image. No selection, no marked item among the selected ones, or any
    ''' exception all give False, and no error form is shown.
    ''' </summary>
    Public Function CheckForLocalItemMarked() As Boolean
        'checks if user have selected any items
        'from LocalListViews which are marked
        Dim objLstItm As System.Windows.Forms.ListViewItem
        Try
            If lstFMLocal.SelectedItems.Count > 0 Then
                For Each objLstItm In lstFMLocal.SelectedItems
                    If objLstItm.StateImageIndex > -1 Then
                        Return True ' user have selected marked item in local listview
                    End If
                Next
                Return False ' user have not selected marked item in local listview
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Mirror of CheckForLocalItemMarked for the remote list view, with the same silent False on
    ''' exceptions.
    ''' </summary>
    Public Function CheckForRemoteItemMarked() As Boolean
        'checks if user have selected any items
        'from RemoteListViews which are marked
        Dim objLstItm As System.Windows.Forms.ListViewItem
        Try
            If lstFMRemote.SelectedItems.Count > 0 Then
                For Each objLstItm In lstFMRemote.SelectedItems
                    If objLstItm.StateImageIndex > -1 Then
                        Return True ' user have selected marked item in remote listview
                    End If
                Next
                Return False ' user have not selected marked item in remote listview
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the bIsRemoteFocused flag as it is; it does not inspect the controls themselves.
    ''' </summary>
    Public Function CheckForListviewFocus() As Boolean
        If bIsRemoteFocused Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CheckForAnyMarkedFile() As Boolean
        'used to enable/diable delete,upload
        Try
            ' The download and remote-delete lists count as pending whenever the objects exist,
            ' even if they are empty. The local delete and upload lists count only when they hold
            ' entries. VB's And evaluates every operand, so all four are read; any exception, such
            ' as counting a Nothing list, falls into the empty Catch and the function returns
            ' False.
            If oDownloadList Is Nothing And oRemoteDeleteList Is Nothing And m_arLstDeleteLocalFiles.Count = 0 And arLstUploadFiles.Count = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function



    ''' <summary>
    ''' Enables or disables the Apply Actions and Clear Mark toolbar buttons together, based on
    ''' CheckForAnyMarkedFile, so the two buttons always share one state.
    ''' </summary>
    Public Function ChangeButtonOFStartDataTransfer()
        Try
            If CheckForAnyMarkedFile() Then
                gfrm_main.tbApplyActions.Enabled = True
                gfrm_main.tbClearMark.Enabled = True
            Else
                gfrm_main.tbApplyActions.Enabled = False
                gfrm_main.tbClearMark.Enabled = False
            End If
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "ChangeButtonOFStartDataTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function
#End Region

#Region "Compare listview items"
    ''' <summary>
    ''' Handles the date-compare item of both the local and the remote context menu, so the result
    ''' is the same whichever side was clicked. Selections are cleared first because the comparison
    ''' reports its result only by selecting items; leftover selections would otherwise count as
    ''' differences.
    ''' </summary>
    Private Sub CMnuRtClickItemlocCompDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMnuRtClickItemlocCompDate.Click, CMnuRtClickItemremCompDate.Click
        Dim iFile As Integer
        'first make all items non-selected
        For iFile = 0 To lstFMLocal.Items.Count - 1
            If lstFMLocal.Items(iFile).Selected = True Then
                lstFMLocal.Items(iFile).Selected = False
            End If
        Next
        For iFile = 0 To lstFMRemote.Items.Count - 1
            If lstFMRemote.Items(iFile).Selected = True Then
                lstFMRemote.Items(iFile).Selected = False
            End If
        Next

        ' VB's And does not short-circuit, so the remote pass runs even when the local pass finds
        ' nothing, and the selections from both passes add up. The second message is shown
        ' whenever either side ends with a selection.
        If CompareNameLocal_Click() = False And CompareNameRemote_Click() = False Then
            ShowMsgBox(AFM_Message.AFM_Messages.amiNoFilesMatchCriteria, gfrm_main)
        Else
            ShowMsgBox(AFM_Message.AFM_Messages.amiChangefilepreference, gfrm_main)
        End If
    End Sub

#Region "Compare Date"
    ''' <summary>
    ''' Local pass: each local entry that is not a folder (sub-item 2 is not File Folder) is looked
    ''' up by name in the remote list. The first remote match is handed to
    ''' CompareSimilarFilesForDate, which may select both items; a local file with no remote
    ''' counterpart is selected on its own. Returns True when any local item is selected afterwards,
    ''' which includes date mismatches. On an exception it shows the error form and returns False.
    ''' </summary>
    Private Function CompareNameLocal_Click() As Boolean
        Dim iLFile, iRFile As Integer
        Dim blnRemoteFileFound, blnselect As Boolean
        Try
            For iLFile = 0 To lstFMLocal.Items.Count - 1
                blnRemoteFileFound = False
                If String.Compare(lstFMLocal.Items(iLFile).SubItems(2).Text, "File Folder") <> 0 Then
                    For iRFile = 0 To lstFMRemote.Items.Count - 1
                        ' Lower-casing both names makes the match case-insensitive, so Readme.TXT
                        ' and readme.txt pair up. Only the first matching remote entry is used.
                        If String.Compare(lstFMLocal.Items(iLFile).Text.ToLower(), lstFMRemote.Items(iRFile).Text.ToLower()) = 0 Then
                            blnRemoteFileFound = True
                            'call the function to selct those file which has same but
                            'having different date
                            CompareSimilarFilesForDate(iLFile, iRFile)
                            Exit For
                        End If
                    Next
                    ' Local-only files are also selected as differences; for example, a local
                    ' notes.txt with no remote entry of that name.
                    If blnRemoteFileFound = False Then
                        If lstFMLocal.Items(iLFile).Selected = False Then
                            lstFMLocal.Items(iLFile).Selected = True
                            blnselect = True
                        End If
                    End If
                End If
            Next

            If lstFMLocal.SelectedItems.Count = 0 Then
                'No files match the criteria
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CompareNameLocal_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Remote pass, using the same steps with the two lists swapped. Remote non-folder entries with
    ''' no local name match are selected, and matched pairs go through the date check again. Pairs
    ''' already handled by the local pass are compared a second time, which only re-selects items
    ''' that are already selected.
    ''' </summary>
    Private Function CompareNameRemote_Click() As Boolean
        Dim iLFile, iRFile As Integer
        Dim blnLocalFileFound, blnselect As Boolean
        Try
            For iRFile = 0 To lstFMRemote.Items.Count - 1
                blnLocalFileFound = False
                If String.Compare(lstFMRemote.Items(iRFile).SubItems(2).Text, "File Folder") <> 0 Then
                    For iLFile = 0 To lstFMLocal.Items.Count - 1
                        If String.Compare(lstFMRemote.Items(iRFile).Text.ToLower(), lstFMLocal.Items(iLFile).Text.ToLower()) = 0 Then
                            blnLocalFileFound = True
                            CompareSimilarFilesForDate(iLFile, iRFile)
                            Exit For
                        End If
                    Next
                    If blnLocalFileFound = False Then
                        If lstFMRemote.Items(iRFile).Selected = False Then
                            lstFMRemote.Items(iRFile).Selected = True
                            blnselect = True
                        End If
                    End If
                End If
            Next
            ' Also True when the local pass selected remote items through the date check, because
            ' those selections are still in place.
            If lstFMRemote.SelectedItems.Count = 0 Then
                'No files match the criteria
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CompareNameRemote_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Decides whether a matched local and remote file have different modification times; if they
    ''' do, it selects both list items and returns True. The remote time comes from the list text in
    ''' sub-item 3, while the local time is read from the file system rather than from the list.
    ''' Both indexes must be valid for their lists, and any parse or file error ends in the error
    ''' form and a False result.
    ''' </summary>
    Private Function CompareSimilarFilesForDate(ByVal iLocal As Integer, ByVal iRemote As Integer) As Boolean
        Dim icomp As Integer
        Dim CFLStrRemoteDate As String()
        Dim CFLDateLocal, CFLDateRemote As Date
        Dim iComparisionUnit As Integer
        ReDim CFLStrRemoteDate(4)
        Dim sRemoteModTime As String
        Dim sRemoteMonth As String
        Dim sRemoteDay As String
        Dim sRemoteYear As String
        Dim sLocalFileName As String
        Dim sDateTime As String

        Try
            ' Both CDate calls must succeed even though the local value is replaced below, so an
            ' unparseable date column stops the comparison here.
            CFLDateLocal = CDate(lstFMLocal.Items(iLocal).SubItems(3).Text)
            CFLDateRemote = CDate(lstFMRemote.Items(iRemote).SubItems(3).Text)
            sDateTime = lstFMRemote.Items(iRemote).SubItems(3).Text.Trim
            ' The remote text is split on single spaces into month, day, year and time. For
            ' example, Jan 5 2004 10:30 gives sDateTime Jan 5 2004 and sRemoteModTime 10:30. Fewer
            ' than four tokens, or doubled spaces that produce empty tokens, shift or break these
            ' indexes.
            CFLStrRemoteDate = sDateTime.Split(New Char() {" "c})
            sRemoteMonth = CFLStrRemoteDate(0)
            sRemoteDay = CFLStrRemoteDate(1)
            sRemoteYear = CFLStrRemoteDate(2)
            sRemoteModTime = CFLStrRemoteDate(3)
            sDateTime = sRemoteMonth + " " + sRemoteDay + " " + sRemoteYear

            sLocalFileName = lstFMLocal.Items.Item(iLocal).Text

            ' The local timestamp is read from the file itself, at the path formed by the cmbLocal
            ' text, a backslash and the item name.
            CFLDateLocal = FileDateTime(cmbLocal.Text + "\" + sLocalFileName)

            ' The time bias on oTime is set before comparing. It is zero when modification times
            ' are not changed after upload or the zone type is -1. Type 1 reads a bias from the
            ' server, and types 2 and 3 use the profile's m_iTimeZoneDifference. Any other type
            ' leaves the bias as it was.
            If objProf.m_bChangeModificationTimeAfterUpload = True Then
                If objProf.m_iTimeZonetype = -1 Then
                    Call oTime.SetTimeBiasToZero(objFTP, 0)
                ElseIf objProf.m_iTimeZonetype = 1 Then
                    Dim sTime As String
                    sTime = oTime.getRemoteTimeBias(objFTP, objDir, GetProfileDescForName(m_sProfileName))
                    If Not sTime Is Nothing Then
                        Call ModFnWriteErrorStatmtToErrorLog(m_sProfileName, "Can not detect Remote Time Bias from server. You need to have a permission to read and create file on the remote server.")
                    End If
                ElseIf objProf.m_iTimeZonetype = 2 Then
                    Call oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, objProf.m_iTimeZoneDifference)
                ElseIf objProf.m_iTimeZonetype = 3 Then
                    Call oTime.SetTimeBiasToUSerSpecifiedValue(objFTP, objProf.m_iTimeZoneDifference)
                End If
            Else
                Call oTime.SetTimeBiasToZero(objFTP, 0)
            End If

            ' Regular profiles compare through oTime.compareFileDateWithString, using the split
            ' date and time strings. Quick-connect profiles fall back to a whole-day difference.
            ' Any nonzero result selects both items.
            If isQuickConnectProfile(GetProfileDescForName(m_sProfileName)) = False Then
                icomp = oTime.compareFileDateWithString(CFLDateLocal, sDateTime, sRemoteModTime, True)
                If icomp <> 0 Then
                    lstFMLocal.Items(iLocal).Selected = True
                    lstFMRemote.Items(iRemote).Selected = True
                    Return True
                End If
            Else

                ' DateDiff by day counts calendar-day boundaries crossed and ignores the time of
                ' day. Jan 1 23:00 local against Jan 2 01:00 remote gives 1 and selects the pair,
                ' while 08:00 and 20:00 on the same day give 0.
                iComparisionUnit = DateDiff(DateInterval.Day, CFLDateLocal, CDate(CFLDateRemote), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If iComparisionUnit <> 0 Then

                    lstFMLocal.Items(iLocal).Selected = True
                    lstFMRemote.Items(iRemote).Selected = True
                    Return True
                End If
            End If ' Check isQuickConnectProfile
            Return False
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CompareSimilarFilesForDate"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Answer returned by IsOverwriteLocalFile. Resume is bracketed because it is a Visual Basic
    ''' keyword. Yes is the first member, so it is also the default value.
    ''' </summary>
    Private Enum ConfirmActionForOpenRemoteFile
        Yes
        No
        Cancel
        [Resume]
    End Enum

    ''' <summary>
    ''' Asks through a modal frmOverWriteFile whether an existing local file may be overwritten by a
    ''' remote one. It passes the remote size and date as given, plus the local size and last-write
    ''' time from FileInfo. Yes to All, Cancel, the overwrite checkbox and the add-date button are
    ''' disabled, leaving only single-file answers. The local file must exist, since FileInfo.Length
    ''' throws otherwise, and lFileSize must be numeric for CDbl.
    ''' </summary>
    Private Function IsOverwriteLocalFile(ByVal sLocalPath As String, ByVal lFileSize As String, ByVal sDate As String) As ConfirmActionForOpenRemoteFile
        Dim fileinfo As System.IO.FileInfo
        Dim frm_overwrite As frmOverWriteFile
        Dim res As ConfirmActionForOpenRemoteFile

        Try
            frm_overwrite = New frmOverWriteFile

            fileinfo = New System.IO.FileInfo(sLocalPath)


            frm_overwrite.setParameters(True, GetFileTitle(sLocalPath, "\"), lFileSize, sDate, fileinfo.Length, fileinfo.LastWriteTime.ToString, sLocalPath)

            ' Resume is offered only when the local file is shorter than the remote size and
            ' resume downloading is switched on; for example, 400 local bytes against a remote
            ' size of 1000.
            If fileinfo.Length < CDbl(lFileSize) And g_FTPSetting.bResumeDownload Then
                frm_overwrite.btnResume.Enabled = True
                frm_overwrite.btnResumeAll.Enabled = True
            Else
                frm_overwrite.btnResume.Enabled = False
                frm_overwrite.btnResumeAll.Enabled = False
            End If

            frm_overwrite.btnYesToAll.Enabled = False
            frm_overwrite.btnCancel.Enabled = False
            ' This runs after the resume check, so Resume All ends up disabled in every case and
            ' only single Resume can stay enabled.
            frm_overwrite.btnResumeAll.Enabled = False
            frm_overwrite.chkoverwrite.Enabled = False
            frm_overwrite.btnadddatetime.Enabled = False
            frm_overwrite.ShowDialog(gfrm_main)
            Application.DoEvents()

            ' Maps the dialog's OverwriteAction onto the local enum. An action not listed here
            ' leaves res at its default value, Yes.
            Select Case frm_overwrite.m_iAction
                Case OverwriteAction.Cancel
                    res = ConfirmActionForOpenRemoteFile.Cancel
                Case OverwriteAction.No
                    res = ConfirmActionForOpenRemoteFile.No
                Case OverwriteAction.Yes
                    res = ConfirmActionForOpenRemoteFile.Yes
                Case OverwriteAction.Resume
                    res = ConfirmActionForOpenRemoteFile.Resume
            End Select
            frm_overwrite.Close()
            Return res
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "IsOverwriteLocalFile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Function
#End Region

#Region "Check status of thread"
    ''' <summary>
    ''' Treats the data transfer thread as busy when its state equals WaitSleepJoin or Running.
    ''' While it is busy, the context menu items and toolbar buttons that mark, rename, delete,
    ''' upload or download are disabled; any other state re-enables them. If no thread has been
    ''' created, nothing changes.
    ''' </summary>
    Private Sub ChangeStatusOfstartDataTransfer()
        Try

            If Not m_threadDataTransfer Is Nothing Then
                If m_threadDataTransfer.ThreadState = System.Threading.ThreadState.WaitSleepJoin Or m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running Then
                    'thread is running
                    cmnuclearloc.Enabled = False
                    cMnuclearrem.Enabled = False
                    cmnuDel.Enabled = False
                    cmnudelrem.Enabled = False
                    cmnuUpload.Enabled = False
                    cmnudownload.Enabled = False

                    CMnuRtClicklvItemLocRename.Enabled = False
                    CMnuRtClicklvItemRemRename.Enabled = False
                    CMnuRtClicklvItemLocMarkDelete.Enabled = False
                    CMnuRtClicklvItemLocMarkUpload.Enabled = False
                    CMnuRtClicklvItemRemMarkDownLoad.Enabled = False
                    CMnuRtClicklvItemRemMarkDelete.Enabled = False

                    gfrm_main.tbMarkForDownload.Enabled = False
                    gfrm_main.tbMarkForUpload.Enabled = False
                    gfrm_main.tbMarkForDelete.Enabled = False
                Else
                    ' The two clear items disabled in the busy branch are not turned back on here,
                    ' so they keep whatever state they already had.
                    cmnuDel.Enabled = True
                    cmnudelrem.Enabled = True
                    cmnuUpload.Enabled = True
                    cmnudownload.Enabled = True

                    CMnuRtClicklvItemLocRename.Enabled = True
                    CMnuRtClicklvItemRemRename.Enabled = True
                    CMnuRtClicklvItemLocMarkDelete.Enabled = True
                    CMnuRtClicklvItemLocMarkUpload.Enabled = True
                    CMnuRtClicklvItemRemMarkDownLoad.Enabled = True
                    CMnuRtClicklvItemRemMarkDelete.Enabled = True

                    gfrm_main.tbMarkForDownload.Enabled = True
                    gfrm_main.tbMarkForUpload.Enabled = True
                    gfrm_main.tbMarkForDelete.Enabled = True
                End If
            End If
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "ChangeStatusOfstartDataTransfer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Sub
#End Region

#Region "Refresh FM"
    ''' <summary>
    ''' Returns at once while the control shows m_BusyCursor. Otherwise it reloads the remote
    ''' listing first with bRefreshRemoteListing raised, then the local listing, each by calling its
    ''' combo's SelectedIndexChanged handler directly.
    ''' </summary>
    Private Sub RefreshFileManager()

        Try
            If Me.Cursor Is m_BusyCursor Then
                Exit Sub
            End If

            bRefreshRemoteListing = True
            cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs())
            bRefreshRemoteListing = False
            cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs())
        Catch ex As Exception
            Dim oFrmSendError As New frmSendError

            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RefreshFileManager"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oFrmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same busy test as ChangeStatusOfstartDataTransfer. When m_threadDataTransfer is
    ''' Nothing, no Return runs and the function yields False.
    ''' </summary>
    Public Function IsStartDataTransferInProgress() As Boolean
        If Not m_threadDataTransfer Is Nothing Then
            If m_threadDataTransfer.ThreadState = System.Threading.ThreadState.WaitSleepJoin Or m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running Then
                Return True
            Else
                Return False
            End If
        Else
            'thread is not created yet
        End If
    End Function
#End Region
End Class

End Namespace
