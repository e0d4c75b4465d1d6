''' <summary>
''' Orders ListView items by the text of one sub-item column, ascending or descending, so a ListView
''' can use it to sort its rows. The column and the order are fixed when the comparer is built, and
''' every Compare call reads them.
''' </summary>
Friend Class ListViewItemComparer
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Zero-based index into SubItems, where index 0 holds the item's own text.
    ''' </summary>
    Private m_SortColumn As Integer
    Private m_SortOrder As SortOrder

    Friend Sub New(ByVal Column As Integer, ByVal Order As SortOrder)
        m_SortColumn = Column
        m_SortOrder = Order
    End Sub

    Friend Function Compare(xObj As Object, yObj As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim x As ListViewItem
        Dim y As ListViewItem

        Try
            ' If either argument is not a ListViewItem, the cast throws and the assert fires in
            ' debug builds. The function then ends without a Return, so it yields 0 and the pair
            ' counts as equal.
            x = DirectCast(xObj, ListViewItem)
            y = DirectCast(yObj, ListViewItem)

            ' Items lacking the sort column sort after those that have it, whatever the order.
            If m_SortColumn > x.SubItems.Count - 1 Then
                If m_SortColumn > y.SubItems.Count - 1 Then
                    Return 0
                End If
                Return 1
            End If

            If m_SortColumn > y.SubItems.Count - 1 Then
                ' Only x has the column here, so x sorts first in both orders.
                Return -1
            End If

            Dim lv As ListView = x.ListView
            Dim xValue As String = x.SubItems(m_SortColumn).Text
            Dim yValue As String = y.SubItems(m_SortColumn).Text

            ' Compares text, not numbers, so "10" sorts before "9". Descending only swaps the
            ' operands.
            If m_SortOrder = SortOrder.Ascending Then
                Return xValue.CompareTo(yValue)
            Else
                Return yValue.CompareTo(xValue)
            End If

        Catch ex As Exception
            Debug.Assert(False, "Error in Compare")
        End Try

    End Function

End Class
