' Orders ListView rows by one column as an IComparer, given the column index and sort direction
' when constructed. A column whose header Tag equals 0 is compared as numbers, any other column as
' text.
Imports System.Collections
Imports System.Windows.Forms

Friend Class ListViewItemComparer
    Implements IComparer
    Private m_SortColumn As Integer
    Private m_SortOrder As SortOrder

    Friend Sub New(ByVal Column As Integer, ByVal Order As SortOrder)
        m_SortColumn = Column
        m_SortOrder = Order
    End Sub

    'compare list view items in the sort column, taking sort
    'order into account.
    Friend Function Compare(ByVal xObj As Object, ByVal yObj As Object) As Integer Implements IComparer.Compare
        Try
            Dim xListViewItem As ListViewItem = CType(xObj, ListViewItem)
            Dim yListViewItem As ListViewItem = CType(yObj, ListViewItem)

            ' A row without the sort column sorts after one that has it, in either direction. Two
            ' such rows tie.
            If m_SortColumn > (xListViewItem.SubItems.Count - 1) Then
                If m_SortColumn > (yListViewItem.SubItems.Count - 1) Then
                    Return 0
                End If

                Return 1
            End If

            If m_SortColumn > (yListViewItem.SubItems.Count - 1) Then
                Return -1
            End If

            Dim col As Object = xListViewItem.ListView.Columns(m_SortColumn).Tag
            If col = 0 Then
                ' Val reads only the leading number, so "12abc" gives 12 and text with no leading
                ' number gives 0.
                Dim xValue As Single = CSng(Val(xListViewItem.SubItems(m_SortColumn).Text))
                Dim yValue As Single = CSng(Val(yListViewItem.SubItems(m_SortColumn).Text))

                If m_SortOrder = SortOrder.Ascending Then
                    Return xValue.CompareTo(yValue)
                Else
                    ' Descending order swaps the operands instead of negating the result.
                    Return yValue.CompareTo(xValue)
                End If
            Else
                Dim xValue As String = xListViewItem.SubItems(m_SortColumn).Text
                Dim yValue As String = yListViewItem.SubItems(m_SortColumn).Text

                ' A row reading "Total" goes last in either direction.
                If xValue = "Total" Then Return 1
                If yValue = "Total" Then Return -1
                If m_SortOrder = SortOrder.Ascending Then
                    Return xValue.CompareTo(yValue)
                Else
                    Return yValue.CompareTo(xValue)
                End If
            End If
        Catch ex As Exception
            ' Any failure, such as an argument that is not a ListViewItem, makes the pair tie.
            Return 0
        End Try
    End Function
End Class
