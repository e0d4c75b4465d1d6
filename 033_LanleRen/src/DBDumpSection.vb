' Holds one named section of a dump: a comma-separated header line and a growable array of
' tab-separated data lines. Column names are built from the header once, on first item access, and
' a column's position in that list selects the matching tab field of a data line. HeaderLine must
' therefore be set before the first GetDataItem or SetDataItem call.
Option Compare Text

Imports System.Collections.ObjectModel
Imports VB = Microsoft.VisualBasic

Public Class DBDumpSection

    Private m_Name As String
    Private m_TextPointer As Integer
    Private m_LineNumber As Integer
    Private m_LineCount As Integer
    Private m_HeaderLine As String
    Private m_DataLines() As String
    Private m_HeaderArray As VB.Collection
    Private m_Headers As Collection(Of String)

    Friend Sub New(ByVal NameValue As String)

        m_Name = NameValue

        ' Starts with upper bound 100, so indexes 0 to 100 are usable before LineCount grows the
        ' array.
        ReDim m_DataLines(100)

    End Sub

    Friend ReadOnly Property Name As String
        Get
            Name = m_Name
        End Get
    End Property

    Friend Property HeaderLine As String
        Get
            HeaderLine = m_HeaderLine
        End Get
        Set(value As String)
            m_HeaderLine = value
        End Set
    End Property

    Friend Property LineCount As Integer
        Get
            LineCount = m_LineCount
        End Get
        Set(value As Integer)
            m_LineCount = value
            ' Doubling keeps the indexer in range, since the indexer itself never grows the array:
            ' setting 150 against upper bound 100 resizes to upper bound 300 and keeps existing
            ' lines.
            If LineCount > UBound(m_DataLines) Then
                ReDim Preserve m_DataLines(2 * LineCount)
            End If
        End Set
    End Property


    Friend Default Property DataLine(i As Integer) As String
        Get
            Return m_DataLines(i)
        End Get
        Set(value As String)
            m_DataLines(i) = value
        End Set
    End Property

    Friend Function GetDataItem(ByRef DataLine As String, ByVal ItemName As String) As String
        Dim Value As String = Nothing
        Dim StringArray() As String

        CreateHeaderArray()

        ' An unknown column name and a line with too few tab fields both give Nothing rather than
        ' an error.
        If Not m_Headers.Contains(ItemName) Then
            GetDataItem = Nothing
            Exit Function
        End If

        Dim Index = m_Headers.IndexOf(ItemName)
        StringArray = Split(DataLine, vbTab)
        If Index >= StringArray.Length Then
            GetDataItem = Nothing
            Exit Function
        End If

        Value = StringArray(Index)

        GetDataItem = Trim(Value)

    End Function

    Friend Function SetDataItem(ByRef DataLine As String, ByVal ItemName As String,
                                ByVal LineValue As String) As Boolean
        Dim StringArray() As String

        CreateHeaderArray()

        SetDataItem = False

        If Not m_Headers.Contains(ItemName) Then
            Exit Function
        End If

        Dim Index = m_Headers.IndexOf(ItemName)

        StringArray = Split(DataLine, vbTab)

        If Index >= StringArray.Length Then
            Debug.Assert(Index < StringArray.Length)
            Exit Function
        End If

        ' The caller's line is replaced only after the split and rejoin, so on a False return it
        ' is left unchanged.
        StringArray(Index) = LineValue
        DataLine = Join(StringArray, vbTab)

        SetDataItem = True

    End Function

    Private Sub CreateHeaderArray()
        Dim StringArray() As String

        ' Built once, so changing HeaderLine afterwards does not alter the column list.
        If m_Headers IsNot Nothing Then
            Exit Sub
        End If

        ' The header's first field is replaced by "Tagname": for "Name,Desc,Unit" the columns are
        ' Tagname, Desc and Unit at indexes 0, 1 and 2.
        m_Headers = New Collection(Of String)
        m_Headers.Add("Tagname")

        StringArray = VB.Split(m_HeaderLine, ",")
        For i As Integer = 1 To StringArray.Length - 1
            m_Headers.Add(StringArray(i))
        Next

    End Sub

    Friend Sub AddAt(ByVal DataLine As String, ByVal Index As Integer)
    End Sub

End Class
