' Gives the FTP engine its event delegate signatures and server-type enum, and builds a TreeView
' mirror of the remote site. cRemoteListing walks directory listings by changing the engine's
' working directory and relisting. It creates one cRemoteTreeNode per entry and raises
' eScanningDirectory for progress. Later it renders the tree as text, shows the selected folder
' and moves the selection along slash-separated paths. cRemoteListing and the engine share the
' server's current directory, so each descent into a folder is paired with a return to the parent.
' cRasDial wraps dial-up connections and forwards every dial notification through RasMessage.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports System.Windows
Imports System.Runtime.InteropServices

Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine

    Public Delegate Sub StatusMessageEventHandler(ByVal sStatusMessage As String)
    Public Delegate Sub eBytesCopiedEventHandler(ByVal nLastBytesCopied As Long, ByVal nBytesCopied As Long, ByVal nTotBytes As Long, ByVal lBytesPerSec As Long)
    Public Delegate Sub eCommandSentEventHandler(ByVal sCommandSent As String)
    Public Delegate Sub eControlConnectionClosedEventHandler(ByVal sGlobalControl As String)
    Public Delegate Sub eCtrlMsgArrivalEventHandler(ByVal sControl As String)
    Public Delegate Sub eDataConnectionClosedEventHandler()
    Public Delegate Sub eRasEventEventHandler(ByVal ConnectionState As Ras.RASCONNSTATE, ByVal sMessage As String, ByVal dwError As UInt32)
    Public Delegate Sub eTimerEventHandler(ByVal iSeconds As Integer)
    Public Enum FTPSystemType
        Unknown = 0
        UNIX = 1
        Windows = 2
        Netware = 3
        VMS_Multinet = 4
    End Enum
End Class

Public Class cRemoteTreeNode
    Inherits TreeNode

    Public szName As String
    Public szDate As String
    Public szTime As String
    Public lSize As Long
    Public szAttributes As String
    Public bDirectory As Boolean
    ''' <summary>
    ''' Leaves bDirectory False, so callers set it afterwards for folders, as the traversal methods
    ''' do; Text is the name so the node displays it.
    ''' </summary>
    Public Sub New(ByVal szFileName As String, ByVal lFileSize As Long, ByVal szFileDate As String, ByVal szFileTime As String, ByVal szFileAttributes As String)
        szName = szFileName
        szDate = szFileDate
        szTime = szFileTime
        lSize = lFileSize
        szAttributes = szFileAttributes
        Me.Text = szName
    End Sub
    Public Sub New(ByVal bDir As Boolean, ByVal szFileName As String, ByVal lFileSize As Long, ByVal szFileDate As String, ByVal szFileTime As String, ByVal szFileAttributes As String)
        szName = szFileName
        szDate = szFileDate
        szTime = szFileTime
        lSize = lFileSize
        szAttributes = szFileAttributes
        bDirectory = bDir
        Me.Text = szName
    End Sub
    Public Sub New()

    End Sub
