Option Compare Text

Imports System.Windows.Forms

''' <summary>
''' A comparer for listview controls
''' </summary>
''' <remarks>
''' In an instance, Column and Order used for sorting will
''' be initialized to zeros
''' </remarks>
Class ListViewItemComparer
    Implements IComparer

    ''' <summary>
    ''' Index into SubItems, where 0 is the item's own text. It is not checked here; Compare
    ''' handles columns that are out of range.
    ''' </summary>
    Private m_SortColumn As Integer
    Private m_SortOrder As SortOrder

    ''' <summary>
    ''' Store the criteria by which comparisons are to be made
    ''' and initalize the object.
    ''' </summary>
    ''' <param name="Column">Column of the ListView to compare.</param>
    ''' <param name="Order">Order in which the sort should be determined.</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Column As Integer, ByVal Order As SortOrder)

        m_SortColumn = Column
        m_SortOrder = Order

    End Sub

    ''' <summary>
    ''' Compare two ListViewItems according to the specified column and
    ''' </summary>
    ''' <param name="xObj">An object: the first ListViewItem to compare.</param>
    ''' <param name="yObj">An object: the second ListViewItem to compare.</param>
    ''' <returns>xObj less than yObj: returns -1.
    ''' xObj equal to yObj: returns 0.
    ''' xObj greater than yObj: returns 1.</returns>
    ''' <remarks></remarks>
    Friend Function Compare(ByVal xObj As Object, ByVal yObj As Object) As Integer _
        Implements System.Collections.IComparer.Compare

        Try

            Dim x As ListViewItem = DirectCast(xObj, ListViewItem)
            Dim y As ListViewItem = DirectCast(yObj, ListViewItem)

            ' Items that lack the sort column always sort after items that have it, whatever
            ' the sort order.
            If (m_SortColumn > x.SubItems.Count - 1) Then
                ' the subitem doesn't exist for this listviewitem
                If (m_SortColumn > y.SubItems.Count - 1) Then
                    ' this subitem doesn't exist either
                    Return 0
                Else
                    Return 1
                End If
            End If

            If (m_SortColumn > y.SubItems.Count - 1) Then
                ' the other item doesn't have the subitem
                Return -1
            End If

            Dim ListView As ListView = x.ListView
            Dim xSubItemText As String = x.SubItems(m_SortColumn).Text
            Dim ySubItemText As String = y.SubItems(m_SortColumn).Text

            ' Any order other than Ascending, including None, sorts descending.
            ' String.CompareTo is culture-sensitive and is not affected by Option Compare
            ' Text.
            If (m_SortOrder = SortOrder.Ascending) Then
                Return (xSubItemText.CompareTo(ySubItemText))
            Else
                Return (ySubItemText.CompareTo(xSubItemText))
            End If
        Catch Except As Exception

            ' After the assert the function falls through and returns 0, so items that cannot
            ' be compared count as equal.
            Debug.Assert(False, "Error in Compare")
        End Try

    End Function

End Class
