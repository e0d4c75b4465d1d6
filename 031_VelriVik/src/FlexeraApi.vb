Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The core the forms call. It finds the installed license server (HKLM SOFTWARE\Schneider Electric,
''' a "StruxureWare &lt;version&gt;" key whose "License Server" subkey holds InstallDir), keeps the
''' work folder, stores the customer data between runs (VB program settings), and hands each
''' operation to ServerCompTranUtil when the server's servercomptranutil.exe is installed, else to
''' ServerActUtil with the embedded serveractutil.exe. Outcomes come back in StringLabel,
''' StringCaption and StringMessage, cleared before each operation.
''' </summary>
Public Class FlexeraApi
    Public Property WorkPath As String = Path.Combine(Path.GetTempPath(), "VelriVik")
    Public Property InstallDir As String = ""
    Public Property EvbetixVersion As String = ""
    Public Property FnpVersion As String = ""
    Public Property ApiToUse As String = "ServerActUtil"
    Public Property IsInitialized As Boolean
    Public Property StringLabel As String = ""
    Public Property StringMessage As String = ""
    Public Property StringCaption As String = ""

    Private Const SettingsApp As String = "VelriVik"

    Public Sub New()
        Try
            Directory.CreateDirectory(WorkPath)
            Using root As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Schneider Electric", False)
                If root IsNot Nothing Then
                    For Each name As String In root.GetSubKeyNames()
                        Using server As RegistryKey = root.OpenSubKey(name & "\License Server", False)
                            If name.StartsWith("StruxureWare ", StringComparison.OrdinalIgnoreCase) AndAlso server IsNot Nothing AndAlso server.GetValue("InstallDir") IsNot Nothing Then
                                InstallDir = server.GetValue("InstallDir").ToString()
                                EvbetixVersion = name.Substring("StruxureWare ".Length)
                                Exit For
                            End If
                        End Using
                    Next
                End If
            End Using
            If InstallDir <> "" AndAlso File.Exists(Path.Combine(InstallDir, "servercomptranutil.exe")) Then
                ApiToUse = "ServerCompTranUtil"
                FnpVersion = FileVersionInfo.GetVersionInfo(Path.Combine(InstallDir, "servercomptranutil.exe")).FileVersion
            ElseIf InstallDir <> "" Then
                Dim extract As New ServerActUtil(Me)   ' writes the embedded tool into the work folder
                FnpVersion = FileVersionInfo.GetVersionInfo(Path.Combine(WorkPath, "serveractutil.exe")).FileVersion
            End If
            If FnpVersion Is Nothing Then FnpVersion = ""
            IsInitialized = True
        Catch ex As Exception
            StringMessage = ex.Message
        End Try
    End Sub

    ''' <summary>Clears the last outcome and gives the tool wrapper of ApiToUse.</summary>
    Private Function Start() As Object
        StringLabel = ""
        StringMessage = ""
        StringCaption = ""
        If ApiToUse = "ServerCompTranUtil" Then Return New ServerCompTranUtil(Me)
        Return New ServerActUtil(Me)
    End Function

    Public Function IsConfigured() As Boolean
        Return Start().IsConfigured()
    End Function

    Public Function GenerateActivationRequest(ByVal ActivationID As String, ByVal Hybrid As Integer) As Boolean
        Return Start().GenerateActivationRequest(ActivationID, Hybrid)
    End Function

    Public Function ProcessRequestFile(ByVal FilePath As String) As Boolean
        Return Start().ProcessRequestFile(FilePath)
    End Function

    Public Function GenerateReturnRequest(ByVal FulfillmentID As String) As Boolean
        Return Start().GenerateReturnRequest(FulfillmentID)
    End Function

    Public Function GenerateRepairRequest(ByVal FulfillmentID As String) As Boolean
        Return Start().GenerateRepairRequest(FulfillmentID)
    End Function

    ''' <summary>Only serveractutil cancels a return; servercomptranutil's requests are cancelled as pending ones.</summary>
    Public Function CancelReturnRequest(ByVal FulfillmentID As String) As Boolean
        Dim tool As Object = Start()
        Return If(TypeOf tool Is ServerActUtil, tool, New ServerActUtil(Me)).CancelReturnRequest(FulfillmentID)
    End Function

    Public Function ListRequests() As String
        Start()
        Return New ServerCompTranUtil(Me).ListRequests()
    End Function

    Public Function CancelRequest(ByVal SequenceNo As Integer) As Boolean
        Start()
        Return New ServerCompTranUtil(Me).CancelRequest(SequenceNo)
    End Function

    Public Function CancelRequests() As Boolean
        Start()
        Return New ServerCompTranUtil(Me).CancelRequests()
    End Function

    ''' <summary>Writes a text (such as the command line of a request) to a file in the work folder.</summary>
    Public Function WriteDataToFile(ByVal Data As String, ByVal FileName As String) As Boolean
        Try
            File.WriteAllText(Path.Combine(WorkPath, FileName), Data)
            Return True
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Reads the customer data stored by the last request into CustomerData; False when none is stored.</summary>
    Public Function GetCustomerData() As Boolean
        CustomerData.CustomerDataEndUserOrganization = GetSetting(SettingsApp, "CustomerData", "EndUserOrganization", "")
        CustomerData.CustomerDataSalesContactName = GetSetting(SettingsApp, "CustomerData", "SalesContactName", "")
        CustomerData.CustomerDataSalesContactEmail = GetSetting(SettingsApp, "CustomerData", "SalesContactEmail", "")
        CustomerData.CustomerDataProjectSegment = CInt(GetSetting(SettingsApp, "CustomerData", "ProjectSegment", "0"))
        CustomerData.CustomerDataTypeHVAC = GetSetting(SettingsApp, "CustomerData", "TypeHVAC", "False")
        CustomerData.CustomerDataTypeSecurity = GetSetting(SettingsApp, "CustomerData", "TypeSecurity", "False")
        CustomerData.CustomerDataTypeLightning = GetSetting(SettingsApp, "CustomerData", "TypeLightning", "False")
        CustomerData.CustomerDataTypeProcess = GetSetting(SettingsApp, "CustomerData", "TypeProcess", "False")
        Return CustomerData.CustomerDataEndUserOrganization <> ""
    End Function

    Public Sub SetCustomerData()
        SaveSetting(SettingsApp, "CustomerData", "EndUserOrganization", CustomerData.CustomerDataEndUserOrganization)
        SaveSetting(SettingsApp, "CustomerData", "SalesContactName", CustomerData.CustomerDataSalesContactName)
        SaveSetting(SettingsApp, "CustomerData", "SalesContactEmail", CustomerData.CustomerDataSalesContactEmail)
        SaveSetting(SettingsApp, "CustomerData", "ProjectSegment", CustomerData.CustomerDataProjectSegment.ToString())
        SaveSetting(SettingsApp, "CustomerData", "TypeHVAC", CustomerData.CustomerDataTypeHVAC)
        SaveSetting(SettingsApp, "CustomerData", "TypeSecurity", CustomerData.CustomerDataTypeSecurity)
        SaveSetting(SettingsApp, "CustomerData", "TypeLightning", CustomerData.CustomerDataTypeLightning)
        SaveSetting(SettingsApp, "CustomerData", "TypeProcess", CustomerData.CustomerDataTypeProcess)
    End Sub
End Class
