''' <summary>
''' Holds customer and project details in shared module-level fields. GenerateActivationRequest
''' reads several of them into vendor arguments, passing the integer ProjectSegment through
''' Enums.CustomerDataProjectSegment.
''' </summary>
Module CustomerData
    Public CustomerDataEndUserOrganization As String
    Public CustomerDataSalesContactName As String
    Public CustomerDataSalesContactEmail As String
    Public CustomerDataProjectSegment As Integer
    Public CustomerDataTypeHVAC As String
    Public CustomerDataTypeLightning As String
    Public CustomerDataTypeProcess As String
    Public CustomerDataTypeSecurity As String
    Public CustomerDataSalesContactPhone As String
    Public CustomerDataProjectType As String
End Module
