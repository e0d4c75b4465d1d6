''' <summary>
''' What classFunc.Init reads about this machine, the output the preparation steps collect, and the
''' line breaks they use; shared by classFunc, frmBase and frmDefaultSqlInstall.
''' </summary>
Public Module modVars
    Public m_OsInfo As OsInfo
    Public m_DotNetVersion As DotNetVersion
    Public m_Result As String
    Public m_nl As String = Environment.NewLine
    Public m_nl2 As String = m_nl & m_nl
End Module
