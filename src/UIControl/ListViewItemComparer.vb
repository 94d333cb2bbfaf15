Namespace UIControl
Public Class ListViewItemComparer
    Implements IComparer

    ''' <summary>
    ''' Index into each item's SubItems; 0 is the item's own text.
    ''' </summary>
    Private _col As Integer
    Private _order As SortOrder

    Public Sub New()
        'Set to compare column 0
        _col = 0
        _order = SortOrder.Ascending
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        'Set to compare column
        _col = column

        '設定排序的方向
        _order = order
    End Sub

    ''' <summary>
    ''' Tries numeric order, then date order, then plain string order, and uses a typed comparison
    ''' only when both texts parse, so "10" sorts after "9" instead of before it as text would;
    ''' descending order just negates the result.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        'Compare items
        On Error Resume Next
        Dim Result As Integer

        Dim itemX As ListViewItem = DirectCast(x, ListViewItem)
        Dim itemY As ListViewItem = DirectCast(y, ListViewItem)

        Dim itemXText As String = itemX.SubItems(_col).Text
        Dim itemYText As String = itemY.SubItems(_col).Text

        If IsNumeric(itemXText) And IsNumeric(itemYText) Then
            Result = CDec(itemXText).CompareTo(CDec(itemYText))
        Else
            If IsDate(itemXText) And IsDate(itemYText) Then
                Result = DateTime.Parse(itemXText).CompareTo(DateTime.Parse(itemYText))
            Else
                Result = String.Compare(itemXText, itemYText)
            End If
        End If

        If _order = SortOrder.Descending Then
            Result = -Result
        End If

        Return Result
    End Function

End Class
End Namespace
