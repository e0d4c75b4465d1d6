''' <summary>Test helpers shared by the DBDump tools' tests (linked).</summary>
Friend Module Ui
    ''' <summary>Pumps messages until the condition holds or the seconds run out.</summary>
    Friend Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function
    ''' <summary>A control of the form by its name (the designer's controls are Private).</summary>
    Friend Function Ctl(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On... method.</summary>
    Friend Sub Raise(c As Control, onMethod As String, e As EventArgs)
        c.GetType().GetMethod(onMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub
    ''' <summary>Deletes a program's registry key, then its parents up to Software while they are empty.</summary>
    Friend Sub DeleteKey(hive As Microsoft.Win32.RegistryKey, key As String)
        hive.DeleteSubKeyTree(key, False)
        key = IO.Path.GetDirectoryName(key.Replace("\", "/")).Replace("/", "\")
        Do While key.Contains("\")
            Using k = hive.OpenSubKey(key)
                If k Is Nothing OrElse k.SubKeyCount > 0 OrElse k.ValueCount > 0 Then Exit Sub
            End Using
            Try : hive.DeleteSubKey(key) : Catch : Exit Sub : End Try
            key = key.Substring(0, key.LastIndexOf("\"))
        Loop
    End Sub
End Module
