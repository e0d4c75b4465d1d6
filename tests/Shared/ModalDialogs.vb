' Answers the modal windows (message boxes, file and folder dialogs, the program's own dialogs) that a job opens while
' a test runs it on the test's thread: a WinForms timer ticks inside the modal loop and hands the window over.
Friend Module ModalDialogs
    Private Const Any As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
    Private ReadOnly answered As New List(Of Form)   ' for DisposeForms
    Private innermost As Timer                       ' only the innermost Answer running hands windows over

    ' Runs action; each modal window it opens (not one open before) goes, in turn, to the next of the responders; the
    ' last one takes any further windows; with none, a window is closed. A file dialog's own notice that its folder
    ' is gone is closed. Returns the windows handed over; a responder's failure is thrown once action has returned.
    Friend Function Answer(action As Action, ParamArray responders() As Action(Of Form)) As List(Of Form)
        Dim seen As New List(Of Form), failure As Exception = Nothing, outer = innermost
        ' Windows not to hand over: those open before the call, and those answered while still on screen (Mono
        ' shows a file dialog's window again).
        Dim showing = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                If innermost IsNot timer Then Return
                For Each f In Application.OpenForms.Cast(Of Form)().Reverse()
                    If f.Modal AndAlso f.Visible AndAlso Not showing.Contains(f) Then
                        showing.Add(f)
                        Dim hidden As EventHandler = Nothing
                        hidden = Sub(w, e)
                                     If Not f.Visible Then showing.Remove(f) : RemoveHandler f.VisibleChanged, hidden
                                 End Sub
                        AddHandler f.VisibleChanged, hidden
                        Dim notice = f.GetType().Name = "MessageBoxForm" AndAlso MessageText(f).EndsWith("Please verify that you have entered the correct directory name.")
                        If Not notice Then seen.Add(f) : answered.Add(f)
                        Dim respond As Action(Of Form) = If(notice OrElse responders.Length = 0, Sub(w) w.Close(), responders(Math.Min(seen.Count, responders.Length) - 1))
                        ' Posted, so that a window the response opens in turn is answered by a later tick.
                        f.BeginInvoke(Sub()
                                          Try
                                              respond(f)
                                          Catch ex As Exception
                                              failure = If(failure, ex)
                                              f.Close()
                                          End Try
                                      End Sub)
                        Exit For
                    End If
                Next
            End Sub
        innermost = timer
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
            innermost = outer
        End Try
        If failure IsNot Nothing Then Throw failure
        Return seen
    End Function

    ' Disposes every form a test left open or hidden: the windows answered, innermost first (left to the finalizer,
    ' a dialog would lay out its owner after the owner is gone), then the rest.
    Friend Sub DisposeForms()
        answered.Reverse()
        answered.ForEach(Sub(f) f.Dispose())
        answered.Clear()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub

    ' The text of a message box.
    Friend Function MessageText(box As Form) As String
        Return Member(Of String)(box, "msgbox_text")
    End Function

    ' Clicks the first of these buttons that the window has.
    Friend Sub Click(window As Form, ParamArray buttonTexts() As String)
        Dim button = buttonTexts.SelectMany(Function(t) AllControls(window).OfType(Of Button)().Where(Function(b) b.Text.Replace("&", "") = t)).FirstOrDefault()
        If button Is Nothing Then Throw New InvalidOperationException("no button " & String.Join("/", buttonTexts) & " on " & window.Text)
        button.PerformClick()
    End Sub

    ' Picks a folder in a folder dialog; in a file dialog opens the folder of the (first) file (the folder the dialog
    ' remembers may be gone) and types the full path (or "a" "b" for several files). Then clicks OK/Open/Save.
    Friend Sub ChooseFile(dialog As Form, path As String)
        Dim owner = Member(Of Object)(dialog, "owner"), file = TypeOf owner Is FileDialog
        If file Then
            Dim view = Member(Of Object)(owner, "mwfFileView")
            view.GetType().GetMethod("ChangeDirectory", {GetType(Object), GetType(String)}).Invoke(view, {Nothing, IO.Path.GetDirectoryName(path.Split(""""c).First(Function(p) p.Trim() <> ""))})
            Member(Of ComboBox)(owner, "fileNameComboBox").Text = path
        Else
            owner.GetType().GetField("selectedPath", Any).SetValue(owner, path)
        End If
        Dim ok = Member(Of Button)(owner, If(file, "openSaveButton", "okButton"))
        dialog.BeginInvoke(New Action(AddressOf ok.PerformClick))
    End Sub

    Friend Function AllControls(parent As Control) As IEnumerable(Of Control)
        Dim found As New List(Of Control)
        For Each c As Control In parent.Controls
            found.Add(c)
            found.AddRange(AllControls(c))
        Next
        Return found
    End Function

    ' A Friend or Private member of an object, a base class's field too (a form's controls are fields behind
    ' WithEvents properties).
    Friend Function Member(Of T)(owner As Object, name As String) As T
        Dim p = owner.GetType().GetProperty(name, Any)
        If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
        Dim type = owner.GetType()
        Do While type.GetField(name, Any) Is Nothing
            type = type.BaseType
        Loop
        Return CType(type.GetField(name, Any).GetValue(owner), T)
    End Function
End Module
