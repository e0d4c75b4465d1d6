Imports System.Reflection

' Test helper shared by the tests of 004, 005, 006 and 028 (the others compile it from here):
' reaches a form's private members and answers the modal dialogs a job opens.
Friend Module Ui
    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ' A control or field of the form (WithEvents controls are properties).
    Friend Function Member(Of T)(o As Object, name As String) As T
        Dim p = o.GetType().GetProperty(name, Any)
        If p IsNot Nothing Then Return CType(p.GetValue(o), T)
        Return CType(FieldOf(o, name).GetValue(o), T)
    End Function

    Friend Sub SetField(o As Object, name As String, value As Object)
        FieldOf(o, name).SetValue(o, value)
    End Sub

    ' Private fields of a base class (such as FileDialog's) are found on that class only.
    Private Function FieldOf(o As Object, name As String) As FieldInfo
        Dim t As Type = o.GetType()
        Do Until t.GetField(name, Any) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(name, Any)
    End Function

    Friend Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, Any).Invoke(o, args)
    End Function

    ' Runs body; the first modal form whose type is named typeName gets act applied to it.
    Friend Sub Answer(typeName As String, act As Action(Of Form), body As Action)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If f.GetType().Name = typeName AndAlso f.Visible Then
                                       t.Stop()
                                       act(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            body()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    ' Runs body; the file dialog that it opens gets the name typed in and OK pressed.
    Friend Sub PickFile(dlg As FileDialog, fileName As String, body As Action)
        Answer("DialogForm", Sub(f)
                                 Member(Of ComboBox)(dlg, "fileNameComboBox").Text = fileName
                                 Member(Of Button)(dlg, "openSaveButton").PerformClick()
                             End Sub, body)
    End Sub

    ' The text of the message box that body shows, closed with its first button.
    Friend Function MessageOf(body As Action) As String
        Dim text As String = Nothing
        Answer("MessageBoxForm", Sub(f)
                                     text = Member(Of String)(f, "msgbox_text")
                                     f.Controls.OfType(Of Button).First().PerformClick()
                                 End Sub, body)
        Return text
    End Function
End Module
