' Keeps an in-memory remote directory tree in step with file operations by adding and removing
' cRemoteTreeNode entries, and removes a profile's cache file. The add and delete routines start
' at the root node and move TreeView.SelectedNode down one path segment at a time by matching
' child text. They then act on the children of the node where that walk stops. A segment with no
' matching child leaves the walk where it is, so a node lands under the deepest folder that did
' match.
Option Strict Off
Option Explicit On

Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Module modSynchronizeTree
    Public Const CACHE_WRITTEN As Integer = 0
    Public Const CACHE_ABORTED As Integer = 1
    Public Const CACHE_CURRUPT As Integer = 2
    Public Const CACHE_NOT_PRESENT As Integer = 3

    ''' <summary>
    ''' Parses a record of at least six "&gt;"-separated fields: name, directory flag, size,
    ''' attributes, date, time. The name loses everything up to its first backslash, so
    ''' "C:\a\b\f.txt" walks "a" and "b" and adds "f.txt"; with no backslash the name stays whole.
    ''' With nothing selected, the record is added at top level under that name and the first
    ''' top-level node becomes the selection.
    ''' </summary>
    Private Function addNodeToTreeView(ByVal szNodeData As String, ByRef trvRemote As TreeView) As Object
        Dim trTempNode As New cRemoteTreeNode
        Dim szNodes(6) As String
        Dim szNodeName As String
        szNodes = szNodeData.Split(">")

        szNodeName = szNodes(0)
        trTempNode.szName = szNodes(0)
        trTempNode.bDirectory = CBool(szNodes(1))
        trTempNode.lSize = Val(szNodes(2))
        trTempNode.szAttributes = szNodes(3)
        trTempNode.szDate = szNodes(4)
        trTempNode.szTime = szNodes(5)

        szNodeName = szNodeName.Substring(szNodeName.IndexOf("\") + 1)
        Dim trNode2 As cRemoteTreeNode
        If trvRemote.SelectedNode Is Nothing Then
            trTempNode.Text = szNodeName
            trvRemote.Nodes.Add(trTempNode)
            'treeview selected by default
            trvRemote.SelectedNode = trvRemote.Nodes(0)
        Else
            trvRemote.SelectedNode = trvRemote.Nodes(0)
            While szNodeName.IndexOf("\") <> -1
                Dim szRelName As String = szNodeName.Substring(0, szNodeName.IndexOf("\"))
                For Each trNode2 In trvRemote.SelectedNode.Nodes
                    If trNode2.Text = szRelName Then
                        trvRemote.SelectedNode = trNode2
                        Exit For
                    End If
                Next
                szNodeName = szNodeName.Substring(szNodeName.IndexOf("\") + 1)
            End While
            trTempNode.szName = szNodeName
            trTempNode.Text = szNodeName
            trvRemote.SelectedNode.Nodes.Add(trTempNode)
        End If

    End Function
    ''' <summary>
    ''' The node's Text is a full path starting with the root's text, and that prefix and its
    ''' separator are cut: with root "/home", "/home/a/b.txt" becomes "a/b.txt", while a root of "/"
    ''' loses only its one character.
    ''' </summary>
    Public Function addNodeToTreeView(ByVal trTempNode As cRemoteTreeNode, ByRef trvRemote As TreeView)
        Dim bFound As Boolean
        Dim szNodeName As String = trTempNode.Text()
        If String.Compare(trvRemote.Nodes(0).Text, "/") = 0 Then
            szNodeName = szNodeName.Substring(trvRemote.Nodes(0).Text.Length)
        Else
            szNodeName = szNodeName.Substring(trvRemote.Nodes(0).Text.Length + 1)
        End If

        Dim trNode2 As cRemoteTreeNode
        trvRemote.SelectedNode = trvRemote.Nodes(0)

        While szNodeName.IndexOf("/") <> -1

            bFound = False
            Dim szRelName As String = szNodeName.Substring(0, szNodeName.IndexOf("/"))
            If szRelName = "" Then
                Dim iFirstSlash As Int16 = InStr(1, szNodeName, "/")

                Dim iSecondSlash As Int16 = InStr(iFirstSlash + 1, szNodeName, "/")
                If iSecondSlash = 0 Then
                    szRelName = Mid(szNodeName, iFirstSlash + 1)
                Else
                    szRelName = Mid(szNodeName, iFirstSlash + 1, iSecondSlash - iFirstSlash - 1)
                End If

            End If
            For Each trNode2 In trvRemote.SelectedNode.Nodes

                If trNode2.Text = szRelName Then
                    trvRemote.SelectedNode = trNode2
                    bFound = True
                    Exit For
                End If

            Next
            If szNodeName.IndexOf("/") = -1 Then Exit While
            If Mid(szNodeName, 1, 1) = "/" Then
                szNodeName = Mid(szNodeName, 2)
            End If
            If InStr(szNodeName, "/", CompareMethod.Text) <> 0 Then

                ' Keeps the slash, so the next pass finds an empty first segment and reads the
                ' name between the first and second slash: "a/b/c.txt" is walked as "a", then "b"
                ' from "/b/c.txt", then "c.txt" from "/c.txt".
                szNodeName = szNodeName.Substring(szNodeName.IndexOf("/"))

            End If
        End While
        ' bFound reflects only the last pass, which compares the leaf name itself, so a leaf that
        ' already exists is left unchanged. A top-level name skips the loop, so a child with the
        ' same text is replaced in its slot, otherwise the node is appended.
        If bFound Then
        Else
            Dim iSameSlot As Integer = 0
            For Each trNode2 In trvRemote.SelectedNode.Nodes
                If trNode2.Text = szNodeName Then
                    trTempNode.szName = szNodeName
                    trTempNode.Text = szNodeName
                    trvRemote.SelectedNode.Nodes(iSameSlot) = trTempNode
                    Exit Function
                End If
                iSameSlot = iSameSlot + 1
            Next
            trTempNode.szName = szNodeName
            trTempNode.Text = szNodeName
            trvRemote.SelectedNode.Nodes.Add(trTempNode)
        End If
    End Function
    ''' <summary>
    ''' Strips the root prefix the same way as the add routine, walks the folders cutting each
    ''' segment together with its slash, and removes the child whose szName, not Text, equals the
    ''' leaf. A missing tree or an unmatched leaf does nothing.
    ''' </summary>
    Public Function deleteNodeFromCacheTree(ByRef trvRemote As TreeView, ByVal szPath As String, Optional ByVal checkForParentDeletion As Boolean = False) As Object
        If trvRemote Is Nothing Then : Exit Function : End If
        Dim bFound As Boolean
        Dim trTempNode As cRemoteTreeNode
        If szPath <> trvRemote.Nodes(0).Text Then
            If String.Compare(trvRemote.Nodes(0).Text.Trim(), "/") = 0 Then
                szPath = szPath.Substring(trvRemote.Nodes(0).Text.Length)
            Else
                szPath = szPath.Substring(trvRemote.Nodes(0).Text.Length + 1)
            End If
        End If

        trvRemote.SelectedNode = trvRemote.Nodes(0)

        Do While szPath.IndexOf("/") <> -1
            Dim szRelName As String = szPath.Substring(0, szPath.IndexOf("/"))
            For Each trTempNode In trvRemote.SelectedNode.Nodes

                If trTempNode.Text = szRelName Then
                    trvRemote.SelectedNode = trTempNode
                    Exit For
                End If
            Next
            If szPath.IndexOf("/") = -1 Then
                Exit Do
            End If
            szPath = szPath.Substring(szPath.IndexOf("/") + 1)
        Loop
        For Each trTempNode In trvRemote.SelectedNode.Nodes()
            If trTempNode.szName = szPath Then
                trvRemote.SelectedNode = trTempNode
                bFound = True
                Exit For
            End If
        Next
        If Not bFound Then Exit Function
        ' trTempNode still holds the match because the loop ended with Exit For.
        trTempNode.Remove()
    End Function

    ''' <summary>
    ''' Looks only in the application's startup folder; a missing file is not an error.
    ''' </summary>
    Public Function modfnDeleteCache(ByVal szProfile As String)
        'Deletes the cache file (*.cache in binary format) of the profile.
        If File.Exists(Application.StartupPath & "\" & szProfile & ".cache") Then
            File.Delete(Application.StartupPath & "\" & szProfile & ".cache")
        End If

    End Function
    ''' <summary>
    ''' True when the next folder ends with "/", or when the previous folder lies under it: previous
    ''' "/a/b" gives True with next "/a", False with "/ab", and False when both are equal.
    ''' </summary>
    Public Function IsRemoteFoldersConflicting(ByVal szPreviousRemote As String, ByVal szNextRemote As String) As Boolean
        If Not szNextRemote.EndsWith("/") Then
            If szPreviousRemote.StartsWith(szNextRemote & "/") Then
                Return True
            End If
            Return False
        End If
        Return True
    End Function

End Module
End Namespace
