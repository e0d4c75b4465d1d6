Option Compare Text


' Name of Project is RPTExtractor

Class ListViewItemComparer
    Implements IComparer

    Private m_SortColumn As Integer
    Private m_SortOrder As SortOrder ' Sort ascending or descending

    Friend Sub New(ByVal Column As Integer, _
    ByVal Order As SortOrder)
        m_SortColumn = Column
        m_SortOrder = Order
    End Sub

    Friend Function Compare(ByVal xObj As Object, _
    ByVal yObj As Object) As Integer Implements _
    System.Collections.IComparer.Compare
        Try
            ' Each step, get the subitems
            Dim X As ListViewItem = CType(xObj, ListViewItem)
            Dim Y As ListViewItem = CType(yObj, ListViewItem)

            Dim nX As Single
            Dim nY As Single

            Dim sX As String
            Dim sY As String

            Dim rc As Integer

            ' Rows lacking the sort column always go after rows that have it, whatever the sort
            ' order, because these results are never reversed.
            If m_SortColumn > X.SubItems.Count - 1 Then
                ' If X. subitem is nothing
                ' Do not assume that X has all the subitems that are present in Y 
                If m_SortColumn > Y.SubItems.Count - 1 Then
                    ' If both X and Y do not have a subitem at m_SortColumn, then they are the same
                    rc = 0
                Else
                    ' If Y.SubItem(m_SortColumn) exists, but X.SubItem(m_SortColumn) is missing, X > Y
                    rc = 1
                End If
            Else
                If m_SortColumn > Y.SubItems.Count - 1 Then
                    ' If X.SubItem(m_SortColumn) exists, but Y.SubItem(m_SortColumn) is missing, X < Y
                    rc = -1
                Else
                    ' Compare using the columns the user wants
                    ' Best way to determine if something is a number is with the .Tag property
                    ' But may not be using the .Tag property for all columns and if it's not 0, then
                    ' don't break
                    Dim lvw As ListView = X.ListView
                    Dim column As Object = lvw.Columns(m_SortColumn).Tag
                    ' A column Tag equal to 0 marks the column as numeric. Any other Tag sorts the
                    ' column as text.
                    If column = 0 Then
                        ' Convert the string to a number
                        nX = Val(X.SubItems(m_SortColumn).Text)
                        nY = Val(Y.SubItems(m_SortColumn).Text)
                        ' Descending order swaps the operands rather than negating the result.
                        If m_SortOrder = SortOrder.Ascending Then
                            rc = nX.CompareTo(nY)
                        Else
                            rc = nY.CompareTo(nX)
                        End If
                    Else
                        ' Convert to texts
                        sX = X.SubItems(m_SortColumn).Text
                        sY = Y.SubItems(m_SortColumn).Text
                        If m_SortOrder = SortOrder.Ascending Then
                            ' String.CompareTo uses the current culture. Option Compare Text does
                            ' not affect it.
                            rc = sX.CompareTo(sY)
                        Else
                            rc = sY.CompareTo(sX)
                        End If
                    End If
                End If

            End If
            ' Return the comparison result
            Return rc
        Catch excpt As Exception
            ' After a failure the function returns 0, so the two items count as equal.
            Debug.Assert(False, "Error in Compare")
        End Try
    End Function

End Class ' ListViewItemComparer
