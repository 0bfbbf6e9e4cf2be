' Compares two list items by the text of one column, using the Column and ColumnType values the
' caller sets before sorting. DetectColumnType lets the caller fix one type for the whole column,
' while AutoDetect decides separately for each pair. The typed comparison is kept to -1, 0 or 1
' and negated when the order is descending.
Namespace AutoFTPManager
''' <summary>
''' Sorts the items of a file manager list on one column, as text, number or date. Each
''' InvertSortOrder turns the order round; the first one gives ascending.
''' </summary>
Public Class ListViewItemSorterClass
    Implements IComparer

    Public Column As Integer = 0
    Public ColumnType As ListViewColumnType = ListViewColumnType.AutoDetect
    Private m_oOrder As SortOrder = SortOrder.Descending

    Public Sub InvertSortOrder()
        If m_oOrder = SortOrder.Ascending Then
            m_oOrder = SortOrder.Descending
        Else
            m_oOrder = SortOrder.Ascending
        End If
    End Sub

    ''' <summary>
    ''' Numeric when every non-empty text of the column is a number, Date when every one is a
    ''' date, otherwise Text.
    ''' </summary>
    Public Function DetectColumnType(ByVal lv As ListView, ByVal iColumn As Integer) As ListViewColumnType
        Dim bNumeric As Boolean = True
        Dim bDate As Boolean = True
        Dim sText As String
        For Each oItem As ListViewItem In lv.Items
            sText = GetText(oItem, iColumn)
            ' Empty cells, and items that lack the subitem, are skipped, so a column with no text
            ' at all reports Numeric.
            If sText <> "" Then
                If Not IsNumeric(sText) Then bNumeric = False
                If Not IsDate(sText) Then bDate = False
            End If
        Next
        If bNumeric Then Return ListViewColumnType.Numeric
        If bDate Then Return ListViewColumnType.Date
        Return ListViewColumnType.Text
    End Function

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim sX As String = GetText(CType(x, ListViewItem), Column)
        Dim sY As String = GetText(CType(y, ListViewItem), Column)
        Dim iResult As CompareResult
        Dim oType As ListViewColumnType = ColumnType
        ' With AutoDetect, "10" and "9" compare as numbers (9 first when ascending), while "10"
        ' and "" compare as text; this path never picks dates.
        If oType = ListViewColumnType.AutoDetect Then
            oType = ListViewColumnType.Text
            If IsNumeric(sX) And IsNumeric(sY) Then oType = ListViewColumnType.Numeric
        End If
        Select Case oType
            Case ListViewColumnType.Numeric
                ' Math.Sign turns the double difference into -1, 0 or 1; for example, 12 against 3
                ' gives 1.
                iResult = Math.Sign(Val(sX) - Val(sY))
            Case ListViewColumnType.Date
                If IsDate(sX) And IsDate(sY) Then
                    iResult = DateTime.Compare(CDate(sX), CDate(sY))
                Else
                    iResult = Math.Sign(String.Compare(sX, sY, True))
                End If
            Case Else
                iResult = Math.Sign(String.Compare(sX, sY, True))
        End Select
        If m_oOrder = SortOrder.Descending Then
            Return -iResult
        End If
        Return iResult
    End Function

    Private Function GetText(ByVal oItem As ListViewItem, ByVal iColumn As Integer) As String
        ' Items with fewer subitems than the column index count as empty text instead of throwing.
        If iColumn < oItem.SubItems.Count Then
            Return oItem.SubItems(iColumn).Text
        End If
        Return ""
    End Function
End Class
End Namespace
