Option Explicit On

Partial Friend Class DBDump
    ''' <summary>
    ''' Changed only through the FileExists property; ReadCSV does its own existence check and never
    ''' sets it.
    ''' </summary>
    Private m_FileExists As Boolean = False
    Private m_FullPathName As String

    ''' <summary>
    ''' Whole file text; m_TextPointer is the 1-based position of the next unread character in it.
    ''' </summary>
    Private m_FullText As String
    Private m_TextPointer As Integer
    Private m_LineCounter As Integer
    Private m_ModeLine As String
    ''' <summary>
    ''' Sections keyed by name, so the Section property can look them up with Contains.
    ''' </summary>
    Private m_Sections As Collection
    Private m_txtReport As New TextBox

    ''' <summary>
    ''' A non-empty header becomes " Hdr : " padded to 20 characters, e.g. "Tag" gives " Tag : "
    ''' plus 13 spaces before Data; an empty header gives a plain 20-space indent, and longer
    ''' headers are not cut.
    ''' </summary>
    Private Sub AddLine(Hdr As String, Data As String)
        If Len(Hdr) > 0 Then
            Hdr = " " & Hdr & " : "
        End If
        m_txtReport.AppendText(Hdr.PadRight(20) & Data & vbCrLf)
    End Sub

    ''' <summary>
    ''' Unknown names return Nothing rather than throwing, so callers must test the result;
    ''' m_Sections exists only after ReadCSV got past the mode line.
    ''' </summary>
    Default Friend ReadOnly Property Section(ByVal SectionName As String) As DBDumpSection
        Get
            If m_Sections.Contains(SectionName) Then
                Return CType(m_Sections(SectionName), DBDumpSection)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend Property FileExists() As Boolean
        Get
            Return m_FileExists
        End Get
        Set(ByVal value As Boolean)
            m_FileExists = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the file is missing, the user cancels the retry prompt, or the first line
    ''' has no CR or no ":mode=" prefix.
    ''' </summary>
    Friend Function ReadCSV(FileName As String) As Boolean
        Dim Success As Boolean
        If Not My.Computer.FileSystem.FileExists(FileName) Then
            Return False
        End If
        Do
            Try
                m_FullText = My.Computer.FileSystem.ReadAllText(FileName)
                Success = True
            Catch e As Exception
                If MsgBox("Cannot open DBDump file.  Make sure it is not in use.", vbRetryCancel Or vbExclamation) = vbCancel Then
                    Return False
                End If
            End Try
        Loop Until Success

        ' InStr and Mid are 1-based, so reading starts at position 1.
        m_TextPointer = 1

        'First line of file is mode line   :mode=GLOBAL
        If Not GetNextLine(m_ModeLine) Then
            Return False
        End If
        If Left(m_ModeLine, 6) <> ":mode=" Then
            Return False
        End If
        ' Replaced on each successful mode check, so sections from an earlier file are dropped;
        ' the loop runs until GetNextSection reports no more.
        m_Sections = New Collection
        While GetNextSection()
        End While
        Return True
    End Function

    ''' <summary>
    ''' Counts line breaks from m_TextPointer up to the next line that starts with ":" or to the end
    ''' of text, without moving the pointer. For "a\r\nb\r\n:x" it counts 1 after "a", then 2 after
    ''' "b" and stops at ":". A last line with no CR is not counted.
    ''' </summary>
    Private Function DataLineCount() As Integer
        Dim LineCount As Integer = 0
        Dim LastCRLocation As Integer = m_TextPointer
        Do
            LastCRLocation = InStr(LastCRLocation, m_FullText, vbCr, vbBinaryCompare)
            If LastCRLocation = 0 Then
                Return LineCount
            End If
            LastCRLocation += 1
            ' Accepts both CRLF and a lone CR as a line end.
            If Mid(m_FullText, LastCRLocation, 1) = vbLf Then
                LastCRLocation += 1
            End If
            LineCount += 1
            If Mid(m_FullText, LastCRLocation, 1) = ":" Then
                Return LineCount
            End If
        Loop
    End Function

    ''' <summary>
    ''' Returns the text from the pointer up to, not including, the next CR and moves past the CR
    ''' and an optional LF. With no CR left it returns False with an empty line and leaves the
    ''' pointer alone, so a final unterminated line is never returned.
    ''' </summary>
    Friend Function GetNextLine(ByRef NextLine As String) As Boolean
        Dim CRLocation As Integer = InStr(m_TextPointer, m_FullText, vbCr, vbBinaryCompare)
        If CRLocation = 0 Then
            NextLine = ""
            Return False
        End If
        NextLine = Mid(m_FullText, m_TextPointer, CRLocation - m_TextPointer)
        m_TextPointer = CRLocation + 1
        If Mid(m_FullText, m_TextPointer, 1) = vbLf Then
            m_TextPointer += 1
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tabs become spaces first so that afterwards a tab only ever marks a field boundary. Commas
    ''' outside quotes then become tabs. Returns False on an unmatched quote, leaving InLine with
    ''' only the tab replacement done.
    ''' </summary>
    Private Function CleanUpLine(ByRef InLine As String) As Boolean

        '  Clean up data line in preparation for processing
        InLine = Replace(InLine, vbTab, " ")
        Try
            Dim FirstQuote, SecondQuote As Integer
            Dim Line As String = InLine
            Dim NewLine As String = ""
            While Line.Length > 0
                FirstQuote = InStr(Line, """", vbBinaryCompare)
                If FirstQuote = 0 Then
                    NewLine &= Replace(Line, ",", vbTab)
                    Exit While
                Else
                    NewLine &= Replace(Left(Line, FirstQuote - 1), ",", vbTab)
                End If
                Line = Mid(Line, FirstQuote)
                SecondQuote = InStr(2, Line, """", vbBinaryCompare)
                If SecondQuote = 0 Then
                    NewLine &= Replace(Line, ",", vbTab)
                    Return False
                End If
                ' A doubled quote is kept as is. For "a""b",c the scan skips the pair at 3-4, ends
                ' at the quote at 6, appends "a""b" untouched and continues with ",c".
                If SecondQuote <> Line.Length AndAlso Mid(Line, SecondQuote + 1, 1) = """" Then
                    ' One double-quote in quoted string is an embedded quote
                    ' Check for comma within the string
                    SecondQuote += 2
                    While True
                        SecondQuote = InStr(SecondQuote, Line, """", vbBinaryCompare)
                        If SecondQuote = 0 Then
                            'this is the end of the string
                            NewLine &= Line
                            Return False
                        ElseIf SecondQuote = Line.Length OrElse Mid(Line, SecondQuote + 1, 1) <> """" Then
                            'End of string
                            NewLine &= Left(Line, SecondQuote)
                            Line = Mid(Line, SecondQuote + 1)
                            Exit While
                        End If
                        SecondQuote += 2
                    End While
                ElseIf InStr(Mid(Line, 2, SecondQuote - 1), ",", vbBinaryCompare) = 0 Then
                    ' Quoted string without embedded quote, no commas within the quotes - delete quotes
                    NewLine &= Replace(Mid(Line, 2, SecondQuote - 2), ",", vbTab)
                    Line = Mid(Line, SecondQuote + 1)
                Else
                    ' Quoted string without embedded quote, but one or more commas within the quotes
                    'Test.exe,Test.ILS,10,"This is a comment, with commas,",12,mode
                    NewLine &= Left(Line, SecondQuote)
                    Line = Mid(Line, SecondQuote + 1)
                End If
            End While

            Dim KeepGoing As Integer
metaloop:
            ' Strips trailing tabs, i.e. trailing empty fields: "a\tb\t\t" becomes "a\tb"; a line
            ' of only commas becomes empty.
            If Right(NewLine, 1) = vbTab Then
                NewLine = Left(NewLine, NewLine.Length - 1)
                GoTo metaloop
            End If


            'I need to deal with several null cases
            'The string "..,-3.00000001e+038,.." is a special case of a null
            'The string "..,-3.00000001e+038,.." is a special case of a null

            KeepGoing = 1
            ' Example: "x\t-3.00000001e+038\ty" finds the tab at 2, so KeepGoing becomes 6, just
            ' past "-3."; the first 6 of the 13 matched characters become "00E+38" and the other 7
            ' are cut, giving "x\t-3.00E+38\ty". A value in the first field has no tab before it
            ' and is never rewritten.
            While KeepGoing <> 0
                ' A placeholder field written as "-3.00000001e+038" after a tab is shortened here to "-3.00E+38".
                KeepGoing = InStr(KeepGoing, NewLine, vbTab & "-3.", vbBinaryCompare)
                If KeepGoing > 0 Then
                    KeepGoing += 4
                    If Mid(NewLine, KeepGoing, 13) = "00000001e+038" Then
                        '  -3.00000001e+0nn
                        Mid(NewLine, KeepGoing, 6) = "00E+38"
                        NewLine = Left(NewLine, KeepGoing + 6 - 1) & Mid(NewLine, KeepGoing + 13)
                        KeepGoing += 6
                    ElseIf Mid(NewLine, KeepGoing, 13) = "39999995e+038" Then
                        '  -3.39999995e+0nn
                        Mid(NewLine, KeepGoing, 6) = "40E+38"
                        NewLine = Left(NewLine, KeepGoing + 6 - 1) & Mid(NewLine, KeepGoing + 13)
                        KeepGoing += 6
                    End If
                End If
            End While

            ' The positive counterpart: the offset is 3 because there is no minus sign, and
            ' KeepGoing is always moved past a match so the search cannot stall.
            KeepGoing = 1
            While KeepGoing <> 0
                ' Searching for a tab followed by "3." means the negative values, which read
                ' a tab followed by "-3.", are not matched again.
                KeepGoing = InStr(KeepGoing, NewLine, vbTab & "3.", vbBinaryCompare)
                If KeepGoing > 0 Then
                    KeepGoing += 3
                    If Mid(NewLine, KeepGoing, 13) = "00000001e+038" Then
                        '  3.00000001e+0nn
                        Mid(NewLine, KeepGoing, 6) = "00E+38"
                        NewLine = Left(NewLine, KeepGoing + 6 - 1) & Mid(NewLine, KeepGoing + 13)
                        KeepGoing += 6
                    ElseIf Mid(NewLine, KeepGoing, 13) = "39999995e+038" Then
                        '  3.39999995e+0nn
                        Mid(NewLine, KeepGoing, 6) = "40E+38"
                        NewLine = Left(NewLine, KeepGoing + 6 - 1) & Mid(NewLine, KeepGoing + 13)
                        KeepGoing += 6
                    End If
                End If
            End While

            '  Null strings are a problem
            InLine = NewLine

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The StreamWriter overwrites any existing file; opening is retried until it works or the user
    ''' picks Cancel. m_ModeLine and m_Sections come from a successful ReadCSV.
    ''' </summary>
    Friend Function WriteCSV(FileName As String) As Boolean
        Dim Output As System.IO.StreamWriter
        Dim Success As Boolean
        Do
            Try
                Output = New System.IO.StreamWriter(FileName)
                Success = True
            Catch e As Exception
                If MsgBox("Error attempting to write to " & vbCrLf & FileName & vbCrLf & vbCrLf & e.Message, vbRetryCancel Or vbExclamation, "Error - DBDump output file") = vbCancel Then
                    Return False
                End If
            End Try
        Loop Until Success

        Output.WriteLine(m_ModeLine)
        For Each Section As DBDumpSection In m_Sections
            Output.WriteLine(Section.HeaderLine)
            For i As Integer = 1 To Section.LineCount
                Output.WriteLine(Replace(Section.DataLine(i), vbTab, ","))
            Next
        Next
        Output.Close()
        Return True
    End Function
End Class


''' <summary>
''' One named section: a header line and data lines held at array indices 1 to LineCount; index 0 is
''' not read by these methods.
''' </summary>
Public Class DBDumpSection
    Private m_Name As String
    Private m_TextPointer As Integer
    Private m_LineNumber As Integer
    Private m_LineCount As Integer
    Private m_HeaderLine As String
    Private m_DataLines() As String
    Private m_HeaderArray As Collection
    Private m_Headers As Collection


    Friend Sub New(NameValue As String)
        m_Name = NameValue

        ' Starts with slots 0 to 100; the LineCount setter grows the array.
        ReDim m_DataLines(100)
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Friend Property HeaderLine() As String
        Get
            Return m_HeaderLine
        End Get
        Set(ByVal value As String)
            m_HeaderLine = value
        End Set
    End Property

    Friend Property LineCount() As Integer
        Get
            Return m_LineCount
        End Get
        Set(ByVal value As Integer)
            m_LineCount = value
            ' Setting 101 resizes to 0..202, keeping contents. Set LineCount before storing a line
            ' at that index, or DataLine goes out of the array's range.
            If LineCount > UBound(m_DataLines) Then
                ReDim Preserve m_DataLines(2 * LineCount)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checks only the array bounds, not LineCount.
    ''' </summary>
    Default Friend Property DataLine(ByVal i As Integer) As String
        Get
            Return m_DataLines(i)
        End Get
        Set(ByVal value As String)
            m_DataLines(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search on column 0, which CreateHeaderArray always keys as "Tagname". Returns 0 when
    ''' no line matches; 0 can't be a real line since lines start at 1.
    ''' </summary>
    Friend ReadOnly Property LineNumber(ByVal Tagname As String) As Integer
        Get
            For i As Integer = 1 To m_LineCount
                If GetDataItem(m_DataLines(i), "Tagname") = Tagname Then
                    Return i
                End If
            Next
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' With header "Tag,Desc,Units" the keys are Tagname=0, Desc=1, Units=2, so line
    ''' "T1\tPump\tgpm" gives "gpm" for "Units". Returns Nothing for an unknown name or a line with
    ''' too few fields. Collection keys ignore case.
    ''' </summary>
    Friend Function GetDataItem(ByRef DataLine As String, ItemName As String) As String
        '  Mini SQL statement - SELECT ItemName FROM DataLine
        ' Headerline consists of field names separated by commas
        ' These header names should match the field names from AI_SQLSelect
        ' DataLine consists of data values from individual records
        Dim IndexNumber As Object
        Dim FieldValues() As String

        CreateHeaderArray()

        If Not m_Headers.Contains(ItemName) Then
            Return Nothing
        End If

        IndexNumber = m_Headers.Item(ItemName)
        FieldValues = Split(DataLine, vbTab)

        If IndexNumber >= FieldValues.Length Then
            Return Nothing
        End If
        Return Trim(FieldValues(CInt(IndexNumber)))

    End Function

    ''' <summary>
    ''' Same lookup as GetDataItem, then replaces the field and rejoins with tabs into the caller's
    ''' variable; the stored m_DataLines entry changes only if that is what was passed. On False the
    ''' line is unchanged.
    ''' </summary>
    Friend Function SetDataItem(ByRef DataLine As String, ItemName As String, LineValue As String) As Boolean
        Dim IndexNumber As Object
        Dim FieldValues() As String

        CreateHeaderArray()

        If Not m_Headers.Contains(ItemName) Then
            Return False
        End If

        IndexNumber = m_Headers.Item(ItemName)
        FieldValues = Split(DataLine, vbTab)

        If IndexNumber >= FieldValues.Length Then
            Return False
        End If
        FieldValues(CInt(IndexNumber)) = LineValue
        DataLine = Join(FieldValues, vbTab)
        Return True

    End Function

    ''' <summary>
    ''' Built once, on first use, from m_HeaderLine. The first header field is keyed "Tagname"
    ''' whatever its text; later fields are keyed by their own text. Setting HeaderLine afterwards
    ''' does not rebuild it, and a repeated name makes Collection.Add throw.
    ''' </summary>
    Private Sub CreateHeaderArray()

        If m_Headers IsNot Nothing Then
            Return
        End If
        m_Headers = New Collection
        m_Headers.Add(0, "Tagname")
        Dim Headers() As String = Split(m_HeaderLine, ",")
        For i As Integer = 1 To Headers.Length - 1
            m_Headers.Add(i, Headers(i))
        Next

    End Sub

    ''' <summary>
    ''' Shifts lines Index+1..LineCount down by one; the old last slot keeps its value but now lies
    ''' beyond LineCount. Index = LineCount just lowers the count.
    ''' </summary>
    Friend Sub RemoveAt(Index As Integer)
        For i As Integer = Index To m_LineCount - 1
            m_DataLines(i) = m_DataLines(i + 1)
        Next
        m_LineCount -= 1
    End Sub
End Class

''' <summary>
''' Rows lacking the sort column sort after rows that have it, whichever way the order runs. Column
''' 1 is compared by Val, so "9" comes before "10" and non-numeric text counts as 0; other columns
''' use String.CompareTo. Any exception yields -1.
''' </summary>
Friend Class ListViewItemComparer
    Implements IComparer
    Private m_SortColumn As Integer
    Private m_SortOrder As SortOrder

    Friend Sub New(ByVal Column As Integer, ByVal Order As SortOrder)
        m_SortColumn = Column
        m_SortOrder = Order
    End Sub 'New

    Friend Function Compare(ByVal xObj As Object, ByVal yObj As Object) As Integer Implements IComparer.Compare
        Dim XString As String
        Dim yString As String
        Dim XValue As Single
        Dim yValue As Single
        Try
            Dim LIWX As ListViewItem = CType(xObj, ListViewItem)
            Dim LIWY As ListViewItem = CType(yObj, ListViewItem)

            If m_SortColumn > LIWX.SubItems.Count - 1 Then
                If m_SortColumn > LIWY.SubItems.Count - 1 Then
                    Return 0
                Else
                    Return 1
                End If
            ElseIf m_SortColumn > LIWY.SubItems.Count - 1 Then
                Return -1
            End If

            If m_SortColumn = 1 Then
                XValue = CSng(Val(LIWX.SubItems(m_SortColumn).Text))
                yValue = CSng(Val(LIWY.SubItems(m_SortColumn).Text))
                If m_SortOrder = SortOrder.Ascending Then
                    Return XValue.CompareTo(yValue)
                Else
                    Return yValue.CompareTo(XValue)
                End If
            End If

            XString = LIWX.SubItems(m_SortColumn).Text
            yString = LIWY.SubItems(m_SortColumn).Text

            If m_SortOrder = SortOrder.Ascending Then
                Return XString.CompareTo(yString)
            Else
                Return yString.CompareTo(XString)
            End If
        Catch e As Exception
            Return -1
        End Try
    End Function
End Class
