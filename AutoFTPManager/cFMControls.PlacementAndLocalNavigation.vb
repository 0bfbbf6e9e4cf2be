' Builds the file manager view inside a profile tab page: a local pane and a remote pane, each
' with a heading, path combo and detail list view, separated by a splitter and arranged either
' stacked or side by side. The panes' child order is fixed here, and later lookups find list
' views, combos and side panels by index and by combo style rather than by reference. Toolbar
' commands are sent to the remote or local side according to bIsRemoteFocused, and queue-editing
' commands are refused while the transfer thread runs. Local Back, Forward and Up navigation keeps
' two path stacks that move entries between each other. Teardown aborts the worker threads,
' disconnects the FTP engines and disposes the progress forms.
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports System.Resources
Imports VB = Microsoft.VisualBasic

Imports vbAccelerator.Components.Controls

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control

#Region "Local Variables and objects"

    Private Const iArrSelItemsUbound As Integer = 20

    ''' <summary>
    ''' Download FTP engine. Like m_oDataFTP, DisposeObjects disconnects and releases it.
    ''' </summary>
    Private WithEvents objDownLoadFTP As CSocksFTPEngine
    Public WithEvents m_oDataFTP As CSocksFTPEngine
#End Region

#Region "Methods Add, Dispose Controls to the Tab page Private and Public"
    ''' <summary>
    ''' Called once per tab. It adds the main panel to the tab, fills it with the two side panels
    ''' and the splitter in the order that m_bIsTopDown selects, and then fills each side panel.
    ''' pnlFMBottom holds the local controls and pnlFMTop holds the remote ones.
    ''' </summary>
    Private Sub PlaceFMControls(ByRef oTabPage As Crownwood.Magic.Controls.TabPage, ByVal sProfileName As String, _
    ByVal oOperation As modFTPDecl.Operations)

        oTabPage.Controls.Add(pnlFMMain)
        pnlFMMain.Dock = DockStyle.Fill

        ' WinForms docks children from the last-added index down to index 0. The top panel at
        ' index 2 therefore takes the top edge first, the splitter docks under it, and the bottom
        ' panel fills what remains.
        If m_bIsTopDown = True Then
            pnlFMMain.Controls.AddRange(New Control() {pnlFMBottom, spltFMHorizontal, pnlFMTop})
            pnlFMTop.Dock = DockStyle.Top
            spltFMHorizontal.Dock = DockStyle.Top
            pnlFMBottom.Dock = DockStyle.Fill
            ' Each half starts at half the main height. With a main height of 401, CInt(200.5)
            ' rounds to even and gives 200.
            pnlFMBottom.Height = CInt(pnlFMMain.Height / 2)
            pnlFMTop.Height = CInt(pnlFMMain.Height / 2)
        Else
            pnlFMBottom.Height = pnlFMMain.Height - 25
            pnlFMTop.Height = pnlFMMain.Height - 25
            pnlFMTop.Width = CInt((pnlFMMain.Width / 2) - 5)
            pnlFMBottom.Width = CInt((pnlFMMain.Width / 2) - 5)
            ' In this order pnlFMBottom (local) at index 2 docks left first, the splitter follows
            ' it, and pnlFMTop (remote) fills the right-hand side. The 5 taken from each half
            ' leaves room for the 5-pixel splitter.
            pnlFMMain.Controls.AddRange(New Control() {pnlFMTop, spltFMHorizontal, pnlFMBottom})
            pnlFMBottom.Dock = DockStyle.Left
            spltFMHorizontal.Dock = DockStyle.Left
            pnlFMTop.Dock = DockStyle.Fill
        End If
        spltFMHorizontal.BorderStyle = BorderStyle.None
        spltFMHorizontal.Width = 5

        pnlFMMain.BorderStyle = BorderStyle.None
        pnlFMTop.BorderStyle = BorderStyle.None
        pnlFMBottom.BorderStyle = BorderStyle.None

        ' Each side panel gets its list view as child 0 and its combo as child 1, then its heading
        ' label. The GetLocal/GetRemote lookups and GetFMSidePanel depend on these indexes.
        pnlFMBottom.Controls.Add(lstFMLocal)
        pnlFMTop.Controls.Add(lstFMRemote)

        pnlFMTop.Controls.Add(cmbRemote)
        cmbRemote.Dock = DockStyle.Top
        ' The remote combo is editable, so a path can be typed. The local combo below is a
        ' DropDownList, and GetFMSidePanel uses this difference in style to tell the two sides
        ' apart.
        cmbRemote.DropDownStyle = ComboBoxStyle.DropDown
        cmbRemote.DrawMode = DrawMode.OwnerDrawVariable
        cmbRemote.ImageList = imgRemoteIconcombolist
        cmbRemote.TextBoxIcon = True
        cmbRemote.IntegralHeight = False

        pnlFMBottom.Controls.Add(cmbLocal)
        cmbLocal.Dock = DockStyle.Top
        cmbLocal.DropDownStyle = ComboBoxStyle.DropDownList

        ' The local heading shows this machine's name in brackets. The remote heading is a fixed
        ' caption.
        lblLocalHeading.Text = "[" & System.Environment.MachineName.ToString & "]"
        pnlFMBottom.Controls.Add(lblLocalHeading)
        lblLocalHeading.Dock = DockStyle.Top

        lblRemoteHeading.Text = "Remote Folder"
        pnlFMTop.Controls.Add(lblRemoteHeading)
        lblRemoteHeading.Dock = DockStyle.Top
        lblRemoteHeading.BorderStyle = BorderStyle.FixedSingle
        lblRemoteHeading.Height = 20
        lblLocalHeading.BorderStyle = BorderStyle.FixedSingle
        lblLocalHeading.Height = 20
        lstFMLocal.Dock = DockStyle.Fill
        lstFMRemote.Dock = DockStyle.Fill
        lstFMLocal.BorderStyle = BorderStyle.Fixed3D
        lstFMRemote.BorderStyle = BorderStyle.Fixed3D

        ' Each of the five columns starts at a fifth of the list width minus 10. A 500-pixel list
        ' gives five 90-pixel columns. InitColumnWidths runs afterwards at the end of this method.
        lstFMRemote.Columns.Add("Name", CInt(lstFMRemote.Width / 5 - 10), HorizontalAlignment.Left)
        lstFMRemote.Columns.Add("Size(byte)", CInt(lstFMRemote.Width / 5 - 10), HorizontalAlignment.Right)
        lstFMRemote.Columns.Add("Type", CInt(lstFMRemote.Width / 5 - 10), HorizontalAlignment.Left)
        lstFMRemote.Columns.Add("Date/Time", CInt(lstFMRemote.Width / 5 - 10), HorizontalAlignment.Left)
        lstFMRemote.Columns.Add("Attributes", CInt(lstFMRemote.Width / 5 - 10), HorizontalAlignment.Left)

        lstFMLocal.Columns.Add("Name", CInt(lstFMLocal.Width / 5 - 10), HorizontalAlignment.Left)
        lstFMLocal.Columns.Add("Size(byte)", CInt(lstFMLocal.Width / 5 - 10), HorizontalAlignment.Right)
        lstFMLocal.Columns.Add("Type", CInt(lstFMLocal.Width / 5 - 10), HorizontalAlignment.Left)
        lstFMLocal.Columns.Add("Date/Time", CInt(lstFMLocal.Width / 5 - 10), HorizontalAlignment.Left)
        lstFMLocal.Columns.Add("Attributes", CInt(lstFMLocal.Width / 5 - 10), HorizontalAlignment.Left)

        lstFMLocal.View = View.Details
        lstFMRemote.View = View.Details
        lstFMRemote.ContextMenu = CMnuRtClicklvItemRem
        lstFMLocal.ContextMenu = CMnuRtClicklvItemLoc

        lstFMRemote.LabelEdit = True
        lstFMLocal.LabelEdit = True
        lstFMRemote.AutoArrange = True
        lstFMLocal.AutoArrange = True

        lstFMRemote.HeaderStyle = ColumnHeaderStyle.Clickable
        lstFMLocal.HeaderStyle = ColumnHeaderStyle.Clickable
        lstFMRemote.LabelWrap = True
        lstFMLocal.LabelWrap = True
        AttachLinkLabelToRemoteLV()
        AttachLinkLabelToLocalLV()

        InitColumnWidths()
    End Sub

    ''' <summary>
    ''' Column settings are saved first, while the list views still exist. The threads and
    ''' connections are released next, and only then is the base control disposed.
    ''' </summary>
    Public Sub Dispose()
        SaveColumnSettings()
        DisposeObjects()
        MyBase.Dispose(True)
    End Sub

    Private Sub DisposeObjects()

        ' A thread is aborted only when it is neither Unstarted nor Stopped. Only in that case is
        ' its field cleared, so a finished or never-started thread keeps its reference.
        If (Not m_oListingThread Is Nothing) Then
            If Not (m_oListingThread.ThreadState = System.Threading.ThreadState.Unstarted Or _
           m_oListingThread.ThreadState = System.Threading.ThreadState.Stopped) Then
                m_oListingThread.Abort()
                m_oListingThread = Nothing
            End If

        End If

        If (Not m_threadDataTransfer Is Nothing) Then
            If Not (m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Unstarted Or _
           m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Stopped) Then
                m_threadDataTransfer.Abort()
                m_threadDataTransfer = Nothing
            End If
        End If

        If (Not m_oDirectTransferThread Is Nothing) Then
            If Not (m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Unstarted Or _
           m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Stopped) Then
                m_oDirectTransferThread.Abort()
                m_oDirectTransferThread = Nothing
            End If
        End If

        ' Each FTP engine is disconnected before its field is cleared. A Nothing field is skipped.
        If objFTP Is Nothing = False Then
            objFTP.FTPDisconnect()
            objFTP = Nothing
        End If

        If m_oDataFTP Is Nothing = False Then
            m_oDataFTP.FTPDisconnect()
            m_oDataFTP = Nothing
        End If

        If Not objDownLoadFTP Is Nothing Then
            objDownLoadFTP.FTPDisconnect()
            objDownLoadFTP = Nothing
        End If

        objDir = Nothing
        m_oDataDirFTP = Nothing
        objDownLoadFTPDir = Nothing
        m_sProfileName = Nothing
        ' Any exception raised while disposing either progress form is swallowed, so teardown
        ' continues to the end.
        Try
            If m_oFrmProgress Is Nothing = False Then
                m_oFrmProgress.Dispose()
            End If
        Catch VBExcp As Exception
        End Try

        Try
            If m_oFrmTransferProgress Is Nothing = False Then
                m_oFrmTransferProgress.Dispose()
            End If
        Catch VBExcp As Exception
        End Try
    End Sub
    Private Sub DisposeControls()
        DisposeChildControls(m_oTabPage)
    End Sub
    ''' <summary>
    ''' Walks the tree depth first, recursing only into children that have children of their own,
    ''' and then disposes the control itself. Disposing a WinForms control also disposes its
    ''' remaining children. A Nothing control returns at once, and a failing Dispose is ignored.
    ''' </summary>
    Private Sub DisposeChildControls(ByRef oControl As Control)
        If oControl Is Nothing Then Return
        Dim oChildControl As Control

        If oControl.Controls.Count > 0 Then
            For Each oChildControl In oControl.Controls
                If Not oChildControl Is Nothing Then
                    If oChildControl.Controls.Count > 0 Then
                        DisposeChildControls(oChildControl)
                    End If
                End If
            Next
        End If
        If Not oControl Is Nothing Then
            Try
                oControl.Dispose()
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "Change the Docking to Left Right or Top Down"
    ''' <summary>
    ''' Switches between the stacked and side-by-side layouts by changing Dock values only. The
    ''' Controls collection is not reordered, so the index-based lookups keep working after the
    ''' switch.
    ''' </summary>
    Private Sub ChangeDocking(ByVal bIsTopDownParam As Boolean)

        If bIsTopDownParam = True Then
            ' m_bIsTopDown has to be set before the resize call below, because pnlFMMain_Resize
            ' reads it to choose which dimension to split.
            m_bIsTopDown = True
            spltFMHorizontal.Dock = DockStyle.Bottom
            pnlFMTop.Dock = DockStyle.Fill
            pnlFMBottom.Dock = DockStyle.Bottom
            pnlFMMain_Resize(pnlFMMain, New System.EventArgs)

        Else
            m_bIsTopDown = False
            pnlFMTop.Dock = DockStyle.Right
            pnlFMBottom.Dock = DockStyle.Fill
            spltFMHorizontal.Dock = DockStyle.Right
            pnlFMMain_Resize(pnlFMMain, New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the two panes at equal halves of the main panel whenever it resizes. Stacked, a height
    ''' of 600 gives each pane 300. Side by side, a width of 600 gives each pane 295, leaving 5 for
    ''' the splitter.
    ''' </summary>
    Private Sub pnlFMMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFMMain.Resize
        If m_bIsTopDown = True Then
            pnlFMBottom.Height = CInt(pnlFMMain.Height / 2)
            pnlFMTop.Height = CInt(pnlFMMain.Height / 2)
        Else
            pnlFMTop.Width = CInt((pnlFMMain.Width / 2) - 5)
            pnlFMBottom.Width = CInt((pnlFMMain.Width / 2) - 5)
        End If
    End Sub
    ''' <summary>
    ''' Finds the local list view inside any tab built by PlaceFMControls. It goes to the tab's
    ''' first child (the main panel), then the local side panel, then that panel's child 0.
    ''' </summary>
    Private Function GetLocalListView(ByRef oTabPage As Crownwood.Magic.Controls.TabPage) As ListView
        Dim pnl As Panel = CType(oTabPage.Controls(0), Panel)
        pnl = GetFMSidePanel(pnl, True)
        Return CType(pnl.Controls(0), ListView)
    End Function
    Private Function GetRemoteListView(ByRef oTabPage As Crownwood.Magic.Controls.TabPage) As ListView
        Dim pnl As Panel = CType(oTabPage.Controls(0), Panel)
        pnl = GetFMSidePanel(pnl, False)
        Return CType(pnl.Controls(0), ListView)
    End Function
    ''' <summary>
    ''' Child 1 of the remote side panel is the combo added in PlaceFMControls.
    ''' </summary>
    Private Function GetRemoteCombo(ByRef oTabPage As Crownwood.Magic.Controls.TabPage) As ComboBox
        Dim pnl As Panel = CType(oTabPage.Controls(0), Panel)
        pnl = GetFMSidePanel(pnl, False)
        Return CType(pnl.Controls(1), ComboBox)
    End Function

    Private Function GetLocalCombo(ByRef oTabPage As Crownwood.Magic.Controls.TabPage) As ComboBox
        Dim pnl As Panel = CType(oTabPage.Controls(0), Panel)
        pnl = GetFMSidePanel(pnl, True)
        Return CType(pnl.Controls(1), ComboBox)
    End Function

    Private Function GetFMSidePanel(ByVal pnlMain As Panel, ByVal bLocal As Boolean) As Panel
        ' The side panels are children 0 and 2 of the main panel, in an order that depends on the
        ' layout the tab was built with. The local side is the one whose combo is a drop-down list.
        Dim pnl As Panel = CType(pnlMain.Controls(0), Panel)
        ' The first side panel is returned when its combo style matches the requested side. For
        ' example, with bLocal False and a DropDownList combo at index 0, the test is False =
        ' False, so panel 0 is treated as remote and is returned.
        If (CType(pnl.Controls(1), ComboBox).DropDownStyle = ComboBoxStyle.DropDownList) = bLocal Then Return pnl
        Return CType(pnlMain.Controls(2), Panel)
    End Function

#End Region

    ''' <summary>
    ''' Collects references to this instance's two list views, two path combos and four image lists
    ''' into one record for callers outside the class.
    ''' </summary>
    Public Function GetProfileFMControls() As modControlsDecl.udtFMControls
        Dim oProfileFMControls As modControlsDecl.udtFMControls

        oProfileFMControls.m_olstLocal = lstFMLocal
        oProfileFMControls.m_olstRemote = lstFMRemote
        oProfileFMControls.m_ocmbLocal = cmbLocal
        oProfileFMControls.m_ocmbRemote = cmbRemote
        oProfileFMControls.m_oimlLocalLarge = imlFMLocalLarge
        oProfileFMControls.m_oimlLocalSmall = imlFMLocalSmall
        oProfileFMControls.m_oimlRemoteLarge = imlFMRemoteLarge
        oProfileFMControls.m_oimlRemoteSmall = imlFMRemoteSmall

        Return oProfileFMControls
    End Function

#Region "ToolBar Operations"

#Region "If Clicked"
    ''' <summary>
    ''' Maps a toolbar command to the handler for the local or remote side, chosen by
    ''' bIsRemoteFocused. Commands that change the queue also refresh the start-transfer button
    ''' afterwards. Unmatched values do nothing.
    ''' </summary>
    Public Function FileManagerToolBarClick(ByVal iTbButton As Integer)
        Select Case iTbButton
            Case modControlsDecl.ftpControlsCommands.first
                ' Back, Forward and Up are ignored while any data transfer is running.
                If IsAnyDataTransferOn() Then Exit Function

                If bIsRemoteFocused Then
                    RemoteTB_Back()

                Else
                    LocalTB_Back()
                End If

            Case modControlsDecl.ftpControlsCommands.second
                If IsAnyDataTransferOn() Then Exit Function
                If bIsRemoteFocused Then
                    RemoteTB_Forward()
                Else
                    LocalTB_Forward()
                End If

            Case modControlsDecl.ftpControlsCommands.third
                If IsAnyDataTransferOn() Then Exit Function
                If bIsRemoteFocused Then
                    RemoteTB_Up()
                Else
                    LocalTB_Up()
                End If

            Case modControlsDecl.ftpControlsCommands.fifth
                LocalTB_UpLoad()

            Case modControlsDecl.ftpControlsCommands.sixth
                RemoteTB_DownLoad()

            Case modControlsDecl.ftpControlsCommands.seventh
                If bIsRemoteFocused Then
                    ' Delete acts only when the path combo does not hold focus, so a Delete
                    ' pressed while editing the path does not remove listed items. Pending actions
                    ' are cleared before the delete runs.
                    If cmbRemote.ContainsFocus = False Then
                        RemoteTB_CLearAction()
                        RemoteTB_Delete()
                    End If
                Else
                    If cmbLocal.ContainsFocus = False Then
                        LocalTB_CLearAction()
                        LocalTB_Delete()
                    End If
                End If

            Case modControlsDecl.ftpControlsCommands.ninth
                ' The mark and clear commands run only when the transfer thread is absent, Stopped
                ' or Unstarted. Any other state exits without changing the queue.
                If Not m_threadDataTransfer Is Nothing Then
                    If m_threadDataTransfer.ThreadState = Threading.ThreadState.Stopped Or _
                    m_threadDataTransfer.ThreadState = Threading.ThreadState.Unstarted Then
                    Else
                        Exit Function
                    End If
                End If
                LocalTB_Mark_UpLoad()
                ChangeButtonOFStartDataTransfer()
            Case modControlsDecl.ftpControlsCommands.tenth
                If Not m_threadDataTransfer Is Nothing Then
                    If m_threadDataTransfer.ThreadState = Threading.ThreadState.Stopped Or _
                    m_threadDataTransfer.ThreadState = Threading.ThreadState.Unstarted Then
                    Else
                        Exit Function
                    End If
                End If
                RemoteTB_Mark_DownLoad()
                ChangeButtonOFStartDataTransfer()
            Case modControlsDecl.ftpControlsCommands.eleventh
                If Not m_threadDataTransfer Is Nothing Then
                    If m_threadDataTransfer.ThreadState = Threading.ThreadState.Stopped Or _
                    m_threadDataTransfer.ThreadState = Threading.ThreadState.Unstarted Then
                    Else
                        Exit Function
                    End If
                End If
                If bIsRemoteFocused Then
                    ' bstDelete is raised only for the length of the remote mark-delete call and
                    ' lowered straight after it.
                    bstDelete = True
                    RemoteTB_Mark_Delete()
                    bstDelete = False
                Else
                    LocalTB_Mark_Delete()
                End If
                ChangeButtonOFStartDataTransfer()
            Case modControlsDecl.ftpControlsCommands.twelveth
                If Not m_threadDataTransfer Is Nothing Then
                    If m_threadDataTransfer.ThreadState = Threading.ThreadState.Stopped Or _
                    m_threadDataTransfer.ThreadState = Threading.ThreadState.Unstarted Then
                    Else
                        Exit Function
                    End If
                End If
                RemoteTB_CLearAction()
                LocalTB_CLearAction()
                ChangeButtonOFStartDataTransfer()
            Case modControlsDecl.ftpControlsCommands.sixteenth
                If bIsRemoteFocused Then
                    RemoteTB_Filter()
                Else
                    LocalTB_Filter()
                End If
            Case modControlsDecl.ftpControlsCommands.thirdteenth
                ExecuteQueue()
                ChangeButtonOFStartDataTransfer()
            Case modControlsDecl.ftpControlsCommands.ListingViewLarge
                If bIsRemoteFocused Then
                    RemoteTB_Views_Large()
                Else
                    LocalTB_Views_Large()
                End If
            Case modControlsDecl.ftpControlsCommands.ListingViewSmall
                If bIsRemoteFocused Then
                    RemoteTB_Views_Small()
                Else
                    LocalTB_Views_Small()
                End If
            Case modControlsDecl.ftpControlsCommands.ListingViewBullet
                If bIsRemoteFocused Then
                    RemoteTB_Views_List()
                Else
                    LocalTB_Views_List()
                End If
            Case modControlsDecl.ftpControlsCommands.ListingViewDetail
                If bIsRemoteFocused Then
                    RemoteTB_Views_Details()
                Else
                    LocalTB_Views_Details()
                End If
            Case modControlsDecl.ftpControlsCommands.fourtenth
                ' Refresh is ignored while the busy cursor is shown. A remote refresh re-runs the
                ' combo selection handler, with bRefreshRemoteListing set only during that call.
                If Cursor Is m_BusyCursor Then Exit Function
                If bIsRemoteFocused Then
                    bRefreshRemoteListing = True
                    cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs)
                    bRefreshRemoteListing = False
                Else
                    ' If the local combo text begins with a space, the original folder is restored
                    ' before the listing is rebuilt.
                    If cmbLocal.Text.StartsWith(" ") Then
                        SetBacktoOriginalFolder()
                    End If
                    cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs)
                End If
        End Select
    End Function
#End Region

#Region "Back and Forward Support"
    ''' <summary>
    ''' Steps the local pane back one folder. The path about to be left is captured first and passed
    ''' to the remote one-level-back check, but only when the local side has focus. The Back button
    ''' is then enabled only if entries remain on the back stack.
    ''' </summary>
    Private Sub LocalTB_Back()


        Try
            If Cursor Is m_BusyCursor Then Exit Sub
            Dim sstrPath As String = GetPathForList()


            If bIsRemoteFocused = False Then
                checkForRemoteOneLevelBack(sstrPath)
            End If

            ShowLocalBackFolder()
            If Not m_arLstLocalBack Is Nothing Then
                If m_arLstLocalBack.Count > 0 Then
                    EnableBack(True)
                Else
                    EnableBack(False)
                End If
            Else
                EnableBack(False)
            End If


        Catch objThreadAbortException As System.Threading.ThreadAbortException


        Catch VBExcp As Exception
            ' Unexpected errors are shown in the error-report dialog with the method name,
            ' message, stack trace and source. A ThreadAbortException is swallowed without a
            ' dialog.
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = Me.GetType.Name
                .SubroutineNameForBug = "LocalTB_Back"
                .ErrDescriptionForBug = VBExcp.Message()
                .Errn = -1
                .ErrStacktrace = VBExcp.StackTrace
                .Errp = VBExcp.Source
            End With

            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Steps the local pane forward one folder. Unlike Back, the path passed to the remote check is
    ''' the destination (the top of the forward stack), and it is Nothing when that stack is empty.
    ''' </summary>
    Private Sub LocalTB_Forward()
        Dim sstrPath As String
        Try

            If Cursor Is m_BusyCursor Then Exit Sub
            If Not m_arLstLocalForward Is Nothing Then
                If m_arLstLocalForward.Count > 0 Then
                    sstrPath = CStr(m_arLstLocalForward(m_arLstLocalForward.Count - 1))
                End If
            End If

            If bIsRemoteFocused = False Then
                checkForRemoteOneLevelForward(sstrPath)
            End If
            ShowLocalForwardFolder()

            If Not m_arLstLocalForward Is Nothing Then
                If m_arLstLocalForward.Count > 0 Then
                    EnableForward(True)
                Else
                    EnableForward(False)
                End If
            Else
                EnableForward(False)
            End If

        Catch objThreadAbortException As System.Threading.ThreadAbortException


        Catch VBExcp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = Me.GetType.Name
                .SubroutineNameForBug = "LocalTB_Forward"
                .ErrDescriptionForBug = VBExcp.Message()
                .Errn = -1
                .ErrStacktrace = VBExcp.StackTrace
                .Errp = VBExcp.Source
            End With

            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The back and forward lists act as stacks whose last element is the top. Each list is created
    ''' the first time a path is pushed.
    ''' </summary>
    Private Function AddToLocalBackList(ByVal sLocalPath As String)
        If m_arLstLocalBack Is Nothing Then
            m_arLstLocalBack = New ArrayList
        End If
        m_arLstLocalBack.Add(sLocalPath)
    End Function

    Private Function RemoveLastFromLocalBackList()
        ' Pops the top entry if one exists. A missing or empty list is left unchanged, and the
        ' function returns Nothing in all cases.
        If m_arLstLocalBack Is Nothing Then Return Nothing

        If m_arLstLocalBack.Count > 0 Then

            m_arLstLocalBack.RemoveAt(m_arLstLocalBack.Count - 1)
        End If
    End Function

    Private Function AddToLocalForwardList(ByVal sLocalPath As String)
        If m_arLstLocalForward Is Nothing Then
            m_arLstLocalForward = New ArrayList
        End If
        m_arLstLocalForward.Add(sLocalPath)
    End Function

    Private Sub RemoveLastFromLocalForwardList()
        If m_arLstLocalForward Is Nothing Then Exit Sub

        If m_arLstLocalForward.Count > 0 Then

            m_arLstLocalForward.RemoveAt(m_arLstLocalForward.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Pushes the current path onto the forward stack, pops the back stack and selects the popped
    ''' path. Example: back = [C:\, C:\Data] while showing C:\Data\Logs gives forward =
    ''' [C:\Data\Logs], back = [C:\], and C:\Data selected. An empty or missing back stack only
    ''' disables Forward.
    ''' </summary>
    Private Sub ShowLocalBackFolder()
        If Not m_arLstLocalBack Is Nothing Then
            If m_arLstLocalBack.Count > 0 Then
                AddToLocalForwardList(GetPathForList())
                EnableForward(True)
            Else
                EnableForward(False)
                Exit Sub
            End If
        Else
            EnableForward(False)
            Exit Sub
        End If

        Dim sstrPath As String
        Dim istrPathIndex As Integer = -1

        sstrPath = CStr(m_arLstLocalBack(m_arLstLocalBack.Count - 1))

        ' FindString returns the first item that starts with the path, ignoring case, or -1 when
        ' none does.
        istrPathIndex = cmbLocal.FindString(sstrPath)

        ' A path not in the combo is added by initializeLocalCombo, and the index that call leaves
        ' selected is used.
        If istrPathIndex < 0 Then
            initializeLocalCombo(sstrPath)
            istrPathIndex = cmbLocal.SelectedIndex
        End If

        ' The stack is popped before the selection changes, so both stacks are already updated
        ' when the new folder is selected.
        RemoveLastFromLocalBackList()
        cmbLocal.SelectedIndex = istrPathIndex


    End Sub

#Region "ShowLocalForwardFolder"
    ''' <summary>
    ''' Mirrors ShowLocalBackFolder. It pushes the current path onto the back stack, then pops and
    ''' selects the top of the forward stack.
    ''' </summary>
    Private Sub ShowLocalForwardFolder()
        If Not m_arLstLocalForward Is Nothing Then
            If m_arLstLocalForward.Count > 0 Then
                AddToLocalBackList(GetPathForList())
                EnableBack(True)
            Else
                EnableBack(False)
                Exit Sub
            End If
        Else
            EnableBack(False)
            Exit Sub
        End If

        Dim sstrPath As String
        Dim istrPathIndex As Integer = -1

        sstrPath = CStr(m_arLstLocalForward(m_arLstLocalForward.Count - 1))
        istrPathIndex = cmbLocal.FindString(sstrPath)

        If istrPathIndex < 0 Then
            initializeLocalCombo(sstrPath)
            istrPathIndex = cmbLocal.SelectedIndex
        End If

        RemoveLastFromLocalForwardList()
        cmbLocal.SelectedIndex = istrPathIndex

    End Sub
#End Region
#End Region

#Region "Up Support"

#Region "LocalTB_Up"
    ''' <summary>
    ''' Moves the local pane one level up by selecting the combo item just before the current one.
    ''' The previous path goes onto the back stack, and the forward history is discarded because
    ''' this is a new navigation.
    ''' </summary>
    Private Sub LocalTB_Up()

        Try

            If Cursor Is m_BusyCursor Then Exit Sub

            ' With no selection, the current path is written into the combo and SetSelectedIndex
            ' is asked for its index. Only an index above 0 is applied, since index 0 would be
            ' refused by the next check anyway.
            If cmbLocal.SelectedIndex < 0 Then
                cmbLocal.Text = GetPathForList()
                Dim iIndexToSet As Integer
                iIndexToSet = SetSelectedIndex()
                If iIndexToSet > 0 Then
                    cmbLocal.SelectedIndex = iIndexToSet
                End If
            End If

            ' At index 0 or with no selection there is no higher level, so nothing changes.
            If cmbLocal.SelectedIndex - 1 < 0 Then
                Exit Sub
            End If

            lstFMLocal.Items.Clear()

            If Not m_arLstLocalForward Is Nothing Then
                If m_arLstLocalForward.Count > 0 Then
                    m_arLstLocalForward.Clear()
                    EnableForward(False)
                End If
            End If

            AddToLocalBackList(GetPathForList())
            EnableBack(True)

            Dim strTemp As String = GetPathForList()

            ' For example, index 3 becomes 2. The remote one-level-up check then gets the path
            ' that was left, and only when the local side has focus.
            cmbLocal.SelectedIndex = cmbLocal.SelectedIndex - 1

            If bIsRemoteFocused = False Then
                checkForRemoteOneLevelUp(strTemp)
            End If

        Catch objThreadAbortException As System.Threading.ThreadAbortException


        Catch VBExcp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = Me.GetType.Name
                .SubroutineNameForBug = "LocalTB_Up"
                .ErrDescriptionForBug = VBExcp.Message()
                .Errn = -1
                .ErrStacktrace = VBExcp.StackTrace
                .Errp = VBExcp.Source
            End With

            frmSendError.ShowDialog()
        End Try
    End Sub

#End Region

#End Region

#End Region


End Class
End Namespace
