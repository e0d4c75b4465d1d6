''' <summary>
''' The settings read from and written to settings.xml, shared by ClassFunc and frmBase.
''' </summary>
Module modVars
    Public m_xmlDoc As Xml.XmlDocument
    Public m_bolDebug As Boolean
    Public m_bolEvbetixDb As Boolean
    Public m_strPath As String
    Public m_strPrnt As String
    Public m_intCrLf As Integer

    ''' <summary>
    ''' Where the line feed goes around a printed line, in the order of the cbxCrLf items.
    ''' </summary>
    Public Enum VarCrLf
        enBefore
        enAfter
        enBeforeAndAfter
        enNone
    End Enum
End Module
