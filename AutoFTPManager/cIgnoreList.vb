' Keeps a 1-based list of ignore records and answers lookups over them. IsExisting finds a
' record's position or returns -1, and Remove deletes by that position. The three Get...List
' methods walk the list in order and filter it into string arrays: non-local paths, local file
' paths and local extension names. Each returns Nothing when the list is empty or no record
' qualifies.
Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Public Class cIgnoreList
    Private mCol As Collection

    Public Sub New()
        mCol = New Collection
    End Sub

    ''' <summary>
    ''' Appends as given, with no key and no duplicate check; IsExisting can be used to test first.
    ''' </summary>
    Public Function Add(ByVal IgnoreRec As modProfile.udtIgnoreRec)
        mCol.Add(IgnoreRec)
    End Function

    ''' <summary>
    ''' 1-based position lookup. For 0 or below nothing is looked up and the function returns the
    ''' default of its return type.
    ''' </summary>
    Public Function Item(ByRef Index As Long) As modProfile.udtIgnoreRec
        If Index > 0 Then
            Return mCol.Item(Index)
        End If
    End Function


    Public Function Count() As Integer
        Return mCol.Count
    End Function

    ''' <summary>
    ''' Removes from the last position down so that the renumbering after each Remove never shifts
    ''' an item past the loop.
    ''' </summary>
    Public Function Clear()
        If mCol.Count > 0 Then
            For I = mCol.Count To 1 Step -1
                mCol.Remove(I)
            Next
        End If
    End Function

    ''' <summary>
    ''' Removes only the first record that IsExisting matches and reports whether one was found.
    ''' </summary>
    Public Function Remove(ByVal sPathOrDesc As String, _
        ByVal iIgnoreType As modProfile.IgnoreType) As Boolean
        Dim lIndex As Integer

        lIndex = IsExisting(sPathOrDesc, iIgnoreType)

        If lIndex > -1 Then
            mCol.Remove(lIndex)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first match, or -1. When the requested type is
    ''' EXTENSION, a record matches on m_sName alone, whatever its own type. Otherwise m_sPathOrDesc
    ''' and m_iType must both match.
    ''' </summary>
    Public Function IsExisting(ByVal sPathOrDesc As String, _
        ByVal iIgnoreType As modProfile.IgnoreType) As Integer
        Dim IgnoreRec As modProfile.udtIgnoreRec

        For I = 1 To mCol.Count
            IgnoreRec = mCol.Item(I)

            If iIgnoreType = modProfile.IgnoreType.EXTENSION And _
                IgnoreRec.m_sName = sPathOrDesc Then
                Return I
            End If

            If IgnoreRec.m_sPathOrDesc = sPathOrDesc And _
                iIgnoreType = IgnoreRec.m_iType Then
                Return I
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Collects m_sPathOrDesc of every non-local record of any type, in list order.
    ''' </summary>
    Public Function GetRemoteIgnoreList() As String()
        Dim iIndex As Integer
        Dim IgnoreRec As modProfile.udtIgnoreRec
        Dim sIgnoreArray() As String

        If mCol.Count > 0 Then

            For iIndex = 1 To mCol.Count
                IgnoreRec = mCol.Item(iIndex)
                If IgnoreRec.m_bIsLocal = False Then
                    ' Grows the array by one slot per match: the first match creates index 0 and
                    ' each later one adds one more, so the length equals the number of matches. If
                    ' nothing matches, the array is never created and Nothing is returned.
                    If sIgnoreArray Is Nothing Then
                        ReDim sIgnoreArray(0)
                    Else
                        If UBound(sIgnoreArray) = 0 Then
                            ReDim Preserve sIgnoreArray(1)
                        Else
                            ReDim Preserve sIgnoreArray(UBound(sIgnoreArray) + 1)
                        End If
                    End If
                    sIgnoreArray(UBound(sIgnoreArray)) = IgnoreRec.m_sPathOrDesc
                End If
            Next iIndex

            Return sIgnoreArray
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same growth as the remote list, limited to local records of type FILE.
    ''' </summary>
    Public Function GetLocalFileIgnoreList() As String()
        Dim iIndex As Integer
        Dim IgnoreRec As modProfile.udtIgnoreRec
        Dim sIgnoreArray() As String

        If mCol.Count > 0 Then

            For iIndex = 1 To mCol.Count
                IgnoreRec = mCol.Item(iIndex)
                If IgnoreRec.m_bIsLocal = True And _
                    IgnoreRec.m_iType = modProfile.IgnoreType.FILE Then

                    If sIgnoreArray Is Nothing Then
                        ReDim sIgnoreArray(0)
                    Else
                        If UBound(sIgnoreArray) = 0 Then
                            ReDim Preserve sIgnoreArray(1)
                        Else
                            ReDim Preserve sIgnoreArray(UBound(sIgnoreArray) + 1)
                        End If
                    End If
                    sIgnoreArray(UBound(sIgnoreArray)) = IgnoreRec.m_sPathOrDesc
                End If
            Next iIndex

            Return sIgnoreArray
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Local EXTENSION records contribute m_sName rather than m_sPathOrDesc, the same field
    ''' IsExisting compares for extensions.
    ''' </summary>
    Public Function GetExtensionIgnoreList() As String()
        Dim iIndex As Integer
        Dim IgnoreRec As modProfile.udtIgnoreRec
        Dim sIgnoreArray() As String

        If mCol.Count > 0 Then

            For iIndex = 1 To mCol.Count
                IgnoreRec = mCol.Item(iIndex)

                If IgnoreRec.m_bIsLocal = True And _
                    IgnoreRec.m_iType = modProfile.IgnoreType.EXTENSION Then

                    If sIgnoreArray Is Nothing Then
                        ReDim sIgnoreArray(0)
                    Else
                        If UBound(sIgnoreArray) = 0 Then
                            ReDim Preserve sIgnoreArray(1)
                        Else
                            ReDim Preserve sIgnoreArray(UBound(sIgnoreArray) + 1)
                        End If
                    End If
                    sIgnoreArray(UBound(sIgnoreArray)) = IgnoreRec.m_sName
                End If
            Next iIndex

            Return sIgnoreArray
        End If
        Return Nothing
    End Function
End Class
End Namespace
