' Filters a CSV database dump into two new CSV files: one keeps the rows that pass per-section
' alarm-field tests, the other keeps the rows whose fourth field is not "No". The last-used path
' is read from the registry at load, and each change to the path text re-reads the dump and
' enables both buttons only if the read reported the file present. Each button writes
' ":MODE=REPLACE", then for each section its header followed by the matching data lines, with a
' count echoed to the report box. GetItems splits each line into 1-based fields, and Option
' Compare Text makes the "None", "Off" and "No" tests ignore case.
Option Compare Text

Public Class frmMain_AlarmCompare
    Const c_RegistryEntry As String = "Software\ENE\Control Suite\AlarmGrabber"

    Private m_RegKey As Microsoft.Win32.RegistryKey
    Private m_DBDumpCSV As DBDump

    Private Sub MyBase_Load(ByVal s As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Pick up values from the System Registry
        m_RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(c_RegistryEntry)
        GetAppScreenLocation(m_RegKey, Me)
        ' The DBDump must exist before the path is assigned below, because a changed text fires
        ' TextChanged, and CheckoutFile would otherwise be handed Nothing.
        m_DBDumpCSV = New DBDump(txtReport)

        ' CStr of a missing registry value yields an empty string, which CheckoutFile treats as no
        ' file and answers by disabling both buttons.
        txtCSVFileName.Text = CStr(m_RegKey.GetValue("CSVFile"))
    End Sub

    Private Sub cmdExisting_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        dlgFindCSVFile.Title = "Select the CSV from the existing application"
        dlgFindCSVFile.InitialDirectory = ExtractPathFromFullFileName(txtCSVFileName.Text)
        If dlgFindCSVFile.ShowDialog() = DialogResult.OK Then
            txtCSVFileName.Text = dlgFindCSVFile.FileName
        End If
    End Sub

    Private Sub txtExisting_TextChanged(ByVal s As System.Object, ByVal e As System.EventArgs) Handles txtCSVFileName.TextChanged
        CheckoutFile(m_DBDumpCSV, txtCSVFileName.Text)
    End Sub

    Private Sub CheckoutFile(ByRef CSV As DBDump, ByVal FilePath As String)
        ' Cleared first so the buttons stay disabled unless ReadCSV sets FileExists again for this
        ' path.
        CSV.FileExists = False
        If Len(FilePath) = 0 Then
            cmdAlarmed.Enabled = False
            cmdLogged.Enabled = False
        Else
            CSV.ReadCSV(FilePath)
            ' m_DBDumpCSV is the same object that TextChanged passes in as CSV, so this checks the
            ' result of the read just made.
            cmdAlarmed.Enabled = m_DBDumpCSV IsNot Nothing AndAlso m_DBDumpCSV.FileExists
            cmdLogged.Enabled = cmdAlarmed.Enabled
        End If
    End Sub

    Private Sub Me_FormClosed(ByVal s As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Save values in System Registry
        SetAppScreenLocation(m_RegKey, Me)
        ' Stores whatever path is current, even an empty one, so the next Load restores it.
        m_RegKey.SetValue("CSVFile", txtCSVFileName.Text)
        m_RegKey.Close()
    End Sub


    Private Sub AddLine(ByVal Part1 As String, Optional ByVal Part2 As String = "")
        ' PadRight(20) lines Part2 up in a column; a Part1 longer than 20 characters is not cut
        ' and pushes Part2 to the right.
        Me.txtReport.AppendText(Part1.PadRight(20) & Part2 & vbCrLf)
    End Sub

    Private Sub cmdAlarmed_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles cmdAlarmed.Click
        Dim Records As Integer, AlarmFile As IO.StreamWriter, AlarmFilename As String
        Dim Section As DBDumpSection, Line As String, I As Integer, ExtractCount As Integer

        AddLine("Reading " & txtCSVFileName.Text)

        ' For a source in C:\Data the output is C:\Data\ALARMS FROM followed by the name that
        ' ExtractFileNameFromPath returns, so it sits beside the source file.
        AlarmFilename = ExtractPathFromFullFileName(txtCSVFileName.Text) & "\ALARMS FROM " & ExtractFileNameFromPath(txtCSVFileName.Text, True)
        ' Append is False, so an earlier output with the same name is overwritten.
        AlarmFile = My.Computer.FileSystem.OpenTextFileWriter(AlarmFilename, False)
        AlarmFile.NewLine = vbCrLf ' Mono: WriteLine ends lines in LF
        ' Finally closes the writer even when a section fails to parse; the exception still
        ' propagates, so the success line at the end is not reported.
        Try
        AlarmFile.WriteLine(":MODE=REPLACE")

        ' ALARM GROUP
        Section = m_DBDumpCSV("AlarmGroup")
        ' Records counts matches per section, so the header is written only before the first match
        ' and a section with no matches leaves nothing in the output.
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            ' The size is only a placeholder; GetItems reallocates the array through ByRef.
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            ' A row is kept when any of fields 6 to 9 is numerically non-zero; CDbl throws on text
            ' that is not a number.
            If CDbl(Items(6)) <> 0 OrElse CDbl(Items(7)) <> 0 OrElse CDbl(Items(8)) <> 0 OrElse CDbl(Items(9)) <> 0 Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " AlarmGroup entries copied.")

        ' MEMORY DISCRETE
        Section = m_DBDumpCSV("MemoryDisc")
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            ' Field 11 equal to "None" in any letter case drops the row.
            If Items(11) <> "None" Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " Memory Discrete entries copied.")

        ' IO DISCRETE
        Section = m_DBDumpCSV("IODisc")
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            If Items(11) <> "None" Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " I/O Discrete entries copied.")

        ' MEMORY INTEGER
        Section = m_DBDumpCSV("MemoryInt")
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            ' The row is kept if any of these seven fields is anything other than "Off".
            If (Items(17) <> "Off" OrElse Items(20) <> "Off" OrElse Items(23) <> "Off" OrElse Items(26) <> "Off" OrElse Items(29) <> "Off" OrElse Items(32) <> "Off" OrElse Items(36) <> "Off") Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " Memory Integer entries copied.")

        ' IO INTEGER
        Section = m_DBDumpCSV("IOInt")
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            If (Items(17) <> "Off" OrElse Items(20) <> "Off" OrElse Items(23) <> "Off" OrElse Items(26) <> "Off" OrElse Items(29) <> "Off" OrElse Items(32) <> "Off" OrElse Items(36) <> "Off") Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " I/O Integer entries copied.")

        ' MEMORY REAL
        Section = m_DBDumpCSV("MemoryReal")
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            If (Items(17) <> "Off" OrElse Items(20) <> "Off" OrElse Items(23) <> "Off" OrElse Items(26) <> "Off" OrElse Items(29) <> "Off" OrElse Items(32) <> "Off" OrElse Items(36) <> "Off") Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " Memory Real entries copied.")

        ' IO REAL
        Section = m_DBDumpCSV("IOReal")
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)
            If (Items(17) <> "Off" OrElse Items(20) <> "Off" OrElse Items(23) <> "Off" OrElse Items(26) <> "Off" OrElse Items(29) <> "Off" OrElse Items(32) <> "Off" OrElse Items(36) <> "Off") Then
                If Records = 0 Then AlarmFile.WriteLine(Section.HeaderLine)
                AlarmFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " I/O Real entries copied.")

        ' Finished!
        Finally
            AlarmFile.Close()
        End Try
        AddLine(AlarmFilename & " written successfully.")
    End Sub

    Private Sub cmdLogged_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles cmdLogged.Click
        Dim AlarmFile As IO.StreamWriter, AlarmFilename As String

        AddLine("Reading " & txtCSVFileName.Text)

        AlarmFilename = ExtractPathFromFullFileName(txtCSVFileName.Text) & "\LOGGED TAGS FROM " & ExtractFileNameFromPath(txtCSVFileName.Text, True)
        AlarmFile = My.Computer.FileSystem.OpenTextFileWriter(AlarmFilename, False)
        AlarmFile.NewLine = vbCrLf ' Mono: WriteLine ends lines in LF
        Try
        AlarmFile.WriteLine(":MODE=REPLACE")

        ' Sections are written in this fixed order into the one file, each through the same
        ' filter.
        LoggedGroup("MemoryMsg", AlarmFile)
        LoggedGroup("IOMsg", AlarmFile)
        LoggedGroup("MemoryInt", AlarmFile)
        LoggedGroup("IOInt", AlarmFile)
        LoggedGroup("MemoryDisc", AlarmFile)
        LoggedGroup("IODisc", AlarmFile)
        LoggedGroup("MemoryReal", AlarmFile)
        LoggedGroup("IOReal", AlarmFile)

        Finally
            AlarmFile.Close()
        End Try
        AddLine(AlarmFilename & " written successfully.")
    End Sub

    ''' <summary>
    ''' Shares the header-before-first-match pattern of cmdAlarmed_Click and reports its count under
    ''' GroupName.
    ''' </summary>
    Private Sub LoggedGroup(ByVal GroupName As String, ByRef LoggedFile As IO.StreamWriter)
        Dim Section As DBDumpSection, Records As Integer, Line As String, I As Integer, ExtractCount As Integer

        Section = m_DBDumpCSV(GroupName)
        Records = 0
        For I = 1 To Section.LineCount
            Line = Section.DataLine(I)
            Dim Items(1) As String
            ExtractCount = GetItems(Line, Items)

            ' Field 4 decides inclusion: any value other than "No", including an empty field,
            ' keeps the row.
            If Items(4) <> "No" Then
                If Records = 0 Then LoggedFile.WriteLine(Section.HeaderLine)
                LoggedFile.WriteLine(Line)
                Records += 1
            End If
        Next
        AddLine("", Records & " of " & Section.LineCount & " " & GroupName & " entries copied.")
    End Sub

    ''' <summary>
    ''' Splits a CSV line into Items(1..n) and returns n; Items(0) is never filled. Example:
    ''' a,"b""c",d gives a, b""c and d, and returns 3, with doubled quotes inside a quoted value
    ''' kept as they are.
    ''' </summary>
    Private Function GetItems(ByVal Line As String, ByRef Items() As String) As Integer
        Dim NumItems As Integer, QuoteStart As Integer, QuoteEnd As Integer, CommaEnd As Integer

        ' The trailing comma makes every field, the last included, end at a comma, so the loop
        ' ends once the line is consumed.
        Line &= ","
        ' Room for at most 256 fields; a longer line overflows the array.
        ReDim Items(256)
        NumItems = 0

        While Line.Length <> 0
            If Strings.Left(Line, 1) = Chr(34) Then
                ' Handle values in quotes
                ' >>>Note: Start at character position #2 to avoid the possibility for broken "" within the text
                QuoteStart = 1
                Do
                    ' The search starts past QuoteStart, so the opening quote at position 1 is
                    ' never mistaken for the closing one.
                    QuoteEnd = InStr(QuoteStart + 1, Line, Chr(34), CompareMethod.Text)
                    ' With no closing quote, the final comma is replaced by a quote and a comma,
                    ' which closes the value at the end of the line before the search is retried.
                    If QuoteEnd = 0 Then Line = Strings.Left(Line, Line.Length - 1) & Chr(34) & "," : Continue Do
                    ' A quote followed by another quote is an escaped pair, so the search resumes
                    ' after the pair; for "b""c", the quote at 3 is followed by one at 4, and the
                    ' closing quote found next is at 6.
                    If Mid(Line, QuoteEnd + 1, 1) <> Chr(34) Then Exit Do
                    QuoteStart = QuoteEnd + 1
                Loop

                NumItems += 1
                ' Takes the text between the quotes; in the example, Mid from 2 for 6 - 2 = 4
                ' characters gives b""c.
                Items(NumItems) = Mid(Line, 2, QuoteEnd - 2)
                Debug.Assert(Mid(Line, QuoteEnd + 1, 1) = ",")
                ' Skips the closing quote and its comma, which is why position QuoteEnd+1 is
                ' expected to hold a comma.
                Line = Mid(Line, QuoteEnd + 2)
            Else
                ' The appended comma guarantees a hit, so CommaEnd is at least 1 and an empty
                ' field yields an empty string.
                CommaEnd = InStr(Line, ",", CompareMethod.Text)
                NumItems += 1
                Items(NumItems) = Strings.Left(Line, CommaEnd - 1)
                Line = Mid(Line, CommaEnd + 1)
            End If
        End While

        ' Trims the array to the fields found, so reading an index above the count raises
        ' IndexOutOfRangeException.
        ReDim Preserve Items(NumItems)
        GetItems = NumItems
    End Function
End Class
