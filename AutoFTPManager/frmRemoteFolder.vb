' A modal dialog for browsing an FTP server's folder tree and picking one folder; on OK the chosen
' path is left in m_sProfileRemoteFolder and DialogResult is OK. Connection details come from raw
' settings, an existing engine, or a profile record, and ConnectToServer uses the profile whenever
' its host name is set. OnLoad starts a worker thread that connects, reads the current directory
' and lists its subfolders; expanding a not-yet-listed node starts a fresh worker running
' ExpandNode. The workers change the tree by invoking AddNode, SelectNode and CollapseTreeView on
' the form's thread; SelectNode must run first because it sets tvnLast, the parent that AddNode
' fills. Stop, Cancel, OK and closing all end the worker with Thread.Abort.
Option Strict Off
Option Explicit On
Imports AFMSocksFtpCls
Imports System.Threading
Namespace AutoFTPManager
Public Class frmRemoteFolder

    ''' <summary>
    ''' Stores raw connection settings, which ConnectToServer uses only when no profile host name is
    ''' set. The FTP port defaults to 21 and the proxy port to 1080. Nothing connects here; the
    ''' engine is created in OnLoad and connected on the worker thread.
    ''' </summary>
    Public Sub New(ByVal sHostNm As String, ByVal sUserNm As String, _
                        ByVal sPassWd As String, ByVal iSocksTypeParam As FTPConnectionTypes, _
                        Optional ByVal sProxyName As String = "", _
                        Optional ByVal iFTPServerPortParam As Integer = 21, _
                        Optional ByVal iProxyPortParam As Integer = 1080, _
                        Optional ByVal bUseSock5AuthParam As Boolean = False, _
                        Optional ByVal sSock5UNm As String = Nothing, _
                        Optional ByVal sSock5Pass As String = Nothing, Optional ByVal bActive As Boolean = False, _
                        Optional ByVal bAutoDialupParam As Boolean = False, _
                        Optional ByVal sDialUpConnectionNameParam As String = Nothing)
        '------------------------------
        sFTPServer = sHostNm
        sUserName = sUserNm
        sPassword = sPassWd
        iSocksType = iSocksTypeParam
        sProxyHost = sProxyName
        iFTPServerPort = iFTPServerPortParam
        iProxyPort = iProxyPortParam
        bUseSock5Auth = bUseSock5AuthParam
        sSOCKv5UserName = sSock5UNm
        sSOCKv5Password = sSock5Pass
        bActiveConnection = bActive
        bAutoDialup = bAutoDialupParam
        sDialUpConnectionName = sDialUpConnectionNameParam
        '------------------------------
        InitializeComponent() 'This call is required by the Windows Form Designer.
    End Sub

    ''' <summary>
    ''' Reuses a caller's engine: OnLoad creates a new engine only when this is Nothing, and the
    ''' workers skip connecting when the engine already reports IsConnected. Only the reference is
    ''' stored, so the listing runs on the caller's engine.
    ''' </summary>
    Public Sub New(ByRef objFTP As CSocksFTPEngine)
        '------------------------------------------
        objProfileFTP = objFTP

        InitializeComponent() 'This call is required by the Windows Form Designer.
    End Sub

    ''' <summary>
    ''' Keeps a profile record whose fields drive ConnectToServer whenever its m_sHostName is not
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal objProfile As AFMProfileFunctions.modProfile.udtProfileRec)
        '---------------------------------------
        m_objProfile = objProfile
        '------------------------------
        InitializeComponent() 'This call is required by the Windows Form Designer.
    End Sub

    '------------------------------
    Public m_sProfileRemoteFolder As String
    '------------------------------
    Private WithEvents objProfileFTP As CSocksFTPEngine
    Private m_objProfile As AFMProfileFunctions.modProfile.udtProfileRec
    Private sFTPServer As String
    Private sUserName As String
    Private sPassword As String
    Private iSocksType As modFTPDecl.FTPConnectionTypes
    Private sProxyHost As String
    Private iFTPServerPort As Integer
    Private iProxyPort As Integer
    Private bUseSock5Auth As Boolean
    Private sSOCKv5UserName As String
    Private sSOCKv5Password As String
    Private bActiveConnection As Boolean
    Private sDialUpConnectionName As String
    Private bAutoDialup As Boolean

    ''' <summary>
    ''' Bound to CallGetHierarchyOfRemote and started once by OnLoad. BeforeExpand replaces it with
    ''' a new Thread for each expansion, because a finished Thread cannot be started again. OK,
    ''' Cancel, Stop and OnClosing all abort whichever thread this field holds at the time.
    ''' </summary>
    Private thdGetHierarchy As New System.Threading.Thread(AddressOf CallGetHierarchyOfRemote)
    ''' <summary>
    ''' Parent node that AddNode attaches new folders to. SelectNode sets it to the node whose path
    ''' matches the folder being listed. It is shared between the form's thread and ExpandNode,
    ''' which reads its first child directly.
    ''' </summary>
    Private tvnLast As New TreeNode
    ''' <summary>
    ''' Node the user asked to expand; ExpandNode reselects and re-expands it once its listing is
    ''' in.
    ''' </summary>
    Private tvnExpandNode As New TreeNode
    ''' <summary>
    ''' These three controls form the wait panel inside lblLoading; they are created in code and
    ''' laid out by lblLoading_Resize.
    ''' </summary>
    Private WithEvents lblWaitText1 As New System.Windows.Forms.Label
    Private WithEvents btnWaitCancel As New System.Windows.Forms.Button
    Private WithEvents oCustProgBar As New cCustProgBar
    ''' <summary>
    ''' Server path handed from BeforeExpand to ExpandNode, with the leading character stripped when
    ''' the root node is "/".
    ''' </summary>
    Private sDblClckFolderName As String
    ''' <summary>
    ''' Gate for BeforeExpand: it is False while SelectNode runs ExpandAll and CollapseAll, and
    ''' while BeforeExpand expands a node itself, so those programmatic expansions do not start
    ''' listings.
    ''' </summary>
    Private bExpandNode As Boolean
    Private bAllowExpandOfNode As Boolean
    ''' <summary>
    ''' Set by Cancel so a connection failure caused by the abort does not also raise an error
    ''' message.
    ''' </summary>
    Private bCancelClicked As Boolean = False

    ''' <summary>
    ''' Placeholder child added under each listed subfolder so it shows an expand glyph; while it is
    ''' the first child, the folder's contents have not been fetched yet.
    ''' </summary>
    Private Const m_sDummyString As String = "Dummy1234"

    ''' <summary>
    ''' These delegates let the worker threads run tree updates on the form's thread through Invoke.
    ''' </summary>
    Public Delegate Sub AddNodeDelegate(ByVal sText As String)
    Public Delegate Sub SelectNodeDelegate(ByVal sText As String)

    Public Delegate Sub CallGetHierarchyOfRemoteDelegate()
    Public Delegate Sub CollapseTreeViewDelegate()

    ''' <summary>
    ''' Builds the chosen path from the selected node's FullPath. The tree's PathSeparator joins the
    ''' node texts. When the root text is "/", the first character is dropped so the root's slash is
    ''' not doubled; with a "/" separator, root "/" and child "pub" give "//pub", which becomes
    ''' "/pub". The root itself keeps "/".
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '-------------------------------------------------
        Try
            ' With nothing selected the dialog stays open and no path is set.
            If trvRemote.SelectedNode Is Nothing Then
                'You have not selected a server/folder from the remote server listing.  Please expand the folder listing and select the required folder.
                ShowMsgBox(AFM_Messages.msg_154_Remote_Folder_No_Selected_Err, Me)
                Exit Sub
            End If
            If trvRemote.Nodes(0).Text = "/" Then
                If trvRemote.Nodes(0) Is trvRemote.SelectedNode Then
                    m_sProfileRemoteFolder = trvRemote.SelectedNode.FullPath
                Else
                    m_sProfileRemoteFolder = Mid$(trvRemote.SelectedNode.FullPath, 2)
                End If
            Else
                m_sProfileRemoteFolder = trvRemote.SelectedNode.FullPath
            End If
            ' Ends any listing still running before the form closes, so the worker does not invoke
            ' onto a disposed form.
            thdGetHierarchy.Abort()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As ThreadAbortException
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Raises bCancelClicked before aborting, so the worker's connect handler sees it and shows no
    ''' error.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '----------------------------------------------------------------------------------------------------------
        Try
            bCancelClicked = True
            thdGetHierarchy.Abort()
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As ThreadAbortException
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    Private Sub lblLoading_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLoading.LinkClicked
        '----------------------------------------------------------------------------------------
        Try
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "lblLoading_LinkClicked"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The engine must exist before the worker starts, because CallGetHierarchyOfRemote uses
    ''' objProfileFTP at once.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        '---------------------------------------------------
        Try
            If objProfileFTP Is Nothing Then
                objProfileFTP = New CSocksFTPEngine
            End If
            ' Shows the form and pumps messages before starting the worker, so the window handle
            ' exists when the worker calls Invoke. OK stays disabled until the first listing
            ' finishes.
            Me.Show()
            Me.lblLoading.Size = Me.trvRemote.Size
            Me.cmdOK.Enabled = False
            Application.DoEvents()
            thdGetHierarchy.Name = "Remote folder browser thread"
            thdGetHierarchy.Start()

            lblWaitText1.Text = "Retrieving remote listing..... Please wait or click the 'Stop' button to stop."
            btnWaitCancel.Text = "&Stop"

            ' The wait text, progress bar and Stop button sit inside lblLoading, which is sized to
            ' cover the tree and hidden when a listing completes.
            lblLoading.Controls.Add(lblWaitText1)
            lblLoading.Controls.Add(oCustProgBar)
            lblLoading.Controls.Add(btnWaitCancel)

            lblWaitText1.Height = 40
            btnWaitCancel.Size = New Size(75, 23)

            btnWaitCancel.BackColor = Control.DefaultBackColor
            btnWaitCancel.ForeColor = Control.DefaultForeColor

            oCustProgBar.FillColor1 = System.Drawing.SystemColors.Highlight
            oCustProgBar.FillColor2 = System.Drawing.SystemColors.HighlightText
            oCustProgBar.Height = 15
            oCustProgBar.AutoProgress = True
            ' Hooked up by hand because the button is created in code and has no Handles clause.
            AddHandler btnWaitCancel.Click, AddressOf Me.btnWaitCancel_Click
            ' Lays out the wait panel now, because setting its size earlier may not raise Resize
            ' after the child controls exist.
            Call lblLoading_Resize(lblLoading, New EventArgs)

        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Starts a background listing only for nodes that have never been fetched. Such a node's first
    ''' child is the placeholder, or it has no children at all. Expanding an already-listed node
    ''' goes ahead with no server call.
    ''' </summary>
    Private Sub trvRemote_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvRemote.BeforeExpand
        '---------------------------------------------------------------------------------------------------------------------------------------------
        Try
            ' Programmatic expansions from SelectNode, or from this handler's own Expand call, end
            ' here.
            If Not bExpandNode Then
                Exit Sub
            End If
            ' A node with no children passes this check and is fetched again, which is the case
            ' for a folder whose last listing held no subfolders.
            If e.Node.GetNodeCount(False) > 0 Then
                If e.Node.FirstNode.Text <> m_sDummyString Then
                    Exit Sub
                End If
            End If
            ' Only one worker runs at a time; expanding during a listing is refused instead of
            ' queued.
            If thdGetHierarchy.IsAlive Then
                e.Cancel = True
                Exit Sub
            End If
            tvnExpandNode = e.Node
            If trvRemote.Nodes(0).Text = "/" Then
                sDblClckFolderName = Mid$(e.Node.FullPath, 2)
            Else
                sDblClckFolderName = e.Node.FullPath
            End If
            ' The gate is lowered before Expand so any re-entry of this handler returns at once.
            ' The node opens showing its placeholder while the listing runs, and SelectNode raises
            ' the gate again.
            bExpandNode = False
            e.Node.Expand()
            lblLoading.Show()
            Me.cmdOK.Enabled = False
            ' A new Thread object is needed because the previous one cannot be restarted.
            thdGetHierarchy = New Threading.Thread(AddressOf ExpandNode)
            thdGetHierarchy.Name = "Remote folder browser thread"
            thdGetHierarchy.Start()
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "trvRemote_BeforeExpand"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Stacks the wait controls down the panel, 10 pixels apart. The text sits at Top 10 and is 40
    ''' tall, so the 15-pixel bar sits at 60 and the button at 85. The text and bar fill the panel
    ''' width less 10 pixels on each side.
    ''' </summary>
    Private Sub lblLoading_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLoading.Resize
        lblWaitText1.Top = 10
        lblWaitText1.Left = 10
        lblWaitText1.Width = lblLoading.Width - 20
        oCustProgBar.Top = lblWaitText1.Top + lblWaitText1.Height + 10
        oCustProgBar.Left = 10
        oCustProgBar.Width = lblLoading.Width - 20
        btnWaitCancel.Top = oCustProgBar.Top + oCustProgBar.Height + 10
        btnWaitCancel.Left = lblLoading.Left + lblLoading.Width - (btnWaitCancel.Width + 10)
    End Sub

    ''' <summary>
    ''' Aborts the worker only in the Running or WaitSleepJoin states; an unstarted or finished
    ''' thread is left alone. Closing itself is never cancelled here.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        '-------------------------------------------------------------------------------
        If Not thdGetHierarchy Is Nothing Then
            If thdGetHierarchy.ThreadState = ThreadState.Running Or thdGetHierarchy.ThreadState = ThreadState.WaitSleepJoin Then
                thdGetHierarchy.Abort()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread to list one folder and add its subfolders under that folder's
    ''' node. It connects if needed, fetches the listing, and points tvnLast at sFolderName's node
    ''' through SelectNode. It then adds each subfolder other than "." and "..". On a connection
    ''' failure the form is closed with Cancel; on a listing failure it shows a message and leaves
    ''' the tree as it is.
    ''' </summary>
    Private Sub GetHierarchyOfRemote(ByVal tvnNode As TreeNode, ByVal sFolderName As String)
        '---------------------------------------------------------------------------------
        Try
            Dim i As Integer
            Dim objNewFolder As New cFTPDirList
            Dim sNodeFolder As String
            Dim oNewNode As New TreeNode
            ' CallGetHierarchyOfRemote has already connected by this point, so this branch runs
            ' only if the connection has dropped since.
            If Not objProfileFTP.IsConnected Then
                Try
                    If Not ConnectToServer() Then
                        Me.Invoke(New MethodInvoker(AddressOf Close))
                        Exit Sub
                    End If
                Catch ex As ThreadAbortException
                Catch e As Exception
                    If Not bCancelClicked Then
                        MsgBox(e.Message, MsgBoxStyle.Critical, "Could not connect")
                    End If
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Me.Invoke(New MethodInvoker(AddressOf Close))
                    Exit Sub
                End Try
            End If
            Try

                ' The listing is fetched before any tree change, so a failed listing leaves no
                ' partial nodes.
                objNewFolder = objProfileFTP.GetDirectoryListing(sFolderName)

            Catch ex As ThreadAbortException
                'We dont want the else code below to execute as we are only
                'aborting the thread.
                Exit Sub
            Catch ex As Exception
                'If this exception caught when we are closing down the form
                'Dont show this msgbox.
                If ex.Message <> "Thread was being aborted." Then
                    'Unable to obtain remote folder listing: [|].
                    ShowMsgBoxWithOneString(AFM_Messages.msg_157_unable_to_Obtain_Remote_FolderListing, _
                        ex.Message, Me)
                End If
                Exit Sub
            End Try

            Application.DoEvents()

            'Add the current directory first.
            trvRemote.Invoke(New SelectNodeDelegate(AddressOf SelectNode), sFolderName)

            ' The listing's items are indexed from 1 to Count.
            For i = 1 To objNewFolder.Count()
                sNodeFolder = objNewFolder.Item(i).m_sParentDir & "/" & _
                              objNewFolder.Item(i).m_sFileName
                ' Only directories are added, and the "." and ".." entries are skipped so the tree
                ' does not loop back on itself.
                If objNewFolder.Item(i).m_bDirectory And _
                      Not (objNewFolder.Item(i).m_sFileName = "." Or _
                      objNewFolder.Item(i).m_sFileName = "..") Then
                    trvRemote.Invoke(New AddNodeDelegate(AddressOf AddNode), _
                                    New Object() {objNewFolder.Item(i).m_sFileName})
                    Application.DoEvents()
                    ' Repeats the path search after each insertion so tvnLast again points at the
                    ' folder being filled before the next AddNode.
                    trvRemote.Invoke(New SelectNodeDelegate(AddressOf SelectNode), sFolderName)

                End If
            Next i
            ' Folds the tree back down once all children are in, leaving only the selected node's
            ' ancestors open.
            trvRemote.Invoke(New CollapseTreeViewDelegate(AddressOf CollapseTreeView))

        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "GetHierarchyOfRemote"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Entry point of the first worker thread. It connects if needed, asks the server for its
    ''' current directory, and adds that path as the root node. It then fills the root through
    ''' GetHierarchyOfRemote and finally hides the wait panel and enables OK.
    ''' </summary>
    Public Sub CallGetHierarchyOfRemote()
        '--------------------------------
        Dim sHost As String
        Dim tvnEmptyNode As New TreeNode
        Try
            If Not objProfileFTP.IsConnected Then
                ' Timeouts are set before the first connect attempt; a reused engine that is
                ' already connected keeps its own timeouts.
                objProfileFTP.SetFTPTimeOut(50, 50)
                ' This runs on the worker thread: the message and the close go to the form's own
                ' thread.
                Try
                    ' When ConnectToServer returns False it has already reported the problem, so
                    ' the form just closes.
                    If Not ConnectToServer() Then
                        Me.Invoke(New MethodInvoker(AddressOf Close))
                        Exit Sub
                    End If
                Catch ex As ThreadAbortException
                Catch e As Exception
                    If Not bCancelClicked Then
                        'Cannot connect to server, [|]
                        Me.Invoke(New MethodInvoker(Sub() ShowMsgBoxWithOneString(AFM_Messages.msg_158_cannot_connect_to_server, e.Message, Me)))
                    End If
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Me.Invoke(New MethodInvoker(AddressOf Close))
                    Exit Sub
                End Try
            End If
            Try

                ' The directory the server reports after login, for example "/", becomes the root
                ' node's text and the first folder listed.
                sHost = objProfileFTP.GetFTPCurrentDirectory

            Catch Ex As FtpException
                'Cannot connect to server, [|]
                ShowMsgBoxWithOneString(AFM_Messages.msg_158_cannot_connect_to_server, Ex.Message, Me)
                Exit Sub
            End Try

            ' With the tree empty, AddNode adds this as the root without a placeholder. SelectNode
            ' then matches it on its FullPath, so tvnLast becomes the root before the listing adds
            ' children.
            trvRemote.Invoke(New AddNodeDelegate(AddressOf AddNode), New Object() {sHost})
            trvRemote.Invoke(New SelectNodeDelegate(AddressOf SelectNode), New Object() {sHost})

            GetHierarchyOfRemote(tvnEmptyNode, sHost)

            ' Runs on the form's thread, because the worker cannot touch these controls directly.
            trvRemote.Invoke(New MethodInvoker(Sub()
                                                   lblLoading.Hide()
                                                   cmdOK.Enabled = True
                                               End Sub))
        Catch ex As ThreadAbortException
            ' An abort from Stop, Cancel or closing ends the thread quietly.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds a folder node. An empty tree gets sText as its root, with no placeholder because the
    ''' root is listed right away. Otherwise the node goes under tvnLast with a placeholder child so
    ''' it can be expanded later.
    ''' </summary>
    Private Sub AddNode(ByVal sText As String)
        '------------------------------------
        Try
            Dim newNode As New TreeNode
            If trvRemote.TopNode Is Nothing Then
                newNode = trvRemote.Nodes.Add(sText)
                Exit Sub
            End If
            If Not tvnLast Is Nothing Then
                newNode = tvnLast.Nodes.Add(sText)
            End If
            newNode.Nodes.Add(m_sDummyString)

        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "AddNode"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Finds the node whose path equals sText and stores it in tvnLast. NextVisibleNode visits only
    ''' nodes in expanded branches, so the tree is fully expanded and hidden during the walk, then
    ''' collapsed and shown again. If no node matches, tvnLast keeps its previous value.
    ''' </summary>
    Private Sub SelectNode(ByVal sText As String)
        '--------------------------------------
        Try
            Dim t As Integer
            Dim tvnNode As New TreeNode
            Dim sFullPath As String
            ' Lowered so ExpandAll does not start listings through BeforeExpand; it is raised
            ' again at the end.
            bExpandNode = False
            Me.trvRemote.Hide()
            trvRemote.ExpandAll()
            If Not trvRemote.Nodes(0) Is Nothing Then
                tvnNode = trvRemote.Nodes(0)
            End If
            If tvnNode Is Nothing Then
                tvnLast = Nothing
                Exit Sub
            End If
            ' The root is compared by its raw FullPath, so a root of "/" matches sText "/".
            If sText = tvnNode.FullPath Then
                tvnLast = tvnNode
            End If
            ' GetNodeCount(True) counts every node, placeholders included, so the walk reaches the
            ' last node. NextVisibleNode returns Nothing past the end, and those steps are
            ' skipped.
            For t = 0 To trvRemote.GetNodeCount(True) - 1
                tvnNode = tvnNode.NextVisibleNode
                If Not tvnNode Is Nothing Then
                    ' Paths are normalised the same way as in cmdOK_Click, by dropping the first
                    ' character under a "/" root, so they match the server paths passed in.
                    If trvRemote.Nodes(0).Text = "/" Then
                        sFullPath = Mid$(tvnNode.FullPath, 2)
                    Else
                        sFullPath = tvnNode.FullPath
                    End If
                    If sText = sFullPath Then
                        tvnLast = tvnNode
                    End If
                End If
            Next t
            trvRemote.CollapseAll()
            Me.trvRemote.Show()
            ' After CollapseAll, EnsureVisible expands only tvnLast's ancestors, leaving the
            ' matched folder in view.
            tvnLast.EnsureVisible()
            bExpandNode = True
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "SelectNode"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Collapses the whole tree and then opens just the path to one node: the selected node, or the
    ''' root's first child when nothing is selected. An empty root leaves everything collapsed.
    ''' </summary>
    Private Sub CollapseTreeView()
        '-------------------------
        Try
            Dim tvnCollapseNode As New TreeNode
            If trvRemote.SelectedNode Is Nothing Then
                tvnCollapseNode = trvRemote.Nodes(0).FirstNode
            Else
                tvnCollapseNode = trvRemote.SelectedNode
            End If
            trvRemote.CollapseAll()
            If Not tvnCollapseNode Is Nothing Then
                tvnCollapseNode.EnsureVisible()
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "CollapseTreeView"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Worker for a single expansion: it lists sDblClckFolderName and adds its subfolders under the
    ''' node being expanded. SelectNode runs first so that tvnLast is that node. On a listing
    ''' failure it shows a message and leaves the placeholder in place, so expanding the node later
    ''' fetches it again.
    ''' </summary>
    Private Sub ExpandNode()
        '----------------------
        Try
            Dim i As Integer
            Dim objNewFolder As New cFTPDirList
            Dim sNodeFolder As String
            trvRemote.Invoke(New SelectNodeDelegate(AddressOf SelectNode), sDblClckFolderName)
            Try

                objNewFolder = objProfileFTP.GetDirectoryListing(sDblClckFolderName)

            Catch ex As ThreadAbortException
                Exit Sub
            Catch ex As Exception
                If ex.Message <> "Thread was being aborted." Then
                    'Unable to obtain remote folder listing: [|].
                    ShowMsgBoxWithOneString(AFM_Messages.msg_157_unable_to_Obtain_Remote_FolderListing, _
                        ex.Message, Me)
                End If
                Exit Sub
            End Try

            ' The placeholder is removed only after a successful listing. Afterwards the node's
            ' first child is a real folder, or there are no children, which BeforeExpand treats as
            ' needing another fetch.
            If tvnLast.FirstNode.Text = m_sDummyString Then
                ' Removal runs through Invoke because the node belongs to the form's tree.
                trvRemote.Invoke(New MethodInvoker(AddressOf tvnLast.FirstNode.Remove))
            End If

            ' Unlike GetHierarchyOfRemote, this loop does not call SelectNode between inserts;
            ' tvnLast stays on the expanded node throughout.
            For i = 1 To objNewFolder.Count()
                If Not objNewFolder.Item(i).m_sFileName = "." And _
                      Not objNewFolder.Item(i).m_sFileName = ".." And _
                      objNewFolder.Item(i).m_bDirectory Then
                    trvRemote.Invoke(New AddNodeDelegate(AddressOf AddNode), _
                                    New Object() {objNewFolder.Item(i).m_sFileName})
                End If
            Next i

            trvRemote.Invoke(New CollapseTreeViewDelegate(AddressOf CollapseTreeView))

            ' Restores the UI and reselects the expanded node. CollapseTreeView folded the tree,
            ' so the node is shown and expanded again here.
            trvRemote.Invoke(New MethodInvoker(Sub()
                                                   lblLoading.Hide()
                                                   Me.cmdOK.Enabled = True
                                                   tvnExpandNode.EnsureVisible()
                                                   tvnExpandNode.Expand()
                                                   trvRemote.SelectedNode = tvnExpandNode
                                                   trvRemote.Focus()
                                               End Sub))
        Catch ex As ThreadAbortException
            ' On Stop the same restore runs, so whatever children were added stay visible and the
            ' dialog becomes usable again.
            trvRemote.Invoke(New MethodInvoker(Sub()
                                                   trvRemote.Focus()
                                                   lblLoading.Hide()
                                                   Me.cmdOK.Enabled = True
                                                   tvnExpandNode.EnsureVisible()
                                                   tvnExpandNode.Expand()
                                                   trvRemote.SelectedNode = tvnExpandNode
                                               End Sub))
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "ExpandNode"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Connects objProfileFTP using the profile when its host name is set, and the raw constructor
    ''' settings otherwise. Each proxy type calls the matching FTPConnect overload, and SOCKS4A is
    ''' told apart from SOCKS4 by its leading True argument. It returns True once the call
    ''' completes; a proxy type outside the five listed makes no call but still returns True. An
    ''' FtpException is shown on the form's thread and yields False, and any other exception ends
    ''' with the default Boolean False.
    ''' </summary>
    Private Function ConnectToServer() As Boolean
        '----------------------------------------
        Try
            If Not m_objProfile.m_sHostName Is Nothing Then
                ' Keep-alive settings from the general settings are applied only on the profile
                ' path.
                Dim udtSettings As frmSettings.udtGeneralSettings = RegGetGeneralSettings()

                objProfileFTP.SetFTPKeepAliveSettings(udtSettings.m_bEnableKeepAlive, udtSettings.m_iKeepAliveIntervalSecs, _
                    udtSettings.m_sKeepAliveCommand)

                Select Case m_objProfile.m_iProxyType
                    Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                        objProfileFTP.FTPConnect(m_objProfile.m_sHostName, _
                            m_objProfile.m_sUserName, m_objProfile.m_sPassWord, _
                            m_objProfile.m_iServerPort, Nothing, m_objProfile.m_bActive, False)
                    Case FTPConnectionTypes.SOCKTYPE_SOCK4
                        objProfileFTP.FTPConnect(m_objProfile.m_sHostName, _
                            m_objProfile.m_sUserName, m_objProfile.m_sPassWord, _
                            m_objProfile.m_sProxyName, m_objProfile.m_iServerPort, _
                            m_objProfile.m_iProxyPort, Nothing, False)

                    Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                        objProfileFTP.FTPConnect(True, _
                        m_objProfile.m_sHostName, _
                            m_objProfile.m_sUserName, m_objProfile.m_sPassWord, _
                            m_objProfile.m_sProxyName, m_objProfile.m_iServerPort, _
                            m_objProfile.m_iProxyPort, Nothing, False)

                    Case FTPConnectionTypes.SOCKTYPE_SOCK5
                        objProfileFTP.FTPConnect(m_objProfile.m_sHostName, _
                            m_objProfile.m_sUserName, m_objProfile.m_sPassWord, _
                            m_objProfile.m_sProxyName, m_objProfile.m_bUseAunthentication, _
                            m_objProfile.m_iServerPort, m_objProfile.m_iProxyPort, _
                            m_objProfile.m_sLoginName, m_objProfile.m_sLoginPassWord, Nothing, False)

                    Case FTPConnectionTypes.SOCKTYPE_DIALUP
                        objProfileFTP.FTPConnect(m_objProfile.m_sHostName, _
                            m_objProfile.m_sUserName, m_objProfile.m_sPassWord, _
                            m_objProfile.m_bAutoDialUp, m_objProfile.m_sDialUpConnectionName, _
                            m_objProfile.m_iServerPort, Nothing, False, False)
                End Select

                Return True
            End If

            Select Case iSocksType
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    objProfileFTP.FTPConnect(sFTPServer, sUserName, sPassword, iFTPServerPort, Nothing, bActiveConnection, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    objProfileFTP.FTPConnect(sFTPServer, sUserName, _
                        sPassword, sProxyHost, iFTPServerPort, iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    objProfileFTP.FTPConnect(True, sFTPServer, sUserName, _
                        sPassword, sProxyHost, iFTPServerPort, iProxyPort, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    objProfileFTP.FTPConnect(sFTPServer, sUserName, sPassword, sProxyHost, bUseSock5Auth, _
                                              iFTPServerPort, iProxyPort, sSOCKv5UserName, sSOCKv5Password, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    objProfileFTP.FTPConnect(sFTPServer, sUserName, sPassword, _
                        bAutoDialup, sDialUpConnectionName, iFTPServerPort, Nothing, bActiveConnection, False)
            End Select

            ' The raw-settings path applies no keep-alive settings before connecting.
            Return True
        Catch ex As ThreadAbortException
            Return False
        Catch ex As FtpException
            'Cannot connect to server, [|]
            Me.Invoke(New MethodInvoker(Sub() ShowMsgBoxWithOneString(AFM_Messages.msg_158_cannot_connect_to_server, ex.Message, Me)))
            Return False
        Catch ex As Exception
            Dim frmBugReport As New frmSendError
            With frmBugReport
                .FormNameForBug = "frmRemoteFolder"
                .SubroutineNameForBug = "ConnectToServer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBugReport.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Handler for the Stop button. It aborts the worker and re-enables the dialog, then pumps
    ''' messages until the thread has ended. The pumping matters because the worker's abort handler
    ''' invokes onto this thread and would block if messages were not processed.
    ''' </summary>
    Private Sub AbortThread()
        '---------------------------------
        Try
            If Not thdGetHierarchy Is Nothing Then
                thdGetHierarchy.Abort()
            End If

            lblLoading.Hide()
            Me.cmdOK.Enabled = True
            While thdGetHierarchy.IsAlive
                Application.DoEvents()
            End While

        Catch ex As ThreadAbortException
        End Try
    End Sub

    ''' <summary>
    ''' Wired up by AddHandler in OnLoad rather than by a Handles clause.
    ''' </summary>
    Private Sub btnWaitCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '---------------------------------------------------------------
        Call AbortThread()
    End Sub

End Class
End Namespace