End Class
Public Class cRemoteListing
    Public Event eScanningDirectory(ByVal szRemoteDir As String, ByVal iPercentage As Integer)
    Private objFTP As CSocksFTPEngine
    Private objList As cFTPDirList
    Private trvRemote As TreeView
    Private szRemoteCurDir As String
    Private szRemoteDir As String
    Public szTreeText As String
    ''' <summary>
    ''' The root node is named after the engine's current directory when the listing is created,
    ''' marked as a directory and selected. Both traversals and the progress test in
    ''' traverseRemoteDir compare against this root.
    ''' </summary>
    Public Sub New(ByRef oFTP As CSocksFTPEngine, ByRef oDir As cFTPDirList)
        objFTP = oFTP
        objList = oDir
        trvRemote = New TreeView
        trvRemote.Nodes.Add(New cRemoteTreeNode(True, oFTP.GetFTPCurrentDirectory, 0, "root", "1", "1"))
        trvRemote.SelectedNode = trvRemote.Nodes(0)
    End Sub
    ''' <summary>
    ''' Each call appends to the existing root rather than rebuilding it, so calling twice adds the
    ''' entries twice.
    ''' </summary>
    Public Function fillRemoteTree(ByVal objDir As cFTPDirList, Optional ByVal bIncludeSubDirs As Boolean = True)
        If bIncludeSubDirs Then
            Me.traverseRemoteDir(objDir, trvRemote.Nodes(0))
        Else
            Me.traverseRemoteDirWithoutSubDirs(objDir, trvRemote.Nodes(0))
        End If
    End Function

    ''' <summary>
    ''' Depth-first build: for each directory entry it changes into that folder, fetches a fresh
    ''' listing and recurses with the node just added. The loop reads the objDir parameter, so
    ''' overwriting the objList field during recursion does not disturb it.
    ''' </summary>
    Private Function traverseRemoteDir(ByVal objDir As cFTPDirList, ByRef trParentnode As cRemoteTreeNode)
        Dim nodFTPSite As cRemoteTreeNode
        Dim i As Integer
        For i = 1 To objDir.Count()
            If objDir.Item(i).m_sFileName <> "." And objDir.Item(i).m_sFileName <> ".." Then
                ' Only entries directly under the root report a percentage, e.g. entry 3 of 12
                ' gives 100*3/12 = 25. Deeper entries report -1 because their position says
                ' nothing about overall progress.
                If objDir.Item(i).m_sParentDir.Replace("\", "/").ToLower = trvRemote.Nodes(0).Text.Replace("\", "/").ToLower Then
                    RaiseEvent eScanningDirectory(objDir.Item(i).m_sParentDir, (100 * i / objDir.Count))
                Else
                    RaiseEvent eScanningDirectory(objDir.Item(i).m_sParentDir, -1)
                End If
                nodFTPSite = New cRemoteTreeNode(objDir.Item(i).m_sFileName, objDir.Item(i).m_lSize, objDir.Item(i).m_sDate, objDir.Item(i).m_sTime, objDir.Item(i).m_sAttrib)
                nodFTPSite.bDirectory = False
                If objDir.Item(i).m_bDirectory Then
                    nodFTPSite.bDirectory = True
                End If
                If trParentnode Is Nothing Then
                    trvRemote.Nodes.Add(nodFTPSite)
                Else
                    trParentnode.Nodes.Add(nodFTPSite)
                End If
                ' Relies on the node just added being trParentnode.LastNode, so adding the node
                ' must come before this step.
                If objDir.Item(i).m_bDirectory Then
                    nodFTPSite.bDirectory = True
                    Call objFTP.FTPChangeDirectory(objDir.Item(i).m_sFileName)
                    objList = objFTP.GetDirectoryListing("")
                    Me.traverseRemoteDir(objList, trParentnode.LastNode)
                End If
            End If

        Next i
        ' Every nested call ends one level up and relists; the top-level call stays put. This balances the
        ' change of directory made before the recursion.
        If trParentnode IsNot trvRemote.Nodes(0) Then
            Call objFTP.SetFTPParentDirectory()
            objList = objFTP.GetDirectoryListing("")
        End If
    End Function
    ''' <summary>
    ''' Single-level version: it adds one node per entry except "." and "..", never changes
    ''' directory and raises no progress events.
    ''' </summary>
    Private Function traverseRemoteDirWithoutSubDirs(ByVal objDir As cFTPDirList, ByRef trParentnode As cRemoteTreeNode)
        Dim nodFTPSite As cRemoteTreeNode
        Dim i As Integer
        For i = 1 To objDir.Count()
            If objDir.Item(i).m_sFileName <> "." And objDir.Item(i).m_sFileName <> ".." Then
                nodFTPSite = New cRemoteTreeNode(objDir.Item(i).m_sFileName, objDir.Item(i).m_lSize, objDir.Item(i).m_sDate, objDir.Item(i).m_sTime, objDir.Item(i).m_sAttrib)
                nodFTPSite.bDirectory = False
                If objDir.Item(i).m_bDirectory Then
                    nodFTPSite.bDirectory = True
                End If
                If trParentnode Is Nothing Then
                    trvRemote.Nodes.Add(nodFTPSite)
                Else
                    trParentnode.Nodes.Add(nodFTPSite)
                End If
                If objDir.Item(i).m_bDirectory Then
                    nodFTPSite.bDirectory = True
                End If
            End If

        Next i
    End Function

    ''' <summary>
    ''' Resets szTreeText and builds it only when nothing is selected, then shows the root. With a
    ''' selection, the selected folder is shown and szTreeText stays empty.
    ''' </summary>
    Public Function cShow(ByVal lstRemote As ListView, ByRef m_imlRemoteList As ImageList, ByRef m_hashFMTblImg As Hashtable)
        Me.szTreeText = ""
        If trvRemote.SelectedNode Is Nothing Then
            Call Me.cRemoteshowtree(trvRemote.Nodes(0))
            Call modRemoteFolder.newShowRemoteFolder(trvRemote.Nodes(0), lstRemote, m_imlRemoteList, m_hashFMTblImg)
        Else
            With trvRemote
                Call modRemoteFolder.newShowRemoteFolder(.SelectedNode, lstRemote, m_imlRemoteList, m_hashFMTblImg)
            End With
        End If
    End Function
    ''' <summary>
    ''' Appends one "parent/child" line per child, recursing into directory children, so a folder's
    ''' contents follow its own line. For root "/pub" with children "a" (a folder holding "x") and
    ''' "b", the lines are /pub/a, a/x, /pub/b. A node with no children adds nothing.
    ''' </summary>
    Private Function cRemoteshowtree(ByRef trParentnode As cRemoteTreeNode) As String
        Dim i As Integer
        If trParentnode.LastNode Is Nothing Then
            Exit Function
        End If
        For i = 0 To trParentnode.LastNode.Index
            Me.szTreeText = Me.szTreeText & trParentnode.Text & "/" & trParentnode.Nodes(i).Text & vbCrLf
            If CType(trParentnode.Nodes(i), cRemoteTreeNode).bDirectory Then
                Call Me.cRemoteshowtree(trParentnode.Nodes(i))
            End If
        Next
        If trParentnode.Parent Is Nothing Then
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' iIndex is a child position under the current selection, so repeated calls walk one level
    ''' down each time. With no selection it falls back to the root and ignores iIndex.
    ''' </summary>
    Public Sub setSelectedItem(ByVal iIndex As Integer)
        If CType(trvRemote.SelectedNode, cRemoteTreeNode) Is Nothing Then
            trvRemote.SelectedNode = trvRemote.Nodes(0)
        Else
            trvRemote.SelectedNode = trvRemote.SelectedNode.Nodes(iIndex)
        End If
    End Sub
    Public Function getSelectedItem() As cRemoteTreeNode
        Return CType(trvRemote.SelectedNode, cRemoteTreeNode)
    End Function
    Public Function getItem(ByVal iIndex As Integer) As cRemoteTreeNode
        ' Indexes the children of the selected node, not the whole tree.
        Return trvRemote.SelectedNode.Nodes(iIndex)
    End Function
    Public Sub setRemoteCurrentDir(ByVal szDirName As String)
        szRemoteCurDir = szDirName
    End Sub
    Public Function getRemoteCurrentDir() As String
        Return szRemoteCurDir
    End Function
    Public Sub setRemoteDir(ByVal szRemote As String)
        szRemoteDir = szRemote
    End Sub
    Public Function getRemoteDir() As String
        Return szRemoteDir
    End Function

    ''' <summary>
    ''' Strips the base remote directory and its separator from szPath, then follows each segment
    ''' down from the root by matching szName. For remote dir "/pub", iLen is 4+1 = 5; "/pub/a/b"
    ''' (length 8) becomes "a/b", selecting "a" and then "b". A base ending in "/" such as "/pub/"
    ''' also gives 5. A segment that matches no child leaves the selection where it is and the walk
    ''' continues with the next segment.
    ''' </summary>
    Public Sub changeSelectNode(ByVal szPath As String)
        Dim iLen As Integer
        Dim i As Integer
        Dim szNode As String
        trvRemote.SelectedNode = trvRemote.Nodes(0)
        iLen = Len(Me.getRemoteDir) + 1
        If Right(Me.getRemoteDir, 1) = "/" Then
            iLen = Len(Me.getRemoteDir)
        End If

        ' A path no longer than the base plus separator leaves the selection on the root.
        If Len(szPath) - iLen <= 0 Then
            Exit Sub
        End If
        szPath = Right(szPath, Len(szPath) - iLen)
        While InStr(szPath, "/") <> 0
            szNode = szPath.Substring(0, szPath.IndexOf("/"))
            ' A selected node without children matches nothing here.
            For i = 0 To trvRemote.SelectedNode.Nodes.Count - 1
                If CType(trvRemote.SelectedNode.Nodes(i), cRemoteTreeNode).szName = szNode Then
                    trvRemote.SelectedNode = trvRemote.SelectedNode.Nodes(i)
                    Exit For
                End If
            Next i
            szPath = szPath.Substring(szPath.IndexOf("/") + 1)
        End While
        ' The last segment has no trailing slash, so it is matched here after the loop.
        For i = 0 To trvRemote.SelectedNode.Nodes.Count - 1
            If CType(trvRemote.SelectedNode.Nodes(i), cRemoteTreeNode).szName = szPath Then
                trvRemote.SelectedNode = trvRemote.SelectedNode.Nodes(i)
                Exit For
            End If
        Next i
    End Sub
    Public Function getRemoteTreeToSynchronize() As TreeView
        Return trvRemote
    End Function
    ''' <summary>
    ''' Replaces the tree wholesale; later calls use Nodes(0) of the new tree as the root.
    ''' </summary>
    Public Function setRemoteTree(ByVal trvR As TreeView)
        trvRemote = trvR
    End Function

End Class
End Namespace


Namespace AutoFTPManager.RasDial
Public Class cRasDial

    Public Event RasMessage(ByVal ConnectionState As Ras.RASCONNSTATE, ByVal sMessage As String, ByVal dwError As UInt32)

    Private WithEvents m_oRasConnection As New Ras.RasConnection

    Public Function EnumRasEntries() As Ras.RasEntry()
        Return Ras.RasEntry.GetEntrys()
    End Function

    Public Function EnumRasEntryNames() As String()
        Return Ras.RasEntry.GetEntryNames()
    End Function

    Public Function EnumRasConnections() As Ras.RasConnection()
        Return Ras.RasConnectionEnumerator.GetConnections()
    End Function

    ''' <summary>
    ''' Compares entry names by string equality against every active connection.
    ''' </summary>
    Public Function IsRasConnDialed(ByVal sRasConnectionString As String) As Boolean
        Dim iLoop As Integer
        Dim m_oConns() As Ras.RasConnection = Ras.RasConnectionEnumerator.GetConnections()
        ' With no active connections the bounds are 0 and -1, so the loop is skipped and False is
        ' returned.
        For iLoop = LBound(m_oConns) To UBound(m_oConns)
            If m_oConns(iLoop).EntryName = sRasConnectionString Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Each dial replaces the connection object; because the field is WithEvents, the DialNotify1
    ''' handler moves to the new connection.
    ''' </summary>
    Public Function Dial(ByVal sEntryName As String, Optional ByVal sPhoneBook As String = Nothing)
        m_oRasConnection = New Ras.RasConnection
        m_oRasConnection.EntryName = sEntryName
        m_oRasConnection.Phonebook = sPhoneBook
        m_oRasConnection.Dial()
    End Function

    Public Function HandUp()
        m_oRasConnection.HandUp()
    End Function

    Public Function GetRasDialParams() As Ras.RasEntry
    End Function
    ''' <summary>
    ''' Every notification is passed on first, so listeners also see the failing state. A non-zero
    ''' error code then hangs up and ends the connection.
    ''' </summary>
    Private Sub oRasConnection_DialNotify1(ByVal sender As Object, ByVal e As Ras.RasDialNotify1EventArgs) Handles m_oRasConnection.DialNotify1
        RaiseEvent RasMessage(e.ConnectionState, e.Message, e.Error)
        If Val(e.Error.ToString) > 0 Then
            m_oRasConnection.HandUp()
            m_oRasConnection.EndInit()
        End If
    End Sub


End Class
End Namespace
