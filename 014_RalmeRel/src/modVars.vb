' Holds application-wide state as public module fields that any form or helper can read or write.
' These include connection strings, server addresses, credentials, reader interval settings,
' install flags and paths, SQL Server details, and status text. A value set in one place is seen
' everywhere; for example, the event log form tests m_strDbVersion to decide whether to look up
' the version.
Imports System.Xml
Imports System.Windows.Forms
Imports System.ServiceProcess

Module modVars
    Public m_logLevel As String
    Public m_ReportDBConnectionString As String
    Public m_ReportDBConnectionStringAppUser As String
    Public m_ESServerURI As String
    Public m_CommunicationAgentAddress As String
    Public m_Version As String
    Public m_TaskServerPath As String
    Public m_ReportPackUploadDirectory As String
    Public m_DataSourceLocation As String
    Public m_DataSourceName As String
    Public m_ReportingServerWebServiceURL As String
    Public m_ReportingServerURL As String

    Public m_uid As String
    Public m_pwd As String
    Public m_domain As String

    ''' <summary>
    ''' These interval and count settings are kept as strings, so callers must convert them before
    ''' doing arithmetic.
    ''' </summary>
    Public m_ESReadInterval As String
    Public m_HistoricalDataReadInterval As String
    Public m_EntityDataUpdateInterval As String
    Public m_ASReadInterval As String
    Public m_FailureRetryInterval As String
    Public m_ASReadCount As String
    Public m_maxHistoricalReadAttempt As String
    Public m_numLogTimeRecordToRead As String
    Public m_numEventRecordToRead As String
    Public m_maxTotalRecordsHistorical As String

    Public m_nl As String = Environment.NewLine
    Public m_bolInstalled As Boolean = False
    Public m_bolPre180 As Boolean = False
    Public m_bolPost200 As Boolean = False
    Public m_bolRegistered As Boolean = False
    Public m_evbetixVersion As String = ""

    Public m_strInstallDir As String = ""
    Public m_strAgentDir As String = ""
    Public m_strInstallerDir As String = "C:\Program Files (x86)\Zallanex Electric StruxureWare\Building Operation Reports Installation"
    Public m_strLogWorkDir As String = ""
    Public m_xmlDoc As New XmlDocument
    ''' <summary>
    ''' Holds two service names joined by a semicolon.
    ''' </summary>
    Public m_ServiceName As String = "StruxureWare Reporting Agent;ReportingAgentService"
    ''' <summary>
    ''' An empty string means the version has not been obtained yet.
    ''' </summary>
    Public m_strDbVersion As String = ""
    Public m_strSqlServerEdition As String = ""
    Public m_strSqlServerServicePack As String = ""
    Public m_strSqlServerVersion As String = ""
    Public m_strSqlServerInstance As String = ""

    Public m_strLiveOutput As String = ""
    Public m_strLogFileName As String = ""

    Public m_bolStopThread As Boolean = False
    Public m_strStatusMessage As String = ""

End Module
