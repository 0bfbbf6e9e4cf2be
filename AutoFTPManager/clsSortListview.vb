Namespace AutoFTPManager
''' <summary>
''' Sorts list items on one column, as numbers when mNumeric is set. AltSort gives ascending
''' order, otherwise the order is descending. mIntSelectedCol keeps the column last sorted.
''' </summary>
Public Class clsSortListview
    Implements IComparer

    Public column As Integer = 0
    Public mNumeric As Boolean = False
    Public mIntSelectedCol As Integer = -1
    Public AltSort As Boolean = False

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim sX As String = ""
        Dim sY As String = ""
        If column < CType(x, ListViewItem).SubItems.Count Then sX = CType(x, ListViewItem).SubItems(column).Text
        If column < CType(y, ListViewItem).SubItems.Count Then sY = CType(y, ListViewItem).SubItems(column).Text
        Dim iResult As Integer
        If mNumeric Then
            iResult = Math.Sign(Val(sX) - Val(sY))
        Else
            iResult = String.Compare(sX, sY, True)
        End If
        If AltSort Then
            Return iResult
        End If
        Return -iResult
    End Function
End Class
End Namespace
