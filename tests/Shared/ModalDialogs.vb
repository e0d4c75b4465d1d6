' Answers the modal windows (message boxes, file dialogs, the program's own dialogs) that a job opens while a
' test runs it on the test's thread: a WinForms timer ticks inside the modal loop and hands the window over.
Friend Module ModalDialogs

    ' Runs action; each modal window it opens is handed, in turn, to the next of the responders.
    Friend Sub Answer(action As Action, ParamArray responders() As Action(Of Form))
        Dim answered = 0
        Dim showing As New List(Of Form)   ' answered windows still on screen; Mono shows a file dialog's window again
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If f.Modal AndAlso f.Visible AndAlso Not showing.Contains(f) AndAlso answered < responders.Length Then
                        showing.Add(f)
                        Dim hidden As EventHandler = Nothing
                        hidden = Sub(w, e)
                                     If Not f.Visible Then showing.Remove(f) : RemoveHandler f.VisibleChanged, hidden
                                 End Sub
                        AddHandler f.VisibleChanged, hidden
                        answered += 1
                        ' Posted, so that a window the response opens in turn is answered by a later tick.
                        Dim respond = responders(answered - 1), window = f
                        f.BeginInvoke(Sub() respond(window))
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
    End Sub

    ' The text of a message box.
    Friend Function MessageText(box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    Friend Sub Click(window As Form, buttonText As String)
        For Each b In AllControls(window).OfType(Of Button)()
            If b.Text.Replace("&", "") = buttonText Then b.PerformClick() : Return
        Next
        Throw New InvalidOperationException("no button " & buttonText & " on " & window.Text)
    End Sub

    ' Types a full path into a file dialog's file name box and clicks its Open/Save button.
    Friend Sub ChooseFile(dialog As Form, path As String)
        Dim nameBox = AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox))
        nameBox.Text = path
        For Each b In AllControls(dialog).OfType(Of Button)()
            If b.Text = "Open" OrElse b.Text = "Save" Then b.PerformClick() : Return
        Next
    End Sub

    Friend Function AllControls(parent As Control) As IEnumerable(Of Control)
        Dim found As New List(Of Control)
        For Each c As Control In parent.Controls
            found.Add(c)
            found.AddRange(AllControls(c))
        Next
        Return found
    End Function

    ' A Friend or Private member of a form (its controls are fields behind WithEvents properties).
    Friend Function Member(Of T)(owner As Object, name As String) As T
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim p = owner.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
        Return CType(owner.GetType().GetField(name, flags).GetValue(owner), T)
    End Function
End Module
