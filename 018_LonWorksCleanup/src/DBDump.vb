' Loads a text dump whose lines end in CR or CRLF, splits it into named sections, and writes it
' back as comma-separated lines. ReadCSV reads the whole file, checks that the first line starts
' with ":mode=", and then calls GetNextSection until it returns False to fill a keyed collection
' of sections. GetNextLine and DataLineCount both work from the shared 1-based cursor
' m_TextPointer over the loaded text. WriteCSV must follow a successful ReadCSV, because it uses
' the stored mode line and sections. Option Compare Text makes = and InStr string tests ignore
' case.
Option Compare Text
Option Explicit On
Imports System
Imports System.IO


Class DBDump
  Private m_FileExists As Boolean
  Private m_FullPathName As String
  Private m_FullText As String
  ''' <summary>
  ''' 1-based position in m_FullText of the next unread character; GetNextLine moves it forward, and
  ''' DataLineCount reads it but does not change it.
  ''' </summary>
  Private m_TextPointer As Integer
  Private m_LineCounter As Integer
  Private m_ModeLine As String
  ''' <summary>
  ''' Sections keyed by name; Section looks them up and WriteCSV walks them in the order they were
  ''' added.
  ''' </summary>
  Private m_Sections As Collection
  Private m_txtReport As TextBox

  Private Sub AddLine(ByVal Hdr As String, ByVal Data As String)
      ' A non-empty header becomes " Hdr : " and is padded to 20 characters, so the data starts in
      ' the same column as long as the header is short enough.
      If Len(Hdr) > 0 Then Hdr = " " & Hdr & " : "
      m_txtReport.AppendText(Hdr.PadRight(20) & Data & vbCrLf)

  End Sub
  Default Friend ReadOnly Property Section(ByVal SectionName As String) As DBDumpSection
    Get
      ' Returns Nothing instead of throwing when the name is not a key.
      If m_Sections.Contains(SectionName) Then
        Return CType(m_Sections.Item(SectionName), DBDumpSection)
      Else
        Return Nothing
      End If
    End Get
  End Property
  Friend Property FileExists() As Boolean
    Get
      FileExists = m_FileExists
    End Get
    Set(ByVal Value As Boolean)
      m_FileExists = Value
    End Set
  End Property
  Friend Function ReadCSV(ByVal FileName As String)
    If Not My.Computer.FileSystem.FileExists(FileName) Then
      Debug.Assert(False, "Error: Cannot find " & FileName)
      Return False
    End If
    ' Repeats the read until it succeeds, or until the user picks Cancel in the retry prompt.
    Do
      Try
        m_FullText = My.Computer.FileSystem.ReadAllText(FileName)
        Exit Do
      Catch Ex As Exception
        If MsgBox("Cannot open DBDump file.  Make sure it is not in use.", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel) = MsgBoxResult.Cancel Then Return False
      End Try
    Loop
    m_TextPointer = 1
    ' The first line must hold the mode value, which WriteCSV writes back as the first line of
    ' output.
    If Not GetNextLine(m_ModeLine) OrElse Not Left(m_ModeLine, 6) = ":mode=" Then
      Debug.Assert(False, "The file does not start with a 'mode' value.")
      Return False
    End If
    m_Sections = New Collection
    While GetNextSection()
    End While

    Return True

  End Function
  Private Function DataLineCount() As Integer
    DataLineCount = 0
    ' Looks ahead from the cursor and counts lines up to the next line that starts with ":". For
    ' "a" CR LF "b" CR LF ":x" it returns 2, and a final line with no CR is not counted.
    Dim i As Integer = m_TextPointer
    Do
      If Mid(m_FullText, i, 1) = ":" Then Exit Function
      i = InStr(i, m_FullText, vbCr)
      If i = 0 Then Exit Function
      i += 1
      If Mid(m_FullText, i, 1) = vbLf Then i += 1
      DataLineCount += 1
    Loop
  End Function
  Friend Function GetNextLine(ByRef NextLine As String) As Boolean
    Dim i As Integer
    ' Only CR ends a line, and a following LF is skipped. Text after the last CR is never
    ' returned.
    i = InStr(m_TextPointer, m_FullText, vbCr)
    If i = 0 Then
      NextLine = ""
      Return False
    End If
    NextLine = Mid(m_FullText, m_TextPointer, i - m_TextPointer)
    m_TextPointer = i + 1
    If Mid(m_FullText, m_TextPointer, 1) = vbLf Then m_TextPointer += 1
    Return True
  End Function
  Private Function CleanUpLine(ByRef InLine As String) As Boolean
    ' Existing tabs become spaces first, because tabs are used below as the field separator.
    InLine = Replace(InLine, vbTab, " ")
    Try
      Dim TempOrig As String = InLine, TempNew As String = "", i As Integer
      Dim j As Integer
      Do While TempOrig.Length > 0
        i = InStr(TempOrig, chr(34))
        If i = 0 Then
          TempNew &= Replace(TempOrig, ",", vbTab)
          Exit Do
        End If
        TempNew &= Replace(Left(TempOrig, i - 1), ",", vbTab)
        TempOrig = Mid(TempOrig, i)
        j = InStr(2, TempOrig, chr(34))
        If j = 0 Then
          TempNew &= Replace(TempOrig, ",", vbTab)
          ' On an unclosed quote InLine is left with only the tab-to-space change and False is
          ' returned.
          Return False
        End If
        If j = TempOrig.Length OrElse Not Mid(TempOrig, j + 1, 1) = chr(34) Then
          ' JUST ONE QUOT
          If InStr(Mid(TempOrig, 2, j - 1), ",") = 0 Then
            ' THERE ARE NO COMMAS IN THE QUOTED STRING, SO ASSUME IT IS A NAME, ADDRESS, OR A DESCRIPTION
            TempNew &= Replace(Mid(TempOrig, 2, j - 2), ",", vbTab)
            TempOrig = Mid(TempOrig, j + 1)
          Else
            ' ASSUME THIS IS A PROGRAM STRING.
            TempNew &= Left(TempOrig, j)
            TempOrig = Mid(TempOrig, j + 1)
          End If
        Else
          ' TWO QUOTES INTERNAL TO STRING MEANS AN UNNECESSARY MULTIPLE LINE QUOTED STRING
          j += 2
          ' Skips each doubled quote pair until a single quote closes the string, then copies the
          ' whole quoted run as it is.
          Do
            j = InStr(j, TempOrig, chr(34))
            If j = 0 Then
              TempNew &= TempOrig
              Return False
            End If
            If Not Mid(TempOrig, j + 1, 1) = chr(34) Then
              TempNew &= Left(TempOrig, j)
              TempOrig = Mid(TempOrig, j + 1)
              Exit Do
            Else
              j += 2
            End If
          Loop
        End If
      Loop
      ' Dump the trailing tabs
      Do While Right(TempNew, 1) = vbTab
        TempNew = Left(TempNew, TempNew.Length - 1)
      Loop

      ' Shorten the +- 3.00000001e+038 and 3.39999995e+038 values
      i = 1

      ' Look for negative numbers
      Do While Not i = 0
        i = InStr(i, TempNew, ",-3.")
        If i > 0 Then
          ' FOUND AND STARTING NUMBER;ASSUME EXPONENTIAL NOTATION
          i += 4
          ' For example ",-3.00000001e+038" becomes ",-3.00E+38". The 13 matched characters are
          ' replaced by 6, and i moves past them so the search continues after the rewrite.
          If Mid(TempNew, i, 13) = "00000001e+038" Then
            ' CONVERT TO 00E+38
            Mid(TempNew, i, 6) = "00E+38"
            TempNew = Left(TempNew, i + 6 - 1) & Mid(TempNew, i + 13)
            i += 6
          ElseIf Mid(TempNew, i, 13) = "39999995e+038" Then
            ' CONVERT TO 40E+38
            Mid(TempNew, i, 6) = "40E+38"
            TempNew = Left(TempNew, i + 6 - 1) & Mid(TempNew, i + 13)
            i += 6
          End If
        End If
      Loop

      ' Look for positive numbers
      i = 1
      Do While Not i = 0
        ' Works the same way as the negative case, but with a 3-character prefix, so
        ' ",3.39999995e+038" becomes ",3.40E+38".
        i = InStr(i, TempNew, ",3.")
        If i > 0 Then
          ' FOUND AND STARTING NUMBER;ASSUME EXPONENTIAL NOTATION
          i += 3
          If Mid(TempNew, i, 13) = "00000001e+038" Then
            ' CONVERT TO 00E+38
            Mid(TempNew, i, 6) = "00E+38"
            TempNew = Left(TempNew, i + 6 - 1) & Mid(TempNew, i + 13)
            i += 6
          ElseIf Mid(TempNew, i, 13) = "39999995e+038" Then
            ' CONVERT TO 40E+38
            Mid(TempNew, i, 6) = "40E+38"
            TempNew = Left(TempNew, i + 6 - 1) & Mid(TempNew, i + 13)
            i += 6
          End If
        End If
      Loop


      InLine = TempNew
      Return True
    Catch Ex As Exception
      Return False
    End Try
  End Function
  Friend Function WriteCSV(ByVal FileName As String, ByVal ExcludeErrors As Boolean) As Boolean
    Dim R As StreamWriter
    Do
      Try
        ' The retry prompt shows the exception text, and Cancel returns False without writing
        ' anything.
        R = New StreamWriter(FileName) With {.NewLine = vbCrLf} ' Mono: WriteLine ends lines in LF
        Exit Do
      Catch Ex As Exception
        If MsgBox("Error attempting to write to " & vbCrLf & FileName _
        & vbCrLf & vbCrLf & Ex.Message, MsgBoxStyle.Exclamation _
        + MsgBoxStyle.RetryCancel, "Error - DBDump output file") = MsgBoxResult.Cancel Then Return False
      End Try
    Loop
    R.WriteLine(m_ModeLine)
    Dim S As DBDumpSection
    Dim i As Integer
    For Each S In m_Sections
      R.WriteLine(S.HeaderLine)
      For i = 1 To S.LineCount
        ' When ExcludeErrors is set, lines with an error note in S(i) are left out.
        If ExcludeErrors AndAlso Len(S(i)) > 0 Then Continue For
        ' Tab separators go back to commas, so fields that CleanUpLine split on commas come out
        ' comma-separated again.
        R.WriteLine(Replace(S.DataLine(i), vbTab, ","))
      Next
    Next
    R.Close()
    Return True
  End Function
  Public Sub New()
    FileExists = False
    m_txtReport = New TextBox
  End Sub
End Class
