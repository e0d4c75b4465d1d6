''' <summary>
''' Names sent to the license system for the stored values.
''' </summary>
Module Enums
    ''' <summary>The project segment's name for its stored 1-based number (the cbxProjectSegment items); "" for none.</summary>
    Public Function CustomerDataProjectSegment(ByVal Segment As Integer) As String
        Dim names As String() = {"Hotels", "Education", "Healthcare", "Pharmaceutical industry", "Commercial", "Retail", "Residential", "Government & Military", "Industry & Technology", "Other"}
        If Segment < 1 OrElse Segment > names.Length Then Return ""
        Return names(Segment - 1)
    End Function
End Module
