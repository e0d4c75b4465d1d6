''' <summary>
''' One search-and-replace entry of "EVBETIX Search and Replace Library.xml". UseRegEx is "1" or
''' "true" (any case) for a regular expression search.
''' </summary>
Public Class SnRs
    Public Property Name As String
    Public Property Search As String
    Public Property Replace As String
    Public Property UseRegEx As String
End Class
