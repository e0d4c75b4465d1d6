Imports System.IO.File


Module Module1

    Dim strPath As String

    'get width of widest button to see how far to spread
    'also sets filepath


    Private Sub setStrPath()
        strPath = Application.StartupPath 'sets file path to where .exe is

        strPath = strPath + "\apps.txt" 'validated locations for this sucker
    End Sub


    Public Function getWidestButton() 'based on width of characters, not actual px width; will come as something like 8
        Dim width As Integer = 0


        setStrPath()

        Dim potentialDirs() As String = System.IO.File.ReadAllLines(strPath)
        Dim count As Integer = potentialDirs.Length

        Dim i As Integer = 0


        Dim arr(2) As String 'to read 1st 3 things of line into array

        Dim thisWidth As Integer 'width of current line

        While (i < count)

            Dim commaCount As Integer = CountCharacter(potentialDirs(i), CChar(","))

            ' Width is measured on the second field, the label; a one-comma line counts as 7
            ' characters whatever its label length.
            If commaCount = 0 Then thisWidth = 0 'This exists in this form bc 0 would be trimmed before test below can run
            If commaCount = 1 Then thisWidth = 7 'len(desc) condition below, nec for macro calc'ing
            If commaCount >= 2 Then: thisWidth = Split(potentialDirs(i), ",")(1).Trim().Length: End If


            If thisWidth > width Then 'if line is wider, set as widest line
                width = thisWidth
            End If


            i += 1
        End While

        ' Characters times 7 pixels, so an 8-character label gives 56 px, the width every button
        ' gets.
        Return width * 7 'I find that this is an appropriate multiplier
    End Function

    Public Sub AddBu(name As String, path As String, description As String, width As Integer)

        ' The first field becomes the button's Name and launch path, the second its label.
        AddButton(name, path, description, ButtonWindow.GetNextPoint(), width)
    End Sub

    Public Sub AddButton(path As String, label As String, description As String, location As Point, width As Integer)
        Dim Button2 As New Button()


        Button2.Text = label.Trim()
        Button2.Location = location
        Button2.Name = path
        Button2.Height = 42
        Button2.Width = width

        AddHandler Button2.Click, AddressOf ButtonWindow.normalClick

        ButtonWindow.Controls.Add(Button2)

        SetTool(Button2, description.Trim()) 'add tooltip feature
    End Sub

    Private Sub SetTool(button As Button, desc As String)

        ButtonWindow.ToolTip1.SetToolTip(button, desc)

    End Sub

    Public Sub LoadButtons(width As Integer)

        ' strPath is set only inside getWidestButton, so that must run before this.
        Dim potentialDirs() As String = System.IO.File.ReadAllLines(strPath)

        Dim count As Integer = potentialDirs.Length
        Dim i As Integer = 0
        Dim arr(2) As String 'to read the 3 things of line into array


        While (i < count)

            Dim commaCount As Integer = CountCharacter(potentialDirs(i), CChar(","))

            ' Lines with no comma or more than five commas get no button; only the first three
            ' fields are used.
            If commaCount = 0 Then
            ElseIf commaCount = 1 Then
                arr = Split(potentialDirs(i), ",")

                ' One-comma lines get this fixed tooltip text.
                AddBu(arr(0), arr(1), "an executable", width)

            ElseIf commaCount >= 2 AndAlso commaCount <= 5 Then
                arr = Split(potentialDirs(i), ",")

                AddBu(arr(0), arr(1), arr(2), width)

            End If


            i += 1
        End While

    End Sub

    Private Function CountCharacter(value As String, ch As Char) As Integer
        Dim cnt As Integer = 0
        For Each c In value
            If c = ch Then cnt += 1
        Next

        Return cnt
    End Function

End Module
