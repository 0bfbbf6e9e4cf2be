' Lets the user build an ignore list of files and file extensions, picked from three sources: a
' local folder tree read from disk, a remote folder tree fetched over FTP on a worker thread, and
' an extension list from modIconFromReg. OnLoad fills the two ignore list views from
' m_oIgnoreList, shows the local tree, then builds the wait panel. The tlbIgnoreType buttons
' switch oOperIgnore between REMOTE, LOCAL and EXTENSION, and the add, drag, properties and
' drop-down handlers read it to decide which tree or list they act on. Remote folders load lazily:
' each gets a placeholder child, and expanding one starts GetDirectoryListing on thdListing, which
' hands each new node back to the UI thread through Invoke. Adds and removes change the list view
' row and the m_oIgnoreList record together, so the two stay in step.
#Region " imports "
Imports AutoFTPManager.modIgnoreConnection
Imports AutoFTPManager.modIconFromReg
Imports AutoFTPManager.modFTPDecl
Imports AutoFTPManager.modLocalPropertyPage
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports System.Threading
#End Region

Namespace AutoFTPManager
''' <summary>
''' The form holds one FTP engine, reused across listings, and one thdListing slot, so only one
''' listing thread is tracked at a time. The trees and lstExtension are only sources to pick from;
''' the kept result is m_oIgnoreList, shown in lstFileIgnore and lstExtIgnore.
''' </summary>
Public Class frmIgnore
    Inherits System.Windows.Forms.Form

#Region " Enums & Delegates "
    ''' <summary>
    ''' The source pane that is showing. FillRemoteTree, FillLocalTree and FillExtensionList each
    ''' set it, and the handlers read it to choose which tree, list or selection field a command
    ''' uses.
    ''' </summary>
    Private Enum OperIgnore As Integer
        REMOTE
        LOCAL
        EXTENSION
    End Enum

    ''' <summary>
    ''' Same signature as AddNode, so the worker thread can pass AddNode to Control.Invoke. The
    ''' Object array built in GetDirectoryListing must list its values in this parameter order, or
    ''' Invoke fails at run time.
    ''' </summary>
    Private Delegate Function AddNodedelegate(ByVal oTreeNode As System.Windows.Forms.TreeNode, ByVal sItemName As String, _
                                            ByVal bIsFolder As Boolean, ByVal sAttribString As String, _
                                            ByVal sDate As String, ByVal sTime As String, ByVal lFileSize As Long) As Object
    ''' <summary>
    ''' Lets the worker thread run llblHide on the UI thread through Invoke.
    ''' </summary>
    Private Delegate Function llblHidedelegate() As Object
    ''' <summary>
    ''' One-string signature. Besides llblSetText it also wraps ShowListingError and
    ''' ShowConnectError, which take one message string too.
    ''' </summary>
    Private Delegate Function llblSetTextDelegate(ByVal sText As String) As Object
#End Region

#Region " Member Variables "
    ''' <summary>
    ''' Connection and folder settings given to the constructor. ConnectToServer uses them for the
    ''' FTP login, and the fill routines use their m_sRemoteFolder and m_sLocalFolder as the tree
    ''' roots.
    ''' </summary>
    Private oIConnectionParams As udtIgnoreConnectionParams
    ''' <summary>
    ''' Kept for the life of the form. GetDirectoryListing connects only when IsConnected is False,
    ''' so later folder expansions reuse the same session.
    ''' </summary>
    Private WithEvents oFTP As New CSocksFTPEngine
    ''' <summary>
    ''' Result of the most recent remote listing. The worker thread replaces it and then walks it by
    ''' 1-based index.
    ''' </summary>
    Private oFTPListing As New cFTPDirList
    ''' <summary>
    ''' The running remote listing, if any. trvList_BeforeExpand refuses to start a second one while
    ''' IsAlive is True, and FillRemoteTree and the close buttons abort it and wait before going on.
    ''' </summary>
    Private thdListing As Thread
    Private oOperIgnore As OperIgnore
    ''' <summary>
    ''' Parent node that the current listing adds children under. It is set on the UI thread before
    ''' the thread starts and is not changed while a listing runs, because no new listing can start
    ''' until the old one ends.
    ''' </summary>
    Private oAddToTreeNode As New TreeNode
    ''' <summary>
    ''' True after FillRemoteTree, False after FillLocalTree; FillExtensionList leaves it alone.
    ''' trvList_BeforeExpand lazy-loads only when it is True, and TraverseTree uses it to choose the
    ''' "Remote" or "Local" label for new rows.
    ''' </summary>
    Private bIsRemoteList As Boolean
    ''' <summary>
    ''' Node last pressed in trvList, set by trvList_MouseDown. FillRemoteTree resets it to Nothing
    ''' when it rebuilds the tree, and mnuAddSel then exits early until a node is pressed again.
    ''' </summary>
    Private oSelTreeNode As TreeNode
    ''' <summary>
    ''' Node last pressed in trvLocalList. It is reset to Nothing on a rebuild, like oSelTreeNode.
    ''' </summary>
    Private oSelLocalTreeNode As TreeNode
    ''' <summary>
    ''' Extension row chosen by mouse or drag in lstExtension. mnuExtAddSel adds this item, not the
    ''' list's SelectedItems.
    ''' </summary>
    Private oSelExtItem As ListViewItem
    ''' <summary>
    ''' MouseDown arguments of whichever tree was pressed last. Both trees' MouseUp handlers read
    ''' the button and position from here, and it stays Nothing until the first MouseDown.
    ''' </summary>
    Private oTrvListMouseArgs As Windows.Forms.MouseEventArgs
    ''' <summary>
    ''' Set when a file node drag starts from either tree. lstFileIgnore accepts a drop only while
    ''' it is True, and the drop handlers clear it.
    ''' </summary>
    Private bIsFromTree As Boolean
    ''' <summary>
    ''' Set when a drag starts from lstExtension. lstExtIgnore accepts a drop only while it is True.
    ''' </summary>
    Private bIsFromLvExt As Boolean
    ''' <summary>
    ''' The record store this form edits in place. It is Public, so code outside the form can set or
    ''' read it, and FillIgnoreLists shows whatever it holds when the form loads.
    ''' </summary>
    Public m_oIgnoreList As New cIgnoreList
    ''' <summary>
    ''' Text of the placeholder child that AddNode puts under each remote folder, so the folder
    ''' shows an expand sign before it is listed. trvList_BeforeExpand treats a first child with
    ''' this text as "not yet listed".
    ''' </summary>
    Private Const m_sDummyString As String = "Dummy1234"
    ''' <summary>
    ''' True while lstFileIgnore has focus. mnuSelectAll uses it to pick which ignore list to
    ''' select.
    ''' </summary>
    Private m_bIsIgnoreSelected As Boolean
    ''' <summary>
    ''' The label, Stop button and progress bar below are made in code. OnLoad places them inside
    ''' llblWait, and llblWait_Resize lays them out.
    ''' </summary>
    Private WithEvents lblWaitText1 As New Label
    Private WithEvents btnWaitCancel As New Button
    Private WithEvents oCustProgBar As New cCustProgBar
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Only stores the parameters. Filling the lists and trees waits until OnLoad, when the form is
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal oConnectionParams As modIgnoreConnection.udtIgnoreConnectionParams)
        MyBase.New()
        InitializeComponent()
        oIConnectionParams = oConnectionParams
    End Sub
#End Region

