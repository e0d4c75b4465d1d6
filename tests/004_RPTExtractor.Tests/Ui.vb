Imports System.Reflection

' Test helper shared by the tests of 004, 005, 006 and 028 (the others compile it from here): calls a form's
' private members.
Friend Module Ui
    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Friend Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, Any).SetValue(o, value)
    End Sub

    Friend Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, Any).Invoke(o, args)
    End Function
End Module
