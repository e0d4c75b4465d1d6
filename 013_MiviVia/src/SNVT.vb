''' <summary>
''' Holds two groups of values as plain auto-implemented properties with no logic, so each Integer
''' starts at zero and each String at Nothing until a caller assigns it.
''' </summary>
Public Class SNVT
    Public Property Name As String
    Public Property Index As Integer
    Public Property AvgRate As Integer
    Public Property MaxRate As Integer
    Public Property ArraySizeVar As Integer
    Public Property SelfDoc As String

    Public Property SnvtIndex As Integer
    Public Property ElementCount As Integer
    Public Property Type As Integer
    Public Property Offset As Integer
    Public Property Size As Integer
    Public Property SignedFlag As Integer
    Public Property ArraySize As Integer

End Class