#Region " Event Handlers"

    ''' <summary>
    ''' Stops any running listing before the form closes, so the worker does not call Invoke on a
    ''' closed form.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If Not thdListing Is Nothing Then
                If thdListing.IsAlive Then
                    thdListing.Abort()
                    ' The worker's catch blocks call Invoke, which blocks until the UI thread
                    ' handles the call. DoEvents pumps those calls here; without it, this loop and
                    ' the worker would each wait on the other forever.
                    While thdListing.IsAlive
                        Application.DoEvents()
                        Thread.Sleep(50)
                    End While
                End If
            End If
            Me.Close()
        Catch objException As Exception
            ' Most routines in this form report unexpected errors the same way: a frmSendError
            ' dialog filled with the form name, the routine name, the message, stack trace and
            ' source, with Errn fixed at -1.
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as cmdOK_Click: abort the listing, wait while pumping messages, then close.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            If Not thdListing Is Nothing Then
                If thdListing.IsAlive Then
                    thdListing.Abort()
                    While thdListing.IsAlive
                        Application.DoEvents()
                        Thread.Sleep(50)
                    End While
                End If
            End If
            Me.Close()
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The form is shown and painted first, because FillLocalTree reads the
    ''' whole local folder on this thread and could keep the window blank for a while. The wait
    ''' panel controls are added last and stay hidden until a remote listing begins.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            SetHelpString(Me, "IgnoreList.htm")
            ' Button 1 is the local-tree button in tlbIgnoreType_ButtonClick, which matches the
            ' local tree that loads next.
            tlbIgnoreType.Buttons(1).Pushed = True
            Me.Show()
            Application.DoEvents()
            'Fill All Lists
            FillIgnoreLists()
            oOperIgnore = OperIgnore.LOCAL
            FillLocalTree(True)
            'Change the llblWait 
            lblWaitText1.Text = "Retrieving remote listing..... Please wait or click the 'Stop' button to stop."
            btnWaitCancel.Text = "&Stop"
            llblWait.Controls.Add(lblWaitText1)
            llblWait.Controls.Add(oCustProgBar)
            llblWait.Controls.Add(btnWaitCancel)
            lblWaitText1.Height = 40
            btnWaitCancel.Size = New Size(75, 23)
            btnWaitCancel.BackColor = Control.DefaultBackColor
            btnWaitCancel.ForeColor = Control.DefaultForeColor
            oCustProgBar.Height = 10
            oCustProgBar.AutoProgress = True
            ' The Stop button ends a listing the same way as clicking the panel itself:
            ' llblWait_Click aborts thdListing.
            AddHandler btnWaitCancel.Click, AddressOf Me.llblWait_Click
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Only trvList lazy-loads, and only when the remote pane is active. The local tree is read in
    ''' full up front, so expanding its nodes needs no work here.
    ''' </summary>
    Private Sub trvList_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvList.BeforeExpand
        Try
            Me.trvList.Cursor = Cursors.AppStarting
            If bIsRemoteList Then
                'Remove dummy node if present
                If e.Node.FirstNode.Text = m_sDummyString Then
                    ' One listing runs at a time, because it shares oAddToTreeNode and oFTPListing.
                    If Not thdListing Is Nothing AndAlso thdListing.IsAlive Then
                        ' Cancelling leaves the placeholder in place, so the user can expand the
                        ' folder again once the running listing ends.
                        e.Cancel = True
                        Exit Sub
                    End If
                    oCustProgBar.AutoProgress = True
                    oCustProgBar.AutoStart()
                    Me.llblWait.Show()
                    e.Node.FirstNode.Remove()
                    ' Must be set before Start, because GetDirectoryListing adds its nodes under
                    ' oAddToTreeNode.
                    oAddToTreeNode = e.Node
                    ' PathSeparator is "/" for this tree, so FullPath is a remote path. For a root
                    ' "/pub" and folder "incoming" the thread lists "/pub/incoming".
                    thdListing = cNewThread.CreateThread(AddressOf GetDirectoryListing, e.Node.FullPath)
                    thdListing.Name = "Ignore list thread"
                    thdListing.Start()
                Else
                    ' A folder that was listed already needs no fetch, so the cursor is reset
                    ' here. After a fetch, the worker resets it through SetListCursorArrow.
                    Me.trvList.Cursor = Cursors.Arrow
                    Exit Sub
                End If
            End If
        Catch objException As Exception
            Me.trvList.Cursor = Cursors.Arrow
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_BeforeExpand"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Buttons 0 to 2 pick the pane (remote, local, extension) and act as a radio group: all three
    ''' are released and the clicked one is pushed again. Button 3 refreshes the current pane and
    ''' leaves the pushed state alone.
    ''' </summary>
    Private Sub tlbIgnoreType_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbIgnoreType.ButtonClick
        Try
            If Me.tlbIgnoreType.Buttons.IndexOf(e.Button) <> 3 Then
                Me.tlbIgnoreType.Buttons.Item(0).Pushed = False
                Me.tlbIgnoreType.Buttons.Item(1).Pushed = False
                Me.tlbIgnoreType.Buttons.Item(2).Pushed = False
            End If
            Select Case Me.tlbIgnoreType.Buttons.IndexOf(e.Button)
                Case 0
                    ' Passing False shows a pane that is already filled without reading it again.
                    ' Only the refresh button passes True.
                    FillRemoteTree(False)
                    e.Button.Pushed = True
                Case 1
                    FillLocalTree(False)
                    e.Button.Pushed = True
                Case 2
                    FillExtensionList(False)
                    e.Button.Pushed = True
                Case 3
                    ' Refresh follows oOperIgnore, so it rebuilds whichever pane was chosen last.
                    Select Case oOperIgnore
                        Case OperIgnore.REMOTE
                            FillRemoteTree(True)
                        Case OperIgnore.LOCAL
                            FillLocalTree(True)
                        Case OperIgnore.EXTENSION
                            FillExtensionList(True)
                    End Select
            End Select
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "tlbIgnoreType_ButtonClick"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub llblWait_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llblWait.Click
        Try
            ' Abort raises ThreadAbortException in the worker. Its handler resets the tree cursor
            ' and hides the panel, so nothing more is done here.
            If Not thdListing Is Nothing Then thdListing.Abort()
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "llblWait_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the one node last pressed in the active tree. It is also the drop action for
    ''' lstFileIgnore, so drags and the menu item follow the same rules.
    ''' </summary>
    Private Sub mnuAddSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddSel.Click
        Try
            Dim udtIgnoreRec As udtIgnoreRec
            Dim lvItem As New ListViewItem
            ' Each mode has its own selection field, and it is Nothing after a rebuild until a
            ' node is pressed, so the add stops quietly.
            If oOperIgnore = OperIgnore.LOCAL And oSelLocalTreeNode Is Nothing Then Exit Sub
            If oOperIgnore = OperIgnore.REMOTE And oSelTreeNode Is Nothing Then Exit Sub
            If oOperIgnore = OperIgnore.LOCAL Then
                ' Image index 3 is what BrowseDirs gives folders and 10 is the local root from
                ' FillLocalTree. Only file nodes (index 5) get past this test.
                If oSelLocalTreeNode.ImageIndex = 3 Or oSelLocalTreeNode.ImageIndex = 10 Then
                    MsgBox("You can add only files to the ignore list", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "Ignore List")
                    Exit Sub
                End If
                ' The code treats a result above -1 from IsExisting as a match. File records are
                ' keyed by full path, so two files with the same name in different folders can
                ' both be added.
                If m_oIgnoreList.IsExisting(oSelLocalTreeNode.FullPath, IgnoreType.FILE) > -1 Then
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_ITEM_ALREADY_EXISTS, oSelLocalTreeNode.FullPath, Me)
                    Exit Sub
                End If
                ' Items.Add returns the new row, so the location and path columns are added to
                ' that row. lstFileIgnore's columns are name, "Local"/"Remote", full path.
                lvItem = Me.lstFileIgnore.Items.Add(oSelLocalTreeNode.Text)
                lvItem.ImageIndex = 5
                lvItem.SubItems.Add("Local")
                lvItem.SubItems.Add(oSelLocalTreeNode.FullPath)
                udtIgnoreRec.m_bIsLocal = True
                udtIgnoreRec.m_iType = IgnoreType.FILE
                udtIgnoreRec.m_sName = oSelLocalTreeNode.Text
                udtIgnoreRec.m_sPathOrDesc = oSelLocalTreeNode.FullPath
            ElseIf oOperIgnore = OperIgnore.REMOTE Then
                ' 3 is a folder and 11 is the remote root set in FillRemoteTree and
                ' FillTreeWithCache. These and 12 are refused.
                If oSelTreeNode.ImageIndex = 3 Or oSelTreeNode.ImageIndex = 11 Or oSelTreeNode.ImageIndex = 12 Then
                    MsgBox("You can add only files to the ignore list", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "Ignore List")
                    Exit Sub
                End If
                If m_oIgnoreList.IsExisting(oSelTreeNode.FullPath, IgnoreType.FILE) > -1 Then
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_ITEM_ALREADY_EXISTS, oSelTreeNode.FullPath, Me)
                    Exit Sub
                End If
                lvItem = Me.lstFileIgnore.Items.Add(oSelTreeNode.Text)
                lvItem.ImageIndex = 5
                lvItem.SubItems.Add("Remote")
                lvItem.SubItems.Add(oSelTreeNode.FullPath)
                udtIgnoreRec.m_bIsLocal = False
                udtIgnoreRec.m_iType = IgnoreType.FILE
                udtIgnoreRec.m_sName = oSelTreeNode.Text
                udtIgnoreRec.m_sPathOrDesc = oSelTreeNode.FullPath
            End If
            ' The record goes into m_oIgnoreList only after the row is added. mnuDelFileSel and
            ' mnuDelFileAll later find it again by the path column.
            m_oIgnoreList.Add(udtIgnoreRec)
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuAddSel_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Adds every checked file in the active tree, starting below its root node. Any mode other
    ''' than REMOTE walks the local tree. An empty tree makes Nodes.Item(0) throw, which goes to the
    ''' error report.
    ''' </summary>
    Private Sub mnuAddAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddSelAll.Click
        Try
            If oOperIgnore = OperIgnore.REMOTE Then
                TraverseTree(Me.trvList.Nodes.Item(0))
            Else
                TraverseTree(Me.trvLocalList.Nodes.Item(0))
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuAddAll_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvList.MouseUp
        Try
            ' The button and position come from the arguments saved at MouseDown, not from this
            ' event's e.
            If oTrvListMouseArgs.Button = Windows.Forms.MouseButtons.Right Then
                cmnIgnoreMain.MenuItems.Clear()
                cmnIgnoreMain.MenuItems.Add(mnuAddSel)
                cmnIgnoreMain.MenuItems.Add(mnuAddSelAll)
                ' Properties is left off for the root node, which is compared by reference. An
                ' empty Then branch with the item added under Else has the same effect as Is Not.
                If trvList.Nodes.Item(0) Is oSelTreeNode Then
                Else : cmnIgnoreMain.MenuItems.Add(mnuPropsProps)
                End If
                cmnIgnoreMain.Show(Me.trvList, New System.Drawing.Point(oTrvListMouseArgs.X, oTrvListMouseArgs.Y))
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_MouseUp"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Selecting the node under the cursor here is what makes mnuAddSel and drag act on the clicked
    ''' node.
    ''' </summary>
    Private Sub trvList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvList.MouseDown
        Try
            If Not Me.trvList.GetNodeAt(e.X, e.Y) Is Nothing Then
                oSelTreeNode = Me.trvList.GetNodeAt(e.X, e.Y)
                Me.trvList.SelectedNode = oSelTreeNode
            End If
            ' The arguments are saved even when no node was hit, so a right click on empty space
            ' still opens the menu, acting on the node pressed before.
            oTrvListMouseArgs = e
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_MouseDown"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The test uses the node being checked (a check box click may come before MouseDown selects
    ''' it). Nodes without a checkbox can never be checked.
    ''' </summary>
    Private Sub trvList_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvList.BeforeCheck
        Try
            If Not TreeViewExtend.TreeViewExtender.HasCheckBox(e.Node) Then
                e.Cancel = True
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_BeforeCheck"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Both buttons select the row under the cursor into oSelExtItem. A click on empty space keeps
    ''' the earlier choice, so the menu's "add selected" still acts on it.
    ''' </summary>
    Private Sub lstExtension_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstExtension.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                cmnIgnoreMain.MenuItems.Clear()
                If Not Me.lstExtension.GetItemAt(e.X, e.Y) Is Nothing Then
                    Me.oSelExtItem = Me.lstExtension.GetItemAt(e.X, e.Y)
                    oSelExtItem.Selected = True
                End If
                ' The menu is rebuilt on each right click because every list and tree shares
                ' cmnIgnoreMain.
                cmnIgnoreMain.MenuItems.Add(mnuExtAddSel)
                cmnIgnoreMain.MenuItems.Add(mnuExtAddSelAll)
                cmnIgnoreMain.Show(Me.lstExtension, New System.Drawing.Point(e.X, e.Y))
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                If Not Me.lstExtension.GetItemAt(e.X, e.Y) Is Nothing Then
                    Me.oSelExtItem = Me.lstExtension.GetItemAt(e.X, e.Y)
                    oSelExtItem.Selected = True
                End If
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtension_MouseUp"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Adds oSelExtItem. It is also the drop action for lstExtIgnore.
    ''' </summary>
    Private Sub mnuExtAddSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExtAddSel.Click
        Try
            Dim udtIgnoreRec As udtIgnoreRec
            Dim lvItem As New ListViewItem
            If oSelExtItem Is Nothing Then Exit Sub
            ' Extensions are keyed by their text, for example ".txt", so each extension can be in
            ' the list only once.
            If m_oIgnoreList.IsExisting(oSelExtItem.Text, IgnoreType.EXTENSION) > -1 Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_ITEM_ALREADY_EXISTS, oSelExtItem.Text, Me)
                Exit Sub
            End If
            lvItem = Me.lstExtIgnore.Items.Add(oSelExtItem.Text)
            lvItem.ImageIndex = 8
            ' Column 1 of lstExtension holds the description from modFnGetSupportedExtentions. It
            ' becomes both the second column of the ignore row and the record's m_sPathOrDesc.
            lvItem.SubItems.Add(oSelExtItem.SubItems.Item(1).Text)
            ' Extension records always carry m_bIsLocal = True. Only file records tell local and
            ' remote apart.
            udtIgnoreRec.m_bIsLocal = True
            udtIgnoreRec.m_iType = IgnoreType.EXTENSION
            udtIgnoreRec.m_sName = oSelExtItem.Text
            udtIgnoreRec.m_sPathOrDesc = oSelExtItem.SubItems.Item(1).Text
            m_oIgnoreList.Add(udtIgnoreRec)
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuExtAddSel_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Adds each checked extension that is not yet in m_oIgnoreList. Because each Add happens
    ''' inside the loop, a repeated extension text further down the list is found by IsExisting and
    ''' skipped.
    ''' </summary>
    Private Sub mnuExtAddSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExtAddSelAll.Click
        Try
            Dim intCount As Integer
            Dim udtIgnoreRec As udtIgnoreRec
            Dim lvItem As New ListViewItem
            If Me.lstExtension.Items.Count > 0 Then
                For intCount = 0 To Me.lstExtension.Items.Count - 1
                    ' VB's And evaluates both sides, so IsExisting runs for every row, checked or
                    ' not.
                    If Me.lstExtension.Items.Item(intCount).Checked And m_oIgnoreList.IsExisting(Me.lstExtension.Items.Item(intCount).Text, IgnoreType.EXTENSION) < 0 Then
                        udtIgnoreRec.m_bIsLocal = True
                        udtIgnoreRec.m_iType = IgnoreType.EXTENSION
                        udtIgnoreRec.m_sName = Me.lstExtension.Items.Item(intCount).Text
                        udtIgnoreRec.m_sPathOrDesc = Me.lstExtension.Items.Item(intCount).SubItems.Item(1).Text
                        lvItem = Me.lstExtIgnore.Items.Add(Me.lstExtension.Items.Item(intCount).Text)
                        lvItem.ImageIndex = 8
                        lvItem.SubItems.Add(Me.lstExtension.Items.Item(intCount).SubItems.Item(1).Text)
                        m_oIgnoreList.Add(udtIgnoreRec)
                    End If
                Next
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuExtAddSelAll_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Both buttons are released on every click, so they act as plain push buttons. Button 0 adds
    ''' all checked items from the active source; button 1 removes the checked rows from both ignore
    ''' lists.
    ''' </summary>
    Private Sub tlbOperation_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbOperation.ButtonClick
        Try
            Me.tlbOperation.Buttons.Item(0).Pushed = False
            Me.tlbOperation.Buttons.Item(1).Pushed = False
            Select Case Me.tlbOperation.Buttons.IndexOf(e.Button)
                Case 0
                    If oOperIgnore = OperIgnore.EXTENSION Then
                        mnuExtAddSelAll_Click(Me.mnuExtAddSelAll, New System.EventArgs)
                    ElseIf oOperIgnore = OperIgnore.LOCAL Or oOperIgnore = OperIgnore.REMOTE Then
                        mnuAddAll_Click(Me.mnuAddSelAll, New System.EventArgs)
                    End If
                Case 1
                    mnuDelFileExtAll_Click(Me.mnuDelFileExtAll, New System.EventArgs)
            End Select
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "tlbOperation_ButtonClick"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Refills cmnIgnoreMain for the button that was pressed. The choice rests on the captions
    ''' being exactly "Add" and "Remove".
    ''' </summary>
    Private Sub tlbOperation_ButtonDropDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbOperation.ButtonDropDown
        Try
            If e.Button.Text = "Add" Then
                ' For Add, the items depend on the active mode: the extension commands in
                ' EXTENSION mode, and the tree commands for REMOTE and LOCAL.
                If oOperIgnore = oOperIgnore.EXTENSION Then
                    cmnIgnoreMain.MenuItems.Clear()
                    cmnIgnoreMain.MenuItems.Add(mnuExtAddSel)
                    cmnIgnoreMain.MenuItems.Add(mnuExtAddSelAll)
                    If oSelExtItem Is Nothing Then
                    End If
                End If
                If oOperIgnore = OperIgnore.REMOTE Or oOperIgnore = OperIgnore.LOCAL Then
                    cmnIgnoreMain.MenuItems.Clear()
                    cmnIgnoreMain.MenuItems.Add(mnuAddSel)
                    cmnIgnoreMain.MenuItems.Add(mnuAddSelAll)
                    If oSelTreeNode Is Nothing Then
                    End If
                End If
            ElseIf e.Button.Text = "Remove" Then
                ' Remove always offers all five commands. Each one works on selected or checked
                ' rows and does nothing when there are none.
                cmnIgnoreMain.MenuItems.Clear()
                cmnIgnoreMain.MenuItems.Add(mnuDelFileSel)
                cmnIgnoreMain.MenuItems.Add(mnuDelFileAll)
                cmnIgnoreMain.MenuItems.Add(mnuDelExtSel)
                cmnIgnoreMain.MenuItems.Add(mnuDelExtAll)
                cmnIgnoreMain.MenuItems.Add(mnuDelFileExtAll)
                If Me.lstFileIgnore.SelectedItems.Count = 0 Then
                End If
                If Me.lstExtIgnore.SelectedItems.Count = 0 Then
                End If
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "tlbOperation_ButtonDropDown"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected rows and the matching records. Records are found by extension text, the
    ''' same key used when they were added.
    ''' </summary>
    Private Sub mnuDelExtSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelExtSel.Click
        Try
            Dim lvItem As ListViewItem
            If Me.lstExtIgnore.SelectedItems.Count > 0 Then
                For Each lvItem In Me.lstExtIgnore.SelectedItems
                    m_oIgnoreList.Remove(lvItem.Text, IgnoreType.EXTENSION)
                    lvItem.Remove()
                Next
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelExtSel_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes. The first pass finds the checked rows, removes their records and saves
    ''' their indexes in ascending order. The second pass removes the rows, because removing rows
    ''' during the first loop would shift later indexes while the loop is still counting.
    ''' </summary>
    Private Sub mnuDelExtAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelExtAll.Click
        Try
            Dim intCount As Integer
            Dim intUBound As Integer
            Dim arrintIndexes() As Integer
            For intCount = 0 To Me.lstExtIgnore.Items.Count - 1
                If Me.lstExtIgnore.Items.Item(intCount).Checked Then
                    ' Each checked row grows the array by one element. It starts from Nothing at
                    ' one element, and (0 To Length) adds one more each time after that, so the
                    ' new index always goes in slot UBound.
                    If arrintIndexes Is Nothing Then
                        ReDim arrintIndexes(0)
                    ElseIf arrintIndexes.Length = 1 Then
                        ReDim Preserve arrintIndexes(0 To 1)
                    Else
                        ReDim Preserve arrintIndexes(0 To arrintIndexes.Length)
                    End If
                    m_oIgnoreList.Remove(Me.lstExtIgnore.Items.Item(intCount).Text, IgnoreType.EXTENSION)
                    arrintIndexes(UBound(arrintIndexes)) = intCount
                End If
            Next
            If Not arrintIndexes Is Nothing Then
                ' intUBound counts the rows removed so far, and each removal moves the later rows
                ' up by one. With checked rows 1, 3 and 4: remove 1, then 3-1=2, then 4-2=2, which
                ' are the old rows 3 and 4.
                intUBound = 0
                For intCount = LBound(arrintIndexes) To UBound(arrintIndexes)
                    Me.lstExtIgnore.Items.Item(arrintIndexes(intCount) - intUBound).Remove()
                    intUBound += 1
                Next
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelExtAll_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' File records are keyed by full path, so the path is read from column 2 of each row rather
    ''' than from its name.
    ''' </summary>
    Private Sub mnuDelFileSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelFileSel.Click
        Try
            Dim lvItem As ListViewItem
            If Me.lstFileIgnore.SelectedItems.Count > 0 Then
                For Each lvItem In Me.lstFileIgnore.SelectedItems
                    m_oIgnoreList.Remove(lvItem.SubItems.Item(2).Text, IgnoreType.FILE)
                    lvItem.Remove()
                Next
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelFileSel_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same two-pass removal as mnuDelExtAll_Click. Here the records are found by the full path in
    ''' column 2.
    ''' </summary>
    Private Sub mnuDelFileAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelFileAll.Click
        Try
            Dim intCount As Integer
            Dim intUBound As Integer
            Dim arrintIndexes() As Integer
            For intCount = 0 To Me.lstFileIgnore.Items.Count - 1
                If Me.lstFileIgnore.Items.Item(intCount).Checked Then
                    If arrintIndexes Is Nothing Then
                        ReDim arrintIndexes(0)
                    ElseIf arrintIndexes.Length = 1 Then
                        ReDim Preserve arrintIndexes(0 To 1)
                    Else
                        ReDim Preserve arrintIndexes(0 To arrintIndexes.Length)
                    End If
                    m_oIgnoreList.Remove(Me.lstFileIgnore.Items.Item(intCount).SubItems.Item(2).Text, IgnoreType.FILE)
                    arrintIndexes(UBound(arrintIndexes)) = intCount
                End If
            Next
            If Not arrintIndexes Is Nothing Then
                intUBound = 0
                For intCount = LBound(arrintIndexes) To UBound(arrintIndexes)
                    Me.lstFileIgnore.Items.Item(arrintIndexes(intCount) - intUBound).Remove()
                    intUBound += 1
                Next
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelFileAll_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuDelFileExtAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelFileExtAll.Click
        Try
            ' The two lists are separate, so the order of the two calls does not change the
            ' result.
            mnuDelFileAll_Click(mnuDelFileAll, New EventArgs)
            mnuDelExtAll_Click(mnuDelExtAll, New EventArgs)
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelFileExtAll_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' "Remove selected" is offered only when the cursor is over a row. "Remove checked" is always
    ''' offered.
    ''' </summary>
    Private Sub lstExtIgnore_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstExtIgnore.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                cmnIgnoreMain.MenuItems.Clear()
                If Not lstExtIgnore.GetItemAt(e.X, e.Y) Is Nothing Then
                    cmnIgnoreMain.MenuItems.Add(mnuDelExtSel)
                End If
                cmnIgnoreMain.MenuItems.Add(mnuDelExtAll)
                cmnIgnoreMain.Show(Me.lstExtIgnore, New System.Drawing.Point(e.X, e.Y))
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtIgnore_MouseUp"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same menu rules as lstExtIgnore_MouseUp, using the file commands.
    ''' </summary>
    Private Sub lstFileIgnore_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFileIgnore.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                cmnIgnoreMain.MenuItems.Clear()
                If Not lstFileIgnore.GetItemAt(e.X, e.Y) Is Nothing Then
                    cmnIgnoreMain.MenuItems.Add(mnuDelFileSel)
                End If
                cmnIgnoreMain.MenuItems.Add(mnuDelFileAll)
                cmnIgnoreMain.Show(Me.lstFileIgnore, New System.Drawing.Point(e.X, e.Y))
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstFileIgnore_MouseUp"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' SelectedNode is the dragged node because trvList_MouseDown selects the node under the
    ''' cursor. Only file nodes (image index 5) can be dragged, and Link is removed from the allowed
    ''' effects.
    ''' </summary>
    Private Sub trvList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvList.ItemDrag
        Try
            If Me.trvList.SelectedNode.ImageIndex = 5 Then
                bIsFromTree = True
                Me.trvList.DoDragDrop(e.Item, DragDropEffects.All And Not DragDropEffects.Link)
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_ItemDrag"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The drop handler adds oSelExtItem, so it is set to the first selected row before the drag
    ''' starts.
    ''' </summary>
    Private Sub lstExtension_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstExtension.ItemDrag
        Try
            If Me.lstExtension.SelectedItems.Count > 0 Then Me.oSelExtItem = Me.lstExtension.SelectedItems.Item(0)
            bIsFromLvExt = True
            Me.lstExtension.DoDragDrop(e.Item, DragDropEffects.All And Not DragDropEffects.Link)
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtension_ItemDrag"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstFileIgnore_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFileIgnore.DragEnter
        Try
            ' If the drag did not start from a tree, Effect stays None, the cursor shows "no drop"
            ' and DragDrop is not raised.
            If bIsFromTree Then e.Effect = DragDropEffects.All And Not DragDropEffects.Link
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstFileIgnore_DragEnter"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstFileIgnore_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFileIgnore.DragDrop
        Try
            ' The dragged data is not read. mnuAddSel adds the selected node of the active tree,
            ' which is the dragged node because MouseDown selected it.
            mnuAddSel_Click(mnuAddSel, New EventArgs)
            bIsFromTree = False
            bIsFromLvExt = False
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstFileIgnore_DragDrop"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstExtIgnore_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstExtIgnore.DragEnter
        Try
            ' Accepts only drags started from lstExtension.
            If bIsFromLvExt Then e.Effect = DragDropEffects.All And Not DragDropEffects.Link
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtIgnore_DragEnter"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub
    Private Sub lstExtIgnore_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstExtIgnore.DragDrop
        Try
            ' Adds oSelExtItem, which lstExtension_ItemDrag set before the drag.
            mnuExtAddSel_Click(mnuExtAddSel, New EventArgs)
            bIsFromTree = False
            bIsFromLvExt = False
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtIgnore_DragDrop"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvLocalList_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvLocalList.BeforeCheck
        Try
            ' Same rule as trvList_BeforeCheck: a node without a check box cannot be checked.
            If Not TreeViewExtend.TreeViewExtender.HasCheckBox(e.Node) Then
                e.Cancel = True
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvLocalList_BeforeCheck"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same as trvList_MouseDown, but it stores oSelLocalTreeNode. Both trees write the shared
    ''' oTrvListMouseArgs.
    ''' </summary>
    Private Sub trvLocalList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvLocalList.MouseDown
        Try
            If Not Me.trvLocalList.GetNodeAt(e.X, e.Y) Is Nothing Then
                oSelLocalTreeNode = Me.trvLocalList.GetNodeAt(e.X, e.Y)
                Me.trvLocalList.SelectedNode = oSelLocalTreeNode
            End If
            oTrvListMouseArgs = e
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvLocalList_MouseDown"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same menu as trvList_MouseUp plus Open, which starts the local file with Process.Start.
    ''' </summary>
    Private Sub trvLocalList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvLocalList.MouseUp
        Try
            If oTrvListMouseArgs.Button = Windows.Forms.MouseButtons.Right Then
                cmnIgnoreMain.MenuItems.Clear()
                cmnIgnoreMain.MenuItems.Add(mnuAddSel)
                cmnIgnoreMain.MenuItems.Add(mnuAddSelAll)
                If trvLocalList.Nodes.Item(0) Is oSelLocalTreeNode Then
                Else : cmnIgnoreMain.MenuItems.Add(mnuPropsProps)
                End If
                cmnIgnoreMain.MenuItems.Add(mnuPropsOpen)
                cmnIgnoreMain.Show(Me.trvLocalList, New System.Drawing.Point(oTrvListMouseArgs.X, oTrvListMouseArgs.Y))
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvLocalList_MouseUp"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvLocalList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvLocalList.ItemDrag
        Try
            ' Only file nodes (image index 5, from BrowseDirs) can be dragged.
            If Me.trvLocalList.SelectedNode.ImageIndex = 5 Then
                bIsFromTree = True
                Me.trvLocalList.DoDragDrop(e.Item, DragDropEffects.All And Not DragDropEffects.Link)
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_ItemDrag"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the selection of the active tree. Local items get the shell Properties dialog. Remote
    ''' items get frmFileProps with the node's Tag string, built as attributes*date*time*size by
    ''' AddNode and CacheAddNode.
    ''' </summary>
    Private Sub mnuPropsProps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPropsProps.Click
        Try
            If oOperIgnore = OperIgnore.LOCAL Then
                ShowLocaLProps(oSelLocalTreeNode.FullPath)
            ElseIf oOperIgnore = OperIgnore.REMOTE Then
                ' Image index 3 marks a remote folder, so the third argument is True only for
                ' folder nodes.
                If oSelTreeNode.ImageIndex = 3 Then
                    Dim objfrm As New frmFileProps(oSelTreeNode.FullPath, False, True, CStr(oSelTreeNode.Tag))
                    objfrm.ShowDialog(Me)
                Else
                    Dim objfrm As New frmFileProps(oSelTreeNode.FullPath, False, False, CStr(oSelTreeNode.Tag))
                    objfrm.ShowDialog(Me)
                End If
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuPropsProps_Click"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuPropsOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPropsOpen.Click
        Try
            ' Opens the local file or folder as the shell would. Failure, for example a file with
            ' no associated program, shows a message instead of the error report.
            System.Diagnostics.Process.Start(oSelLocalTreeNode.FullPath)
        Catch objException As Exception
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_FAILURE_IN_INTERACTION_WITH_PARENT_WINDOW, objException.Message, Me)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' With bRefresh False and nodes already in the tree, this only switches panes. Otherwise it
    ''' stops any running listing, rebuilds the root and starts a new listing of m_sRemoteFolder.
    ''' The wait panel stays visible until the worker hides it through llblHide.
    ''' </summary>
    Private Sub FillRemoteTree(ByVal bRefresh As Boolean)
        Try
            Dim oFakeNode As New TreeNode
            Dim oFakeTree As New TreeView
            Dim udtParams As udtParams
            Try
                Me.trvList.Cursor = Cursors.AppStarting
                bIsRemoteList = True
                oOperIgnore = OperIgnore.REMOTE
                ' VB's And evaluates both sides, so the node count is read even when refreshing.
                If Not bRefresh And Me.trvList.GetNodeCount(False) > 0 Then
                    oCustProgBar.AutoStop()
                    Me.llblWait.Hide()
                    Me.lstExtension.Hide()
                    Me.trvList.Show()
                    Me.trvLocalList.Hide()
                    Exit Sub
                End If
                ' The old listing must be fully stopped before the tree is cleared and
                ' oAddToTreeNode replaced. Otherwise it could add nodes under a node that is no
                ' longer in the tree. DoEvents lets its pending Invoke calls finish.
                If Not thdListing Is Nothing AndAlso thdListing.IsAlive Then
                    thdListing.Abort()
                    While thdListing.IsAlive
                        Application.DoEvents()
                        Thread.Sleep(50)
                    End While
                End If
                oSelTreeNode = Nothing
                Me.trvLocalList.Hide()
                oCustProgBar.AutoStart()
                Me.llblWait.Show()
                Me.lstExtension.Hide()
                Me.trvList.Show()
                Me.trvList.Nodes.Clear()
                ' Makes FullPath return paths with "/", which BeforeExpand passes to the FTP
                ' listing and which become the paths of remote ignore records.
                Me.trvList.PathSeparator = "/"
                oFakeNode = Me.trvList.Nodes.Add(oIConnectionParams.m_sRemoteFolder)
                ' The root gets no check box, so it can never be checked and TraverseTree never
                ' treats it as an item to add.
                TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oFakeNode)
                oFakeNode.ImageIndex = 11
                oFakeNode.SelectedImageIndex = 11
                Me.trvList.SelectedNode = oFakeNode
                ' Must be set before Start, because the worker adds the root's children under
                ' oAddToTreeNode.
                oAddToTreeNode = Me.trvList.SelectedNode
                thdListing = cNewThread.CreateThread(AddressOf GetDirectoryListing, oIConnectionParams.m_sRemoteFolder)
                thdListing.Start()
            Catch objException As Exception
                Me.trvList.Cursor = Cursors.Arrow
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_CANNOT_CONNECT_TO_FTP_SERVER, objException.Message, Me)
                oCustProgBar.AutoStop()
                Me.llblWait.Hide()
            End Try
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillRemoteTree"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole local folder tree on the UI thread through BrowseDirs before showing it, so
    ''' a large folder keeps the form busy until it is done. A remote listing that is still running
    ''' is not stopped here; while the mode is LOCAL, its llblHide calls change nothing.
    ''' </summary>
    Private Function FillLocalTree(ByVal bRefresh As Boolean)
        Try
            Dim oFakeNode As New TreeNode
            Me.trvLocalList.Cursor = Cursors.WaitCursor
            bIsRemoteList = False
            oOperIgnore = OperIgnore.LOCAL
            ' Already filled and no refresh asked for: only the visible pane changes.
            If Not bRefresh And Me.trvLocalList.GetNodeCount(False) > 0 Then
                oCustProgBar.AutoStop()
                Me.llblWait.Hide()
                Me.lstExtension.Hide()
                Me.trvList.Hide()
                Me.trvLocalList.Show()
                Me.trvLocalList.Cursor = Cursors.Arrow
                Exit Function
            End If
            oSelLocalTreeNode = Nothing
            Me.llblWait.Hide()
            Me.lstExtension.Hide()
            ' "\" makes FullPath return Windows paths, which become the paths of local ignore
            ' records and are passed to Process.Start and the shell Properties dialog.
            Me.trvLocalList.PathSeparator = "\"
            Me.trvLocalList.Show()
            Me.trvLocalList.Nodes.Clear()
            oFakeNode = Me.trvLocalList.Nodes.Add(oIConnectionParams.m_sLocalFolder)
            oFakeNode.ImageIndex = 10
            ' The local root gets no check box, so it is never added. BrowseDirs removes the check
            ' boxes of folders in the same way.
            TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oFakeNode)
            BrowseDirs(oIConnectionParams.m_sLocalFolder, oFakeNode)
            ' Only the root is expanded; subfolders are already loaded but stay collapsed.
            Me.trvLocalList.Nodes.Item(0).Expand()
            Me.trvLocalList.Cursor = Cursors.Arrow
        Catch objException As Exception
            Me.trvLocalList.Cursor = Cursors.Arrow
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillLocalTree"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Fills lstExtension from modFnGetSupportedExtentions, with the extension in column 0 and its
    ''' description in column 1. Any failure, including getting no array at all, shows the list-file
    ''' message and takes down the wait panel.
    ''' </summary>
    Private Function FillExtensionList(ByVal bRefresh As Boolean)
        Try
            Dim intCount As Integer
            Dim arrudtExtInfo() As modIconFromReg.udtExtInfo
            Dim lvItem As New ListViewItem
            Me.lstExtension.Cursor = Cursors.WaitCursor
            oOperIgnore = OperIgnore.EXTENSION
            ' A list that is already filled is shown again without another call to
            ' modFnGetSupportedExtentions.
            If Not bRefresh And Me.lstExtension.Items.Count > 0 Then
                oCustProgBar.AutoStop()
                Me.llblWait.Hide()
                Me.lstExtension.Show()
                Me.trvList.Hide()
                Me.trvLocalList.Hide()
                Exit Function
            End If
            oSelExtItem = Nothing
            oCustProgBar.AutoStop()
            Me.llblWait.Hide()
            Me.trvList.Hide()
            Me.trvLocalList.Hide()
            Me.lstExtension.Items.Clear()
            Me.lstExtension.Show()
            ' Lets the cleared list paint before the extension list is read, which may take a
            ' while.
            Application.DoEvents()
            arrudtExtInfo = modIconFromReg.modFnGetSupportedExtentions()
            For intCount = LBound(arrudtExtInfo) To UBound(arrudtExtInfo)
                lvItem = Me.lstExtension.Items.Add(arrudtExtInfo(intCount).szExt)
                lvItem.ImageIndex = 8
                lvItem.SubItems.Add(arrudtExtInfo(intCount).szInfo)
            Next
            Me.lstExtension.Cursor = Cursors.Arrow
        Catch objException As Exception
            Me.lstExtension.Cursor = Cursors.Arrow
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_CANNOT_OPEN_LIST_FILE, objException.Message, Me)
            oCustProgBar.AutoStop()
            Me.llblWait.Hide()
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds both ignore list views from m_oIgnoreList, which is read by 1-based index from 1 to
    ''' Count. Extension records go to lstExtIgnore and file records to lstFileIgnore; records of
    ''' any other type are not shown.
    ''' </summary>
    Private Function FillIgnoreLists()
        Try
            Dim intCount As Integer
            Dim udtTempIgnoreRec As udtIgnoreRec
            Dim lvItem As New ListViewItem
            Me.lstExtIgnore.Items.Clear()
            Me.lstFileIgnore.Items.Clear()
            ' A missing store is replaced by an empty one, so later adds and removes always have a
            ' list to work on.
            If m_oIgnoreList Is Nothing Then
                m_oIgnoreList = New cIgnoreList
                Exit Function
            End If
            For intCount = 1 To m_oIgnoreList.Count
                udtTempIgnoreRec = m_oIgnoreList.Item(intCount)
                If udtTempIgnoreRec.m_iType = IgnoreType.EXTENSION Then
                    lvItem = Me.lstExtIgnore.Items.Add(m_oIgnoreList.Item(intCount).m_sName)
                    lvItem.SubItems.Add(m_oIgnoreList.Item(intCount).m_sPathOrDesc)
                    lvItem.ImageIndex = 8
                ElseIf m_oIgnoreList.Item(intCount).m_iType = IgnoreType.FILE Then
                    lvItem = Me.lstFileIgnore.Items.Add(m_oIgnoreList.Item(intCount).m_sName)
                    ' The label column shows where the file is; mnuDelFileSel and mnuDelFileAll go
                    ' by the path column, not this one.
                    If m_oIgnoreList.Item(intCount).m_bIsLocal = True Then
                        lvItem.SubItems.Add("Local")
                    Else : lvItem.SubItems.Add("remote")
                    End If
                    lvItem.SubItems.Add(m_oIgnoreList.Item(intCount).m_sPathOrDesc)
                    lvItem.ImageIndex = 5
                End If
            Next
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillIgnoreLists"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Recursively adds the folders of sFolderName under oTreeItem, then its files. Folders get
    ''' images 3/4 and no check box; files get image 5 and keep their check box. Each call has its
    ''' own Try, so an unreadable folder shows one message and leaves only its own node unfilled,
    ''' while the caller's loop carries on with its siblings.
    ''' </summary>
    Private Function BrowseDirs(ByVal sFolderName As String, ByVal oTreeItem As TreeNode)
        Try
            Dim objNewNode As New TreeNode
            Dim dirInfo As New System.IO.DirectoryInfo(sFolderName)
            Dim folder As System.IO.DirectoryInfo
            Dim arrFolders() As String
            Dim intCount As Integer
            Dim arrFiles() As String
            If dirInfo.GetDirectories("*").Length > 0 Then
                ' ReDim n gives n+1 slots, so there is always room. Folders marked System are
                ' skipped, and the array is trimmed afterwards to the folders actually kept.
                ReDim arrFolders(dirInfo.GetDirectories("*").Length)
            End If
            For Each folder In dirInfo.GetDirectories("*")
                If ((folder.Attributes And IO.FileAttributes.System) = 0) Then
                    arrFolders(intCount) = folder.FullName
                    intCount += 1
                End If
            Next folder
            ' Trims to the kept count: with 3 subfolders of which one is System, the array has 4
            ' slots, 2 are filled, and it becomes (0 To 1). With none kept it becomes empty, and
            ' the Length test below skips the loop.
            ReDim Preserve arrFolders(0 To intCount - 1)
            If Not arrFolders Is Nothing Then
                If arrFolders.Length > 0 Then
                    For intCount = LBound(arrFolders) To UBound(arrFolders)
                        objNewNode = oTreeItem.Nodes.Add(GetFileName(arrFolders(intCount), "\"))
                        objNewNode.ImageIndex = 3
                        TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(objNewNode)
                        objNewNode.SelectedImageIndex = 4
                        BrowseDirs(arrFolders(intCount), objNewNode)
                    Next
                End If
            End If
            ' Files are listed after all subfolders, so in each node the folders come before the
            ' files.
            arrFiles = System.IO.Directory.GetFiles(sFolderName)
            If Not arrFiles Is Nothing Then
                If arrFiles.Length > 0 Then
                    For intCount = LBound(arrFiles) To UBound(arrFiles)
                        objNewNode = oTreeItem.Nodes.Add(GetFileName(arrFiles(intCount), "\"))
                        objNewNode.ImageIndex = 5
                        objNewNode.SelectedImageIndex = 5
                    Next
                End If
            End If
        Catch objException As System.UnauthorizedAccessException
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_CANNOT_READ_DIRECTORY_OR_FILE, objException.Message, Me)
        Catch objException As Exception
            If IsGenIOException(objException) Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_CANNOT_READ_DIRECTORY_OR_FILE, objException.Message, Me)
            Else
                Dim objfrmBug As New frmSendError
                With objfrmBug
                    .FormNameForBug = "frmIgnore"
                    .SubroutineNameForBug = "BrowseDirs"
                    .ErrDescriptionForBug = objException.Message
                    .Errn = -1
                    .ErrStacktrace = objException.StackTrace
                    .Errp = objException.Source
                End With
                objfrmBug.ShowDialog()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs on thdListing, and every UI change goes through Invoke. It connects if needed, fetches
    ''' the listing of sFolderName, and adds folders and then files under oAddToTreeNode. Whether it
    ''' finishes, is aborted or fails, the tree cursor is reset and the wait panel hidden.
    ''' </summary>
    Private Function GetDirectoryListing(ByVal sFolderName As String)
        Try
            Dim intCount As Integer
            oFTP.SetFTPTimeOut(50, 50)
            ' A session from an earlier listing is reused; a new login happens only when the
            ' engine reports it is not connected.
            If oFTP.IsConnected = False Then
                Me.llblWait.Invoke(New llblSetTextDelegate(AddressOf llblSetText), New Object() {"Connecting to FTP server..... Please wait or click here to cancel "})
                ' ConnectToServer has already reported the failure. Here only the cursor and panel
                ' are restored before the thread ends.
                If Not ConnectToServer(oIConnectionParams) Then
                    Me.trvList.Invoke(New MethodInvoker(AddressOf SetListCursorArrow))
                    Me.llblWait.Invoke(New llblHidedelegate(AddressOf llblHide))
                    Exit Function
                End If
            End If
            Me.llblWait.Invoke(New llblSetTextDelegate(AddressOf llblSetText), New Object() {"Retreiving remote listing..... Please wait or click here to cancel "})
            oFTPListing = oFTP.GetDirectoryListing(sFolderName)
            Me.llblWait.Invoke(New llblHidedelegate(AddressOf llblHide))
            ' The first pass adds folders and skips the "." and ".." entries some servers return.
            ' The second pass adds the files, so folders come first in the tree.
            For intCount = 1 To oFTPListing.Count
                If oFTPListing.Item(intCount).m_sFileName <> "." And oFTPListing.Item(intCount).m_sFileName <> ".." And oFTPListing.Item(intCount).m_bDirectory Then
                    ' Invoke blocks until AddNode has run on the UI thread, so each node exists
                    ' before the next is added.
                    Me.trvList.Invoke(New AddNodedelegate(AddressOf AddNode), New Object() {oAddToTreeNode, _
                                            oFTPListing.Item(intCount).m_sFileName, True, oFTPListing.Item(intCount).m_sAttrib, _
                                            oFTPListing.Item(intCount).m_sDate, oFTPListing.Item(intCount).m_sTime, _
                                            oFTPListing.Item(intCount).m_lSize})
                End If
            Next
            For intCount = 1 To oFTPListing.Count
                ' "." and ".." are directories, so this pass never adds them.
                If Not oFTPListing.Item(intCount).m_bDirectory Then
                    Me.trvList.Invoke(New AddNodedelegate(AddressOf AddNode), New Object() {oAddToTreeNode, _
                                            oFTPListing.Item(intCount).m_sFileName, False, oFTPListing.Item(intCount).m_sAttrib, _
                                            oFTPListing.Item(intCount).m_sDate, oFTPListing.Item(intCount).m_sTime, _
                                            oFTPListing.Item(intCount).m_lSize})
                End If
            Next
            Me.llblWait.Invoke(New llblHidedelegate(AddressOf llblHide))
            Me.trvList.Invoke(New MethodInvoker(AddressOf SetListCursorArrow))
        Catch exThreadException As Threading.ThreadAbortException
            Me.trvList.Invoke(New MethodInvoker(AddressOf SetListCursorArrow))
            Me.llblWait.Invoke(New llblHidedelegate(AddressOf llblHide))
        Catch objException As Exception
            Me.trvList.Invoke(New MethodInvoker(AddressOf SetListCursorArrow))
            Me.Invoke(New llblSetTextDelegate(AddressOf ShowListingError), New Object() {objException.Message})
            Me.llblWait.Invoke(New llblHidedelegate(AddressOf llblHide))
            ' Ends the worker by aborting itself. The exception is raised inside this Catch block,
            ' so the ThreadAbortException handler above does not run again.
            Threading.Thread.CurrentThread.Abort()
        End Try
    End Function

    ''' <summary>
    ''' Recursive walk that adds each checked childless node not yet in m_oIgnoreList. Folders
    ''' cannot be checked, and unlisted remote folders still hold their placeholder, so only files
    ''' match. Example: root holding checked file g and folder A, which holds checked f1: the first
    ''' pass adds g, then the recursion into A adds f1.
    ''' </summary>
    Private Function TraverseTree(ByVal oTreeNode As Windows.Forms.TreeNode)
        Try
            Dim oTempNode As New TreeNode
            Dim udtIgnoreRec As udtIgnoreRec
            Dim lvItem As New ListViewItem
            If Not oTreeNode.FirstNode Is Nothing Then
                oTempNode = oTreeNode.FirstNode
            Else : Exit Function
            End If
            While Not oTempNode Is Nothing
                ' VB's And evaluates every operand, so IsExisting runs for each child, checked or
                ' not. Records are keyed by FullPath, as in mnuAddSel_Click.
                If oTempNode.FirstNode Is Nothing And oTempNode.Checked And m_oIgnoreList.IsExisting(oTempNode.FullPath, IgnoreType.FILE) < 0 Then
                    ' The record's m_bIsLocal follows oOperIgnore, while the row's label below
                    ' follows bIsRemoteList.
                    If oOperIgnore = OperIgnore.LOCAL Then
                        udtIgnoreRec.m_bIsLocal = True
                    Else : udtIgnoreRec.m_bIsLocal = False
                    End If
                    udtIgnoreRec.m_iType = IgnoreType.FILE
                    udtIgnoreRec.m_sName = oTempNode.Text
                    udtIgnoreRec.m_sPathOrDesc = oTempNode.FullPath
                    m_oIgnoreList.Add(udtIgnoreRec)
                    lvItem = Me.lstFileIgnore.Items.Add(oTempNode.Text)
                    lvItem.ImageIndex = 5
                    If bIsRemoteList Then
                        lvItem.SubItems.Add("Remote")
                    Else : lvItem.SubItems.Add("Local")
                    End If
                    lvItem.SubItems.Add(oTempNode.FullPath)
                End If
                If oTempNode.NextNode Is Nothing Then Exit While
                oTempNode = oTempNode.NextNode
            End While
            ' The second pass goes back to the first child and recurses into each node that has
            ' children. So each level's files are added before those of its subfolders.
            oTempNode = oTreeNode.FirstNode
            While Not oTempNode Is Nothing
                If Not oTempNode.FirstNode Is Nothing Then
                    TraverseTree(oTempNode)
                End If
                If oTempNode.NextNode Is Nothing Then Exit While
                oTempNode = oTempNode.NextNode
            End While
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "traverseTree"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Sets keep-alive from the general settings, then logs in with the FTPConnect overload for the
    ''' chosen proxy type. It returns True after the connect call, and False when aborted or when a
    ''' connect error was shown.
    ''' </summary>
    Private Function ConnectToServer(ByVal objConnectionParams As modIgnoreConnection.udtIgnoreConnectionParams) As Boolean
        Try
            Dim udtGeneralSettings As frmSettings.udtGeneralSettings = modUtilFuns.regGetGeneralSettings
            'Set keep alive
            oFTP.SetFTPKeepAliveSettings(udtGeneralSettings.m_bEnableKeepAlive, udtGeneralSettings.m_iKeepAliveIntervalSecs, _
                udtGeneralSettings.m_sKeepAliveCommand)
            Select Case objConnectionParams.m_iProxyType
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                        objConnectionParams.m_sPassWord, objConnectionParams.m_iServerPort, Nothing, _
                        objConnectionParams.m_bActive, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                        objConnectionParams.m_sPassWord, objConnectionParams.m_sProxyName, _
                        objConnectionParams.m_iServerPort, objConnectionParams.m_iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    oFTP.FTPConnect(True, objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                        objConnectionParams.m_sPassWord, objConnectionParams.m_sProxyName, _
                        objConnectionParams.m_iServerPort, objConnectionParams.m_iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                        objConnectionParams.m_sPassWord, objConnectionParams.m_sProxyName, objConnectionParams.m_bUseAunthentication, _
                        objConnectionParams.m_iServerPort, objConnectionParams.m_iProxyPort, objConnectionParams.m_sLoginName, _
                        objConnectionParams.m_sLoginPassWord, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, objConnectionParams.m_sPassWord, _
                        objConnectionParams.m_bAutoDialUp, objConnectionParams.m_sDialUpConnectionName, _
                        objConnectionParams.m_iServerPort, Nothing, False, False)
            End Select
            Return True
        Catch objException As Threading.ThreadAbortException
            Return False
        Catch objException As FtpException
            Me.Invoke(New llblSetTextDelegate(AddressOf ShowConnectError), New Object() {objException.Message})
            Exit Function
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "connectToServer"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Copies a remote tree already built from cRemoteTreeNode items into trvList, starting from
    ''' the source's first root, so no listing is needed. Each child of the source must be a
    ''' cRemoteTreeNode, because the For Each loops cast each one. Copied folders get no placeholder
    ''' child, so expanding them never starts a listing.
    ''' </summary>
    Public Function FillTreeWithCache(ByVal oTreeView As TreeView)
        Try
            Dim oFakeTreeNode As New TreeNode
            Dim oRemoteNode As New cRemoteTreeNode
            oTreeView.SelectedNode = oTreeView.Nodes.Item(0)
            Me.trvList.Nodes.Clear()
            oFakeTreeNode = Me.trvList.Nodes.Add(oTreeView.SelectedNode.Text)
            oFakeTreeNode.ImageIndex = 11
            TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oFakeTreeNode)
            oFakeTreeNode.SelectedImageIndex = 1
            ' CacheAddNode reads children through oTreeView.SelectedNode and moves that selection
            ' as it recurses, which is why the selection is set back to the root before the root's
            ' files are added below.
            CacheAddNode(oTreeView, Me.trvList.Nodes.Item(0))
            oTreeView.SelectedNode = oTreeView.Nodes.Item(0)
            For Each oRemoteNode In oTreeView.SelectedNode.Nodes
                If Not oRemoteNode.bDirectory Then
                    oFakeTreeNode = Me.trvList.Nodes.Item(0).Nodes.Add(oRemoteNode.Text)
                    oFakeTreeNode.ImageIndex = 5
                    oFakeTreeNode.SelectedImageIndex = 5
                    ' Same attributes*date*time*size Tag format as AddNode, which mnuPropsProps
                    ' passes on to frmFileProps.
                    oFakeTreeNode.Tag = oRemoteNode.szAttributes & "*" & oRemoteNode.szDate & "*" _
                        & oRemoteNode.szTime & "*" & CStr(oRemoteNode.lSize)
                End If
            Next
            Me.trvList.Nodes.Item(0).Expand()
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillTreeWithCache"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Copies the children of oTreeView.SelectedNode under oTreeNode: folders first, recursing into
    ''' each, then files. The source is read through its SelectedNode, so each folder is selected
    ''' before the recursive call.
    ''' </summary>
    Public Function CacheAddNode(ByVal oTreeView As TreeView, ByVal oTreeNode As TreeNode)
        Try
            Dim oRemoteNode As New cRemoteTreeNode
            Dim oFakeNode As New TreeNode
            For Each oRemoteNode In oTreeView.SelectedNode.Nodes
                If oRemoteNode.bDirectory Then
                    oFakeNode = oTreeNode.Nodes.Add(oRemoteNode.Text)
                    oFakeNode.ImageIndex = 3
                    TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oFakeNode)
                    oFakeNode.SelectedImageIndex = 4
                    oTreeView.SelectedNode = oRemoteNode
                    oFakeNode.Tag = oRemoteNode.szAttributes & "*" & oRemoteNode.szDate & "*" _
                        & oRemoteNode.szTime & "*" & CStr(oRemoteNode.lSize)
                    CacheAddNode(oTreeView, oFakeNode)
                End If
            Next
            For Each oRemoteNode In oTreeView.SelectedNode.Nodes
                If Not oRemoteNode.bDirectory Then
                    oFakeNode = oTreeNode.Nodes.Add(oRemoteNode.Text)
                    oFakeNode.ImageIndex = 5
                    oFakeNode.SelectedImageIndex = 5
                    oFakeNode.Tag = oRemoteNode.szAttributes & "*" & oRemoteNode.szDate & "*" _
                        & oRemoteNode.szTime & "*" & CStr(oRemoteNode.lSize)
                End If
            Next
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "CacheAddNode"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Runs on the UI thread through Invoke from GetDirectoryListing. Folders get images 3/4, no
    ''' check box and a placeholder child so they can be expanded and listed later; files get image
    ''' 5. The Tag holds attributes*date*time*size.
    ''' </summary>
    Private Function AddNode(ByVal oTreeNode As System.Windows.Forms.TreeNode, ByVal sItemName As String, _
        ByVal bIsFolder As Boolean, ByVal sAttribString As String, ByVal sDate As String, ByVal sTime As String, _
        ByVal lFileSize As Long)
        Try
            Dim oFakeTreeNode As New TreeNode
            oFakeTreeNode = oTreeNode.Nodes.Add(sItemName)
            If bIsFolder Then
                oFakeTreeNode.ImageIndex = 3
                oFakeTreeNode.Nodes.Add(m_sDummyString)
                oFakeTreeNode.SelectedImageIndex = 4
                TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oFakeTreeNode)
                ' Str puts a leading space before a positive number, which Trim removes: 1024
                ' gives " 1024", then "1024".
                oFakeTreeNode.Tag = sAttribString & "*" & sDate & "*" & sTime & "*" & Trim(Str(lFileSize))
            Else
                oFakeTreeNode.ImageIndex = 5
                oFakeTreeNode.SelectedImageIndex = 5
                oFakeTreeNode.Tag = sAttribString & "*" & sDate & "*" & sTime & "*" & Trim(Str(lFileSize))
            End If
            ' Expanded after each add so the new children show at once. The placeholder was
            ' removed before the thread started, so this raises no new listing.
            oTreeNode.Expand()
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "AddNode"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Acts only in REMOTE mode. When the user has switched to the local tree or the extension
    ''' list, the fill routine for that pane has already set visibility, and a late call from the
    ''' worker must not change it.
    ''' </summary>
    Private Function llblHide()
        Try
            If oOperIgnore = OperIgnore.REMOTE Then
                oCustProgBar.AutoStop()
                Me.llblWait.Hide()
                Me.lstExtension.Hide()
                Me.trvLocalList.Hide()
            End If
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "llblHide"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    Private Function llblSetText(ByVal sText As String)
        Try
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "llblSetText"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' MethodInvoker target, so the worker can reset trvList's cursor on the UI thread.
    ''' </summary>
    Private Sub SetListCursorArrow()
        Me.trvList.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Has the one-string signature of llblSetTextDelegate, so the worker can show the listing
    ''' error on the UI thread through Me.Invoke, with this form as the owner.
    ''' </summary>
    Private Function ShowListingError(ByVal sText As String)
        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_CANNOT_RETRIEVE_LIST_FROM_FTP_SERVER, sText, Me)
    End Function

    ''' <summary>
    ''' Called through Me.Invoke from ConnectToServer for the same reason as ShowListingError.
    ''' </summary>
    Private Function ShowConnectError(ByVal sText As String)
        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IDS_CANNOT_CONNECT_TO_FTP_SERVER, sText, Me)
    End Function

    Private Structure udtParams
        Dim m_bConnect As Boolean
        Dim m_sFolderName As String
    End Structure

    ''' <summary>
    ''' Splits on both sSeparator and the platform's directory separator and returns the last piece:
    ''' "C:\data\report.txt" gives "report.txt". A path ending in a separator gives an empty string.
    ''' </summary>
    Private Function GetFileName(ByVal sFullPath As String, Optional ByVal sSeparator As String = "\") As String
        Try
            Dim arrsStrings() As String
            ' CType to Char keeps only the first character of sSeparator.
            arrsStrings = sFullPath.Split(CType(sSeparator, Char), IO.Path.DirectorySeparatorChar)
            Return arrsStrings(UBound(arrsStrings))
        Catch objException As Exception
            Dim objfrmBug As New frmSendError
            With objfrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "GetFileName"
                .ErrDescriptionForBug = objException.Message
                .Errn = -1
                .ErrStacktrace = objException.StackTrace
                .Errp = objException.Source
            End With
            objfrmBug.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Opens the shell Properties dialog for a local path through ShellExecuteEx.
    ''' </summary>
    Private Sub ShowLocaLProps(ByVal sLocalPath As String)
        Dim seInfoStruct As SHELLEXECUTEINFO
        With seInfoStruct
            ' ShellExecuteEx reads cbSize to know the structure's size, so it must be filled in
            ' before the call.
            .cbSize = Len(seInfoStruct)
            .fMask = &H44C
            .lpVerb = "Properties"
            .lpFile = sLocalPath
        End With
        ShellExecuteEx(seInfoStruct)
    End Sub

    ''' <summary>
    ''' Expands the whole active tree. On the remote tree, ExpandAll raises trvList_BeforeExpand for
    ''' each folder not yet listed; once one listing has started the rest are cancelled, so one
    ''' click fetches at most one new folder.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If oOperIgnore = OperIgnore.LOCAL Then
            Me.trvLocalList.ExpandAll()
        ElseIf oOperIgnore = OperIgnore.REMOTE Then
            Me.trvList.ExpandAll()
        End If
    End Sub

#Region " To choose the ui "
    ''' <summary>
    ''' Stacks the wait label, progress bar and Stop button with 10-pixel gaps, full width less 10
    ''' on each side, with the button on the right. For a 300-pixel panel: label width 280, bar top
    ''' 10+40+10=60, button top 60+10+10=80, button left 300-(75+10)=215.
    ''' </summary>
    Private Sub llblWait_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles llblWait.Resize
        Me.lblWaitText1.Top = 10
        Me.lblWaitText1.Left = 10
        Me.lblWaitText1.Width = Me.llblWait.Width - 20
        oCustProgBar.Top = Me.lblWaitText1.Top + Me.lblWaitText1.Height + 10
        oCustProgBar.Left = 10
        oCustProgBar.Width = Me.llblWait.Width - 20
        Me.btnWaitCancel.Top = oCustProgBar.Top + oCustProgBar.Height + 10
        Me.btnWaitCancel.Left = Me.llblWait.Width - (Me.btnWaitCancel.Width + 10)
    End Sub
    ''' <summary>
    ''' Enter and Leave keep m_bIsIgnoreSelected in line with focus, for mnuSelectAll.
    ''' </summary>
    Private Sub lstFileIgnore_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFileIgnore.Enter
        m_bIsIgnoreSelected = True
    End Sub
    Private Sub lstFileIgnore_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFileIgnore.Leave
        m_bIsIgnoreSelected = False
    End Sub

    ''' <summary>
    ''' Selects every row in lstFileIgnore while it has focus. Otherwise it selects every row in
    ''' lstExtIgnore, even when neither ignore list has focus.
    ''' </summary>
    Private Sub mnuSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        Dim intCount As Integer
        If m_bIsIgnoreSelected Then
            For intCount = 0 To Me.lstFileIgnore.Items.Count - 1
                Me.lstFileIgnore.Items.Item(intCount).Selected = True
            Next
        Else
            For intCount = 0 To Me.lstExtIgnore.Items.Count - 1
                Me.lstExtIgnore.Items.Item(intCount).Selected = True
            Next
        End If
    End Sub
#End Region

End Class
End Namespace
