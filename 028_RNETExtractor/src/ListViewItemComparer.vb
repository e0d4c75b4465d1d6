Option Compare Text

Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' A comparer to determine the order of items in the listview control based on which column header the user clicked, 
''' and the current sorting order. The comparer is invoked for each pair of items that need to be compared.
''' </summary>
Friend Class ListViewItemComparer
    Implements IComparer

    Private m_SortColumn As Integer ' The column by which the items are to be sorted
    Private m_SortOrder As SortOrder ' The order in which the items are to be sorted

    Friend Sub New(ByVal Column As Integer, ByVal Order As SortOrder)

        m_SortColumn = Column
        m_SortOrder = Order

    End Sub

    Friend Function Compare(ByVal xObj As Object, ByVal yObj As Object) As Integer _
        Implements System.Collections.IComparer.Compare

        Try

            Dim x As ListViewItem
            Dim y As ListViewItem

            x = DirectCast(xObj, ListViewItem)
            y = DirectCast(yObj, ListViewItem)

            ' If the SubItems list for an item doesn't have the necessary column in it, that item
            ' is placed after items that do have it. This allows empty columns in the listview while
            ' still retaining the comparer ability to sort in those columns, and prevents exceptions
            ' from occurring when sort is performed on a column other than the first.

            If m_SortColumn > (x.SubItems.Count - 1) Then
                ' Missing columns go last whatever the sort order, and two such rows compare
                ' equal.
                If m_SortColumn > (y.SubItems.Count - 1) Then
                    Return 0
                Else
                    Return 1
                End If
            ElseIf m_SortColumn > (y.SubItems.Count - 1) Then
                Return -1
            End If

            ' We distinguish between columns that have numeric data (like file size) and those that just
            ' have string data by looking at the column tag. If the tag for the column is a 0, then
            ' treat the data as numbers instead of a string

            Dim listview As ListView = x.ListView
            ' Column tags are read from x's list view, so both items must belong to it.
            Dim tagVal As Object = listview.Columns(m_SortColumn).Tag
            ' Late-bound comparison: a Tag of Nothing also equals 0, so untagged columns are
            ' compared as numbers.
            If tagVal = 0 Then
                Dim xVal As Single
                Dim yVal As Single
                ' Val reads only leading numeric text, so "12 KB" gives 12 and text with no
                ' leading number gives 0. Single holds whole numbers exactly only up to
                ' 16,777,216.
                xVal = CSng(Val(x.SubItems(m_SortColumn).Text))
                yVal = CSng(Val(y.SubItems(m_SortColumn).Text))
                If m_SortOrder = SortOrder.Ascending Then
                    Return xVal.CompareTo(yVal)
                Else
                    Return yVal.CompareTo(xVal)
                End If
            Else
                Dim xVal As String
                Dim yVal As String
                xVal = x.SubItems(m_SortColumn).Text
                yVal = y.SubItems(m_SortColumn).Text
                If m_SortOrder = SortOrder.Ascending Then
                    Return xVal.CompareTo(yVal)
                Else
                    Return yVal.CompareTo(xVal)
                End If
            End If

        Catch ex As Exception
            ' Any failure returns 0, so that pair is treated as equal.
            Debug.Assert(False, "Error in Compare")
        End Try

    End Function

End Class
