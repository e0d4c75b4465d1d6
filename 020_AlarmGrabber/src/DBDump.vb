Option Compare Text
Option Explicit On

Partial Friend Class DBDump

    'This class examines a System 6 .csv Data Base File for use in a comparison program.
    'It will not support .cxt or other file types. It is only valid for .csv files.
    'This class scans the selected file to identify the contents of each section. Under
    'some circumstances it will read those sections into memory. This is done to support
    'multiple uses of the same section with subsequent disk access.

    'The Section Collection will contain a DBDumpSection Object for each section identified.
    '  The DBDumpSection Collection will contain a string element for each data line of that
    '  Section, excluding blank lines, lines including only commas and the field count line.

    Private m_FileExists As Boolean
    ''' <summary>
    ''' Set by ReadCSV and kept so that an error message can name the file.
    ''' </summary>
    Private m_FullPathName As String
    Private m_FullText As String
    ''' <summary>
    ''' This is a 1-based position into m_FullText, as Mid and InStr expect. It always points at the
    ''' start of the next unread line.
    ''' </summary>
    Private m_TextPointer As Integer
    Private m_LineCounter As Integer
    Private m_ModeLine As String

    ''' <summary>
    ''' This is created only after the mode line is accepted. Until then it is Nothing.
    ''' </summary>
    Private m_Sections As Collection
    Private m_txtReport As TextBox

    Friend Sub New(ByRef txtReport As TextBox)
        FileExists = False
        m_txtReport = txtReport
    End Sub

    Private Sub AddLine(ByVal Hdr As String, ByVal Data As String)
        ' Header plus padding makes a 20-character column. An empty header gives 20 spaces, so a
        ' follow-up message lines up under the previous line's text.
        If Len(Hdr) > 0 Then Hdr = " " & Hdr & " : "
        m_txtReport.AppendText(Hdr.PadRight(20) & Data & vbCrLf)
    End Sub

    ''' <summary>
    ''' Use this only after ReadCSV has accepted the mode line, because m_Sections is Nothing before
    ''' then. Collection keys ignore case, and an unknown name returns Nothing.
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
        Set(ByVal Value As Boolean)
            m_FileExists = Value
        End Set
    End Property

    Friend Sub ReadCSV(ByVal FileName As String)
        m_FullPathName = FileName
        ' FileExists means the file was read and had a valid mode line. It stays False on any
        ' error, even when the file is on disk.
        m_FileExists = False

        If Not My.Computer.FileSystem.FileExists(m_FullPathName) Then
            AddLine("ERROR", "File does not exist")
        Else
            Try
                m_FullText = My.Computer.FileSystem.ReadAllText(m_FullPathName)
            Catch ex As Exception
                AddLine("ERROR", "Unable to read " & m_FullPathName & ".")
                AddLine("", ex.Message)
                Exit Sub
            End Try

            'Start with the first section label
            m_TextPointer = 1
            ' The check ignores case because of Option Compare Text. A file whose first line has
            ' no CR fails here too.
            If Not GetNextLine(m_ModeLine) OrElse Left(m_ModeLine, 6) <> ":mode=" Then
                AddLine("ERROR", " The file does not start with a 'mode' value.")
            Else
                m_Sections = New Collection
                While GetNextSection()
                    'GetNextSection does everything. When it returns with False, we can end the loop.
                End While
                m_FileExists = True
            End If
        End If
    End Sub

    Private Function DataLineCount() As Integer
        ' m_TextPointer is only copied, so counting does not consume any lines.
        Dim ThisLinePtr As Integer = m_TextPointer

        ' This function counts the number of lines starting with TextPointer and ending with the
        ' next line starting with ":".

        Dim LineCounter As Integer = 0


DoRead:
        ' For example, from "a" in "a<CR><LF>b<CR><LF>:x" this returns 2. A final line with no CR
        ' after it is not counted.
        ThisLinePtr = InStr(ThisLinePtr, m_FullText, vbCr, CompareMethod.Text)
        If ThisLinePtr = 0 Then
            'End of file. Exit
            Return LineCounter
        End If
        ThisLinePtr += 1
        ' A bare CR is also accepted as a line end.
        If Mid(m_FullText, ThisLinePtr, 1) = vbLf Then ThisLinePtr += 1

        LineCounter += 1
        If Mid(m_FullText, ThisLinePtr, 1) = ":" Then Return LineCounter

        GoTo DoRead
    End Function

    Friend Function GetNextLine(ByRef NextLine As String) As Boolean
        Dim TempPtr As Integer
        ' On False, m_TextPointer is left unchanged. Text after the last CR is never returned as a
        ' line.
        TempPtr = InStr(m_TextPointer, m_FullText, vbCr, CompareMethod.Text)
        If TempPtr = 0 Then
            NextLine = ""
            Return False
        Else
            ' NextLine excludes the CR and any LF after it.
            NextLine = Mid(m_FullText, m_TextPointer, (TempPtr - m_TextPointer))
            m_TextPointer = TempPtr + 1
            If Mid(m_FullText, m_TextPointer, 1) = vbLf Then m_TextPointer += 1
            Return True
        End If
    End Function

    ''' <summary>
    ''' This routine removes ambiguities from a data line
    ''' </summary>
    ''' <param name="InLine"></param>
    ''' <returns></returns>
    ''' <remarks>It returns false on an oddball condition not covered in code</remarks>
    Private Function CleanUpLine(ByRef InLine As String) As Boolean
        Try
            'Package has to be mangled into new format for parsing
            '
            'Rules:
            '1) Remove double quotes
            '
            '2) Remove quotes on pairs that hold no internal commas
            '          Otherwise, keep the quotes around the phrase
            '
            '3) Remove any trailing commas from the end of a line
            '
            '4) Replace phrase 00000001e+038 with 00E+38
            '   Replace phrase 39999995e+038 with 40E+38

            Dim Temp1 As String = InLine
            ' InLine is assigned only at the end, so on any False return the caller's line is left
            ' unchanged.
            Dim Temp2 As String = ""

            Dim LastSubString, NextSubString, NextPointer As Integer
            'LastSubString will contain the position of the next leftmost quotation mark in Temp1
            'NextSub String will contain the position of the quotation mark to its right
            'NextPointer will be used to maintain the load point for searching through line

            Do While Temp1.Length > 0
                LastSubString = InStr(Temp1, """", CompareMethod.Text)
                If LastSubString = 0 Then
                    Temp2 &= Temp1
                    Exit Do
                Else
                    'We have a substring...that goes to a double-quote on the left.
                    Temp2 &= Left(Temp1, LastSubString - 1)
                    Temp1 = Mid(Temp1, LastSubString)
                    'Temp1 now begins with the left double-quote of some substring

                    NextSubString = InStr(2, Temp1, """", CompareMethod.Text)
                    If NextSubString = 0 Then
                        'Malformed record...just use the rest and terminate parcelling
                        'This record does not meet our needs.
                        Temp2 &= Temp1
                        Return False
                    End If

                    ' A closing quote followed directly by another quote is a doubled quote, so
                    ' the value is handled by the Else branch instead.
                    If (NextSubString = Temp1.Length) OrElse (Mid(Temp1, NextSubString + 1, 1) <> """") Then
                        'This is a double-quote at the beginning of a UNITS phrase.
                        If InStr(Mid(Temp1, 2, NextSubString - 1), ",", CompareMethod.Text) = 0 Then
                            'If there are no internal commas, drop the quotes
                            Temp2 &= Mid(Temp1, 2, NextSubString - 2)
                            Temp1 = Mid(Temp1, NextSubString + 1)
                        Else
                            Temp2 &= Left(Temp1, NextSubString)
                            Temp1 = Mid(Temp1, NextSubString + 1)
                        End If
                    Else
                        'This is a single-quote within a string. Keep parceling until we find the 
                        'end
                        Dim Terminated As Boolean = False
                        ' Skip both quotes of the doubled pair before searching again.
                        NextSubString += 2
                        While NextSubString <= Temp1.Length
                            NextSubString = InStr(NextSubString, Temp1, """", CompareMethod.Text)
                            If NextSubString = 0 Then
                                'Malformed record...just use the rest and terminate parcelling
                                'This record does not meet our needs.
                                Temp2 &= Temp1
                                Return False
                            ElseIf Mid(Temp1, NextSubString + 1, 1) <> """" Then
                                'Found termination of internal single quote. Add to Temp2 and
                                'clip out
                                Temp2 &= Left(Temp1, NextSubString)
                                Temp1 = Mid(Temp1, NextSubString + 1)
                                Terminated = True
                                Exit While
                            Else
                                'Found a double double-quote. Keep going, past the internal mark
                                NextSubString += 2
                            End If
                        End While
                        If Not Terminated Then
                            'Malformed record...just use the rest and terminate parcelling
                            Temp2 &= Temp1
                            Return False
                        End If
                    End If
                End If
            Loop
            'All double quotes should be resolved

            While Right(Temp2, 1) = ","
                'Remove trailing commas. Can have more than one trailing comma. Once all are
                'removed, leave loop
                Temp2 = Left(Temp2, Temp2.Length - 1)
            End While

            ' Trailing commas are removed first, so a value at the end of the line is still
            ' preceded by a comma.
            LastSubString = 1
            'LastSubString is now used as a pointer into Temp2
            While LastSubString > 0
                LastSubString = InStr(LastSubString, Temp2, ",-3.", CompareMethod.Text)
                If LastSubString > 0 Then
                    LastSubString += 4 'Move to the fractional part of the value
                    ' Option Compare Text makes e and E match alike. For example,
                    ' ",-3.00000001e+038" becomes ",-3.00E+38".
                    If Mid(Temp2, LastSubString, 13) = "00000001e+038" Then
                        Mid(Temp2, LastSubString, 6) = "00E+38"
                        'We now have to clear out the rest of the numeric string which is a string of zeroes
                        'and the signed, two-digit exponent.
                        Temp2 = Left(Temp2, LastSubString + 6 - 1) & Mid(Temp2, LastSubString + 13)
                        ' If the 13 characters do not match, the search still moves forward from
                        ' the fraction, so the loop always ends.
                        LastSubString += 6 'Move over the new exponent so we won't find it later
                    ElseIf Mid(Temp2, LastSubString, 13) = "39999995e+038" Then
                        Mid(Temp2, LastSubString, 6) = "40E+38"
                        'We now have to clear out the rest of the numeric string which is a string of zeroes
                        'and the signed, two-digit exponent.
                        Temp2 = Left(Temp2, LastSubString + 6 - 1) & Mid(Temp2, LastSubString + 13)
                        LastSubString += 6 'Move over the new exponent so we won't find it later
                    End If
                End If
            End While

            LastSubString = 1
            'LastSubString is now used as a pointer into Temp2
            While LastSubString > 0
                ' ",-3." values are not matched here because the minus sign sits between the comma
                ' and the 3.
                LastSubString = InStr(LastSubString, Temp2, ",3.", CompareMethod.Text)
                If LastSubString > 0 Then
                    LastSubString += 3 'Move to the fractional part of the value
                    If Mid(Temp2, LastSubString, 13) = "00000001e+038" Then
                        Mid(Temp2, LastSubString, 6) = "00E+38"
                        'We now have to clear out the rest of the numeric string which is a string of zeroes
                        'and the signed, two-digit exponent.
                        Temp2 = Left(Temp2, LastSubString + 6 - 1) & Mid(Temp2, LastSubString + 13)
                        LastSubString += 6 'Move over the new exponent so we won't find it later
                    ElseIf Mid(Temp2, LastSubString, 13) = "39999995e+038" Then
                        ' For example, ",3.39999995e+038" becomes ",3.40E+38".
                        Mid(Temp2, LastSubString, 6) = "40E+38"
                        'We now have to clear out the rest of the numeric string which is a string of zeroes
                        'and the signed, two-digit exponent.
                        Temp2 = Left(Temp2, LastSubString + 6 - 1) & Mid(Temp2, LastSubString + 13)
                        LastSubString += 6 'Move over the new exponent so we won't find it later
                    End If
                End If
            End While

            InLine = Temp2
            Return True
        Catch ex As Exception
            ' Any unexpected error is reported as False, the same as a malformed record.
            Return False
        End Try
    End Function
End Class
