Option Compare Text
Option Explicit On

Public Class DBDumpSection
    'This class identifies the name of a collection and contains a list of the data lines contained
    'in the section. This section will not include field names or the field identifier (;id.fld).

    Private m_Name As String
    Private m_TextPointer As Integer
    Private m_LineNumber As Integer

    Private m_LineCount As Integer
    Private m_HeaderLine As String
    ''' <summary>
    ''' Index 0 exists from construction onward, so the array is never empty.
    ''' </summary>
    Private m_DataLines() As String

    Friend Sub New(ByVal NameValue As String)
        m_Name = NameValue
        ReDim m_DataLines(0)
    End Sub

    '************************************ Properties *******************************
    Friend ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Friend Property HeaderLine() As String
        Get
            Return m_HeaderLine
        End Get
        Set(ByVal Value As String)
            m_HeaderLine = Value
        End Set
    End Property

    Friend Property LineCount() As Integer
        Get
            Return m_LineCount
        End Get
        Set(ByVal Value As Integer)
            m_LineCount = Value
            ' Setting LineCount creates indices 0 through LineCount and discards every stored
            ' line. Set it before filling the lines.
            ReDim m_DataLines(m_LineCount)
        End Set
    End Property

    Default Friend Property DataLine(ByVal i As Integer) As String
        Get
            ' An index outside 0 through LineCount throws IndexOutOfRangeException.
            Return m_DataLines(i)
        End Get
        Set(ByVal Value As String)
            m_DataLines(i) = Value
        End Set
    End Property

End Class
