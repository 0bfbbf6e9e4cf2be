' Shows the scheduled tasks kept in the task file g_sTaskFileName in a list view and lets the user
' add, edit, delete, enable or disable them. The file's first line holds the task count and each
' further line holds one task, its fields separated by "?", with every line read through
' modUtilFuns.CryptString(…, False) and written through CryptString(…, True). FillTaskList and
' SharedFillTaskList turn those lines into six list columns (name, type, status, last launch, next
' launch, Active/Disabled) and then copy the rows into the main form's profile list and schedule
' list. After an add, edit or delete, the list is reloaded from the file, the schedule stack is
' rebuilt on gfrm_main.oTimer, the timer interval is reset and gfrm_main.CheckForSchedule runs.
' Tasks are numbered from 1 in file order, so a row's index plus one is its task number, and a
' task that oThreading reports as running under that number with status Invoked or Conflicted is
' refused for change.
Imports System.IO
Imports AutoFTPManager.modUtilFuns
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Public Class frmScheduleManager

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Row under the cursor at the last mouse press, or Nothing when the press hit empty space; the
    ''' double-click handler acts only when it is set, and DeleteSchedule and DeleteTaskScheduled
    ''' clear it so a later double-click can't refer to a removed row.
    ''' </summary>
    Dim oClickedTaskItem As New ListViewItem
    Private TaskMouseArgs As MouseEventArgs
    Private Const CONFLICTMSG = "Unable to invoke task. Another task was in progress"
    ''' <summary>
    ''' One "label,enabledFlag" string per task, for example "Nightly,1", rebuilt by FillTaskList in
    ''' file order and handed to g_oFrmMain.AddItemsToTreeView after adds, edits and deletes;
    ''' ModifyTaskState clears it, and SharedFillTaskList, being Shared, never touches it.
    ''' </summary>
    Dim TaskName As New ArrayList

    ''' <summary>
    ''' Starts as a detached ListView; OnLoad points it at this form's lstScheduler, so the Shared
    ''' fill and the enable/disable handler write into the visible list. Being Shared, it follows
    ''' whichever instance loaded last.
    ''' </summary>
    Shared lstSchedulerShared As New ListView

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub lstScheduler_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstScheduler.MouseDown
        Try
            ' GetItemAt returns Nothing when the press lands between rows or below the last one,
            ' which is how a later double-click on blank space is ignored.
            oClickedTaskItem = lstScheduler.GetItemAt(e.X, e.Y)
            TaskMouseArgs = e
        Catch ex As Exception
            ' This catch pattern recurs through the form: the message, stack trace and source go
            ' to frmSendError with Errn -1 and the method's own name, the dialog is shown modally,
            ' and the method then ends normally, so the exception never reaches the caller.
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "lstScheduler_MouseDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstScheduler_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstScheduler.DoubleClick
        Try
            ' Uses the item captured on mouse down instead of the selection, so a double-click on
            ' blank space does nothing even if a row is still selected.
            If oClickedTaskItem IsNot Nothing Then
                ModifySchedule()
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "lstScheduler_DoubleClick"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstScheduler_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstScheduler.KeyDown
        Try
            ' Delete goes through DeleteSchedule and Enter through ModifySchedule, so both keep
            ' the running-task guard and the confirmation prompts; other keys only trigger the
            ' button resync below.
            Select Case e.KeyCode
                Case Keys.Delete
                    DeleteSchedule()
                Case Keys.Enter
                    ModifySchedule()
            End Select
            ' The three buttons are resynced after every key, since a deletion can leave the list
            ' empty and edit or delete then has nothing to act on.
            If lstScheduler.Items.Count = 0 Then
                btnDeleteAll.Enabled = False
                btnEdit.Enabled = False
                btnDelete.Enabled = False
            Else
                btnDeleteAll.Enabled = True
                btnEdit.Enabled = True
                btnDelete.Enabled = True
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "lstScheduler_KeyDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds lstScheduler and TaskName from the task file, one row per task line, and then
    ''' pushes the rows to the main form. The column order built here matters elsewhere: status must
    ''' land in column 2, next launch in column 4 and Active/Disabled in column 5, because the
    ''' guards, updateMainProfileList and the enable/disable code read those indexes. A task whose
    ''' type or schedule kind matches no Case gets fewer columns and its later columns move left.
    ''' </summary>
    Public Sub FillTaskList()
        Dim item As New ListViewItem
        Dim bIsFilefree As Boolean
        Dim InputFromFile As String
        Dim sLabel As String
        Dim aryTempArr() As String
        Dim arrCfgItm() As String
        Dim oASFile As New cAsyncFile


        Try
            ' The return value is ignored here; GetScheduleCount treats a True result from the
            ' same call as zero tasks.
            modScheduler.CheckSchedulerFileForChange()

            lstScheduler.Items.Clear()
            ' With no task file the list stays empty and the main form's lists are not updated,
            ' because the method returns before the updateMain calls at the end.
            If Dir$(g_sTaskFileName) = "" Then Exit Sub
            bIsFilefree = False
            ' Retries the open with no delay or limit until it stops raising IOException, so a
            ' file held open elsewhere blocks the UI thread until it is released.
            While Not bIsFilefree
                Try
                    oASFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFilefree = True
                Catch ex1 As IOException
                    bIsFilefree = False
                End Try
            End While

            ' The first line is the task count; it is read only to move past it, and the loop
            ' below runs until end of file instead of trusting the count.
            InputFromFile = modUtilFuns.CryptString(oASFile.ReadLine(), False)

            ' Cleared before the loop so TaskName lines up with the rows rebuilt below, one entry
            ' per task.
            If TaskName.Count > 0 Then
                TaskName.Clear()
            End If

            ' Field layout used below: 1 name, 2 type (1 transfer, 2 backup, 3 cleanup), 3 enabled
            ' flag where 0 means disabled, 4 schedule kind 1 to 7, which decides where the
            ' last-launch, status and next-launch fields sit.
            Do While Not oASFile.EOF
                InputFromFile = modUtilFuns.CryptString(oASFile.ReadLine(), False)
                arrCfgItm = Split(InputFromFile, "?")
                ' A Nothing line ends the loop before any field is indexed; VB Split doesn't throw
                ' on Nothing, so this check still works after the split.
                If InputFromFile Is Nothing Then Exit Do
                ' Field 7 loses its last colon and the two characters after it, so "10:30:45"
                ' becomes "10:30 " and "date*3:45:10PM" becomes "date*3:45 PM"; for kinds 3, 6 and
                ' 7 this is the last-launch value, for kind 2 the next-launch time.
                If arrCfgItm(7).IndexOf(":") <> -1 Then
                    arrCfgItm(7) = arrCfgItm(7).Substring(0, arrCfgItm(7).LastIndexOf(":")) + " " + arrCfgItm(7).Substring(arrCfgItm(7).LastIndexOf(":") + 3)
                End If
                ' Field 9 is cut at its last colon, so "10:30:45" becomes "10:30"; a value without
                ' a colon, such as the "NoLaunch" marker tested for kind 1, is left as is.
                If arrCfgItm(9).IndexOf(":") <> -1 Then
                    arrCfgItm(9) = arrCfgItm(9).Substring(0, arrCfgItm(9).LastIndexOf(":"))
                End If

                ' Backup tasks (type "2") are shown under the label from GetRealBackUpLabel
                ' instead of field 1; image 2 marks a disabled task (flag 0) and image 1 an
                ' enabled one. A non-numeric flag makes CDbl throw and ends the whole fill in the
                ' error dialog.
                If (arrCfgItm(2) <> "2") Then
                    If (CDbl(arrCfgItm(3)) = 0) Then
                        item = lstScheduler.Items.Add(arrCfgItm(1), 2)
                    Else
                        item = lstScheduler.Items.Add(arrCfgItm(1), 1)
                    End If
                    ' The flag text from field 3 is stored as written, so TaskName carries the raw
                    ' value, not Active or Disabled.
                    TaskName.Add(arrCfgItm(1) + "," + arrCfgItm(3))
                Else
                    sLabel = modScheduler.GetRealBackUpLabel(arrCfgItm(1))
                    If (CDbl(arrCfgItm(3)) = 0) Then
                        item = lstScheduler.Items.Add(sLabel, 2)
                    Else
                        item = lstScheduler.Items.Add(sLabel, 1)
                    End If
                    TaskName.Add(sLabel + "," + arrCfgItm(3))
                End If

                ' Val reads only leading digits, so "2" and "2x" both select Backup; a type
                ' outside 1 to 3 adds no type column.
                Select Case Val(arrCfgItm(2))
                    Case 1
                        item.SubItems.Add("Automated Transfer")
                    Case 2
                        item.SubItems.Add("Backup")
                    Case 3
                        item.SubItems.Add("Cleanup")
                End Select
                ' Each kind stores the last launch as "date*time" in its own field; UBound 0 after
                ' splitting on "*" means no time part, shown as NA. The time goes through
                ' convert24hrPreviousLaunch and then RemoveSSFromTime. The status goes in before
                ' both launch columns so it stays in column 2.
                Select Case Val(arrCfgItm(4))
                    Case 1
                        ' Kind 1 uses field 8 for the last launch, 12 for status, and 9, 10, 11
                        ' for next-launch date, time and AM/PM; field 9 may hold "NoLaunch", which
                        ' shows as No Launch and keeps the task out of the main profile marking.
                        aryTempArr = Split(arrCfgItm(8), "*")
                        UpdateScTaskStatus(arrCfgItm(12), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        If arrCfgItm(9) <> "NoLaunch" Then
                            item.SubItems.Add(arrCfgItm(9) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(10), arrCfgItm(11))))
                        Else
                            item.SubItems.Add("No Launch")
                        End If


                    ' Kind 2 uses field 5 for the last launch, 9 for status, and 6, 7, 8 for
                    ' next-launch date, time and AM/PM.
                    Case 2
                        aryTempArr = Split(arrCfgItm(5), "*")
                        UpdateScTaskStatus(arrCfgItm(9), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(6) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(7), arrCfgItm(8))))
                    ' Kinds 3, 6 and 7 share a layout: field 7 last launch, 11 status, and 8, 9,
                    ' 10 for next-launch date, time and AM/PM.
                    Case 3
                        aryTempArr = Split(arrCfgItm(7), "*")
                        UpdateScTaskStatus(arrCfgItm(11), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(8) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(9), arrCfgItm(10))))

                    ' Kinds 4 and 5 share a layout: field 6 last launch, 10 status, and 7, 8, 9
                    ' for next-launch date, time and AM/PM.
                    Case 4
                        aryTempArr = Split(arrCfgItm(6), "*")
                        UpdateScTaskStatus(arrCfgItm(10), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(7) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(8), arrCfgItm(9))))

                    Case 5
                        aryTempArr = Split(arrCfgItm(6), "*")
                        UpdateScTaskStatus(arrCfgItm(10), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(7) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(8), arrCfgItm(9))))

                    Case 6
                        aryTempArr = Split(arrCfgItm(7), "*")
                        UpdateScTaskStatus(arrCfgItm(11), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If

                        item.SubItems.Add(arrCfgItm(8) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(9), arrCfgItm(10))))

                    Case 7
                        aryTempArr = Split(arrCfgItm(7), "*")
                        UpdateScTaskStatus(arrCfgItm(11), item)

                        If UBound(aryTempArr) <> 0 Then
                            item.SubItems.Add(aryTempArr(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(aryTempArr(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(8) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(9), arrCfgItm(10))))

                End Select
                ' Column 5 mirrors the same flag that chose the image above, so icon and text
                ' always agree after a fill.
                If CDbl(arrCfgItm(3)) = 0 Then
                    item.SubItems.Add("Disabled")
                Else
                    item.SubItems.Add("Active")
                End If
            Loop

            ' The file is closed before the main lists are updated, so nothing downstream meets it
            ' still open.
            oASFile.Close()

            ' The profile marking runs before the schedule copy; both read the finished rows of
            ' lstScheduler, not the file.
            updateMainProfileList(lstScheduler)
            updateMainScheduleList(lstScheduler)
        Catch ex As Exception
            ' Closes the file on any parse failure; rows added before the failing line stay in the
            ' list and the main lists are not refreshed.
            oASFile.Close()
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "FillTaskList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Appends exactly one status column for codes 0 to 7 and nothing for other codes; callers
    ''' ignore the return value. Val reads the leading number, so an error record such as
    ''' "4&lt;Timeout" is code 4 and shows "Error : Timeout".
    ''' </summary>
    Private Shared Function UpdateScTaskStatus(ByVal vntarrs As String, ByVal oListItem As ListViewItem)
        Dim arrErrInfo() As String
        Dim delimstr() As Char
        Try
            Select Case Val(vntarrs)
                Case 0
                    oListItem.SubItems.Add("Not invoked")
                Case 1
                    oListItem.SubItems.Add("Invoked")
                Case 2
                    oListItem.SubItems.Add("Completed")
                Case 3
                    oListItem.SubItems.Add("Aborted by user")
                Case 5
                    oListItem.SubItems.Add("Conflicted")
                Case 6
                    oListItem.SubItems.Add("Application closed abnormally")
                ' The text after the first "<" becomes the error detail; a code 4 with no "<"
                ' raises an index error, which lands in the error dialog and leaves the row
                ' without a status column.
                Case 4
                    delimstr = "<"
                    arrErrInfo = vntarrs.Split(delimstr)
                    oListItem.SubItems.Add("Error : " & arrErrInfo(1))
                Case 7
                    oListItem.SubItems.Add(GetStringForOperation())

            End Select
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "UpdateScTaskStatus"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Removes the seconds from a time. A value with exactly one colon, such as " 15:45" from
    ''' convert24hrPreviousLaunch, is returned unchanged. Otherwise the last colon and the two
    ''' characters after it are removed and a space is inserted, so "15:45:00" becomes "15:45 " and
    ''' "15:45:00 PM" becomes "15:45  PM". A failure shows the error dialog and returns Nothing.
    ''' </summary>
    Public Shared Function RemoveSSFromTime(ByVal vntarrs As String) As String
        Try
            Dim dlim() As String = vntarrs.Split(":")
            Dim firstcolon As Integer
            Dim formattedstring As String

            If dlim.Length = 2 Then
                Return vntarrs
            End If

            firstcolon = vntarrs.LastIndexOf(":")
            formattedstring = vntarrs.Substring(0, firstcolon) + " " + vntarrs.Substring(firstcolon + 3)
            Return formattedstring
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "RemoveSSFromTime"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Prepares the context menu: all items enabled first, then the scheduler item's text set from
    ''' the ENABLE_SCHEDULER registry value and the item hidden, then the task items disabled when
    ''' no row is selected. With bShow False it only sets states, which is how the Popup handler
    ''' uses it.
    ''' </summary>
    Private Sub DisplaySchedulerCM(Optional ByVal bShow As Boolean = True)
        Try
            EnableAllCMScheduler()
            ' A value of 1 means the scheduler is on, so the item offers to disable it; any other
            ' number offers to enable it, and a non-numeric value throws in CInt and goes to the
            ' error dialog.
            If CInt(GetAppKeyValue(AFMRegData.ENABLE_SCHEDULER)) = 1 Then
                cmnCMSchedulerEnable.Text = "Disable Scheduler"
            Else
                cmnCMSchedulerEnable.Text = "Enable Scheduler"
            End If
            cmnCMSchedulerEnable.Visible = False
            If lstScheduler.SelectedItems.Count = 0 Then
                cmnCMSchedulerDel.Enabled = False
                cmnCMSchedulerMod.Enabled = False
                cmnCMDisableTask.Enabled = False
                If bShow Then
                    cmnCMScheduler.Show(lstScheduler, New Point(lstScheduler.Left + 10, lstScheduler.Top + 10))
                End If
            Else
                If bShow Then
                    ' Places the menu roughly beside the selected row using font height as row
                    ' height; for row 3 with a 13-pixel font the offset is (3 + 2) * 13 = 65 below
                    ' the list's top.
                    cmnCMScheduler.Show(lstScheduler, New Point(lstScheduler.Left + 10, lstScheduler.Top + ((lstScheduler.SelectedItems(0).Index + 2) * (lstScheduler.Items(0).Font.Height))))
                End If
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "DisplaySchedulerCM"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    'enable all the menuitem 
    Private Sub EnableAllCMScheduler()
        Dim nCounter As Integer
        Try
            ' Resets every item, including those disabled for an earlier empty selection, before
            ' DisplaySchedulerCM decides which to turn off again.
            For nCounter = 0 To cmnCMScheduler.MenuItems.Count - 1
                cmnCMScheduler.MenuItems(nCounter).Enabled = True
            Next
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "EnableAllCMScheduler"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmTaskScheduler in modify mode for the selected row. It refuses when the list is
    ''' empty, when nothing is selected (it then selects the first row so a second try works), or
    ''' when the row is Invoked or Conflicted and oThreading reports a thread running that same
    ''' 1-based task number.
    ''' </summary>
    Private Sub ModifySchedule()
        ' Modify Frequency
        Dim index As Integer
        Dim index1 As Integer
        Dim nSelected As Integer
        Dim frmtaskSch As New frmTaskScheduler()
        Try

            If lstScheduler.Items.Count <= 0 Then Exit Sub
            ' No edit happens on this call even though the first row is then selected; the user
            ' has to repeat the command.
            If lstScheduler.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MODSC_NOTASKSELECTED, Me)

                If lstScheduler.Items.Count > 0 Then
                    lstScheduler.Items(0).Selected = True
                    lstScheduler.Focus()
                    lstScheduler.Items(0).Focused = True
                End If
                Exit Sub
            End If
            ' Only the first selected row counts, so a multi-selection edits the topmost selected
            ' task.
            nSelected = lstScheduler.SelectedItems.Item(0).Index

            ' Without oThreading or its thread list nothing is running, and the edit goes straight
            ' to the dialog.
            If oThreading IsNot Nothing Then
                If oThreading.oThreadInfos IsNot Nothing Then
                    If oThreading.oThreadInfos.Length > 0 Then
                        For index = 0 To oThreading.oThreadInfos.Length - 1
                            ' Both loops compare the row's status column, so the refusal needs the
                            ' displayed status and a thread with the matching task number; a
                            ' running thread whose row shows another status doesn't block the
                            ' edit.
                            If lstScheduler.Items(nSelected).SubItems(2).Text = "Invoked" Then
                                If oThreading.oThreadInfos(index).m_iTaskNumber = nSelected + 1 Then
                                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MODSC_CANNOTMODIFY, Me)
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If
                    If oThreading IsNot Nothing Then
                        If oThreading.oThreadInfos IsNot Nothing Then
                            If oThreading.oThreadInfos.Length > 0 Then
                                For index1 = 0 To oThreading.oThreadInfos.Length - 1
                                    If lstScheduler.Items(nSelected).SubItems(2).Text = "Conflicted" Then
                                        If oThreading.oThreadInfos(index1).m_iTaskNumber = nSelected + 1 Then
                                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MODSC_CANNOTMODIFY, Me)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If


            ' The task number passed to the dialog is the row index plus one, matching the task's
            ' line after the count line in the file.
            frmtaskSch.m_iTaskNumber = (lstScheduler.SelectedItems(0).Index + 1)
            frmtaskSch.m_bIsModify = True
            frmtaskSch.Text = "Modify Scheduled Task"
            ' taskcount gets the current row count here, while a new task is opened with -1.
            frmtaskSch.taskcount = lstScheduler.Items.Count
            ' The dialog's task number is reset to -1 on both outcomes, after the dialog has
            ' closed.
            If frmtaskSch.ShowDialog(Me) = DialogResult.Cancel Then
                frmtaskSch.m_iTaskNumber = -1
                Exit Sub
            Else
                frmtaskSch.m_iTaskNumber = -1
            End If

            ' You need to restart your timer here
            ' Start
            GC.Collect()
            ' Refresh order shared by every add, edit and delete here: reload rows and TaskName
            ' from the file, rebuild the schedule stack on the main timer, set a new timer
            ' interval from SetTimerInterval, then call CheckForSchedule.
            FillTaskList()
            BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
            gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
            gfrm_main.CheckForSchedule()
            ' End
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "ModifySchedule"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmTaskScheduler to create a task; on Cancel nothing is reloaded, and on OK the file
    ''' is read back so the new task appears.
    ''' </summary>
    Private Sub NewSchedule()
        ' Create New Schedule
        Dim ofrmtaskSch As New frmTaskScheduler()
        Try
            Application.DoEvents()
            ofrmtaskSch.Text = "New Scheduled Task"
            ' taskcount -1 and no m_bIsModify are what set this dialog up for a new task, unlike
            ' ModifySchedule.
            ofrmtaskSch.taskcount = -1
            If ofrmtaskSch.ShowDialog(Me) = DialogResult.Cancel Then
                Exit Sub
            End If

            'You need to restart your timer here
            'Start
            GC.Collect()
            FillTaskList()
            BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
            gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
            gfrm_main.CheckForSchedule()
            'End
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "NewSchedule"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected task after the same checks ModifySchedule uses and a confirmation
    ''' prompt; declining the prompt leaves file, list and timer untouched.
    ''' </summary>
    Private Sub DeleteSchedule()
        Dim index As Integer
        Dim index1 As Integer
        Dim nSelected As Integer
        Try
            Application.DoEvents()
            If lstScheduler.Items.Count <= 0 Then Exit Sub
            If lstScheduler.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_NOTASKSELECTED, Me)
                If lstScheduler.Items.Count > 0 Then
                    lstScheduler.Items(0).Selected = True
                    lstScheduler.Focus()
                    lstScheduler.Items(0).Focused = True
                End If
                Exit Sub
            End If
            nSelected = lstScheduler.SelectedItems.Item(0).Index
            If oThreading IsNot Nothing Then
                If oThreading.oThreadInfos IsNot Nothing Then
                    If oThreading.oThreadInfos.Length > 0 Then
                        For index = 0 To oThreading.oThreadInfos.Length - 1
                            If lstScheduler.Items(nSelected).SubItems(2).Text = "Invoked" Then
                                If oThreading.oThreadInfos(index).m_iTaskNumber = nSelected + 1 Then
                                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_CANNOTDELETE, Me)
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If
                    If oThreading IsNot Nothing Then
                        If oThreading.oThreadInfos IsNot Nothing Then
                            If oThreading.oThreadInfos.Length > 0 Then
                                For index1 = 0 To oThreading.oThreadInfos.Length - 1
                                    If lstScheduler.Items(nSelected).SubItems(2).Text = "Conflicted" Then
                                        If oThreading.oThreadInfos(index1).m_iTaskNumber = nSelected + 1 Then
                                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_CANNOTDELETE, Me)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                            End If

                        End If
                    End If

                End If
            End If
            ' The file is changed only after a Yes answer; every earlier exit leaves the task file
            ' as it was.
            If modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_CONFIRM, Me) = MsgBoxResult.Yes Then
                ' DeleteTask takes the 1-based task number; row 0 is task 1.
                DeleteTask(nSelected + 1)
                ' oThreading receives the same number just deleted, right after the file change;
                ' this line doesn't check oThreading for Nothing, unlike the guards above.
                oThreading.UpdateTaskNumbers(nSelected + 1)
                ' Cleared so a double-click before the next mouse press can't act on a row that no
                ' longer exists.
                oClickedTaskItem = Nothing
                FillTaskList()
                BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
                gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
                gfrm_main.CheckForSchedule()
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "DeleteSchedule"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Flips the menu text first and then calls the main form's Tools menu handler, which does the
    ''' actual switch; both branches make the same call, so only the new text differs.
    ''' </summary>
    Private Sub EnableOrDisableScheduler()
        Try
            ' The decision uses the menu's current text, which DisplaySchedulerCM set from the
            ' registry when the menu was prepared.
            If cmnCMSchedulerEnable.Text = "Disable Scheduler" Then
                cmnCMSchedulerEnable.Text = "Enable Scheduler"
                gfrm_main.mnuToolsEnableScheduler_Click(gfrm_main.mnuToolsEnableScheduler, New EventArgs())
            Else
                cmnCMSchedulerEnable.Text = "Disable Scheduler"
                gfrm_main.mnuToolsEnableScheduler_Click(gfrm_main.mnuToolsEnableScheduler, New EventArgs())

            End If
        Catch ex As System.Security.SecurityException
            ' A SecurityException from the main handler brings a registration message, then the
            ' text and timer are set from gRegStatus: registered stops the timer and offers
            ' Enable, otherwise Disable is offered and the timer stops only if
            ' ShouldStartScheduler returns True.
            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.REG_TRYREG_OPERATION, Me)
            If gRegStatus = registration.Registered Then
                cmnCMSchedulerEnable.Text = "Enable Scheduler"
                gfrm_main.oTimer.Stop()
            Else
                cmnCMSchedulerEnable.Text = "Disable Scheduler"
                If modUtilFuns.ShouldStartScheduler() Then
                    gfrm_main.oTimer.Stop()
                End If
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "EnableOrDisableScheduler"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every task after one confirmation, then resets the timer path as the other edits do.
    ''' An empty list returns before the prompt.
    ''' </summary>
    Private Sub DeleteAllSchedules()
        Dim index As Int16
        Try
            Application.DoEvents()
            If lstScheduler.Items.Count = 0 Then
                Exit Sub
            End If
            If modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_ALL, Me) = MsgBoxResult.Yes Then
                ' The bound is read once, when the loop starts, so it equals the row count before
                ' any deletion; each pass deletes task 1 because the rest move up, so 3 rows give
                ' three DeleteTask(1) calls.
                For index = 1 To lstScheduler.Items.Count
                    DeleteTask(1)
                Next
                ' -1 is the value passed to oThreading when every task is removed, in contrast to
                ' a single task number in DeleteSchedule.
                oThreading.UpdateTaskNumbers(-1)
                FillTaskList()
                BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
                ' Resets sFirstTask to four empty elements (indexes 0 to 3) after the stack
                ' rebuild and before the interval is computed.
                ReDim sFirstTask(3)
                gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
                gfrm_main.CheckForSchedule()
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "DeleteAllSchedules"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Sub
        End Try
    End Sub

    ' shared method to populate the scheduler list
    Public Shared Sub SharedFillTaskList()

        ' Same parsing as FillTaskList, but Shared: it fills lstSchedulerShared and leaves
        ' TaskName untouched, so callers without a form instance can refresh the visible list and
        ' the main form's lists.
        Dim oASFile As New cAsyncFile
        Dim bIsFilefree As Boolean
        Dim FileNumber As Integer
        Dim InputFromFile As String
        Dim sLabel As String
        Dim arrTemp() As String
        Dim arrCfgItm() As String


        Dim item As New ListViewItem

        Try
            modScheduler.CheckSchedulerFileForChange()

            ' Writes to whichever ListView lstSchedulerShared points at; before any OnLoad it is
            ' the detached list, and the main lists are still updated from it.
            lstSchedulerShared.Items.Clear()
            If Dir$(g_sTaskFileName) = "" Then Exit Sub
            bIsFilefree = False
            While Not bIsFilefree
                Try
                    FileNumber = FreeFile()
                    oASFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFilefree = True
                Catch ex1 As IOException
                    bIsFilefree = False
                End Try
            End While

            ' The count line is skipped as in FillTaskList; the loop reads to end of file.
            InputFromFile = modUtilFuns.CryptString(oASFile.ReadLine(), False)

            Do While Not oASFile.EOF
                InputFromFile = modUtilFuns.CryptString(oASFile.ReadLine(), False)
                arrCfgItm = Split(InputFromFile, "?")
                If InputFromFile Is Nothing Then Exit Do
                If arrCfgItm(7).IndexOf(":") <> -1 Then
                    arrCfgItm(7) = arrCfgItm(7).Substring(0, arrCfgItm(7).LastIndexOf(":")) + " " + arrCfgItm(7).Substring(arrCfgItm(7).LastIndexOf(":") + 3)
                End If
                If arrCfgItm(9).IndexOf(":") <> -1 Then
                    arrCfgItm(9) = arrCfgItm(9).Substring(0, arrCfgItm(9).LastIndexOf(":"))
                End If

                If (arrCfgItm(2) <> "2") Then
                    If (CDbl(arrCfgItm(3)) = 0) Then
                        item = lstSchedulerShared.Items.Add(arrCfgItm(1), 2)
                    Else
                        item = lstSchedulerShared.Items.Add(arrCfgItm(1), 1)
                    End If
                Else
                    sLabel = modScheduler.GetRealBackUpLabel(arrCfgItm(1))
                    If (CDbl(arrCfgItm(3)) = 0) Then
                        item = lstSchedulerShared.Items.Add(sLabel, 2)
                    Else
                        item = lstSchedulerShared.Items.Add(sLabel, 1)
                    End If
                End If

                Select Case Val(arrCfgItm(2))
                    Case 1
                        item.SubItems.Add("Automated Transfer")
                    Case 2
                        item.SubItems.Add("Backup")
                    Case 3
                        item.SubItems.Add("Cleanup")
                End Select
                Select Case Val(arrCfgItm(4))
                    Case 1
                        arrTemp = Split(arrCfgItm(8), "*")
                        UpdateScTaskStatus(arrCfgItm(12), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(arrTemp(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        If arrCfgItm(9) <> "NoLaunch" Then
                            item.SubItems.Add(arrCfgItm(9) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(10), arrCfgItm(11))))
                        Else
                            item.SubItems.Add("No Launch")
                        End If


                    Case 2
                        arrTemp = Split(arrCfgItm(5), "*")
                        UpdateScTaskStatus(arrCfgItm(9), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch((arrTemp(1)))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(6) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(7), arrCfgItm(8))))
                    Case 3
                        arrTemp = Split(arrCfgItm(7), "*")
                        UpdateScTaskStatus(arrCfgItm(11), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(arrTemp(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(8) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(9), arrCfgItm(10))))

                    Case 4
                        arrTemp = Split(arrCfgItm(6), "*")
                        UpdateScTaskStatus(arrCfgItm(10), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(arrTemp(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(7) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(8), arrCfgItm(9))))

                    Case 5
                        arrTemp = Split(arrCfgItm(6), "*")
                        UpdateScTaskStatus(arrCfgItm(10), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(arrTemp(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(7) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(8), arrCfgItm(9))))

                    Case 6
                        arrTemp = Split(arrCfgItm(7), "*")
                        UpdateScTaskStatus(arrCfgItm(11), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(arrTemp(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If

                        item.SubItems.Add(arrCfgItm(8) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(9), arrCfgItm(10))))

                    Case 7
                        arrTemp = Split(arrCfgItm(7), "*")
                        UpdateScTaskStatus(arrCfgItm(11), item)

                        If UBound(arrTemp) <> 0 Then
                            item.SubItems.Add(arrTemp(0) + " " + RemoveSSFromTime(convert24hrPreviousLaunch(arrTemp(1))))
                        Else
                            item.SubItems.Add("NA")
                        End If
                        item.SubItems.Add(arrCfgItm(8) + " " + RemoveSSFromTime(convert24hrNextLaunch(arrCfgItm(9), arrCfgItm(10))))
                End Select
                If CDbl(arrCfgItm(3)) = 0 Then
                    item.SubItems.Add("Disabled")
                Else
                    item.SubItems.Add("Active")
                End If
            Loop

            oASFile.Close()

            updateMainProfileList(lstSchedulerShared)
            updateMainScheduleList(lstSchedulerShared)
        Catch ex As Exception
            oASFile.Close()
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "SharedFillTaskList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sets menu states without showing anything, then labels the task item from the file's enabled
    ''' flag for a single selected row; with several rows selected the label keeps its previous
    ''' text.
    ''' </summary>
    Private Sub cmnCMScheduler_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnCMScheduler.Popup
        Try
            DisplaySchedulerCM(False)

            If lstScheduler.SelectedItems.Count = 1 Then
                ' A flag of 1 offers Disable Task; any other value, including the 0
                ' GetScheduleEnableState returns after a read failure, offers Enable Task.
                If GetScheduleEnableState(lstScheduler.SelectedItems(0).Index + 1) = 1 Then
                    cmnCMDisableTask.Text = "Disable Task"
                Else
                    cmnCMDisableTask.Text = "Enable Task"
                End If
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMScheduler_Popup"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMSchedulerNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCMSchedulerNew.Click
        Try
            NewSchedule()
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMSchedulerNew_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMSchedulerMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCMSchedulerMod.Click
        Try
            ModifySchedule()
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMSchedulerMod_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMSchedulerDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCMSchedulerDel.Click
        Try
            DeleteSchedule()
            If lstScheduler.Items.Count = 0 Then
                btnDeleteAll.Enabled = False
                btnEdit.Enabled = False
                btnDelete.Enabled = False
            Else
                btnDeleteAll.Enabled = True
                btnEdit.Enabled = True
                btnDelete.Enabled = True
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMSchedulerDel_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMSchedulerEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCMSchedulerEnable.Click
        Try
            EnableOrDisableScheduler()
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMSchedulerEnable_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMSchedulerDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCMSchedulerDelAll.Click
        Try
            DeleteAllSchedules()
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMSchedulerDelAll_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Each button resyncs the three list buttons after its action, because an edit or add can take
    ''' the list from empty to filled.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        ModifySchedule()
        If lstScheduler.Items.Count = 0 Then
            btnDeleteAll.Enabled = False
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        Else
            btnDeleteAll.Enabled = True
            btnEdit.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        NewSchedule()
        If lstScheduler.Items.Count = 0 Then
            btnDeleteAll.Enabled = False
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        Else
            btnDeleteAll.Enabled = True
            btnEdit.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteSchedule()
        If lstScheduler.Items.Count = 0 Then
            btnDeleteAll.Enabled = False
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        Else
            btnDeleteAll.Enabled = True
            btnEdit.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the help topic, points the Shared list at this form's ListView before filling it
    ''' through the Shared path, and disables the list buttons when no task was loaded.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim frmOnLoadHelp As Control = Me
        modProfile.SetHelpString(frmOnLoadHelp, "WhatIsTaskScheduler.htm")

        ' Must come before SharedFillTaskList; otherwise the fill would go into the detached list
        ' and this form would stay empty.
        lstSchedulerShared = lstScheduler

        ' populate the profile list
        SharedFillTaskList()

        ' Only disables; the buttons keep their designer state when there are tasks.
        If lstScheduler.Items.Count = 0 Then
            btnDeleteAll.Enabled = False
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        End If
    End Sub

    Private Sub lstScheduler_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstScheduler.Resize
        If lstScheduler.Columns.Count > 0 Then
            Dim column As ColumnHeader
            For Each column In lstScheduler.Columns
                ' Splits the width evenly minus 10 pixels per column; the Double quotient is
                ' rounded when assigned, so width 605 with 6 columns gives 605 / 6 - 10 = 90.83,
                ' stored as 91.
                column.Width = Me.lstScheduler.Width / lstScheduler.Columns.Count() - 10
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects the profile names that have an upcoming launch (next launch column not "No Launch")
    ''' and passes them to markProfileForSchedule. A non-backup row contributes its own text; a
    ''' backup row contributes the description that GetProfileDescForName returns for the profile
    ''' name clsBackupFileHandling gives for the label.
    ''' </summary>
    Private Shared Function updateMainProfileList(ByRef lstSched As ListView)
        Dim arProfiles As New ArrayList

        For nIndex As Integer = 0 To lstSched.Items.Count - 1
            Dim sProfName As String = ""
            Dim sLstItem As ListViewItem = lstSched.Items().Item(nIndex)
            ' Depends on FillTaskList's layout: column 1 holds the type text and column 4 the next
            ' launch.
            If Not sLstItem.SubItems(1).Text = "Backup" Then
                If Not sLstItem.SubItems(4).Text = "No Launch" Then
                    arProfiles.Add(sLstItem.Text)
                End If
            Else
                ' A new handler per backup row; its backup file is closed before the next row is
                ' read.
                Dim oBackupHandler As New clsBackupFileHandling

                sProfName = oBackupHandler.getProfileName(sLstItem.Text)
                sProfName = modProfile.GetProfileDescForName(sProfName)
                oBackupHandler.closeBackupFile()
                If Not sLstItem.SubItems(4).Text = "No Launch" Then
                    arProfiles.Add(sProfName)
                End If
            End If

        Next

        ' An empty list still reaches markProfileForSchedule, which then marks every main-form
        ' profile Not scheduled.
        markProfileForSchedule(arProfiles)

    End Function

    ''' <summary>
    ''' Sets column 4 of each main-form profile row to Scheduled or Not scheduled. A "&lt;ALL&gt;"
    ''' entry marks every profile Scheduled; otherwise a profile is Scheduled only when its row text
    ''' matches a collected name exactly, since ArrayList.IndexOf is case-sensitive.
    ''' </summary>
    Private Shared Function markProfileForSchedule(ByVal arLstProfiles As ArrayList)
        If arLstProfiles.IndexOf("<ALL>") <> -1 Then
            markAllProfileForSchedule(True)
        Else
            For nCounter As Integer = 0 To frmMain.lstP.Items.Count - 1
                ' The For bound is fixed when the loop starts; this check stops the loop if the
                ' main list has shrunk since then.
                If nCounter > frmMain.lstP.Items.Count - 1 Then
                    Exit For
                End If
                If Not arLstProfiles.IndexOf(frmMain.lstP.Items(nCounter).Text) = -1 Then ' contains a profile name
                    frmMain.lstP.Items(nCounter).SubItems(4).Text = "Scheduled"
                Else
                    frmMain.lstP.Items(nCounter).SubItems(4).Text = "Not scheduled"
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Writes the same text to column 4 of every main-form profile row; the only call here passes
    ''' True.
    ''' </summary>
    Private Shared Function markAllProfileForSchedule(ByVal bYesNo As Boolean)
        For nCounter As Integer = 0 To frmMain.lstP.Items.Count - 1
            If nCounter > frmMain.lstP.Items.Count - 1 Then
                Exit For
            End If
            If bYesNo Then
                frmMain.lstP.Items(nCounter).SubItems(4).Text = "Scheduled"
            Else
                frmMain.lstP.Items(nCounter).SubItems(4).Text = "Not scheduled"
            End If
        Next
    End Function

    ''' <summary>
    ''' Turns a stored 12-hour time into a 24-hour "hh:mm" string without seconds. Str puts a space
    ''' before positive numbers, so PM results start with a space: "3:45PM" gives " 15:45",
    ''' "3:45:10PM" gives " 15:45", and "12:30PM" gives " 12:30" after 12 becomes 00. AM values are
    ''' zero-padded: "9:05AM" gives "09:05" and "12:05AM" gives "00:05".
    ''' </summary>
    Private Shared Function convert24hrPreviousLaunch(ByVal sztime As String) As String
        Dim Splitbycolon() As String = sztime.Split(":")
        If sztime.IndexOf("PM") <> -1 Then
            ' PM can end the minutes part ("3:45PM") or the seconds part ("3:45:10PM"); either way
            ' only the minutes are kept, with the PM text cut off in the first case.
            If Splitbycolon(1).IndexOf("PM") <> -1 Then
                If Splitbycolon(0) = "12" Then
                    Splitbycolon(0) = "00"
                End If
                sztime = Str(Val(Splitbycolon(0)) + 12) + ":" + Splitbycolon(1).Substring(0, Splitbycolon(1).IndexOf("PM"))
            ElseIf Splitbycolon(2).IndexOf("PM") <> -1 Then
                If Splitbycolon(0) = "12" Then
                    Splitbycolon(0) = "00"
                End If
                sztime = Str(Val(Splitbycolon(0)) + 12) + ":" + Splitbycolon(1)
            Else
                sztime = Format(Val(Splitbycolon(0)), "00").ToString() + ":" + Splitbycolon(1)
            End If
        Else
            ' With no PM the time is treated as AM: 12 becomes 00, the hour is padded, "AM" is
            ' removed from the minutes, and any seconds part is dropped.
            If Splitbycolon(0) = "12" Then
                Splitbycolon(0) = "00"
            End If
            sztime = Format(Val(Splitbycolon(0)), "00").ToString + ":" + Splitbycolon(1).Replace("AM", "")
        End If
        Return sztime

    End Function

    ''' <summary>
    ''' Adds 12 to PM hours other than 12, turns 12 AM into 00 and pads the hour to two digits.
    ''' Minutes and seconds pass through, e.g. ("3:45:00", "PM") gives "15:45:00".
    ''' </summary>
    Public Shared Function convert24hrNextLaunch(ByVal sztime As String, ByVal szAmPmsymbol As String) As String
        Dim szTempHrs As String
        Dim iHours As Integer
        ' The hour is everything before the first colon; a time with no colon makes Substring
        ' throw, and the caller's catch handles it because this function has none.
        szTempHrs = sztime.Substring(0, sztime.IndexOf(":"))
        If szAmPmsymbol = "PM" Then
            If szTempHrs = "12" Then
                iHours = 12
            Else
                iHours = Val(szTempHrs) + 12
            End If
        Else
            ' Any marker other than exactly "PM", including "am" in lower case, takes this branch;
            ' Mod 12 changes only hour 12, so 9 stays 9.
            iHours = Val(szTempHrs) Mod 12
        End If
        ' Only the hour is replaced; everything from the first colon on, including seconds or a
        ' trailing space, is kept.
        sztime = Format(iHours, "00") + sztime.Substring(sztime.IndexOf(":"))

        Return sztime

    End Function

    ''' <summary>
    ''' Reads task number m_iTaskNumber straight from the file and returns Val of its field 3, the
    ''' enabled flag. After an error dialog it returns the Integer default 0.
    ''' </summary>
    Private Shared Function GetScheduleEnableState(ByVal m_iTaskNumber As Integer) As Integer
        Dim tmpString As String
        Dim arrCfgItm() As String
        Dim intScheduleEnable As Integer
        Dim oAsFiles As New cAsyncFile()
        Try
            Dim arrCfgValue(11) As String
            Dim i As Int16
            Dim FileNumber1 As Integer = FreeFile()
            Dim bfileOpenstate As Boolean = False
            ' A missing file is rethrown to the outer catch instead of being retried, since
            ' FileNotFoundException is itself an IOException and would otherwise keep the loop
            ' going.
            While Not bfileOpenstate
                Try
                    FileNumber1 = FreeFile()
                    oAsFiles.Open(g_sTaskFileName, FileMode.Open)
                    bfileOpenstate = True
                Catch fnfExcp As FileNotFoundException
                    Throw
                Catch ex1 As IOException
                    bfileOpenstate = False
                    oAsFiles.Close()
                    ' Each failed open shows a message box, so a locked file repeats the message
                    ' until it opens. A missing file goes to the error dialog instead.
                    MsgBox(ex1.Message)
                End Try
            End While

            ' Reads the count line plus m_iTaskNumber task lines and keeps the last one: task 2
            ' reads three lines and ends on the second task's line.
            For i = 1 To m_iTaskNumber + 1
                tmpString = modUtilFuns.CryptString(oAsFiles.ReadLine(), False)
            Next
            oAsFiles.Close()
            arrCfgItm = Split(tmpString, "?")
            ' The copy is sized for at least 12 fields, so a short line still leaves index 3 in
            ' range; a longer line grows the array to fit.
            If UBound(arrCfgItm) >= arrCfgValue.Length Then ReDim arrCfgValue(UBound(arrCfgItm))

            For i = LBound(arrCfgItm) To UBound(arrCfgItm)
                arrCfgValue(i) = arrCfgItm(i)
            Next i
            intScheduleEnable = Val(arrCfgValue(3))
            Return intScheduleEnable
        Catch ex As Exception
            oAsFiles.Close()
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "GetScheduleEnableState"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Function

    ' Check and enable or disable a selected task
    Private Sub cmnCMDisableTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCMDisableTask.Click


        Dim oAsFiles As New cAsyncFile
        Dim bfileOpenstate As Boolean
        Dim FileNumber1 As Integer
        Dim InputFromFile As String
        Dim arrCfgItm() As String
        Dim TotalTasks As Int16
        Dim arrTasksForONoff() As String
        Dim i As Int16
        Dim TaskNumber As Int32
        Dim tmpString As String

        Try
            ' Without a selection SelectedItems(0) throws and the handler ends in the error
            ' dialog; DisplaySchedulerCM disables this menu item in that case.
            TaskNumber = lstScheduler.SelectedItems(0).Index + 1

            FileNumber1 = FreeFile()
            bfileOpenstate = False
            While Not bfileOpenstate
                Try
                    FileNumber1 = FreeFile()
                    oAsFiles.Open(g_sTaskFileName, FileMode.Open)
                    bfileOpenstate = True
                Catch ex1 As IOException
                    bfileOpenstate = False
                End Try
            End While


            InputFromFile = modUtilFuns.CryptString(oAsFiles.ReadLine(), False)

            ' The count line sets the array size and how many lines are written back; the read
            ' loop itself runs to end of file and fills slots from 1.
            TotalTasks = Val(InputFromFile)
            If TotalTasks > 0 Then
                ' Slot 0 is unused, so slot i holds task i; with a count of 0 the array stays
                ' Nothing and the lookup below fails into the error dialog.
                ReDim arrTasksForONoff(TotalTasks + 1)
                i = 1
                Do While Not oAsFiles.EOF
                    InputFromFile = modUtilFuns.CryptString(oAsFiles.ReadLine(), False)
                    arrTasksForONoff(i) = InputFromFile
                    i += 1
                Loop
            End If
            oAsFiles.Close()

            ' Only field 3 of this one task changes; all other lines are written back exactly as
            ' read.
            tmpString = arrTasksForONoff(TaskNumber)
            arrCfgItm = tmpString.Split("?")

            ' The new flag comes from the menu text set when the menu opened, not from a fresh
            ' read of the file.
            If cmnCMDisableTask.Text = "Disable Task" Then
                arrCfgItm(3) = CStr(0)
                ' Updates the visible row in place (image and column 5) instead of reloading, so
                ' its status and launch columns aren't re-read.
                lstSchedulerShared.Items.Item(TaskNumber - 1).ImageIndex = 2
                lstSchedulerShared.Items.Item(TaskNumber - 1).SubItems(5).Text = "Disabled"

            Else
                arrCfgItm(3) = CStr(1)
                lstSchedulerShared.Items.Item(TaskNumber - 1).ImageIndex = 1
                lstSchedulerShared.Items.Item(TaskNumber - 1).SubItems(5).Text = "Active"
            End If
            ' Rejoins the fields with "?", keeping their number and order, so the line keeps the
            ' layout FillTaskList expects.
            tmpString = arrCfgItm(0)
            For i = LBound(arrCfgItm) + 1 To UBound(arrCfgItm)
                tmpString = tmpString + "?" + arrCfgItm(i)
            Next

            ' Write file overwriting the selected task
            FileNumber1 = FreeFile()
            bfileOpenstate = False
            While Not bfileOpenstate
                Try
                    FileNumber1 = FreeFile()
                    ' Create mode empties the whole file, so every task line must be written back
                    ' below.
                    oAsFiles.Open(g_sTaskFileName, FileMode.Create)
                    bfileOpenstate = True
                Catch ex1 As IOException

                    bfileOpenstate = False
                End Try
            End While

            ' Str gives " 3" for 3 and Trim makes it "3", so the count line keeps its plain number
            ' format.
            oAsFiles.PrintLine(modUtilFuns.CryptString(Trim(Str(TotalTasks)), True))
            ' Writes tasks 1 to TaskNumber - 1 unchanged, then the edited line, then the rest up
            ' to the header count, so task numbers keep their positions.
            For i = 1 To TaskNumber - 1
                oAsFiles.PrintLine(modUtilFuns.CryptString(arrTasksForONoff(i), True))
            Next i
            oAsFiles.PrintLine(modUtilFuns.CryptString(tmpString, True))
            For i = TaskNumber + 1 To TotalTasks
                oAsFiles.PrintLine(modUtilFuns.CryptString(arrTasksForONoff(i), True))
            Next i
            oAsFiles.Close()
            ' Only the schedule stack is rebuilt; the timer interval and the main-form lists are
            ' not touched on this path.
            BuildScheduleStack(gfrm_main.oTimer)
        Catch ex As Exception
            oAsFiles.Close()
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "cmnCMDisableTask_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    Private Sub btnDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        Try
            DeleteAllSchedules()
            ' Only disables; with tasks still present, for example after declining the prompt, the
            ' buttons keep their state.
            If lstScheduler.Items.Count = 0 Then
                btnDeleteAll.Enabled = False
                btnEdit.Enabled = False
                btnDelete.Enabled = False
            End If
            Exit Sub
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "btnDeleteAll_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Public form of NewSchedule that reports the outcome: False on Cancel or after an error
    ''' dialog, True once the task is saved and the main tree view is rebuilt.
    ''' </summary>
    Public Function AddTaskToSchedule() As Boolean
        Try
            ' Create New Schedule
            Dim ofrmtaskSch As New frmTaskScheduler()
            Application.DoEvents()
            ofrmtaskSch.Text = "New Scheduled Task"
            ofrmtaskSch.taskcount = -1
            ' Shown without an owner form here, unlike NewSchedule.
            If ofrmtaskSch.ShowDialog() = DialogResult.Cancel Then
                Return False
            End If

            'You need to restart your timer here
            'Start
            GC.Collect()
            ' FillTaskList must run before the tree view rebuild because it refills TaskName,
            ' which AddItemsToTreeView then reads.
            FillTaskList()
            g_oFrmMain.ClearTreeView()
            g_oFrmMain.AddItemsToTreeView(TaskName)
            BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
            gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
            gfrm_main.CheckForSchedule()
            'End
            Return True
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "AddTaskToSchedule"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Public delete-all that prompts over the main form and takes the task count from the file
    ''' instead of from a list. Returns True after deletion, False when the user declines or after
    ''' an error dialog.
    ''' </summary>
    Public Function DeleteAllTasksFromSchedule() As Boolean
        Dim index As Int16
        Try
            Application.DoEvents()

            If modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_ALL, gfrm_main) = MsgBoxResult.Yes Then
                ' The bound is read once at loop start, so every original task is removed by
                ' repeatedly deleting task 1 while the rest move up.
                For index = 1 To GetScheduleCount()
                    DeleteTask(1)
                Next
                oThreading.UpdateTaskNumbers(-1)
                FillTaskList()
                BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
                ReDim sFirstTask(3)
                gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
                gfrm_main.CheckForSchedule()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "DeleteAllTasksFromSchedule"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns the count from the task file's first line, for example "5" gives 5, without reading
    ''' the task lines. It returns 0 when CheckSchedulerFileForChange returns True or after an error
    ''' dialog.
    ''' </summary>
    Private Function GetScheduleCount() As Integer
        Dim iScheduleCount As Int16
        Dim szLine As String
        Dim oASReader As New cAsyncFile
        Dim bIsFilefree As Boolean
        Dim FileNumber As Int16

        Try
            If CheckSchedulerFileForChange() Then
                Return 0
            End If

            bIsFilefree = False
            While Not bIsFilefree
                Try
                    FileNumber = FreeFile()
                    oASReader.Open(g_sTaskFileName, FileMode.Open)
                    bIsFilefree = True
                Catch ex1 As IOException
                    bIsFilefree = False
                End Try
            End While
            szLine = modUtilFuns.CryptString(oASReader.ReadLine(), False)
            ' Val of a non-numeric header gives 0, which callers treat as no tasks.
            iScheduleCount = Val(szLine)
            oASReader.Close()
            Return iScheduleCount

        Catch ex As Exception
            oASReader.Close()
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "GetScheduleCount"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Edits task taskId, a 0-based row index into frmMain.lstSc, through frmTaskScheduler,
    ''' refreshing this form's list, the main tree view and the timer afterward. It exits quietly
    ''' when the file reports no tasks.
    ''' </summary>
    Public Function EditTaskScheduled(ByVal taskId As Integer)
        Dim index As Integer
        Dim nSelected As Integer
        Dim frmtaskSch As New frmTaskScheduler()
        Try

            If GetScheduleCount() = 0 Then Exit Function

            nSelected = taskId
            If oThreading IsNot Nothing Then
                If oThreading.oThreadInfos IsNot Nothing Then
                    If oThreading.oThreadInfos.Length > 0 Then
                        For index = 0 To oThreading.oThreadInfos.Length - 1
                            ' Unlike ModifySchedule, the status is read from the main form's
                            ' schedule list, and a row named "<ALL>" is also held back while a
                            ' thread runs its task number.
                            If (frmMain.lstSc.Items(nSelected).SubItems(2).Text = "Invoked" Or _
                               frmMain.lstSc.Items(nSelected).SubItems(2).Text = "Conflicted" Or _
                               frmMain.lstSc.Items(nSelected).SubItems(0).Text = "<ALL>") Then
                                If oThreading.oThreadInfos(index).m_iTaskNumber = nSelected + 1 Then
                                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MODSC_CANNOTMODIFY, gfrm_main)
                                    Exit Function
                                End If
                            End If
                        Next
                    End If
                End If
            End If


            ' Converts the 0-based row index to the 1-based task number the dialog and file use.
            frmtaskSch.m_iTaskNumber = taskId + 1
            frmtaskSch.m_bIsModify = True
            frmtaskSch.Text = "Modify Scheduled Task"
            ' The file is read again here, so taskcount is the file's count, not a list count.
            frmtaskSch.taskcount = GetScheduleCount()
            If frmtaskSch.ShowDialog() = DialogResult.Cancel Then
                frmtaskSch.m_iTaskNumber = -1
                Exit Function
            Else
                frmtaskSch.m_iTaskNumber = -1
            End If

            ' You need to restart your timer here
            ' Start
            GC.Collect()
            ' TaskName is rebuilt before the tree view reads it, the same order as
            ' AddTaskToSchedule.
            FillTaskList()
            g_oFrmMain.ClearTreeView()
            g_oFrmMain.AddItemsToTreeView(TaskName)
            BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
            gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
            gfrm_main.CheckForSchedule()
            ' End
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "EditTaskScheduled"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Deletes task taskId (0-based row of frmMain.lstSc) after the same running-task check as
    ''' EditTaskScheduled and a confirmation over the main form, then refreshes the list, tree view
    ''' and timer.
    ''' </summary>
    Public Function DeleteTaskScheduled(ByVal taskId As Integer)
        Dim index As Integer
        Dim nSelected As Integer
        Try
            Application.DoEvents()
            If GetScheduleCount() <= 0 Then Exit Function

            nSelected = taskId
            If oThreading IsNot Nothing Then
                If oThreading.oThreadInfos IsNot Nothing Then
                    If oThreading.oThreadInfos.Length > 0 Then
                        For index = 0 To oThreading.oThreadInfos.Length - 1
                            ' Column 2 is the status and column 0 the name in the main schedule
                            ' list, which AddSchedulesToList fills in the same order as this
                            ' form's list.
                            If (frmMain.lstSc.Items(nSelected).SubItems(2).Text = "Invoked" Or _
                               frmMain.lstSc.Items(nSelected).SubItems(2).Text = "Conflicted" Or _
                               frmMain.lstSc.Items(nSelected).SubItems(0).Text = "<ALL>") Then
                                If oThreading.oThreadInfos(index).m_iTaskNumber = nSelected + 1 Then
                                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_CANNOTDELETE, gfrm_main)
                                    Exit Function
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            If modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.DELSC_CONFIRM, gfrm_main) = MsgBoxResult.Yes Then
                ' DeleteTask and UpdateTaskNumbers both get the 1-based number, as in
                ' DeleteSchedule.
                DeleteTask(nSelected + 1)
                oThreading.UpdateTaskNumbers(nSelected + 1)
                oClickedTaskItem = Nothing
                FillTaskList()
                g_oFrmMain.ClearTreeView()
                g_oFrmMain.AddItemsToTreeView(TaskName)
                BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
                gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
                gfrm_main.CheckForSchedule()
            End If
        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "DeleteTaskScheduled"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Toggles the enabled flag of task taskId (0-based) by rewriting the task file, after the
    ''' running-task check, and with a registration check that may end it before anything is
    ''' written. Unlike cmnCMDisableTask_Click, the new state comes from the flag in the file, not
    ''' from a menu label.
    ''' </summary>
    Public Function ModifyTaskState(ByVal taskId As Integer)
        ' Check and enable or disable a selected task

        Dim oAsFiles As New cAsyncFile
        Dim bfileOpenstate As Boolean
        Dim FileNumber1 As Integer
        Dim InputFromFile As String
        Dim arrCfgItm() As String
        Dim TotalTasks As Int16
        Dim arrTasksForONoff() As String
        Dim i As Int16
        Dim index As Integer
        Dim TaskNumber As Int32
        Dim tmpString As String

        Try
            TaskNumber = taskId + 1

            If oThreading IsNot Nothing Then
                If oThreading.oThreadInfos IsNot Nothing Then
                    If oThreading.oThreadInfos.Length > 0 Then
                        For index = 0 To oThreading.oThreadInfos.Length - 1
                            ' Uses MODSC_CANNOTMODIFY_ENABLED instead of the plain modify message,
                            ' so the user is told the toggle is blocked.
                            If ((frmMain.lstSc.Items(TaskNumber - 1).SubItems(2).Text = "Invoked") Or _
                                (frmMain.lstSc.Items(TaskNumber - 1).SubItems(2).Text = "Conflicted") Or _
                                (frmMain.lstSc.Items(TaskNumber - 1).SubItems(0).Text = "<ALL>")) Then
                                If oThreading.oThreadInfos(index).m_iTaskNumber = TaskNumber Then
                                    modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.MODSC_CANNOTMODIFY_ENABLED, gfrm_main)
                                    Exit Function

                                End If
                            End If
                        Next
                    End If
                End If
            End If


            FileNumber1 = FreeFile()
            bfileOpenstate = False
            While Not bfileOpenstate
                Try
                    FileNumber1 = FreeFile()
                    oAsFiles.Open(g_sTaskFileName, FileMode.Open)
                    bfileOpenstate = True
                Catch ex1 As IOException
                    bfileOpenstate = False
                End Try
            End While


            InputFromFile = modUtilFuns.CryptString(oAsFiles.ReadLine(), False)

            TotalTasks = Val(InputFromFile)

            ' TaskName is emptied here and SharedFillTaskList doesn't refill it, so it stays empty
            ' until FillTaskList runs again.
            If TaskName.Count > 0 Then
                TaskName.Clear()
            End If

            ' Same one-based buffer as cmnCMDisableTask_Click: slot i holds task i and slot 0 is
            ' unused.
            If TotalTasks > 0 Then
                ReDim arrTasksForONoff(TotalTasks + 1)
                i = 1
                Do While Not oAsFiles.EOF
                    InputFromFile = modUtilFuns.CryptString(oAsFiles.ReadLine(), False)
                    arrTasksForONoff(i) = InputFromFile
                    i += 1
                Loop
            End If
            oAsFiles.Close()

            tmpString = arrTasksForONoff(TaskNumber)
            arrCfgItm = tmpString.Split("?")

            ' Check the profile and don't allow it if the profile has expired.

            Dim lRetVal As Integer = 0
            ' Only an unregistered copy reaches ShowLimitation; when it returns True the method
            ' exits before the flag changes, leaving the file untouched.
            If moduleReg.RegDoReg(lRetVal, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then
                If ShowLimitation(arrCfgItm, 0) Then
                    Exit Function
                End If
            End If

            ' The string field is compared with the number 1, so VB converts it and "1" counts as
            ' enabled; any other value, including 0, becomes enabled on this pass.
            If (arrCfgItm(3) = 1) Then
                arrCfgItm(3) = CStr(0)
                ' Only column 5 of the main schedule list changes here; SharedFillTaskList at the
                ' end reloads the rest from the file.
                frmMain.lstSc.Items.Item(TaskNumber - 1).SubItems(5).Text = "Disabled"
            Else
                arrCfgItm(3) = CStr(1)
                frmMain.lstSc.Items.Item(TaskNumber - 1).SubItems(5).Text = "Active"
            End If
            tmpString = arrCfgItm(0)
            For i = LBound(arrCfgItm) + 1 To UBound(arrCfgItm)
                tmpString = tmpString + "?" + arrCfgItm(i)
            Next


            ' Write file overwriting the selected task
            FileNumber1 = FreeFile()
            bfileOpenstate = False
            While Not bfileOpenstate
                Try
                    FileNumber1 = FreeFile()
                    oAsFiles.Open(g_sTaskFileName, FileMode.Create)
                    bfileOpenstate = True
                Catch ex1 As IOException
                    bfileOpenstate = False
                End Try
            End While

            ' The write keeps the header count and task order, the same layout
            ' cmnCMDisableTask_Click writes.
            oAsFiles.PrintLine(modUtilFuns.CryptString(Trim(Str(TotalTasks)), True))
            For i = 1 To TaskNumber - 1
                oAsFiles.PrintLine(modUtilFuns.CryptString(arrTasksForONoff(i), True))
            Next i
            oAsFiles.PrintLine(modUtilFuns.CryptString(tmpString, True))
            For i = TaskNumber + 1 To TotalTasks
                oAsFiles.PrintLine(modUtilFuns.CryptString(arrTasksForONoff(i), True))
            Next i
            oAsFiles.Close()
            ' Rebuilds the schedule stack from the rewritten file, then SharedFillTaskList reloads
            ' the shared list and, through its updateMain calls, the main profile and schedule
            ' lists; the timer interval isn't reset on this path.
            BuildScheduleStack(gfrm_main.oTimer)
            SharedFillTaskList()
        Catch ex As Exception
            oAsFiles.Close()
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "ModifyTaskState"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Flattens each row's six columns (0 to 5) into one "?"-joined string of trimmed texts, for
    ''' example "Nightly?Backup?Completed?…?Active", and hands the list to AddSchedulesToList. An
    ''' empty ListView sends an empty list, which clears the main schedule list.
    ''' </summary>
    Private Shared Function updateMainScheduleList(ByRef lstSched As ListView)

        Try

            Dim arSchedules As New ArrayList

            If lstSched.Items.Count > 0 Then

                For nIndex As Integer = 0 To lstSched.Items.Count - 1
                    Dim sLstItem As String = ""
                    For nIndex2 As Integer = 0 To 5
                        ' The first non-empty text starts the string without a leading "?", so
                        ' empty leading columns are dropped rather than kept as empty fields.
                        If Not sLstItem = "" Then
                            sLstItem = sLstItem.Trim + "?" + lstSched.Items().Item(nIndex).SubItems(nIndex2).Text.Trim
                        Else
                            sLstItem = lstSched.Items().Item(nIndex).SubItems(nIndex2).Text.Trim
                        End If

                    Next

                    arSchedules.Add(sLstItem)
                Next

            End If

            AddSchedulesToList(arSchedules)

        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "updateMainScheduleList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Clears frmMain.lstSc and adds one row per string, using the first part as the item text and
    ''' the next five as subitems. A string with fewer than six parts raises an index error, which
    ''' stops the fill in the error dialog and leaves the rows already added.
    ''' </summary>
    Private Shared Function AddSchedulesToList(ByVal arLstSchedules As ArrayList)

        Dim nCounter As Integer
        Dim sLstVwItm As New ListViewItem

        Try

            ' The main list is always cleared first, even when the list passed in is empty.
            frmMain.lstSc.Items.Clear()

            For nCounter = 0 To arLstSchedules.Count - 1
                Dim sVals As String = arLstSchedules.Item(nCounter)
                Dim arVals() As String = sVals.Split("?")

                ' Text containing "?" splits into extra parts and moves the remaining columns;
                ' only parts 0 to 5 are used.
                sLstVwItm = frmMain.lstSc.Items.Add(arVals(0))
                sLstVwItm.SubItems.Add(arVals(1))
                sLstVwItm.SubItems.Add(arVals(2))
                sLstVwItm.SubItems.Add(arVals(3))
                sLstVwItm.SubItems.Add(arVals(4))
                sLstVwItm.SubItems.Add(arVals(5))

            Next

        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                .SubroutineNameForBug = "AddSchedulesToList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Opens a new-task dialog, prefilled through frmTaskScheduler("1", szProfileName) when
    ''' bIsAutomation is True and blank otherwise. Returns False on Cancel or after an error dialog,
    ''' and True after the same list, tree view and timer refresh as AddTaskToSchedule.
    ''' </summary>
    Public Function AddProfileToSchedule(ByVal szProfileName As String, ByVal bIsAutomation As Boolean) As Boolean
        Try

            Dim ofrmtaskSch As frmTaskScheduler

            If bIsAutomation Then
                ofrmtaskSch = New frmTaskScheduler("1", szProfileName)
            Else
                ofrmtaskSch = New frmTaskScheduler()
            End If
            Application.DoEvents()
            ofrmtaskSch.Text = "New Scheduled Task"
            ofrmtaskSch.taskcount = -1
            If ofrmtaskSch.ShowDialog() = DialogResult.Cancel Then
                Return False
            End If

            'You need to restart your timer here
            'Start
            GC.Collect()
            ' FillTaskList comes before ClearTreeView and AddItemsToTreeView so the tree view gets
            ' the TaskName list that now includes the new task.
            FillTaskList()
            g_oFrmMain.ClearTreeView()
            g_oFrmMain.AddItemsToTreeView(TaskName)
            BuildScheduleStack(gfrm_main.oTimer) 'added a new funct because scedule list is already filled
            gfrm_main.oTimer.Interval = modScheduler.SetTimerInterval()
            gfrm_main.CheckForSchedule()
            'End

            Return True

        Catch ex As Exception
            Dim ofrmSendBug As New frmSendError
            With ofrmSendBug
                .FormNameForBug = "frmScheduleManager"
                ' The error report names this method "AddTask", so reports from here carry that
                ' name rather than AddProfileToSchedule.
                .SubroutineNameForBug = "AddTask"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ofrmSendBug.ShowDialog()
        End Try


    End Function

End Class
End Namespace
