' Lets the user build an include list of local files, remote FTP files and file extensions, kept
' in m_oIncludeList and mirrored row for row in lstFileIgnore and lstExtIgnore. A toolbar switches
' between three sources. The first is a local tree that BrowseDirs walks completely on the UI
' thread. The second is a remote tree that a worker thread fills one folder at a time. The third
' is a list of registered extensions. Each remote folder carries a dummy child until it is
' expanded; expanding it starts GetDirectoryListing on thdListing, which sends every UI change
' back through Invoke and the private delegates and appends to whatever node oAddToTreeNode holds.
' Selection, mouse arguments and drag-source flags are saved in fields by one handler and read by
' another, so a mouse-down must come before the menu, add and drop handlers that use them.
Option Explicit On

Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Public Class frmInclude

#Region " Code "

    'Members
    Private Delegate Function AddNodedelegate(ByVal oTreeNode As System.Windows.Forms.TreeNode, ByVal sItemName As String, ByVal bIsFolder As Boolean, ByVal sAttribString As String, ByVal sDate As String, ByVal sTime As String, ByVal lFileSize As Long) As Object
    ''' <summary>
    ''' Signature for the Invoke calls that hide the wait panel from the listing thread; it matches
    ''' llblHide, just as AddNodedelegate above matches AddNode, so the worker can reach both
    ''' methods without touching controls directly.
    ''' </summary>
    Private Delegate Function llblHidedelegate() As Object
    ''' <summary>
    ''' Any method taking one string fits this signature, so besides llblSetText it also carries
    ''' ShowListingError and ShowConnectError across to the UI thread when the worker has a message
    ''' to show.
    ''' </summary>
    Private Delegate Function llblSetTextDelegate(ByVal sText As String) As Object
    ''' <summary>
    ''' Connection and folder settings handed to the constructor: m_sRemoteFolder and m_sLocalFolder
    ''' become the roots of the two trees, and the host, user, port, proxy and dial-up fields are
    ''' read by ConnectToServer.
    ''' </summary>
    Private oIConnectionParams As modIgnoreConnection.udtIgnoreConnectionParams
    ''' <summary>
    ''' Result of the most recent FTP listing; GetDirectoryListing replaces it on each run and walks
    ''' it with 1-based indexes from 1 to Count.
    ''' </summary>
    Private oFTPListing As New cFTPDirList()
    ''' <summary>
    ''' Only one listing thread runs at a time; a refresh aborts it before starting another.
    ''' </summary>
    Private thdListing As Thread
    ''' <summary>
    ''' Which source view is current. FillRemoteTree, FillLocalTree and FillExtensionList each set
    ''' it, and the add, properties, refresh, expand-all and llblHide code branch on it.
    ''' </summary>
    Private Enum OperIgnore
        REMOTE = 0
        LOCAL = 1
        EXTENSION = 2
    End Enum
    Private Structure udtParams
        Public m_bConnect As Boolean
        Public m_sFolderName As String
    End Structure
    Private oOperIgnore As OperIgnore
    ''' <summary>
    ''' FTP session kept for the life of the form and reused across listings; GetDirectoryListing
    ''' only connects when IsConnected reports False.
    ''' </summary>
    Private WithEvents oFTP As New CSocksFTPEngine
    ''' <summary>
    ''' Node that the listing thread appends to. The UI thread sets it just before each Start, and
    ''' the worker reads it again for every AddNode call, so it must not change while a listing
    ''' runs; the IsAlive check in trvList_BeforeExpand and the abort in FillRemoteTree keep that
    ''' true.
    ''' </summary>
    Private oAddToTreeNode As New TreeNode
    ''' <summary>
    ''' The wait panel's label, Stop button and progress bar are created in code rather than by the
    ''' designer; OnLoad adds them to llblWait and llblWait_Resize positions them.
    ''' </summary>
    Private WithEvents lblWaitText1 As New Label
    Private WithEvents btnWaitCancel As New Button
    Private WithEvents oCustProgBar As New cCustProgBar
    ''' <summary>
    ''' True while the remote tree is the active view. FillRemoteTree and FillLocalTree set it
    ''' together with oOperIgnore, but FillExtensionList does not, so in extension mode it keeps the
    ''' value of the last tree shown.
    ''' </summary>
    Private bIsRemoteList As Boolean
    ''' <summary>
    ''' Last node hit by a mouse-down in the remote tree. The add, properties, drag and drop paths
    ''' read this field rather than the tree's own selection.
    ''' </summary>
    Private oSelTreeNode As TreeNode
    ''' <summary>
    ''' Counterpart of oSelTreeNode for the local tree, written by trvLocalList_MouseDown and
    ''' cleared when FillLocalTree rebuilds the tree.
    ''' </summary>
    Private oSelLocalTreeNode As TreeNode
    ''' <summary>
    ''' Extension row last clicked or dragged in lstExtension; mnuExtAddSel_Click adds this row, and
    ''' FillExtensionList clears it on a rebuild.
    ''' </summary>
    Private oSelExtItem As ListViewItem
    ''' <summary>
    ''' Mouse-down arguments saved by either tree's MouseDown handler and read by its MouseUp
    ''' handler to decide whether to open the context menu and where to place it.
    ''' </summary>
    Private oTrvListMouseArgs As MouseEventArgs
    ''' <summary>
    ''' Drag-source flags: a drag from either tree sets bIsFromTree and a drag from lstExtension
    ''' sets bIsFromLvExt; each target list's DragEnter accepts only its own source, and both drop
    ''' handlers clear both flags.
    ''' </summary>
    Private bIsFromTree As Boolean
    Private bIsFromLvExt As Boolean
    ''' <summary>
    ''' True while lstFileIgnore has focus; mnuSelectAll_Click uses it to pick which include list to
    ''' select.
    ''' </summary>
    Private m_bIsIncludeSelected As Boolean
    ''' <summary>
    ''' Include list edited in place by this form as the user adds and removes entries; a caller can
    ''' fill it before the form loads and read it after the form closes. Items are 1-based, and
    ''' IsExisting returns a negative value when the entry is absent.
    ''' </summary>
    Public m_oIncludeList As New cIncludeList()
    ''' <summary>
    ''' Text of the placeholder child that AddNode puts under each remote folder;
    ''' trvList_BeforeExpand compares a folder's first child with it to tell whether the folder has
    ''' been listed.
    ''' </summary>
    Private Const m_sDummyString As String = "Dummy1234"

    Public Sub New(ByVal oConnectionParams As modIgnoreConnection.udtIgnoreConnectionParams)
        MyBase.New()

        InitializeComponent()

        ' The constructor only stores the parameters; no tree, list or connection is built until
        ' OnLoad.
        oIConnectionParams = oConnectionParams

    End Sub 'New 

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try

            ' A running listing is aborted before the form closes. The loop keeps pumping messages
            ' because the listing thread's abort handler calls Invoke on this form, and that call
            ' cannot finish while the UI thread sits in a plain wait. Entries already added to or
            ' removed from m_oIncludeList are left as they are.
            If Not thdListing Is Nothing Then
                If thdListing.IsAlive Then
                    thdListing.Abort()
                    While thdListing.IsAlive
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(50)
                    End While
                End If
            End If

            Me.Close()

        Catch eEx As Exception

            ' Every handler reports an unexpected exception the same way: frmSendError gets the
            ' form name, the handler name, the message, the stack trace and the source, and Errn
            ' is always -1 in this form.
            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With

            oFrmBug.ShowDialog()

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try

            ' Same stop-and-close sequence as cmdOK_Click; the include list keeps every edit made
            ' while the form was open, whichever button closes it.
            If Not thdListing Is Nothing Then
                If thdListing.IsAlive Then
                    thdListing.Abort()
                    While thdListing.IsAlive
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(50)
                    End While
                End If
            End If

            Me.Close()

        Catch eEx As Exception

            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With

            oFrmBug.ShowDialog()

        End Try

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        Try

            ' Runs the load steps in order: help link, include lists, local view, then the
            ' wait-panel controls that only remote listings use.
            SetHelpString(Me, "IncludeList.htm")

            ' Button 1 is the local view, matching the FillLocalTree call below.
            tlbIgnoreType.Buttons(1).Pushed = True
            ' Shows and paints the form first, because FillLocalTree walks the whole local folder
            ' on the UI thread and may take a while.
            Show()
            Application.DoEvents()

            ' Rebuilds both include lists from m_oIncludeList, so entries the caller placed there
            ' before showing the form appear at once.
            FillIgnoreLists()
            oOperIgnore = OperIgnore.LOCAL
            FillLocalTree(True)

            ' The text and the Stop button are set once here; GetDirectoryListing hides the panel
            ' again when a listing ends.
            lblWaitText1.Text = "Retrieving remote listing..... Please wait or click the 'Stop' button to stop."

            btnWaitCancel.Text = "&Stop"

            llblWait.Controls.Add(lblWaitText1)
            llblWait.Controls.Add(oCustProgBar)
            llblWait.Controls.Add(btnWaitCancel)

            ' The label height decides where llblWait_Resize places the progress bar and the
            ' button underneath it.
            lblWaitText1.Height = 40
            btnWaitCancel.Size = New System.Drawing.Size(75, 23)
            btnWaitCancel.BackColor = Control.DefaultBackColor
            btnWaitCancel.ForeColor = Control.DefaultForeColor
            oCustProgBar.Height = 10
            oCustProgBar.AutoProgress = True

            ' Routes the Stop button to the same handler as clicking the panel itself, which
            ' aborts thdListing.
            AddHandler Me.btnWaitCancel.Click, AddressOf Me.llblWait_Click

        Catch eEx As Exception

            Dim oFrmBug As New frmSendError

            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With

            oFrmBug.ShowDialog()

        End Try

    End Sub

    Private Sub trvList_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvList.BeforeExpand
        Try

            ' The cursor stays AppStarting until the listing thread resets it through
            ' SetListCursorArrow, or until the branch below finds that the folder is already
            ' listed.
            Me.trvList.Cursor = Cursors.AppStarting
            'If the method is called due to the expansion of the root node...
            If bIsRemoteList Then
                ' A first child equal to m_sDummyString means AddNode created this folder and it
                ' has never been listed. In the local view nothing happens, because BrowseDirs has
                ' already loaded every local folder.
                If e.Node.FirstNode.Text = m_sDummyString Then
                    ' Only one listing runs at a time; the folder stays unexpanded and can be
                    ' expanded again once the current listing has finished.
                    If Not thdListing Is Nothing AndAlso thdListing.IsAlive Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    'The dummy node is removed from the node that is being expanded...
                    oCustProgBar.AutoProgress = True
                    ' Starts the progress animation and shows the panel before the worker begins,
                    ' so the user can press Stop during the connect as well as during the listing.
                    oCustProgBar.AutoStart()
                    Me.llblWait.Show()
                    ' The dummy is removed before the thread starts, so the entries added through
                    ' AddNode become the folder's only children.
                    e.Node.FirstNode.Remove()
                    ' Points the worker at this node; the IsAlive check above ensures that no
                    ' other listing is still reading the field.
                    oAddToTreeNode = e.Node
                    ' FullPath is built with the '/' separator set in FillRemoteTree, so expanding
                    ' docs under a root of /pub lists /pub/docs.
                    thdListing = cNewThread.CreateThread(AddressOf Me.GetDirectoryListing, e.Node.FullPath)
                    thdListing.Name = "Include list thread"
                    thdListing.Start()
                Else
                    Me.trvList.Cursor = Cursors.Arrow 'Default
                    Exit Sub
                End If
            End If
        Catch eEx As Exception
            Me.trvList.Cursor = Cursors.Arrow 'Default
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_BeforeExpand"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub tlbIgnoreType_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbIgnoreType.ButtonClick
        Try
            ' Buttons 0 to 2 behave like radio buttons: all three are released here and the
            ' clicked one is pushed again below. Button 3 refreshes the current view and leaves
            ' their states alone.
            If Not (Me.tlbIgnoreType.Buttons.IndexOf(e.Button) = 3) Then
                Me.tlbIgnoreType.Buttons(0).Pushed = False
                Me.tlbIgnoreType.Buttons(1).Pushed = False
                Me.tlbIgnoreType.Buttons(2).Pushed = False
            End If

            ' Index 0 is the remote view, 1 the local view and 2 the extensions. Passing False
            ' reuses a view that is already filled, while the refresh button passes True to
            ' rebuild the current one.
            Select Case Me.tlbIgnoreType.Buttons.IndexOf(e.Button)
                Case 0
                    FillRemoteTree(False)
                    e.Button.Pushed = True
                Case 1
                    FillLocalTree(False)
                    e.Button.Pushed = True
                Case 2
                    FillExtensionList(False)
                    e.Button.Pushed = True
                Case 3
                    Select Case Me.oOperIgnore
                        Case OperIgnore.REMOTE
                            FillRemoteTree(True)
                        Case OperIgnore.LOCAL
                            FillLocalTree(True)
                        Case OperIgnore.EXTENSION
                            FillExtensionList(True)
                    End Select
            End Select

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "tlbIgnoreType_ButtonClick"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub llblWait_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llblWait.Click
        Try
            ' Aborting raises ThreadAbortException inside GetDirectoryListing, whose handler
            ' restores the cursor and hides this panel; nodes added before the abort stay in the
            ' tree.
            If Not thdListing Is Nothing Then thdListing.Abort()
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "llblWait_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuAddSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddSel.Click
        Try
            Dim oIgnoreRec As udtIgnoreRec
            Dim oListItem As New ListViewItem

            ' A selection is required in the tree being shown; without one, nothing is added.
            If oOperIgnore = OperIgnore.LOCAL And oSelLocalTreeNode Is Nothing Then
                Exit Sub
            End If
            If oOperIgnore = OperIgnore.REMOTE And oSelTreeNode Is Nothing Then
                Exit Sub
            End If

            If oOperIgnore = OperIgnore.LOCAL Then
                ' Image 3 marks folders, as set by BrowseDirs, and image 10 the local root, as set
                ' by FillLocalTree, so only file nodes get past this check.
                If oSelLocalTreeNode.ImageIndex = 3 Or oSelLocalTreeNode.ImageIndex = 10 Then
                    MsgBox("You can add only files to the Include list", MsgBoxStyle.Information, "Include List")
                    Exit Sub
                Else
                    ' Entries are keyed by full path, so the same file name in two folders gives
                    ' two entries, while a path already in the list is refused with the
                    ' existing-entry message.
                    If m_oIncludeList.IsExisting(oSelLocalTreeNode.FullPath, IgnoreType.FILE) > -1 Then
                        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IGNORE_EXISTING, oSelLocalTreeNode.FullPath, Me)
                        Exit Sub
                    End If
                    ' The row's columns are name, location and full path; mnuDelFileSel_Click and
                    ' mnuDelFileAll_Click find the entry again by that third column.
                    oListItem = lstFileIgnore.Items.Add(oSelLocalTreeNode.Text)
                    oListItem.ImageIndex = 5
                    oListItem.SubItems.Add("Local")
                    oListItem.SubItems.Add(oSelLocalTreeNode.FullPath)
                    oIgnoreRec.m_bIsLocal = True
                    oIgnoreRec.m_iType = IgnoreType.FILE
                    oIgnoreRec.m_sName = oSelLocalTreeNode.Text
                    oIgnoreRec.m_sPathOrDesc = oSelLocalTreeNode.FullPath
                End If
            ElseIf oOperIgnore = OperIgnore.REMOTE Then
                ' Image 3 marks a folder from AddNode or CacheAddNode and image 11 the remote root
                ' from FillRemoteTree; image 12 is refused as well.
                If (oSelTreeNode.ImageIndex = 3 Or oSelTreeNode.ImageIndex = 11 Or oSelTreeNode.ImageIndex = 12) Then
                    MsgBox("You can add only files to the ignore list", MsgBoxStyle.Information, "Include List")
                    Exit Sub
                Else
                    If m_oIncludeList.IsExisting(oSelTreeNode.FullPath, IgnoreType.FILE) > -1 Then
                        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IGNORE_EXISTING, oSelTreeNode.FullPath, Me)
                        Exit Sub
                    End If
                    oListItem = lstFileIgnore.Items.Add(oSelTreeNode.Text)
                    oListItem.ImageIndex = 5
                    oListItem.SubItems.Add("Remote")
                    oListItem.SubItems.Add(oSelTreeNode.FullPath)
                    oIgnoreRec.m_bIsLocal = False
                    oIgnoreRec.m_iType = IgnoreType.FILE
                    oIgnoreRec.m_sName = oSelTreeNode.Text
                    oIgnoreRec.m_sPathOrDesc = oSelTreeNode.FullPath
                End If
            End If

            ' One record is added per call, right after its row, so the collection and the list
            ' grow together.
            m_oIncludeList.Add(oIgnoreRec)

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuAddSel_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuAddAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddSelAll.Click
        Try

            ' Adds every checked file in the visible tree, starting from its single root node;
            ' extension mode never reaches here, because tlbOperation_ButtonClick routes it to
            ' mnuExtAddSelAll_Click.
            If oOperIgnore = OperIgnore.REMOTE Then
                TraverseTree(Me.trvList.Nodes(0))
            Else
                TraverseTree(Me.trvLocalList.Nodes(0))
            End If

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuAddAll_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvList.MouseUp
        Try
            ' Uses the arguments saved by trvList_MouseDown rather than e, so the menu opens where
            ' the button was pressed. The Properties item is left out when the root node is
            ' selected.
            If Me.oTrvListMouseArgs.Button = MouseButtons.Right Then
                Me.cmnIgnoreMain.MenuItems.Clear()
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuAddSel)
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuAddSelAll)
                If Not Me.trvList.Nodes(0) Is Me.oSelTreeNode Then
                    Me.cmnIgnoreMain.MenuItems.Add(Me.mnuPropsProps)
                End If

                Me.cmnIgnoreMain.Show(Me.trvList, New Point(Me.oTrvListMouseArgs.X, Me.oTrvListMouseArgs.Y))
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_MouseUp"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvList.MouseDown
        Try
            ' Selects the node under the pointer on any button, so a right-click both selects it
            ' and sets oSelTreeNode before the menu opens; a click on empty space keeps the
            ' previous selection.
            If Not Me.trvList.GetNodeAt(e.X, e.Y) Is Nothing Then
                Me.oSelTreeNode = Me.trvList.GetNodeAt(e.X, e.Y)
                Me.trvList.SelectedNode = Me.oSelTreeNode
            End If

            ' Saved even when no node was hit, because trvList_MouseUp reads it to decide whether
            ' to show the menu.
            Me.oTrvListMouseArgs = e

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_MouseDown"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvList_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvList.BeforeCheck
        Try
            ' This tests the node being checked, which a check box click may reach before
            ' trvList_MouseDown selects it. Nodes whose checkbox was removed, the roots and
            ' folders, cannot be checked.
            If Not TreeViewExtend.TreeViewExtender.HasCheckBox(e.Node) Then
                e.Cancel = True
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_BeforeCheck"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstExtension_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstExtension.MouseUp
        Try

            ' A right-click on a row selects it and records it in oSelExtItem before the menu is
            ' built; on empty space the previous oSelExtItem stays in place.
            If e.Button = MouseButtons.Right Then
                Me.cmnIgnoreMain.MenuItems.Clear()
                If Not Me.lstExtension.GetItemAt(e.X, e.Y) Is Nothing Then
                    oSelExtItem = Me.lstExtension.GetItemAt(e.X, e.Y)
                    oSelExtItem.Selected = True
                End If
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuExtAddSel)
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuExtAddSelAll)
                Me.cmnIgnoreMain.Show(Me.lstExtension, New Point(e.X, e.Y))
            ElseIf e.Button = MouseButtons.Left Then
                ' A left-click records the row for a later Add or drag.
                If Not Me.lstExtension.GetItemAt(e.X, e.Y) Is Nothing Then
                    oSelExtItem = lstExtension.GetItemAt(e.X, e.Y)
                    oSelExtItem.Selected = True
                End If
            End If

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtension_MouseUp"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuExtAddSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExtAddSel.Click
        Try

            Dim oIgnoreRec As udtIgnoreRec
            Dim oListItem As New ListViewItem
            ' Works on oSelExtItem, the last row clicked or dragged, rather than on the list's
            ' current selection.
            If oSelExtItem Is Nothing Then
                Exit Sub
            End If

            ' Extensions are keyed by their text, so adding the same extension a second time is
            ' refused with the existing-entry message.
            If m_oIncludeList.IsExisting(oSelExtItem.Text, IgnoreType.EXTENSION) > -1 Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.IGNORE_EXISTING, oSelExtItem.Text, Me)
                Exit Sub
            End If

            oListItem = Me.lstExtIgnore.Items.Add(oSelExtItem.Text)
            oListItem.ImageIndex = 8
            oListItem.SubItems.Add(oSelExtItem.SubItems(1).Text)
            ' Extension records are always stored as local, and the description from the second
            ' column goes into the path-or-description field.
            oIgnoreRec.m_bIsLocal = True
            oIgnoreRec.m_iType = IgnoreType.EXTENSION
            oIgnoreRec.m_sName = oSelExtItem.Text
            oIgnoreRec.m_sPathOrDesc = oSelExtItem.SubItems(1).Text

            m_oIncludeList.Add(oIgnoreRec)

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuExtAddSel_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuExtAddSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExtAddSelAll.Click
        Try
            Dim i As Integer
            Dim oIgnoreRec As udtIgnoreRec
            Dim oListItem As New ListViewItem

            If Not Me.lstExtension.Items.Count > 0 Then Exit Sub

            ' Adds the checked rows, not the selected ones, and skips any extension already
            ' present, so running it twice in a row adds nothing the second time.
            For i = 0 To Me.lstExtension.Items.Count - 1
                If Me.lstExtension.Items(i).Checked And Me.m_oIncludeList.IsExisting(Me.lstExtension.Items(i).Text, IgnoreType.EXTENSION) < 0 Then
                    oIgnoreRec.m_bIsLocal = True
                    oIgnoreRec.m_iType = IgnoreType.EXTENSION
                    oIgnoreRec.m_sName = Me.lstExtension.Items(i).Text
                    oIgnoreRec.m_sPathOrDesc = Me.lstExtension.Items(i).SubItems(1).Text
                    oListItem = Me.lstExtIgnore.Items.Add(Me.lstExtension.Items(i).Text)
                    oListItem.ImageIndex = 8
                    oListItem.SubItems.Add(Me.lstExtension.Items(i).SubItems(1).Text)
                    Me.m_oIncludeList.Add(oIgnoreRec)
                End If
            Next

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuExtAddSelAll_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub tlbOperation_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbOperation.ButtonClick
        Try

            ' Both buttons are released first, so they act as plain push buttons rather than
            ' toggles.
            Me.tlbOperation.Buttons(0).Pushed = False
            Me.tlbOperation.Buttons(1).Pushed = False

            'Add or remove file or folders' selected entries
            Select Case Me.tlbOperation.Buttons.IndexOf(e.Button)
                ' Add brings in all checked entries from the current view; Remove deletes the
                ' checked rows from both include lists.
                Case 0
                    If Me.oOperIgnore = OperIgnore.EXTENSION Then
                        mnuExtAddSelAll_Click(Me.mnuExtAddSelAll, New EventArgs)
                    ElseIf Me.oOperIgnore = OperIgnore.LOCAL Or Me.oOperIgnore = OperIgnore.REMOTE Then
                        mnuAddAll_Click(Me.mnuAddSelAll, New EventArgs)
                    End If
                Case 1
                    mnuDelFileExtAll_Click(Me.mnuDelFileExtAll, New EventArgs)
            End Select
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "tlbOperation_ButtonClick"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub tlbOperation_ButtonDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbOperation.ButtonDropDown
        Try

            ' The drop-down menu is chosen by button caption, so changing the captions changes
            ' which branch runs.
            If e.Button.Text = "Add" Then
                If Me.oOperIgnore = OperIgnore.EXTENSION Then
                    Me.cmnIgnoreMain.MenuItems.Clear()
                    Me.cmnIgnoreMain.MenuItems.Add(mnuExtAddSel)
                    Me.cmnIgnoreMain.MenuItems.Add(mnuExtAddSelAll)
                    If Me.oSelExtItem Is Nothing Then Exit Sub
                End If

                If Me.oOperIgnore = OperIgnore.REMOTE Or Me.oOperIgnore = OperIgnore.LOCAL Then
                    Me.cmnIgnoreMain.MenuItems.Clear()
                    Me.cmnIgnoreMain.MenuItems.Add(mnuAddSel)
                    Me.cmnIgnoreMain.MenuItems.Add(mnuAddSelAll)
                    If Me.oSelTreeNode Is Nothing Then Exit Sub
                End If
            ElseIf e.Button.Text = "Remove" Then
                ' Remove offers single and checked removal for each list, plus removal of checked
                ' rows from both lists at once.
                Me.cmnIgnoreMain.MenuItems.Clear()
                Me.cmnIgnoreMain.MenuItems.Add(mnuDelFileSel)
                Me.cmnIgnoreMain.MenuItems.Add(mnuDelFileAll)
                Me.cmnIgnoreMain.MenuItems.Add(mnuDelExtSel)
                Me.cmnIgnoreMain.MenuItems.Add(mnuDelExtAll)
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuDelFileExtAll)
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "tlbOperation_ButtonDropDown"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuDelExtSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelExtSel.Click
        Try
            Dim oListItem As ListViewItem
            ' Each selected row is removed from the collection, keyed by its extension text, and
            ' from the list.
            If (Not Me.lstExtIgnore.SelectedItems.Count <= 0) Then
                For Each oListItem In Me.lstExtIgnore.SelectedItems
                    m_oIncludeList.Remove(oListItem.Text, IgnoreType.EXTENSION)
                    oListItem.Remove()
                Next
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelExtSel_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuDelExtAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelExtAll.Click
        Try
            Dim k As Integer
            Dim i As Integer
            Dim arrintIndexes() As Integer
            ' The first pass removes each checked entry from the collection and records its row
            ' index in ascending order. Rows leave the list only afterwards, so the indexes stay
            ' valid during the scan.
            For i = 0 To (Me.lstExtIgnore.Items.Count - 1)
                If Me.lstExtIgnore.Items(i).Checked Then
                    ' The array grows by one slot per checked row: Nothing becomes 0..0, then
                    ' 0..1, then 0..Length, for example 0..2 on the third hit, and the new last
                    ' slot takes the row index.
                    If arrintIndexes Is Nothing Then
                        ReDim arrintIndexes(0)
                    ElseIf arrintIndexes.Length = 1 Then
                        ReDim Preserve arrintIndexes(0 To 1)
                    Else
                        ReDim Preserve arrintIndexes(0 To arrintIndexes.Length)
                    End If
                    m_oIncludeList.Remove(Me.lstExtIgnore.Items(i).Text, IgnoreType.EXTENSION)
                    arrintIndexes(UBound(arrintIndexes)) = i
                End If
            Next
            If Not arrintIndexes Is Nothing Then
                k = 0

                For i = LBound(arrintIndexes) To UBound(arrintIndexes)
                    ' The indexes in arrintIndexes are ascending, and each removal shifts later rows up by
                    ' one, so k corrects for rows already removed. For example, checked rows 1, 3
                    ' and 4 are removed as 1, then 3-1=2, then 4-2=2.
                    Me.lstExtIgnore.Items(arrintIndexes(i) - k).Remove()
                    k = k + 1
                Next
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelExtAll_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuDelFileSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelFileSel.Click
        Try
            Dim oListItem As ListViewItem
            If (Not Me.lstFileIgnore.SelectedItems.Count <= 0) Then
                For Each oListItem In Me.lstFileIgnore.SelectedItems
                    ' File entries are keyed by the full path in the third column, matching how
                    ' mnuAddSel_Click and TraverseTree add them.
                    m_oIncludeList.Remove(oListItem.SubItems(2).Text, IgnoreType.FILE)
                    oListItem.Remove()
                Next
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelFileSel_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuDelFileAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelFileAll.Click
        Try
            Dim k As Integer
            Dim i As Integer
            Dim arrintIndexes() As Integer
            ' Same two-pass scheme as mnuDelExtAll_Click, keyed by the full-path column instead of
            ' the row text.
            For i = 0 To Me.lstFileIgnore.Items.Count - 1
                If Me.lstFileIgnore.Items(i).Checked Then
                    If arrintIndexes Is Nothing Then
                        ReDim arrintIndexes(0)
                    ElseIf arrintIndexes.Length = 1 Then
                        ReDim Preserve arrintIndexes(0 To 1)
                    Else
                        ReDim Preserve arrintIndexes(0 To arrintIndexes.Length)
                    End If
                    m_oIncludeList.Remove(Me.lstFileIgnore.Items(i).SubItems(2).Text, IgnoreType.FILE)
                    arrintIndexes(UBound(arrintIndexes)) = i
                End If
            Next
            If Not arrintIndexes Is Nothing Then
                k = 0

                For i = LBound(arrintIndexes) To UBound(arrintIndexes)
                    ' The offset k shifts each saved index back by the number of rows already
                    ' removed.
                    Me.lstFileIgnore.Items(arrintIndexes(i) - k).Remove()
                    k = k + 1
                Next
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelFileAll_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuDelFileExtAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelFileExtAll.Click
        Try
            ' Files go first, then extensions; each call makes its own checked-row scan, so only
            ' checked rows are removed.
            Me.mnuDelFileAll_Click(Me.mnuDelFileAll, New EventArgs)
            Me.mnuDelExtAll_Click(Me.mnuDelExtAll, New EventArgs)
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuDelFileExtAll_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstExtIgnore_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstExtIgnore.MouseUp
        Try

            ' Single removal is offered only when the click lands on a row; removal of checked
            ' rows is always offered.
            If e.Button = MouseButtons.Right Then
                Me.cmnIgnoreMain.MenuItems.Clear()
                If Not Me.lstExtIgnore.GetItemAt(e.X, e.Y) Is Nothing Then
                    Me.cmnIgnoreMain.MenuItems.Add(Me.mnuDelExtSel)
                End If
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuDelExtAll)
                Me.cmnIgnoreMain.Show(Me.lstExtIgnore, New Point(e.X, e.Y))
            End If

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtIgnore_MouseUp"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstFileIgnore_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFileIgnore.MouseUp
        Try

            ' Same menu rule as lstExtIgnore_MouseUp, for the file list.
            If e.Button = MouseButtons.Right Then
                Me.cmnIgnoreMain.MenuItems.Clear()
                If Not Me.lstFileIgnore.GetItemAt(e.X, e.Y) Is Nothing Then
                    Me.cmnIgnoreMain.MenuItems.Add(Me.mnuDelFileSel)
                End If
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuDelFileAll)
                Me.cmnIgnoreMain.Show(Me.lstFileIgnore, New Point(e.X, e.Y))
            End If

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstFileIgnore_MouseUp"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvList.ItemDrag
        Try
            ' Only file nodes (image 5) can be dragged. SelectedNode was set by trvList_MouseDown
            ' to the pressed node, so it is the node being dragged.
            If Me.trvList.SelectedNode.ImageIndex = 5 Then
                bIsFromTree = True
                ' DoDragDrop blocks until the drop ends; the drop target then adds the node
                ' recorded by the mouse-down through mnuAddSel_Click, not e.Item itself.
                Dim dropEffect As DragDropEffects = Me.trvList.DoDragDrop(e.Item, DragDropEffects.All)
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_ItemDrag"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstExtension_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstExtension.ItemDrag
        Try
            ' The first selected row becomes oSelExtItem, which the drop later adds; the flag lets
            ' lstExtIgnore accept the drag.
            If Me.lstExtension.SelectedItems.Count > 0 Then
                oSelExtItem = Me.lstExtension.SelectedItems(0)
            End If
            bIsFromLvExt = True
            Dim dropEffect As DragDropEffects = Me.lstExtension.DoDragDrop(e.Item, DragDropEffects.All)
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtension_ItemDrag"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstFileIgnore_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFileIgnore.DragEnter
        Try
            ' Accepts only drags that started from one of the trees; any other drag, such as an
            ' extension row, keeps the default no-drop effect.
            If Me.bIsFromTree Then
                e.Effect = DragDropEffects.All
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstFileIgnore_DragEnter"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstFileIgnore_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFileIgnore.DragDrop
        Try
            ' Adds through the same path as the menu item, so folders and duplicates are refused
            ' there; both flags are cleared afterwards.
            mnuAddSel_Click(Me.mnuAddSel, New EventArgs)
            bIsFromTree = False
            bIsFromLvExt = False
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstFileIgnore_DragDrop"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstExtIgnore_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstExtIgnore.DragEnter
        Try
            ' Accepts only drags that started from lstExtension.
            If Me.bIsFromLvExt Then
                e.Effect = DragDropEffects.All
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtIgnore_DragEnter"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub lstExtIgnore_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstExtIgnore.DragDrop
        Try
            ' Adds oSelExtItem through the menu path, which applies the duplicate check.
            mnuExtAddSel_Click(Me.mnuExtAddSel, New EventArgs)
            bIsFromTree = False
            bIsFromLvExt = False
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "lstExtIgnore_DragDrop"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvLocalList_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvLocalList.BeforeCheck
        Try
            ' Same rule as trvList_BeforeCheck.
            If Not TreeViewExtend.TreeViewExtender.HasCheckBox(e.Node) Then
                e.Cancel = True
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvLocalList_BeforeCheck"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvLocalList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvLocalList.MouseDown
        Try
            ' Same selection rule as trvList_MouseDown, applied to the local tree; it also writes
            ' the shared oTrvListMouseArgs field.
            If Not Me.trvLocalList.GetNodeAt(e.X, e.Y) Is Nothing Then
                Me.oSelLocalTreeNode = Me.trvLocalList.GetNodeAt(e.X, e.Y)
                Me.trvLocalList.SelectedNode = Me.oSelLocalTreeNode
            End If

            Me.oTrvListMouseArgs = e
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvLocalList_MouseDown"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvLocalList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvLocalList.MouseUp
        Try
            ' The local menu also offers Open, which starts the file with Process.Start;
            ' Properties is again left out when the root is selected.
            If Me.oTrvListMouseArgs.Button = MouseButtons.Right Then
                Me.cmnIgnoreMain.MenuItems.Clear()
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuAddSel)
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuAddSelAll)
                If Not Me.trvLocalList.Nodes(0) Is Me.oSelLocalTreeNode Then
                    Me.cmnIgnoreMain.MenuItems.Add(Me.mnuPropsProps)
                End If
                Me.cmnIgnoreMain.MenuItems.Add(Me.mnuPropsOpen)
                Me.cmnIgnoreMain.Show(Me.trvLocalList, New Point(Me.oTrvListMouseArgs.X, Me.oTrvListMouseArgs.Y))
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvLocalList_MouseUp"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub trvLocalList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvLocalList.ItemDrag
        Try
            ' Same drag rule as trvList_ItemDrag; drops land in lstFileIgnore and are added as
            ' local files.
            If Me.trvLocalList.SelectedNode.ImageIndex = 5 Then
                bIsFromTree = True
                Dim dropEffect As DragDropEffects = Me.trvLocalList.DoDragDrop(e.Item, DragDropEffects.All)
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "trvList_ItemDrag"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Sub

    Private Sub mnuPropsProps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPropsProps.Click
        Try

            ' Local paths open the shell's property sheet through ShowLocaLProps. Remote nodes
            ' have no file on disk, so frmFileProps is built from the node's path and its Tag
            ' string instead.
            If Me.oOperIgnore = OperIgnore.LOCAL Then
                ShowLocaLProps(oSelLocalTreeNode.FullPath)

            ElseIf Me.oOperIgnore = OperIgnore.REMOTE Then
                ' Only folder nodes (image 3) pass True as the third argument. The Tag holds
                ' attributes, date, time and size joined by '*', as AddNode and CacheAddNode write
                ' it.
                If Me.oSelTreeNode.ImageIndex = 3 Then
                    Dim oProps As New frmFileProps(Me.oSelTreeNode.FullPath, False, True, CType(Me.oSelTreeNode.Tag, String))
                    oProps.ShowDialog(Me)
                Else
                    Dim oProps As New frmFileProps(Me.oSelTreeNode.FullPath, False, False, CType(Me.oSelTreeNode.Tag, String))
                    oProps.ShowDialog(Me)
                End If
            End If
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "mnuPropsProps_Click"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try

    End Sub

    Private Sub mnuPropsOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPropsOpen.Click
        Try
            ' Opens the local node's path with the program associated with it; any failure is
            ' shown with the exception text instead of a bug report.
            Process.Start(oSelLocalTreeNode.FullPath)
        Catch eEx As Exception
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FILE_NOT_OPENED_WITH, eEx.Message, Me)
        End Try
    End Sub

    Private Sub FillRemoteTree(ByVal bRefresh As Boolean)
        Try
            Dim oItem As New TreeNode
            Dim oTreeView As New TreeView
            Dim params As udtParams

            Try
                With Me.trvList
                    Me.trvList.Cursor = Cursors.AppStarting
                    Me.bIsRemoteList = True
                    oOperIgnore = OperIgnore.REMOTE
                    ' With bRefresh False and nodes already present, the tree is only shown again
                    ' and no new listing starts.
                    If Not bRefresh And .GetNodeCount(False) > 0 Then
                        oCustProgBar.AutoStop()
                        llblWait.Hide()
                        lstExtension.Hide()
                        trvList.Show()
                        trvLocalList.Hide()
                    Else
                        ' A running listing must end before the tree is cleared, because it
                        ' appends to oAddToTreeNode, a node inside this tree.
                        If Not thdListing Is Nothing AndAlso thdListing.IsAlive Then
                            thdListing.Abort()
                            While thdListing.IsAlive
                                System.Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(50)
                            End While
                        End If
                        Me.oSelTreeNode = Nothing
                        Me.trvLocalList.Hide()
                        oCustProgBar.AutoStart()
                        llblWait.Show()
                        lstExtension.Hide()
                        trvList.Show()
                        .Nodes.Clear()
                        ' The '/' separator makes the FullPath of each remote node an FTP path
                        ' rooted at m_sRemoteFolder.
                        .PathSeparator = "/"
                        oItem = .Nodes.Add(oIConnectionParams.m_sRemoteFolder)
                        ' Roots and folders get no checkbox, so only file nodes can be checked and
                        ' picked up by TraverseTree.
                        TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oItem)
                        oItem.ImageIndex = 11
                        oItem.SelectedImageIndex = 11
                        .SelectedNode = oItem
                        ' Set before Start so the first listing fills the root.
                        oAddToTreeNode = Me.trvList.SelectedNode

                        thdListing = cNewThread.CreateThread(AddressOf Me.GetDirectoryListing, oIConnectionParams.m_sRemoteFolder)
                        thdListing.Start()
                    End If
                End With

            Catch eEx As Exception
                ' A failure while starting the listing is reported as a connection failure and
                ' closes the wait panel.
                With Me.trvList
                    .Cursor = Cursors.Arrow 'Default
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_CANT_CONNECT, eEx.Message, Me)
                    oCustProgBar.AutoStop()
                    llblWait.Hide()
                End With
            End Try

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillRemoteTree"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try

    End Sub

    Private Function FillLocalTree(ByVal bRefresh As Boolean)

        Try
            Dim oItem As New TreeNode
            Me.trvLocalList.Cursor = Cursors.WaitCursor
            bIsRemoteList = False
            oOperIgnore = OperIgnore.LOCAL

            ' The existing tree is reused unless a refresh is asked for or the tree is empty.
            If Not bRefresh And Me.trvLocalList.GetNodeCount(False) > 0 Then
                Me.oCustProgBar.AutoStop()
                Me.llblWait.Hide()
                Me.lstExtension.Hide()
                Me.trvList.Hide()
                Me.trvLocalList.Show()
                Me.trvLocalList.Cursor = Cursors.Arrow
            Else
                Me.oSelLocalTreeNode = Nothing
                llblWait.Hide()
                Me.lstExtension.Hide()
                ' With the '\' separator, a child a.txt under a root of C:\data gets the FullPath
                ' C:\data\a.txt, which mnuAddSel_Click stores and mnuPropsOpen_Click opens.
                Me.trvLocalList.PathSeparator = "\"
                Me.trvLocalList.Show()
                Me.trvLocalList.Nodes.Clear()
                oItem = Me.trvLocalList.Nodes.Add(Me.oIConnectionParams.m_sLocalFolder)
                oItem.ImageIndex = 10
                TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oItem)
                ' Fills the whole tree in one synchronous walk, folders before files at every
                ' level.
                BrowseDirs(Me.oIConnectionParams.m_sLocalFolder, oItem)
                trvLocalList.Nodes(0).Expand()
                Me.trvLocalList.Cursor = Cursors.Arrow 'Default
            End If

        Catch eEx As Exception
            Me.trvLocalList.Cursor = Cursors.Arrow 'Default
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillLocalTree"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()

        End Try

    End Function

    Private Function FillExtensionList(ByVal bRefresh As Boolean)

        Try
            Dim i As Integer
            Dim oIconAssociation() As udtExtInfo
            Dim lvItem As New ListViewItem

            Me.lstExtension.Cursor = Cursors.WaitCursor
            oOperIgnore = OperIgnore.EXTENSION

            ' The existing list is reused unless a refresh is asked for or the list is empty.
            If Not bRefresh And Me.lstExtension.Items.Count > 0 Then
                Me.oCustProgBar.AutoStop()
                Me.llblWait.Hide()
                Me.lstExtension.Show()
                Me.trvList.Hide()
                Me.trvLocalList.Hide()
            Else
                Me.oSelExtItem = Nothing
                Me.oCustProgBar.AutoStop()
                Me.llblWait.Hide()
                Me.trvList.Hide()
                Me.trvLocalList.Hide()
                Me.lstExtension.Items.Clear()
                Me.lstExtension.Show()
                ' Lets the cleared list paint before the possibly slow extension lookup.
                Application.DoEvents()
                oIconAssociation = modFnGetSupportedExtentions()

                ' Each row holds the extension text with its description in the second column; the
                ' add handlers copy both into the record.
                For i = LBound(oIconAssociation) To UBound(oIconAssociation)
                    lvItem = Me.lstExtension.Items.Add(oIconAssociation(i).szExt)
                    lvItem.ImageIndex = 8
                    lvItem.SubItems.Add(oIconAssociation(i).szInfo)
                Next

                Me.lstExtension.Cursor = Cursors.Arrow 'Default
            End If

        Catch eEx As Exception
            ' Any failure restores the cursor, shows the file-association error with the exception
            ' text and closes the wait panel.
            Me.lstExtension.Cursor = Cursors.Arrow
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.LIST_EXT_FILE_ASSOCIAITON, eEx.Message, Me)
            Me.oCustProgBar.AutoStop()
            Me.llblWait.Hide()
        End Try

    End Function

    Private Function FillIgnoreLists()

        Try
            Dim i As Integer
            Dim lvItem As New ListViewItem
            ' Both lists are cleared before they are rebuilt, and a Nothing include list is
            ' replaced by an empty one, leaving both lists empty.
            Me.lstExtIgnore.Items.Clear()
            Me.lstFileIgnore.Items.Clear()
            If Me.m_oIncludeList Is Nothing Then
                Me.m_oIncludeList = New cIncludeList()
                Exit Function
            End If
            Dim oIgnoreRec As udtIgnoreRec
            ' Items are 1-based. Extension records go to lstExtIgnore with their description; file
            ' records go to lstFileIgnore with name, location and path, the same columns
            ' mnuAddSel_Click writes.
            For i = 1 To Me.m_oIncludeList.Count()
                oIgnoreRec = Me.m_oIncludeList.Item(i)
                If oIgnoreRec.m_iType = IgnoreType.EXTENSION Then
                    lvItem = Me.lstExtIgnore.Items.Add(Me.m_oIncludeList.Item(i).m_sName)
                    lvItem.SubItems.Add(Me.m_oIncludeList.Item(i).m_sPathOrDesc)
                    lvItem.ImageIndex = 8
                ElseIf Me.m_oIncludeList.Item(i).m_iType = IgnoreType.FILE Then
                    lvItem = Me.lstFileIgnore.Items.Add(Me.m_oIncludeList.Item(i).m_sName)
                    If Me.m_oIncludeList.Item(i).m_bIsLocal Then
                        lvItem.SubItems.Add("Local")
                    Else
                        lvItem.SubItems.Add("remote")
                    End If
                    lvItem.SubItems.Add(Me.m_oIncludeList.Item(i).m_sPathOrDesc)
                    lvItem.ImageIndex = 5
                End If
            Next
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillIgnoreLists"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    Private Function BrowseDirs(ByVal sFolderName As String, ByVal oTreeItem As TreeNode)

        Try
            Dim oTreeItem2 As New TreeNode
            Dim oDirInfo As New System.IO.DirectoryInfo(sFolderName)
            Dim sDirs() As String
            Dim oDirInfo2 As System.IO.DirectoryInfo
            Dim i As Integer
            Dim sFiles() As String

            ' The array is sized one larger than the directory count and trimmed below to the
            ' number kept. With four subfolders, one of them marked System, the array is 0..4, i
            ' ends at 3, and the array becomes 0..2.
            If oDirInfo.GetDirectories("*").Length > 0 Then
                ReDim sDirs(0 To oDirInfo.GetDirectories("*").Length)
            End If

            i = 0
            For Each oDirInfo2 In oDirInfo.GetDirectories("*")
                ' System folders are skipped by leaving this branch empty; every other folder's
                ' full path is kept.
                If (oDirInfo2.Attributes And IO.FileAttributes.System) = System.IO.FileAttributes.System Then
                Else
                    sDirs(i) = oDirInfo2.FullName
                    i = i + 1
                End If
            Next
            ' When no folder is kept, i is 0 and the bounds 0 To -1 give an empty array, so the
            ' loop below does not run.
            ReDim Preserve sDirs(0 To i - 1)

            If Not sDirs Is Nothing Then
                If sDirs.Length > 0 Then
                    For i = LBound(sDirs) To UBound(sDirs)
                        ' Folders get image 3, image 4 when selected, and no checkbox; the
                        ' recursion fills each folder before moving on to its next sibling.
                        oTreeItem2 = oTreeItem.Nodes.Add(GetFileName(sDirs(i)))
                        oTreeItem2.ImageIndex = 3
                        TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oTreeItem2)
                        oTreeItem2.SelectedImageIndex = 4
                        BrowseDirs(sDirs(i), oTreeItem2)
                    Next
                End If
            End If

            ' Files come after folders and keep their checkbox, so they are the only nodes the
            ' user can check.
            sFiles = System.IO.Directory.GetFiles(sFolderName)
            If Not sFiles Is Nothing Then
                If sFiles.Length > 0 Then
                    For i = LBound(sFiles) To UBound(sFiles)
                        oTreeItem2 = oTreeItem.Nodes.Add(GetFileName(sFiles(i)))
                        oTreeItem2.ImageIndex = 5
                        oTreeItem2.SelectedImageIndex = 5
                    Next
                End If
            End If

        Catch eExUnauth As UnauthorizedAccessException
            ' An unreadable folder shows a message and leaves its remaining entries out; the walk
            ' goes on with its siblings, because each recursive call has its own handler.
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.DIR_READ_ERROR, eExUnauth.Message, Me)
        Catch eEx As Exception
            ' Other general I/O errors get the same message; anything else is reported as a bug.
            If modExceptionHandling.IsGenIOException(eEx) Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.DIR_READ_ERROR, eEx.Message, Me)
            Else
                Dim oFrmBug As New frmSendError
                With oFrmBug
                    .FormNameForBug = "frmIgnore"
                    .SubroutineNameForBug = "BrowseDirs"
                    .ErrDescriptionForBug = eEx.Message
                    .Errn = -1
                    .ErrStacktrace = eEx.StackTrace
                    .Errp = eEx.Source
                End With
                oFrmBug.ShowDialog()
            End If
        End Try
    End Function

    Private Function GetDirectoryListing(ByVal sFolderName As String)

        Try
            Dim i As Integer

            ' This method runs on thdListing, so every control access below goes through Invoke on
            ' the UI thread.
            oFTP.SetFTPTimeOut(50, 50)

            ' The session stays open between listings, so the connect step runs only for the first
            ' listing or when IsConnected reports False.
            If Not oFTP.IsConnected() Then
                Me.llblWait.Invoke(New frmInclude.llblSetTextDelegate(AddressOf llblSetText), "Connecting to FTP server..... Please wait or click here to cancel ")
                ' ConnectToServer has already reported its own error, so this branch only restores
                ' the cursor and hides the panel.
                If Not ConnectToServer(oIConnectionParams) Then
                    Me.trvList.Invoke(New MethodInvoker(AddressOf Me.SetListCursorArrow))
                    Me.llblWait.Invoke(New frmInclude.llblHidedelegate(AddressOf Me.llblHide))
                    Exit Function
                End If
            End If

            Me.llblWait.Invoke(New frmInclude.llblSetTextDelegate(AddressOf llblSetText), New Object() {"Retreiving remote listing..... Please wait or click here to cancel "})
            ' The blocking call runs off the UI thread, so the form keeps responding and the Stop
            ' button can abort it.
            oFTPListing = oFTP.GetDirectoryListing(sFolderName)
            Me.llblWait.Invoke(New frmInclude.llblHidedelegate(AddressOf Me.llblHide))

            'First add the directories.
            For i = 1 To oFTPListing.Count()
                ' Folders are added first, skipping the . and .. entries; AddNode gives each one a
                ' dummy child so it can be expanded and listed later.
                If oFTPListing.Item(i).m_sFileName <> "." And oFTPListing.Item(i).m_sFileName <> ".." And oFTPListing.Item(i).m_bDirectory Then
                    Me.trvList.Invoke(New frmInclude.AddNodedelegate(AddressOf Me.AddNode), oAddToTreeNode, oFTPListing.Item(i).m_sFileName, True, oFTPListing.Item(i).m_sAttrib, oFTPListing.Item(i).m_sDate, oFTPListing.Item(i).m_sTime, oFTPListing.Item(i).m_lSize)
                End If
            Next
            'Add files.
            For i = 1 To oFTPListing.Count()
                ' Then every entry that is not a folder, so in each listed folder the subfolders
                ' come before the files.
                If Not oFTPListing.Item(i).m_bDirectory Then
                    Me.trvList.Invoke(New frmInclude.AddNodedelegate(AddressOf Me.AddNode), oAddToTreeNode, oFTPListing.Item(i).m_sFileName, False, oFTPListing.Item(i).m_sAttrib, oFTPListing.Item(i).m_sDate, oFTPListing.Item(i).m_sTime, oFTPListing.Item(i).m_lSize)
                End If
            Next

            Me.llblWait.Invoke(New frmInclude.llblHidedelegate(AddressOf Me.llblHide))
            Me.trvList.Invoke(New MethodInvoker(AddressOf Me.SetListCursorArrow))
        Catch thrInter As Threading.ThreadAbortException
            ' Reached when Stop, OK, Cancel or a refresh aborts the thread; only the cursor and
            ' the panel are restored, and nodes already added stay in the tree.
            Me.trvList.Invoke(New MethodInvoker(AddressOf Me.SetListCursorArrow))
            llblWait.Invoke(New frmInclude.llblHidedelegate(AddressOf Me.llblHide))
        Catch eEx As Exception
            Me.trvList.Invoke(New MethodInvoker(AddressOf Me.SetListCursorArrow))
            ' The message box is raised on the UI thread through Me.Invoke, and then the thread
            ' aborts itself.
            Me.Invoke(New frmInclude.llblSetTextDelegate(AddressOf Me.ShowListingError), New Object() {eEx.Message})
            Me.llblWait.Invoke(New frmInclude.llblHidedelegate(AddressOf Me.llblHide))
            System.Threading.Thread.CurrentThread.Abort()
        End Try
    End Function

    Private Function TraverseTree(ByVal oTreeNode As TreeNode)

        Try

            Dim oTreeItem As New TreeNode
            Dim oIgnoreRec As udtIgnoreRec
            Dim oListItem As New ListViewItem

            ' A node with no children has nothing to scan.
            If Not oTreeNode.FirstNode Is Nothing Then
                oTreeItem = oTreeNode.FirstNode()
            Else
                Exit Function
            End If

            ' The first pass over the direct children adds each checked leaf that is not already
            ' included; folders do not qualify, because they either have children or carry no
            ' checkbox.
            While Not oTreeItem Is Nothing
                If oTreeItem.FirstNode Is Nothing And oTreeItem.Checked And Me.m_oIncludeList.IsExisting(oTreeItem.FullPath, IgnoreType.FILE) < 0 Then
                    ' The stored location follows oOperIgnore while the shown column follows
                    ' bIsRemoteList; FillRemoteTree and FillLocalTree set the two together.
                    If Me.oOperIgnore = OperIgnore.LOCAL Then
                        oIgnoreRec.m_bIsLocal = True
                    Else
                        oIgnoreRec.m_bIsLocal = False
                    End If
                    oIgnoreRec.m_iType = IgnoreType.FILE
                    oIgnoreRec.m_sName = oTreeItem.Text
                    oIgnoreRec.m_sPathOrDesc = oTreeItem.FullPath
                    Me.m_oIncludeList.Add(oIgnoreRec)
                    oListItem = Me.lstFileIgnore.Items.Add(oTreeItem.Text)
                    oListItem.ImageIndex = 5
                    If bIsRemoteList Then
                        oListItem.SubItems.Add("Remote")
                    Else
                        oListItem.SubItems.Add("Local")
                    End If
                    oListItem.SubItems.Add(oTreeItem.FullPath)
                End If
                If oTreeItem.NextNode() Is Nothing Then Exit While
                oTreeItem = oTreeItem.NextNode()
            End While

            ' The second pass recurses into every child that has children, so the files of one
            ' level are added before those of its subfolders.
            oTreeItem = oTreeNode.FirstNode

            While Not oTreeItem Is Nothing
                If Not (oTreeItem.FirstNode Is Nothing) Then
                    TraverseTree(oTreeItem)
                End If
                If oTreeItem.NextNode() Is Nothing Then Exit While
                oTreeItem = oTreeItem.NextNode()
            End While

        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "traverseTree"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()

        End Try
    End Function

    Private Function ConnectToServer(ByVal objConnectionParams As modIgnoreConnection.udtIgnoreConnectionParams) As Boolean

        Try
            Dim oGStgs As frmSettings.udtGeneralSettings
            ' Keep-alive settings are read from the general settings and applied before every
            ' connect.
            oGStgs = modUtilFuns.RegGetGeneralSettings()
            oFTP.SetFTPKeepAliveSettings(oGStgs.m_bEnableKeepAlive, oGStgs.m_iKeepAliveIntervalSecs, oGStgs.m_sKeepAliveCommand)
            ' Each proxy type maps to its own FTPConnect overload, which takes the matching proxy,
            ' authentication or dial-up fields.
            Select Case objConnectionParams.m_iProxyType
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                    objConnectionParams.m_sPassWord, objConnectionParams.m_iServerPort, _
                    Nothing, objConnectionParams.m_bActive, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                    objConnectionParams.m_sPassWord, objConnectionParams.m_sProxyName, _
                    objConnectionParams.m_iServerPort, objConnectionParams.m_iProxyPort, _
                    Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    oFTP.FTPConnect(True, objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                    objConnectionParams.m_sPassWord, objConnectionParams.m_sProxyName, _
                    objConnectionParams.m_iServerPort, objConnectionParams.m_iProxyPort, _
                    Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                    objConnectionParams.m_sPassWord, objConnectionParams.m_sProxyName, _
                    objConnectionParams.m_bUseAunthentication, _
                    objConnectionParams.m_iServerPort, _
                    objConnectionParams.m_iProxyPort, _
                    objConnectionParams.m_sLoginName, _
                    objConnectionParams.m_sLoginPassWord, _
                    Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    oFTP.FTPConnect(objConnectionParams.m_sHostName, objConnectionParams.m_sUserName, _
                    objConnectionParams.m_sPassWord, objConnectionParams.m_bAutoDialUp, _
                    objConnectionParams.m_sDialUpConnectionName, _
                    objConnectionParams.m_iServerPort, Nothing, False, False)
            End Select
            ' Reached only when FTPConnect did not throw.
            Return True
        Catch thredI As Threading.ThreadAbortException
            ' The runtime raises ThreadAbortException again when this catch block ends, so the
            ' abort handler in GetDirectoryListing still runs.
            Return False
        Catch FTPEx As FtpException
            ' After the message is shown through Invoke, the function ends without a Return and
            ' gives False, its default; the bug-report path ends the same way.
            Me.Invoke(New frmInclude.llblSetTextDelegate(AddressOf Me.ShowConnectError), New Object() {FTPEx.Message})
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "connectToServer"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try

    End Function

    Public Function FillTreeWithCache(ByVal oTreeView As TreeView)
        Try

            Dim oItem As New TreeNode
            Dim oCacheItem1 As New cRemoteTreeNode

            ' Rebuilds trvList from a cached tree whose nodes are cRemoteTreeNode. CacheAddNode
            ' moves the cache's selected node during its walk, so the selection is reset to the
            ' root both before and after the call.
            oTreeView.SelectedNode = oTreeView.Nodes(0)
            With Me.trvList
                .Nodes.Clear()
                ' The new root takes the text of the cache root and the remote-root image.
                oItem = .Nodes.Add(oTreeView.SelectedNode.Text)
                oItem.ImageIndex = 11
                TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oItem)
                oItem.SelectedImageIndex = 1
                ' Copies the cached folders under the new root, recursing through each folder's
                ' subfolders.
                CacheAddNode(oTreeView, .Nodes(0))

                oTreeView.SelectedNode = oTreeView.Nodes(0)
                ' Root-level files are copied with image 5 and the same '*'-joined Tag that the
                ' properties dialog reads.
                For Each oCacheItem1 In oTreeView.SelectedNode.Nodes
                    If Not oCacheItem1.bDirectory Then
                        oItem = .Nodes(0).Nodes.Add(oCacheItem1.Text)
                        oItem.ImageIndex = 5
                        oItem.SelectedImageIndex = 5
                        ' The size is appended with & here, while AddNode uses Trim(Str()); both
                        ' produce digits with no leading space.
                        oItem.Tag = oCacheItem1.szAttributes & "*" & oCacheItem1.szDate & "*" & oCacheItem1.szTime & "*" & oCacheItem1.lSize
                    End If
                Next
                .Nodes(0).Expand()
            End With
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "fillTreeWithCache"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    Public Function CacheAddNode(ByVal oTreeView As TreeView, ByVal oTreeNode As TreeNode)
        Try
            Dim oCacheItem As New cRemoteTreeNode
            Dim oItem As New TreeNode

            ' Copies the folder children of the cache's selected node under oTreeNode, moving the
            ' cache selection into each folder before recursing into it.
            For Each oCacheItem In oTreeView.SelectedNode.Nodes
                If oCacheItem.bDirectory Then
                    oItem = oTreeNode.Nodes.Add(oCacheItem.Text)
                    oItem.ImageIndex = 3
                    TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oItem)
                    oItem.SelectedImageIndex = 4
                    oTreeView.SelectedNode = oCacheItem
                    oItem.Tag = oCacheItem.szAttributes & "*" & oCacheItem.szDate & "*" & oCacheItem.szTime & "*" & oCacheItem.lSize
                    CacheAddNode(oTreeView, oItem)
                End If
            Next

            ' Then copies the non-folder children of whichever node the cache selection points at
            ' after that recursion.
            For Each oCacheItem In oTreeView.SelectedNode.Nodes
                If Not oCacheItem.bDirectory Then
                    oItem = oTreeNode.Nodes.Add(oCacheItem.Text)
                    oItem.ImageIndex = 5
                    oItem.SelectedImageIndex = 5
                    oItem.Tag = oCacheItem.szAttributes & "*" & oCacheItem.szDate & "*" & oCacheItem.szTime & "*" & oCacheItem.lSize
                End If
            Next
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "CacheAddNode"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    Private Function AddNode(ByVal oTreeNode As TreeNode, ByVal sItemName As String, ByVal bIsFolder As Boolean, ByVal sAttribString As String, ByVal sDate As String, ByVal sTime As String, ByVal lFileSize As Long)

        Try
            Dim oItem As New TreeNode
            ' Runs on the UI thread, through Invoke from GetDirectoryListing.
            oItem = oTreeNode.Nodes.Add(sItemName)
            If bIsFolder Then
                oItem.ImageIndex = 3
                ' The dummy child gives the folder an expand glyph and tells trvList_BeforeExpand
                ' that the folder has not been listed yet.
                oItem.Nodes.Add(m_sDummyString)
                oItem.SelectedImageIndex = 4
                TreeViewExtend.TreeViewExtender.RemoveCheckBoxFromNode(oItem)
                ' Str puts a leading space before a positive number, which Trim removes: Str(2048)
                ' gives " 2048", and the stored size is "2048".
                oItem.Tag = sAttribString & "*" & sDate & "*" & sTime & "*" & Trim(Str(lFileSize))
            Else
                oItem.ImageIndex = 5
                oItem.SelectedImageIndex = 5
                oItem.Tag = sAttribString & "*" & sDate & "*" & sTime & "*" & Trim(Str(lFileSize))
            End If
            ' Expanding the parent after each add shows entries as they arrive. Its first child is
            ' now a real entry, so the BeforeExpand this raises starts no listing and only resets
            ' the cursor.
            oTreeNode.Expand()
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "AddNode"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try

    End Function

    Private Function llblHide()
        Try

            With Me
                ' Acts only in the remote view. After a switch to the local or extension view,
                ' that view's Fill method has already hidden the panel, and its controls stay
                ' visible.
                If .oOperIgnore = OperIgnore.REMOTE Then
                    .oCustProgBar.AutoStop()
                    .llblWait.Hide()
                    .lstExtension.Hide()
                    .trvLocalList.Hide()
                End If
            End With
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "llblHide"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    Private Function llblSetText(ByVal sText As String)
        Try
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "llblSetText"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' MethodInvoker target used by the listing thread when it finishes, fails or is aborted.
    ''' </summary>
    Private Sub SetListCursorArrow()
        Me.trvList.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Called through Me.Invoke, so the message box belongs to the UI thread.
    ''' </summary>
    Private Function ShowListingError(ByVal sText As String)
        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_CANT_GET_LIST, sText, Me)
    End Function

    ''' <summary>
    ''' Called through Invoke from ConnectToServer, which runs on the listing thread.
    ''' </summary>
    Private Function ShowConnectError(ByVal sText As String)
        ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.FTP_CANT_CONNECT, sText, Me)
    End Function

    Private Function GetFileName(ByVal sFullPath As String, Optional ByVal sSeparator As String = "\") As String

        Try
            ' CType to Char uses the first character of the separator; the host's own separator
            ' also splits. "C:\data\a.txt" gives "a.txt", and a path ending in "\" gives "".
            Dim sParts() As String = sFullPath.Split(CType(sSeparator, Char), IO.Path.DirectorySeparatorChar)
            ' The last part is the name; a path with no separator comes back whole.
            Return sParts(UBound(sParts))
        Catch eEx As Exception
            Dim oFrmBug As New frmSendError
            With oFrmBug
                .FormNameForBug = "frmIgnore"
                .SubroutineNameForBug = "GetFileName"
                .ErrDescriptionForBug = eEx.Message
                .Errn = -1
                .ErrStacktrace = eEx.StackTrace
                .Errp = eEx.Source
            End With
            oFrmBug.ShowDialog()
        End Try
    End Function

    Private Sub ShowLocaLProps(ByVal sLocalPath As String)

        Dim Info As New modLocalPropertyPage.SHELLEXECUTEINFO

        ' cbSize must hold the structure size for the shell call, and Len gives that size for the
        ' VB structure.
        Info.cbSize = Len(Info)
        Info.fMask = 1100
        ' The Properties verb makes the shell show the file's property sheet instead of opening
        ' the file.
        Info.lpVerb = "Properties"
        Info.lpFile = sLocalPath

        modLocalPropertyPage.ShellExecuteEx(Info)

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Expands every node of the current tree; the extension view has nothing to expand.
        If oOperIgnore = OperIgnore.LOCAL Then
            trvLocalList.ExpandAll()
        ElseIf oOperIgnore = OperIgnore.REMOTE Then
            trvList.ExpandAll()
        End If
    End Sub

    Private Sub llblWait_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles llblWait.Resize
        ' Stacks label, bar and button with 10-pixel gaps and right-aligns the button. For a panel
        ' 300 wide, the label spans 10 to 290 at top 10, the bar sits at top 60, and the button
        ' sits at top 80 with left 215.
        lblWaitText1.Top = 10
        lblWaitText1.Left = 10
        lblWaitText1.Width = llblWait.Width - 20
        oCustProgBar.Top = lblWaitText1.Top + lblWaitText1.Height + 10
        oCustProgBar.Left = 10
        oCustProgBar.Width = llblWait.Width - 20
        btnWaitCancel.Top = oCustProgBar.Top + oCustProgBar.Height + 10
        btnWaitCancel.Left = llblWait.Width - (btnWaitCancel.Width + 10)
    End Sub

    Private Sub lstFileIgnore_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFileIgnore.Enter
        ' Focus tracking for mnuSelectAll_Click; the extension list is chosen whenever the file
        ' list does not have focus.
        m_bIsIncludeSelected = True
    End Sub

    Private Sub lstFileIgnore_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFileIgnore.Leave
        m_bIsIncludeSelected = False
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        Dim i As Integer
        ' Selects rows rather than checking them, so the single-row removal handlers, which work
        ' on selected rows, then act on every row of that list.
        If m_bIsIncludeSelected Then
            For i = 0 To lstFileIgnore.Items.Count - 1
                lstFileIgnore.Items(i).Selected = True
            Next
        Else
            For i = 0 To lstExtIgnore.Items.Count - 1
                lstExtIgnore.Items(i).Selected = True
            Next
        End If
    End Sub

#End Region

End Class

End Namespace
