Option Compare Text

''' <summary>
''' List of headers and records for a section of a .vap file
''' </summary>
Public Class DBDumpSection

    ' This class is for storing one section of data from a .vap file.  A .vap file
    ' is basically a logical representation of a database.

    ' e.g. TABLE   ANALOG_OUTPUT_POINT
    ' HEADERS   TagName, Value, Group
    ' 1    AO1 50 G1
    ' 2    AO2 60 G2
    '
    Private m_Name As String

    ' This is a copy of the text at the top of each section (e.g. ANALOG_OUTPUT_POINT)
    ' this is needed when writing out the modified section
    Private m_TextPointer As Integer

    ' The line number of the text at the top
    Private m_LineNumber As Integer

    ' The number of lines of data in this section
    Private m_LineCount As Integer

    ' The line of text with the field names
    Private m_HeaderLine As String

    ' an array of lines with data for each point.  These lines do not contain
    ' any field name headers
    ' e.g. AO1 50 G1
    Private m_DataLines() As String

    ' this is the headers from the FIRST line
    Private m_HeaderArray As Collection

    Private m_Headers As ObjectModel.Collection(Of String)

    ' a flag for each line of data
    Private m_Flags() As String


    Friend Sub New(ByVal NameValue As String)
        m_Name = NameValue

        ReDim m_DataLines(100)
        ReDim m_Flags(100)
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return (m_Name)
        End Get
    End Property

    Friend Property HeaderLine() As String
        Get
            Return (m_HeaderLine)
        End Get
        Set(ByVal Value As String)
            m_HeaderLine = Value
        End Set
    End Property

    Friend Property LineCount() As Integer
        Get
            Return (m_LineCount)
        End Get
        Set(ByVal Value As Integer)
            m_LineCount = Value

            ' Set LineCount before writing a new line at that index. For example, a count of
            ' 101 grows both arrays to an upper bound of 202, which keeps lines and flags in
            ' step.
            If LineCount > UBound(m_DataLines) Then
                Const OVER_ALLOC_FACTOR As Integer = 2

                ReDim Preserve m_DataLines(OVER_ALLOC_FACTOR * LineCount)
                ReDim Preserve m_Flags(OVER_ALLOC_FACTOR * LineCount)
            End If


        End Set
    End Property

    ''' <summary>
    ''' This is the default property, so the section can be indexed directly. The string index
    ''' goes through CInt, so it must be numeric text such as "3".
    ''' </summary>
    Default Friend Property Flag(ByVal i As String) As String
        Get
            Return (m_Flags(CInt(i)))
        End Get
        Set(ByVal Value As String)
            m_Flags(CInt(i)) = Value
        End Set
    End Property

    Friend Property DataLine(ByVal i As Integer) As String
        Get
            Return CStr(m_DataLines(i))
        End Get
        Set(ByVal Value As String)
            m_DataLines(i) = Value
        End Set
    End Property

    Friend ReadOnly Property LineNumber(ByVal Tagname As String) As Integer
        Get
            Dim i As Integer

            For i = 1 To m_LineCount
                If GetDataItem(m_DataLines(i), "Tagname") = Tagname Then
                    Return (i)
                End If
            Next

            ' not found
            Return (0)

        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the column is unknown or the line has fewer fields than the header
    ''' line. The line itself is not changed.
    ''' </summary>
    Friend Function GetDataItem(ByRef DataLine As String, ByVal ItemName As String) As String
        CreateHeaderArray()
        ' Collection(Of String).Contains uses default string equality, so column names must
        ' match the stored header case exactly.
        If (Not m_Headers.Contains(ItemName)) Then
            Return (Nothing)
        End If

        Dim LineIndex = m_Headers.IndexOf(ItemName)

        Dim DataArray() = Split(DataLine, vbTab)

        ' possible to have more entries in header line then in data lines
        ' e.g. a blank field has no tabs
        If LineIndex >= DataArray.Length Then
            Return (Nothing)
        End If

        Return Trim(DataArray(LineIndex))

    End Function

    ''' <summary>
    ''' On success the joined line is written back through DataLine. Short lines are never
    ''' extended, and a tab inside LineValue would shift the fields after it.
    ''' </summary>
    Friend Function SetDataItem(ByRef DataLine As String, ByVal ItemName As String, ByVal LineValue As String) As Boolean
        CreateHeaderArray()
        If (Not m_Headers.Contains(ItemName)) Then
            Return (False)
        End If

        Dim LineIndex = m_Headers.IndexOf(ItemName)

        Dim DataArray() = Split(DataLine, vbTab)

        If LineIndex >= DataArray.Length Then
            ' This happens for logic blocks in inactive sensors if the logic block
            ' wasn't completely filled in correctly
            Debug.Assert(False)
            Return (False)
        End If

        DataArray(LineIndex) = LineValue

        DataLine = Join(DataArray, vbTab)

        Return (True)
    End Function

    Private Sub CreateHeaderArray()
        ' The header list is built only once. Changing HeaderLine afterwards does not rebuild
        ' it.
        If m_Headers IsNot Nothing Then
            Return
        End If

        m_Headers = New ObjectModel.Collection(Of String)
        ' Field 0 of the header line is replaced by "Tagname". A header line "X,Value,Group"
        ' gives Tagname, Value, Group, which line up with data fields 0, 1 and 2.
        m_Headers.Add("Tagname")

        Dim Headers = Split(m_HeaderLine, ",")
        For i As Integer = 1 To Headers.Length - 1 ' 1 to 0 based 
            m_Headers.Add(Headers(i))
        Next
    End Sub

    Friend Sub RemoveAt(ByVal Index As Integer)
        ' shift every line above this one up one
        For i As Integer = Index To m_LineCount - 1
            m_DataLines(i) = m_DataLines(i + 1)
            m_Flags(i) = m_Flags(i + 1)
        Next

        m_LineCount = m_LineCount - 1
    End Sub
End Class
