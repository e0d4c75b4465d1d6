''' <summary>
''' Answers the dialog that a call opens and returns it (Nothing if none opened): a timer, ticking
''' inside the dialog's modal loop, hands the first modal form that was not open before the call to
''' the reply. Unlike ModalDialogs.Answer (tests/Shared), windows already open, such as the dialog
''' that a nested call runs in, are never handed over.
''' </summary>
Friend Module Modal
    Private ReadOnly dialogs As New List(Of Form)

    Friend Function Answer(ByVal act As Action, ByVal reply As Action(Of Form)) As Form
        Dim before As New List(Of Form)
        For Each f As Form In Application.OpenForms
            before.Add(f)
        Next
        Dim seen As Form = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not before.Contains(f) AndAlso f.Modal Then
                                       t.Stop()
                                       seen = f
                                       dialogs.Add(f)
                                       reply(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Disposes every form a test left open or hidden: the dialogs answered, innermost first
    ''' (left to the finalizer, a dialog would lay out its owner after the owner is gone), then the rest.</summary>
    Friend Sub DisposeForms()
        For i As Integer = dialogs.Count - 1 To 0 Step -1
            dialogs(i).Dispose()
        Next
        dialogs.Clear()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
    End Sub
End Module
