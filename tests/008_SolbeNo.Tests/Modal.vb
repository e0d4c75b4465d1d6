Imports System.Reflection

''' <summary>
''' Answers the modal windows (message boxes, file and folder dialogs) that Mono opens while an action
''' runs: each new one gets the next answer in turn. Shared by the DBDump tools' tests (linked).
''' </summary>
Friend Module Modal
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Runs action, answering each modal window it opens; returns the message box texts seen.</summary>
    Friend Function Answer(action As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim texts As New List(Of String), queue As New Queue(Of Action(Of Form))(answers)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                handled.RemoveWhere(Function(f) f.IsDisposed OrElse Not f.Visible)
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                    If f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f) Then
                        handled.Add(f)
                        Dim text As String = If(f.GetType().Name = "MessageBoxForm", CStr(f.GetType().GetField("msgbox_text", Hidden).GetValue(f)), Nothing)
                        If text IsNot Nothing AndAlso text.EndsWith("Please verify that you have entered the correct directory name.") Then
                            ' A file dialog's own notice that the folder it remembers is gone.
                            Click("OK")(f)
                            Exit For
                        End If
                        If text IsNot Nothing Then texts.Add(text)
                        If queue.Count = 0 Then f.Close() Else queue.Dequeue()(f)
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Clicks the message box button with this text.</summary>
    Friend Function Click(buttonText As String) As Action(Of Form)
        Return Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = buttonText).PerformClick()
    End Function

    ''' <summary>Types a path (or "a" "b" for several files) into a file dialog, or picks a folder, then OK.</summary>
    Friend Function Choose(path As String) As Action(Of Form)
        Return Sub(f)
                   Dim owner As Object = f.GetType().GetField("owner", Hidden).GetValue(f)
                   Dim t As Type = owner.GetType()
                   Dim ok As Button
                   If TypeOf owner Is FileDialog Then
                       ' Opens the folder of the (first) file first: the folder the dialog remembers may be gone.
                       Dim view = GetField(t, "mwfFileView").GetValue(owner)
                       view.GetType().GetMethod("ChangeDirectory", {GetType(Object), GetType(String)}).Invoke(view, {Nothing, IO.Path.GetDirectoryName(path.Split(""""c).First(Function(p) p.Trim().Length > 0))})
                       CType(GetField(t, "fileNameComboBox").GetValue(owner), ComboBox).Text = path
                       ok = CType(GetField(t, "openSaveButton").GetValue(owner), Button)
                   Else
                       GetField(t, "selectedPath").SetValue(owner, path)
                       ok = CType(GetField(t, "okButton").GetValue(owner), Button)
                   End If
                   f.BeginInvoke(New Action(AddressOf ok.PerformClick))
               End Sub
    End Function

    Private Function GetField(t As Type, name As String) As FieldInfo
        Do
            Dim fi = t.GetField(name, Hidden)
            If fi IsNot Nothing Then Return fi
            t = t.BaseType
        Loop
    End Function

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

    ''' <summary>A Private member (a WithEvents field's property) by its name.</summary>
    Friend Function Member(o As Object, name As String) As Object
        Return o.GetType().GetProperty(name, Hidden).GetValue(o)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On... method.</summary>
    Friend Sub Raise(c As Control, onMethod As String, e As EventArgs)
        c.GetType().GetMethod(onMethod, Hidden, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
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
