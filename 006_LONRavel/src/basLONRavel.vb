''' <summary>
''' Holds shared sort state: a column index and an order that starts unsorted.
''' </summary>
Module basLONRavel
    Friend g_SortColumn As Integer
    Friend g_SortOrder As SortOrder = Windows.Forms.SortOrder.None
End Module
