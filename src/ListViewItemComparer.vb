''' <summary>
''' Sorts the programme list on one column: the date column (2) by date, then by the order the
''' rows came in; any other column by its text.
''' </summary>
Public NotInheritable Class ListViewItemComparer
    Implements IComparer

    Private _column As Integer
    Private _order As SortOrder = SortOrder.Ascending

    Public Sub SetSortColumn(value As Integer)
        _column = value
    End Sub

    Public Sub SetSortOrder(value As SortOrder)
        _order = value
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim first As ListViewItem = DirectCast(x, ListViewItem)
        Dim second As ListViewItem = DirectCast(y, ListViewItem)
        Dim result As Integer
        If _column = 2 AndAlso TypeOf first Is ChannelListItem AndAlso TypeOf second Is ChannelListItem Then
            result = Date.Compare(DirectCast(first, ChannelListItem).Created2, DirectCast(second, ChannelListItem).Created2)
            If result = 0 Then result = DirectCast(second, ChannelListItem).Rank2.CompareTo(DirectCast(first, ChannelListItem).Rank2)
        Else
            result = String.Compare(If(_column < first.SubItems.Count, first.SubItems(_column).Text, Nothing),
                                    If(_column < second.SubItems.Count, second.SubItems(_column).Text, Nothing), StringComparison.CurrentCulture)
        End If
        Return If(_order = SortOrder.Descending, -result, result)
    End Function
End Class
