Option Compare Text
Option Strict On
Option Explicit On

''' <summary>
''' Compares two ListViewItems by one column. Size and date compare the values stored in the
''' sub-item Tag, not the displayed text.
''' </summary>
Class ListViewItemComparer
    Implements System.Collections.IComparer

    'This class comes from http://support.microsoft.com/default.aspx?scid=kb;en-us;319401
    'to sort the list view columns.

    ' Specifies the column to be sorted
    Private m_Column As frmBackup.Columns

    ' Specifies the order in which to sort (i.e. 'Ascending').
    Private m_SortOrder As SortOrder

    ' Class constructor.  Initializes various elements
    Friend Sub New(ByVal Column As frmBackup.Columns, ByVal Order As SortOrder)
        m_Column = Column
        m_SortOrder = Order
    End Sub


    ' This method is inherited from the IComparer interface.  It compares the
    ' two objects passed.
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Select Case m_Column
            Case frmBackup.Columns.Size
                ' The Size sub-item's Tag must convert with CLng.
                Dim l1 As Long = CLng(CType(x, ListViewItem).SubItems(frmBackup.Columns.Size).Tag)
                Dim l2 As Long = CLng(CType(y, ListViewItem).SubItems(frmBackup.Columns.Size).Tag)
                ' Descending swaps the operands instead of negating the result.
                If m_SortOrder = SortOrder.Ascending Then
                    Return l1.CompareTo(l2)
                Else
                    Return l2.CompareTo(l1)
                End If
            Case frmBackup.Columns.DateUpdated
                Dim d1 As DateTime = CDate(CType(x, ListViewItem).SubItems(frmBackup.Columns.DateUpdated).Tag)
                Dim d2 As DateTime = CDate(CType(y, ListViewItem).SubItems(frmBackup.Columns.DateUpdated).Tag)
                If m_SortOrder = SortOrder.Ascending Then
                    Return d1.CompareTo(d2)
                Else
                    Return d2.CompareTo(d1)
                End If
            Case Else
                ' The column's enum value is used as the sub-item index, so it must match the
                ' column position.
                Dim str1 As String = CType(x, ListViewItem).SubItems(CInt(m_Column)).Text
                Dim str2 As String = CType(y, ListViewItem).SubItems(CInt(m_Column)).Text
                If m_SortOrder = SortOrder.Ascending Then
                    ' CompareTo uses the current culture; Option Compare Text does not change it.
                    Return str1.CompareTo(str2)
                Else
                    Return str2.CompareTo(str1)
                End If
        End Select
    End Function
End Class
