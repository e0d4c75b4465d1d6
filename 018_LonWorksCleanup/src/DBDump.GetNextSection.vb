' Reads the next section of the dump: a header line starting with ':' whose name runs to its first
' comma, then DataLineCount data lines, each passed through CleanUpLine and stored in order. Every
' failure shows a message box and returns False, and by then the section is already registered.
Option Compare Text

' DBDump.GetNextSection: kept in a file of its own so that the other DBDump variants can compile it.
Partial Class DBDump
  Private Function GetNextSection() As Boolean
    Dim S As DBDumpSection
    Dim HeaderLine As String = ""
    Dim i As Integer
    Dim Sect As String
    If Not GetNextLine(HeaderLine) Then Return False
    If Not Left(HeaderLine, 1) = ":" Then
      MsgBox("Expected a new section.  Found " & HeaderLine, , "Error Reading DBDump")
      Return False
    End If
    Sect = Mid(HeaderLine, 2)
    i = InStr(Sect, ",")
    ' For ":NODES,12" the name is "NODES"; without a comma the whole rest is the name and no
    ' duplicate check is made.
    If i > 0 Then
      Sect = Left(Sect, i - 1)
      If m_Sections.Contains(Sect) Then
        MsgBox("The file has more than one " & Sect & " section.", , "Error Reading DBDump")
        Return False
      End If
    End If
    S = New DBDumpSection(Sect)
    m_Sections.Add(S, Sect)
    S.HeaderLine = HeaderLine
    S.LineCount = Me.DataLineCount
    Dim l As Integer
    Dim NextLine As String
    For l = 1 To S.LineCount
      NextLine = ""
      If Not GetNextLine(NextLine) Then
        MsgBox("Unexpected error, reading " & Sect & " section.", , "Error Reading DBDump")
        Return False
      End If
      If Not CleanUpLine(NextLine) Then
        MsgBox("Invalid format, reading " & Sect & " section." & vbCrLf & NextLine, , "Error Reading DBDump")
        Return False
      End If
      S.DataLine(l) = NextLine
    Next
    Return True
  End Function
End Class
