' Keeps a 1-based Collection of modProfile.udtIgnoreRec entries and filters it into string arrays
' of remote paths, local file paths and local extension names. Add, Remove and Clear change this
' shared collection. Remove finds its target through IsExisting, which returns a 1-based index or
' -1. The three Get*List functions each walk the records in insertion order and grow their result
' by one slot per matching record.
Option Explicit On
Option Strict On
Imports AutoFTPManager.AFMProfileFunctions
Namespace AutoFTPManager
Public Class cIncludeList
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection is indexed from 1, and each stored item is a boxed
    ''' udtIgnoreRec that must be cast back on every read.
    ''' </summary>
    Private mCol As New Collection

    Public Function Add(ByVal IgnoreRec As modProfile.udtIgnoreRec) As Object
        mCol.Add(IgnoreRec)
    End Function

    Public Function Item(ByRef Index As Long) As modProfile.udtIgnoreRec
        ' An index of 0 or below skips the lookup, so the caller gets a default udtIgnoreRec
        ' instead of an error.
        If Index > 0 Then
            Item = CType(mCol.Item(Index), modProfile.udtIgnoreRec)
        End If
    End Function

    Public Function Count() As Integer
        Count = mCol.Count
    End Function

    Public Function Clear() As Object
        Dim i As Integer
        If mCol.Count > 0 Then
            ' Removing from the last index down keeps the lower indices valid while the remaining
            ' items shift.
            For i = mCol.Count To 1 Step -1
                mCol.Remove(i)
            Next
        End If
    End Function
    Public Function Remove(ByVal sPathOrDesc As String, ByVal iIgnoreType As modProfile.IgnoreType) As Boolean
        'Returns True if the path deleted from the collection
        Dim iIndex As Integer
        iIndex = Me.IsExisting(sPathOrDesc, iIgnoreType)
        ' IsExisting returns -1 on a miss, so Remove returns False without touching the
        ' collection.
        If iIndex > -1 Then
            mCol.Remove(iIndex)
            Remove = True
        Else
            Remove = False
        End If
    End Function

    Public Function IsExisting(ByVal sPathOrDesc As String, ByVal iIgnoreType As modProfile.IgnoreType) As Integer
        Dim i As Integer
        Dim rec As modProfile.udtIgnoreRec
        For i = 1 To mCol.Count
            rec = CType(mCol.Item(i), modProfile.udtIgnoreRec)
            ' When the requested type is EXTENSION, a record matches on m_sName alone, whatever
            ' its own m_iType. Other types need both m_sPathOrDesc and m_iType to be equal. The
            ' first match wins, so with duplicates only the earliest index comes back.
            If iIgnoreType = modProfile.IgnoreType.EXTENSION And rec.m_sName = sPathOrDesc Then
                IsExisting = i
                Exit Function
            ElseIf rec.m_sPathOrDesc = sPathOrDesc And iIgnoreType = rec.m_iType Then
                IsExisting = i
                Exit Function
            End If
        Next i
        IsExisting = -1
    End Function

    Public Function GetRemoteIncludeList() As String()
        Dim i As Integer
        Dim rec As modProfile.udtIgnoreRec
        If mCol.Count > 0 Then
            For i = 1 To mCol.Count
                rec = CType(mCol.Item(i), modProfile.udtIgnoreRec)
                ' Every non-local record counts here, of any type. For example, records remote,
                ' local, remote give a two-element array holding the first and third
                ' m_sPathOrDesc.
                If rec.m_bIsLocal = False Then
                    ' The result starts as Nothing, so it stays Nothing when no record matches,
                    ' even if the collection is not empty.
                    If GetRemoteIncludeList Is Nothing Then
                        ReDim GetRemoteIncludeList(0)
                    Else
                        If UBound(GetRemoteIncludeList) = 0 Then
                            ReDim Preserve GetRemoteIncludeList(1)
                        Else
                            ReDim Preserve GetRemoteIncludeList(UBound(GetRemoteIncludeList) + 1)
                        End If
                    End If
                    ' Set through the array: the name with an argument list calls the function.
                    GetRemoteIncludeList.SetValue(rec.m_sPathOrDesc, UBound(GetRemoteIncludeList))
                End If
            Next i
        Else
            GetRemoteIncludeList = Nothing
        End If
    End Function

    Public Function GetLocalFileIncludeList() As String()
        Dim i As Integer
        Dim rec As modProfile.udtIgnoreRec
        If mCol.Count > 0 Then
            For i = 1 To mCol.Count
                rec = CType(mCol.Item(i), modProfile.udtIgnoreRec)
                ' Only local FILE records are collected here, and each one contributes its
                ' m_sPathOrDesc.
                If rec.m_bIsLocal = True And rec.m_iType = modProfile.IgnoreType.FILE Then
                    If GetLocalFileIncludeList Is Nothing Then
                        ReDim GetLocalFileIncludeList(0)
                    Else
                        If UBound(GetLocalFileIncludeList) = 0 Then
                            ReDim Preserve GetLocalFileIncludeList(1)
                        Else
                            ReDim Preserve GetLocalFileIncludeList(UBound(GetLocalFileIncludeList) + 1)
                        End If
                    End If
                    ' Set through the array: the name with an argument list calls the function.
                    GetLocalFileIncludeList.SetValue(rec.m_sPathOrDesc, UBound(GetLocalFileIncludeList))
                End If
            Next i
        Else
            GetLocalFileIncludeList = Nothing
        End If
    End Function


    Public Function GetExtensionIncludeList() As String()
        Dim i As Integer
        Dim rec As modProfile.udtIgnoreRec
        If mCol.Count > 0 Then
            For i = 1 To mCol.Count
                rec = CType(mCol.Item(i), modProfile.udtIgnoreRec)
                ' Local EXTENSION records contribute m_sName rather than m_sPathOrDesc, which is
                ' the same field IsExisting compares for extensions.
                If rec.m_bIsLocal = True And rec.m_iType = modProfile.IgnoreType.EXTENSION Then
                    If GetExtensionIncludeList Is Nothing Then
                        ReDim GetExtensionIncludeList(0)
                    Else
                        If UBound(GetExtensionIncludeList) = 0 Then
                            ReDim Preserve GetExtensionIncludeList(1)
                        Else
                            ReDim Preserve GetExtensionIncludeList(UBound(GetExtensionIncludeList) + 1)
                        End If
                    End If
                    ' Set through the array: the name with an argument list calls the function.
                    GetExtensionIncludeList.SetValue(rec.m_sName, UBound(GetExtensionIncludeList))
                End If
            Next i
        Else
            GetExtensionIncludeList = Nothing
        End If
    End Function
End Class
End Namespace
