' Drives the schedule side of the main window, together with the profile view it toggles against.
' Schedules load from an encrypted, delimited task file: one node per line after the first, placed
' under the root node of trvSchedules. A node's Index therefore maps to a task's position in that
' file. Mouse, keyboard and menu events pick between the parent and child menu states and pass the
' selected Index to frmScheduleManager. AddBytesToTotalBytes adds transfer progress to a profile's
' running total under oSynchMutex, in either the threading table or the arUdtSynch array.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Threading
Imports AFM_Message.AFM_Messages
Imports System.Collections.Generic

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the index of the tab whose title is this profile's Automated Transfer tab, or -1
    ''' when none matches.
    ''' </summary>
    Private Function checkSpecificEarlierPreviewSynchTab(ByVal szProfileName As String) As Integer
        Dim lCount As Integer = 0
        Dim iIndex As Integer = 0
        For lCount = 0 To _filler.TabPages.Count - 1
            ' The IndexOf test alone also hits longer names that end in the profile name. So the
            ' exact prefix is checked next.
            If _filler.TabPages.Item(lCount).Title.IndexOf(szProfileName + " [") <> -1 Then
                Dim res As Long = _filler.TabPages.Item(lCount).Title.IndexOf(" [")
                ' Mid is 1-based, so taking res characters yields the text before the first " [".
                ' For title "AB [Automated Transfer]" res is 2 and the prefix is "AB". A search
                ' for profile "B" passes the IndexOf test but fails the compare below.
                Dim szFirstOnlyProf As String = Mid(_filler.TabPages.Item(lCount).Title, 1, res)
                ' The title must contain "automated transfer" in any letter case. The profile
                ' prefix must match exactly, and that compare is case-sensitive.
                If _filler.TabPages.Item(lCount).Title.ToLower.IndexOf("Automated Transfer".ToLower) <> -1 And String.Compare(szProfileName, szFirstOnlyProf) = 0 Then
                    Return lCount
                End If
            End If
        Next
        Return -1
    End Function
    'Add bytes to total bytes for particular profile
    Public Function AddBytesToTotalBytes(ByVal szProfile As String, _
                                                 ByVal lLastBytes As Long, _
                                                 Optional ByVal szSpd As String = "", _
                                                 Optional ByVal szCmt As String = "") As Object
        ' Speed and comment go into form-level fields whether or not a matching profile is found
        ' below.
        szSpeed = szSpd
        szComment = szCmt
        ' The profile is first looked up among the running thread infos. Only if it is absent
        ' there does the arUdtSynch array get searched.
        Dim iIndex As Integer = oThreading.GetIndexOfProfile(szProfile)
        If iIndex <> -1 Then
            ' Both totals can be updated from transfer threads. The mutex is released on every
            ' exit path, so an early Exit Function cannot leave it held.
            oSynchMutex.WaitOne()
            If iIndex = -1 Then
                oSynchMutex.ReleaseMutex()
                Exit Function
            End If
            oThreading.oThreadInfos(iIndex).m_lTotDone += lLastBytes
            oSynchMutex.ReleaseMutex()
        Else
            ' With no synch array loaded and no thread entry, the bytes are dropped. The function
            ' returns Nothing in every case.
            If arUdtSynch Is Nothing = False Then
                oSynchMutex.WaitOne()
                Dim iCnt As Integer = getIndexOfProfile(szProfile)
                If iCnt = -1 Then
                    oSynchMutex.ReleaseMutex()
                    Exit Function
                End If
                arUdtSynch(iCnt).lTotalDone += lLastBytes
                oSynchMutex.ReleaseMutex()
            End If
        End If
    End Function
    ''' <summary>
    ''' Opens the frmBackUpExceed dialog in its "ProfileLimit" mode as a modal child of gfrm_main.
    ''' Any exception is routed to the bug-report dialog.
    ''' </summary>
    Private Function DisableNewProfileMenu()
        Try
            Dim frmObjbackup As New frmBackUpExceed("ProfileLimit")
            frmObjbackup.ShowDialog(gfrm_main)
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "DisableNewProfileMenu"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog(Me)
        End Try
    End Function
    ''' <summary>
    ''' Switches the overview panel between the profile list and the schedule list to match
    ''' whichever tree is visible. It also sets the toolbar buttons that apply to that mode.
    ''' </summary>
    Protected Sub OnVisibleModeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If trvProfiles.Visible Then
                pnlOverViewMain.Visible = True
                lstProfile.Visible = True
                lstSchedules.Visible = False
                trvProfiles.Focus() 'By default trvprofile should have focus
                ' The resize helper indexes columns 0 to 6 directly. It is only called once the
                ' list has columns, so an unbuilt list is skipped.
                If lstProfile.Columns.Count > 0 Then
                    lstProfile_Resize() 'to fix the display order of accordian panel cntrls (can be done differently also)
                End If
                tbFileManager.Enabled = True
                tbSynchronize.Enabled = True
                tbStop.Enabled = False
                ' The profile tree is assumed to have at least two root nodes. Nodes(1) is the
                ' same root that cMnuSAddtask_Click counts profiles under.
                trvProfiles.SelectedNode = trvProfiles.Nodes(1)

            Else
                pnlOverViewMain.Visible = True

                lstProfile.Visible = False
                lstSchedules.Visible = True
                trvSchedules.Focus()

                If lstSchedules.Columns.Count > 0 Then
                    lstSchedules_Resize()
                End If
                ' File manager and synchronize actions only apply to profiles, so both are
                ' disabled while schedules are shown.
                tbFileManager.Enabled = False
                tbSynchronize.Enabled = False
                tbStop.Enabled = False
            End If

            ' Both modes end on the overview tab, so the switch is visible even if another tab was
            ' selected.
            _filler.SelectedTab = OverViewTabPage
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "OnVisibleModeChanged"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The main-menu Schedule menu reuses the context-menu logic while the schedule tree is shown.
    ''' This keeps both menus in the same enabled state.
    ''' </summary>
    Private Sub MnuSchedule_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSchedule.Popup
        Try
            If trvSchedules.Visible Then
                CMenuSchedules_Popup(CMenuSchedules, e)
            Else
                DisableScheduleMenuForParent()
            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "MnuSchedule_Popup"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Menu state for when the root node (or no task) is selected: a task can be added, but edit,
    ''' delete and disable need a task.
    ''' </summary>
    Private Function DisableScheduleMenuForParent()
        Try
            cMnuSAddtask.Enabled = True
            MnuAddTask.Enabled = True

            cMnuSEdittask.Enabled = False
            MnuEditTask.Enabled = False

            cMnuSDeletetask.Enabled = False
            MnuDeletetask.Enabled = False

            cMnuSDisable.Enabled = False

            ' Delete All is offered only when the root has at least one child and the tree is on
            ' screen. Both conditions are evaluated, because And does not short-circuit.
            If trvSchedules.Nodes(0).GetNodeCount(False) <> 0 And trvSchedules.Visible = True Then
                cMnuSDeleteAll.Enabled = True
                MnuDeleteAll.Enabled = True
            Else
                cMnuSDeleteAll.Enabled = False
                MnuDeleteAll.Enabled = False
            End If
            MnuDisable.Enabled = False


        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "DisableScheduleMenuForParent"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Menu state for a selected task node, the reverse of the parent state. Add and Delete All are
    ''' off, and edit, delete and enable/disable are on.
    ''' </summary>
    Private Function DisableScheduleMenuForChild()
        Try
            cMnuSAddtask.Enabled = False
            MnuAddTask.Enabled = False

            cMnuSEdittask.Enabled = True
            MnuEditTask.Enabled = True

            cMnuSDeletetask.Enabled = True
            MnuDeletetask.Enabled = True
            cMnuSDisable.Enabled = True
            MnuDisable.Enabled = True
            cMnuSDeleteAll.Enabled = False
            MnuDeleteAll.Enabled = False
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "DisableScheduleMenuForChild"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Reads the task file and returns field 3 of the requested task line as a number.
    ''' CMenuSchedules_Popup treats 1 as enabled.
    ''' </summary>
    Private Function GetScheduleEnableState(ByVal m_iTaskNumber As Integer) As Integer
        Dim l_sTaskContents As String
        Dim l_arSpltString() As String
        Dim l_iFileFound As Boolean
        Dim i As Int16
        Dim iFileNo As Integer
        Dim j As Int16
        Dim l_inputFile As cAsyncFile
        Try
            l_inputFile = New cAsyncFile()
            ' Twelve default slots (0 to 11) hold the split fields. Fields beyond that trigger the
            ' ReDim below.
            Dim l_sTask(11) As String
            iFileNo = FreeFile()
            l_iFileFound = False
            ' Retries as long as Open throws an IOException other than FileNotFoundException, for
            ' example while another process holds the task file. Any other exception leaves the
            ' loop and goes to the error dialog.
            While Not l_iFileFound
                Try
                    iFileNo = FreeFile()
                    l_inputFile.Open(g_sTaskFileName, FileMode.Open)
                    l_iFileFound = True
                Catch fnfExcp As System.IO.FileNotFoundException
                    Throw
                Catch ioExcp As System.IO.IOException
                    l_iFileFound = False
                    l_inputFile.Close()
                End Try
            End While
            ' The loop reads m_iTaskNumber + 1 lines, and only the last one read is kept. Callers
            ' pass node Index + 1, so node 0 reads two lines and gets the second line. That
            ' matches AddItemsToTreeView, which discards the first line.
            For i = 1 To m_iTaskNumber + 1
                l_sTaskContents = CryptString(l_inputFile.ReadLine, False)
            Next
            l_inputFile.Close()
            l_arSpltString = Split(l_sTaskContents, g_SCHDULE_TASK_DELIMITER)
            ' Length is 12. A line that splits into 13 or more fields grows the array so that
            ' every field fits.
            If UBound(l_arSpltString) >= l_sTask.Length Then
                ReDim l_sTask(UBound(l_arSpltString))
            End If
            For i = LBound(l_arSpltString) To UBound(l_arSpltString)
                l_sTask(i) = l_arSpltString(i)
            Next
            ' Val turns a missing or non-numeric field into 0, which the popup reads as not
            ' enabled. When an exception is reported, the function returns the default 0.
            Return Val(l_sTask(3))
        Catch excp As Exception
            If l_inputFile IsNot Nothing Then l_inputFile.Close()
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "GetScheduleEnableState"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Removes every task node from the last to the first. The root node stays, so later loads can
    ''' add children under Nodes(0).
    ''' </summary>
    Public Sub ClearTreeView()
        Try
            While trvSchedules.Nodes(0).GetNodeCount(False) > 0
                trvSchedules.Nodes(0).Nodes(trvSchedules.Nodes(0).GetNodeCount(False) - 1).Remove()
            End While
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "ClearTreeView"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the task nodes from the task file, appending one child under the root for each line
    ''' after the first. Node order therefore follows line order, which the Index-based calls
    ''' elsewhere rely on.
    ''' </summary>
    Public Function AddItemsToTreeView()
        Dim i As Int32
        Dim l_sTaskContents As String
        Dim l_sTaskName As String
        Dim l_sSplitString() As String
        Dim l_iFileFound As Boolean
        Dim l_inputFile As New cAsyncFile()
        Try
            CheckSchedulerFileForChange()
            ' The Open loop below retries on any IOException, including a missing file. The Dir
            ' check before it ensures the file exists before that loop starts.
            Monitor.Enter(l_inputFile)
            If Dir(g_sTaskFileName) <> "" Then
                l_iFileFound = False
                While Not l_iFileFound
                    Try
                        l_inputFile.Open(g_sTaskFileName, FileMode.Open)
                        l_iFileFound = True
                    Catch ioExcp As System.IO.IOException
                        l_iFileFound = False
                    End Try
                End While
                ' The first line is read and discarded; only the lines after it become nodes.
                l_sTaskContents = CryptString(l_inputFile.ReadLine, False)
                While Not l_inputFile.EOF()
                    l_sTaskContents = CryptString(l_inputFile.ReadLine(), False)
                    ' Fields are used by position: 1 is the label, 2 selects how the label is
                    ' shown, and 3 picks the icon.
                    l_sSplitString = Split(l_sTaskContents, g_SCHDULE_TASK_DELIMITER)
                    If l_sTaskContents Is Nothing Then
                        Exit While
                    End If
                    ' Tasks whose field 2 is "2" show the label returned by GetRealBackUpLabel
                    ' instead of the stored text.
                    If l_sSplitString(2) <> "2" Then
                        ' Field 3 equal to 1 gives image index 1; any other number gives image
                        ' index 2. For example, "0" shows image 2. A non-numeric value makes CDbl
                        ' throw and the load stops at the error dialog.
                        If CDbl(l_sSplitString(3)) = 1 Then
                            trvSchedules.Nodes(0).Nodes.Add(New TreeNode(l_sSplitString(1), 1, 1))
                        Else
                            trvSchedules.Nodes(0).Nodes.Add(New TreeNode(l_sSplitString(1), 2, 2))
                        End If
                    Else
                        Dim szOldLbl As String = GetRealBackUpLabel(l_sSplitString(1))
                        If CDbl(l_sSplitString(3)) = 1 Then
                            trvSchedules.Nodes(0).Nodes.Add(New TreeNode(szOldLbl, 1, 1))
                        Else
                            trvSchedules.Nodes(0).Nodes.Add(New TreeNode(szOldLbl, 2, 2))
                        End If
                    End If
                End While
                l_inputFile.Close()
                Monitor.Exit(l_inputFile)
            End If

        Catch excp As Exception
            l_inputFile.Close()
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "AddItemsToTreeView"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Adds task nodes from a list of strings in the form "name,flag". Flag 1 or a missing flag
    ''' gives image 1, and any other flag gives image 2. "Nightly,0" becomes node "Nightly" with
    ''' image 2.
    ''' </summary>
    Public Sub AddItemsToTreeView(ByVal treenodes As ArrayList)
        Dim i As Int32
        Dim l_sSplitString() As String
        Dim l_strNodeName As String
        Try
            For i = 0 To treenodes.Count - 1
                l_strNodeName = CType(treenodes.Item(i), String)
                If l_strNodeName.IndexOf(",") <> -1 Then
                    ' Only the first two comma-separated parts are used, so a name containing a
                    ' comma keeps only its text before the first comma.
                    l_sSplitString = l_strNodeName.Split(",")
                    If Val(l_sSplitString(1)) = 1 Then
                        trvSchedules.Nodes(0).Nodes.Add(New TreeNode(l_sSplitString(0), 1, 1))
                    Else
                        trvSchedules.Nodes(0).Nodes.Add(New TreeNode(l_sSplitString(0), 2, 2))
                    End If
                Else
                    ' Without a comma, the whole string is the label and the enabled icon is
                    ' assumed.
                    trvSchedules.Nodes(0).Nodes.Add(New TreeNode(treenodes.Item(i), 1, 1))
                End If

            Next
            ' The tree is expanded so the new children are visible under the root.
            trvSchedules.ExpandAll()
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "AddItemsToTreeView"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    Private Sub trvSchedules_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvSchedules.DoubleClick
        Try
            ' Double-clicking a task opens the editor; double-clicking the root does nothing.
            If Not trvSchedules.SelectedNode Is trvSchedules.Nodes(0) Then
                cMnuSEdittask_Click(cMnuSEdittask, New System.EventArgs())
            Else
                Exit Sub
            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "trvSchedules_DoubleClick"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub

    Private Sub trvSchedules_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvSchedules.KeyDown
        Try
            ' Delete and Enter reuse the menu handlers, which check for the root themselves.
            If e.KeyCode = Keys.Delete Then
                cMnuSDeletetask_Click(cMnuSDeletetask, New System.EventArgs())
            ElseIf (e.KeyCode = Keys.Enter) Then
                cMnuSEdittask_Click(cMnuSEdittask, New System.EventArgs())
            End If
            trvSchedules.Focus()
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = " trvSchedules_KeyDown"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The node under the pointer is selected on mouse down so that a right-click menu acts on it.
    ''' Clicking empty space keeps the previous selection.
    ''' </summary>
    Private Sub trvSchedules_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvSchedules.MouseDown
        Try
            ' Check for a node at the coordinates where the user clicked.
            If trvSchedules.GetNodeAt(New Point(e.X, e.Y)) IsNot Nothing Then
                ' Select the node at the current coordinates.
                trvSchedules.SelectedNode = trvSchedules.GetNodeAt(New Point(e.X, e.Y))
            End If
            If Not trvSchedules.SelectedNode Is Nothing Then
                ' Only direct children of the root count as tasks, and anything else gets the
                ' parent menu state.
                If trvSchedules.SelectedNode.Parent Is trvSchedules.Nodes(0) Then
                    DisableScheduleMenuForChild()
                Else
                    DisableScheduleMenuForParent()
                End If
            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "trvSchedules_MouseDown"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Before the context menu opens, it sets the menu state for the selection. For a task, it
    ''' reads the task's state from the file so the toggle item says Disable or Enable.
    ''' </summary>
    Private Sub CMenuSchedules_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMenuSchedules.Popup
        Try
            If Not trvSchedules.SelectedNode Is Nothing Then
                If trvSchedules.SelectedNode.Parent Is trvSchedules.Nodes(0) Then
                    DisableScheduleMenuForChild()
                    ' Index + 1 skips the first line of the file; see GetScheduleEnableState. A
                    ' stored state of 1 means the task is enabled, so the item offers to disable
                    ' it.
                    If GetScheduleEnableState(trvSchedules.SelectedNode.Index + 1) = 1 Then
                        cMnuSDisable.Text = "Disable Task"
                        MnuDisable.Text = "Disable Task"
                    Else
                        cMnuSDisable.Text = "Enable Task"
                        MnuDisable.Text = "Enable Task"
                    End If
                Else
                    DisableScheduleMenuForParent()
                End If
            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "CMenuSchedules_Popup"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the context and main menu Add items.
    ''' </summary>
    Private Sub cMnuSAddtask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuSAddtask.Click, MnuAddTask.Click
        Try
            ' Scheduling needs at least one profile under the profile root. Otherwise the user is
            ' offered to create an automated transfer profile first.
            If trvProfiles.Nodes(1).GetNodeCount(False) = 0 Then
                If ShowMsgBoxWithOneString(CREATE_PROFILE_BEFORE_SCHEDULING, vbCrLf, Me) = vbYes Then
                    SetProfileTabAtTop()
                    AddAutomatedTransferProfile(True)
                End If
            Else
                Dim objMngr As New frmScheduleManager
                ' The schedule view is brought forward only when the manager reports that a task
                ' was added.
                If objMngr.AddTaskToSchedule Then
                    cSchedule.BringToFront()
                    lstProfile.Visible = False
                    lstSchedules.Visible = True
                End If
            End If

        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "cMnuSAddtask_Click"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    Private Sub cMnuSDeleteAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuSDeleteAll.Click, MnuDeleteAll.Click

        Try
            Dim objMngr As New frmScheduleManager
            ' The tree is cleared only when the manager reports success, so a cancelled or failed
            ' delete leaves the nodes as they are.
            If objMngr.DeleteAllTasksFromSchedule() Then
                ClearTreeView()
            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "cMnuSDeleteAll_Click"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    Private Sub cMnuSDeletetask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuSDeletetask.Click, MnuDeletetask.Click
        Try
            Dim objMngr As New frmScheduleManager
            If Not trvSchedules.SelectedNode Is trvSchedules.Nodes(0) Then
                ' The node's Index is passed as the task position. This relies on nodes being in
                ' the same order as the task lines.
                objMngr.DeleteTaskScheduled(trvSchedules.SelectedNode.Index)
                trvSchedules.Focus()
                ' The root is reselected afterwards, so the deleted task's node is no longer the
                ' target of menu actions.
                trvSchedules.SelectedNode = trvSchedules.Nodes(0)
            Else
                ShowMsgBox(CANT_DELETE_PARENT, Me)
                ' After the warning, focus goes to the first task if there is one, else back to
                ' the root.
                If trvSchedules.Nodes(0).GetNodeCount(False) > 0 Then
                    trvSchedules.Focus()
                    trvSchedules.SelectedNode = trvSchedules.Nodes(0).Nodes(0)
                Else
                    trvSchedules.Focus()
                    trvSchedules.SelectedNode = trvSchedules.Nodes(0)
                End If
            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "cMnuSDeletetask_Click"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Flips the selected task's enabled state through the manager, then reloads the tree so its
    ''' icon reflects the new state.
    ''' </summary>
    Private Sub cMnuSDisable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuSDisable.Click, MnuDisable.Click
        Try
            Dim objMngr As New frmScheduleManager
            objMngr.ModifyTaskState(trvSchedules.SelectedNode.Index)
            ' Clearing must come before reloading; otherwise every task would be added a second
            ' time.
            ClearTreeView()
            AddItemsToTreeView()
            trvSchedules.Focus()
            trvSchedules.SelectedNode = trvSchedules.Nodes(0)
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "cMnuSDisable_Click"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Edits the task at the selected node's position. Selecting the root only shows a warning.
    ''' </summary>
    Private Sub cMnuSEdittask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuSEdittask.Click, MnuEditTask.Click
        Try
            Dim objMngr As New frmScheduleManager
            If Not trvSchedules.SelectedNode Is trvSchedules.Nodes(0) Then
                objMngr.EditTaskScheduled(trvSchedules.SelectedNode.Index)
                trvSchedules.Focus()
                trvSchedules.SelectedNode = trvSchedules.Nodes(0)
            Else
                ShowMsgBox(IMPROPER_SOURCE_DESTINATION, Me)
                trvSchedules.Focus()
                ' After the warning the first task is selected if one exists, so a following Edit
                ' or Enter has a target.
                If trvSchedules.Nodes(0).GetNodeCount(False) > 0 Then
                    trvSchedules.SelectedNode = trvSchedules.Nodes(0).Nodes(0)
                Else
                    trvSchedules.SelectedNode = trvSchedules.Nodes(0)
                End If

            End If
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "cMnuSEdittask_Click"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Sets all seven profile columns to equal width. For a 700-pixel list each gets 700 / 7 - 7 =
    ''' 93. Option Strict Off lets the Double result be rounded into the Integer width.
    ''' </summary>
    Private Sub lstProfile_Resize()
        Try
            lstProfile.Columns(0).Width = (lstProfile.Width / 7) - 7
            lstProfile.Columns(1).Width = (lstProfile.Width / 7) - 7
            lstProfile.Columns(2).Width = (lstProfile.Width / 7) - 7
            lstProfile.Columns(3).Width = (lstProfile.Width / 7) - 7
            lstProfile.Columns(4).Width = (lstProfile.Width / 7) - 7
            lstProfile.Columns(5).Width = (lstProfile.Width / 7) - 7
            lstProfile.Columns(6).Width = (lstProfile.Width / 7) - 7
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "lstProfile_Resize"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Sets all six schedule columns to equal width. A 600-pixel list gives 600 / 6 - 6 = 94 per
    ''' column. Fewer than six columns makes the indexing throw into the handler below.
    ''' </summary>
    Private Sub lstSchedules_Resize()
        Try
            lstSchedules.Columns(0).Width = (lstSchedules.Width / 6) - 6
            lstSchedules.Columns(1).Width = (lstSchedules.Width / 6) - 6
            lstSchedules.Columns(2).Width = (lstSchedules.Width / 6) - 6
            lstSchedules.Columns(3).Width = (lstSchedules.Width / 6) - 6
            lstSchedules.Columns(4).Width = (lstSchedules.Width / 6) - 6
            lstSchedules.Columns(5).Width = (lstSchedules.Width / 6) - 6
        Catch excp As Exception
            Dim frmObjSendError As New frmSendError
            frmObjSendError.FormNameForBug = "frmMain"
            frmObjSendError.SubroutineNameForBug = "lstSchedules_Resize"
            frmObjSendError.ErrDescriptionForBug = excp.Message
            frmObjSendError.Errn = -1
            frmObjSendError.ErrStacktrace = excp.StackTrace
            frmObjSendError.Errp = excp.Source
            frmObjSendError.ShowDialog()
        End Try
    End Sub
End Class
End Namespace
