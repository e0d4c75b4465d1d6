Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Xml

''' <summary>
''' Shared functions of every form: the agent's configuration file, the service, the reports
''' database and the debug information. The service-status members (ServCheck) are compiled from
''' 001_File2PrinterConfiguration/src/ClassFunc.Service.vb.
''' </summary>
Partial Public Class ClassFunc

    ''' <summary>The agent's program; its .NET configuration file holds the agent's settings.</summary>
    Private Const AgentExe As String = "SE.WebReports.StruxureWareReportingAgent.exe"
    ''' <summary>The appSettings keys of the agent's configuration, each kept in modVars as m_ + key.</summary>
    Private Shared ReadOnly ConfigKeys() As String = {"logLevel", "ReportDBConnectionString", "ReportDBConnectionStringAppUser",
        "ESServerURI", "CommunicationAgentAddress", "Version", "TaskServerPath", "ReportPackUploadDirectory", "DataSourceLocation",
        "DataSourceName", "ReportingServerWebServiceURL", "ReportingServerURL", "uid", "pwd", "domain",
        "ESReadInterval", "HistoricalDataReadInterval", "EntityDataUpdateInterval", "ASReadInterval", "FailureRetryInterval",
        "ASReadCount", "maxHistoricalReadAttempt", "numLogTimeRecordToRead", "numEventRecordToRead", "maxTotalRecordsHistorical"}

#Region "Installation and configuration"

    ''' <summary>
    ''' The agent counts as installed when its program lies in the installer folder; its folder
    ''' becomes the agent folder.
    ''' </summary>
    Public Function isProgramInstalled() As Boolean
        ' The search covers every subfolder of m_strInstallerDir. When several copies exist, the
        ' first path GetFiles returns decides m_strAgentDir. Any exception, such as a folder that
        ' can't be read, ends in False, and both folders in modVars keep their earlier values.
        Try
            If Directory.Exists(m_strInstallerDir) Then
                Dim found() As String = Directory.GetFiles(m_strInstallerDir, AgentExe, SearchOption.AllDirectories)
                If found.Length > 0 Then
                    m_strInstallDir = m_strInstallerDir
                    m_strAgentDir = Path.GetDirectoryName(found(0))
                    Return True
                End If
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Narrows m_ServiceName ("name1;name2") to the name the service is registered under.
    ''' </summary>
    Public Function isServiceRegistered(ByVal strNames As String) As Boolean
        ' Services are the outer loop, so the first service in GetServices order that matches any
        ' name wins, not the first name in the list. For example, "A;B" with only B registered
        ' sets m_ServiceName to B. The comparison ignores case, the registered spelling is stored,
        ' and an error while listing gives False.
        Try
            For Each svc As ServiceProcess.ServiceController In ServiceProcess.ServiceController.GetServices()
                For Each strName As String In strNames.Split(";"c)
                    If svc.ServiceName.Equals(strName, StringComparison.OrdinalIgnoreCase) Then
                        m_ServiceName = svc.ServiceName
                        Return True
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Depends on m_strAgentDir, which isProgramInstalled sets, so the agent must have been found
    ''' first.
    ''' </summary>
    Private Function ConfigPath() As String
        Return Path.Combine(m_strAgentDir, AgentExe & ".config")
    End Function

    ''' <summary>Reads the agent's settings from its configuration file into modVars.</summary>
    Public Function ReadConfig() As Boolean
        ' m_xmlDoc is kept because SaveConfig edits and writes this same document. A key absent
        ' from the file leaves its field unchanged. A key without a matching m_ + key field in
        ' modVars, or a node without a value attribute, throws; keys read until then stay set, and
        ' False is returned.
        Try
            m_xmlDoc = New XmlDocument
            m_xmlDoc.Load(ConfigPath())
            For Each strKey As String In ConfigKeys
                Dim node As XmlNode = m_xmlDoc.SelectSingleNode("//appSettings/add[@key='" & strKey & "']")
                If node IsNot Nothing Then GetType(modVars).GetField("m_" & strKey).SetValue(Nothing, node.Attributes("value").Value)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes the settings held in modVars back to the agent's configuration file.</summary>
    Public Function SaveConfig() As Boolean
        ' Needs the document ReadConfig loaded; without it the first access throws and False is
        ' returned. A field that is still Nothing is skipped, so keys never read or set are not
        ' written. A key missing from the file is appended as a new add element at the end of
        ' appSettings, and the file is saved once, after all keys.
        Try
            Dim appSettings As XmlNode = m_xmlDoc.SelectSingleNode("//appSettings")
            For Each strKey As String In ConfigKeys
                Dim value As Object = GetType(modVars).GetField("m_" & strKey).GetValue(Nothing)
                If value Is Nothing Then Continue For
                Dim node As XmlElement = appSettings.SelectSingleNode("add[@key='" & strKey & "']")
                If node Is Nothing Then
                    node = m_xmlDoc.CreateElement("add")
                    node.SetAttribute("key", strKey)
                    appSettings.AppendChild(node)
                End If
                node.SetAttribute("value", value)
            Next
            m_xmlDoc.Save(ConfigPath())
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Enables the settings, log, database, fix and maintenance elements of frmBase.</summary>
    Public Sub EnableElements()
        ' Gathering the controls in an array lets one loop enable them all; the fix and
        ' maintenance buttons are left to frmBase's own methods.
        With frmBase
            For Each ctl As Control In New Control() {.txtSetESIP, .txtSetESPort, .cbxPort, .cbxLogLevel, .btnApply,
                    .btnLogOpen, .btnLogLive, .btnLogAnalyze, .btnLogCopy, .btnGetDebugInformation,
                    .btnLogSqlEvtLog, .btnLogSqlEvt, .btnLogSqlServ, .btnLogSqlRep, .btnLogSqlEntity, .btnLogSqlLogVal,
                    .btnLogSqlMeters, .btnLogSqlRefLogVal, .btnLogSqlServerInformation, .btnLogSqlTop10Alr,
                    .btnLogSqlEventAlarmLast, .btnLogSqlEventSequence, .btnLogSqlLastLogged, .btnLogSqlFirstLogged}
                ctl.Enabled = True
            Next
            .EnblFixBtns(True)
            .EnblMaintBtns(True)
            .LinkstToolStripMenuItem.Visible = True
        End With
    End Sub

    Public Function GetFileVersion(ByVal strFile As String) As String
        Try
            ' A missing or unreadable file gives "" instead of an exception.
            Return FileVersionInfo.GetVersionInfo(strFile).FileVersion
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>True for a dotted IPv4 address (four numbers 0-255); host names are refused.</summary>
    Public Function IsIpAddress(ByVal strIp As String) As Boolean
        Dim parts() As String = strIp.Split("."c)
        If parts.Length <> 4 Then Return False
        For Each p As String In parts
            Dim n As Integer
            If p = "" Or p.Length > 3 Or Not p.All(AddressOf Char.IsDigit) OrElse Not Integer.TryParse(p, n) OrElse n > 255 Then Return False
        Next
        Return True
    End Function

#End Region

#Region "Network and processes"

    ''' <summary>Asks the ES at strUri; any HTTP answer means the ES can be reached.</summary>
    Public Function EsConnection(ByVal strUri As String) As ResultInformation
        ' A WebException that carries a response means the server answered with an error status,
        ' such as 404, so it still counts as reachable; this filtered Catch must stand before the
        ' general one. A timeout after 5000 ms, a refused connection or a bad URI has no response
        ' and gives False. ResultString holds the message or a status line such as "200 OK".
        Dim rsInfo As New ResultInformation
        Try
            Dim req As HttpWebRequest = WebRequest.Create(strUri)
            req.Timeout = 5000
            Using resp As HttpWebResponse = req.GetResponse()
                rsInfo.ResultString = CInt(resp.StatusCode) & " " & resp.StatusDescription
            End Using
            rsInfo.ResultBool = True
        Catch ex As WebException When ex.Response IsNot Nothing
            rsInfo.ResultString = ex.Message
            rsInfo.ResultBool = True
        Catch ex As Exception
            rsInfo.ResultString = ex.Message
            rsInfo.ResultBool = False
        End Try
        Return rsInfo
    End Function

    ''' <summary>Opens a URL or document with the program the system associates with it.</summary>
    Public Function StartProcess(ByVal strUrl As String) As Boolean
        Try
            Process.Start(strUrl)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the .NET version of the web server's report application pools through appcmd.
    ''' Returns the errors, "" when none.
    ''' </summary>
    Public Function SetAppPool(ByVal strVersion As String) As String
        ' appcmd lists each pool name on its own line, and only names containing "Report", in that
        ' case, are changed. Each appcmd output holding "ERROR" is added to the result, while an
        ' exception replaces everything gathered so far with its message.
        Dim strErrors As String = ""
        Try
            Dim appcmd As String = Path.Combine(Environment.SystemDirectory, "inetsrv", "appcmd.exe")
            For Each strPool As String In RunProcess(appcmd, "list apppool /text:name").Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                If strPool.Contains("Report") Then
                    Dim strOut As String = RunProcess(appcmd, "set apppool """ & strPool & """ /managedRuntimeVersion:" & strVersion)
                    If strOut.Contains("ERROR") Then strErrors &= strOut & m_nl
                End If
            Next
        Catch ex As Exception
            strErrors = ex.Message
        End Try
        Return strErrors
    End Function

    ''' <summary>
    ''' Standard output is read to its end before WaitForExit, because waiting first could block
    ''' both processes once the output pipe fills. UseShellExecute False is needed for the
    ''' redirection.
    ''' </summary>
    Private Function RunProcess(ByVal strFile As String, ByVal strArgs As String) As String
        Dim proc As New Process
        With proc.StartInfo
            .FileName = strFile
            .Arguments = strArgs
            .UseShellExecute = False
            .CreateNoWindow = True
            .RedirectStandardOutput = True
        End With
        proc.Start()
        Dim strOut As String = proc.StandardOutput.ReadToEnd
        proc.WaitForExit()
        proc.Close()
        Return strOut
    End Function

#End Region

#Region "SQL"

    ''' <summary>Nothing for a database NULL, else the value itself.</summary>
    Public Function CheckDbNull(ByVal obj As Object) As Object
        ' Lets callers append "" to a database value: a NULL comes back as Nothing, which & turns
        ' into an empty string.
        If IsDBNull(obj) Then Return Nothing
        Return obj
    End Function

    ''' <summary>
    ''' Opens a new connection for each call and disposes it afterwards; exceptions go to the
    ''' caller. ExecuteScalar gives the first column of the first row, Nothing when there is no row
    ''' and DBNull when the value is NULL. At most one parameter can be bound.
    ''' </summary>
    Private Function SqlScalar(ByVal strSql As String, Optional ByVal strParam As String = Nothing, Optional ByVal value As Object = Nothing) As Object
        Using cn As New SqlConnection(m_ReportDBConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(strSql, cn)
                If strParam IsNot Nothing Then cmd.Parameters.AddWithValue(strParam, value)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Opens the reports database; the status bar tells when it can't be reached.</summary>
    Public Function CheckSqlConnection() As Boolean
        ' Only opening is tested: the connection is closed again at once and no query runs.
        Try
            Using cn As New SqlConnection(m_ReportDBConnectionString)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            frmBase.lblStatus.Text = "Could not connect to the SQL server"
            Return False
        End Try
    End Function

    ''' <summary>Reads the reports database version into m_strDbVersion.</summary>
    Public Function GetDbVersion() As Boolean
        Try
            ' The highest ID is taken as the newest row. With no row ExecuteScalar returns
            ' Nothing, and with a NULL it returns DBNull; both end as "" through CheckDbNull and &
            ' "", so an empty tbDbVersion gives False.
            m_strDbVersion = CheckDbNull(SqlScalar("SELECT TOP 1 Version FROM tbDbVersion ORDER BY ID DESC")) & ""
            Return m_strDbVersion <> ""
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Reads the SQL Server version text into m_strSqlServerVersion.</summary>
    Public Function GetSqlVersion() As Boolean
        Try
            ' The Object from SqlScalar is converted to String on assignment, and a failed query
            ' leaves m_strSqlServerVersion as it was.
            m_strSqlServerVersion = SqlScalar("SELECT @@VERSION")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Reads the instance name, edition and service pack level of the SQL Server.</summary>
    Public Function GetSqlVersion2() As Boolean
        ' One query returns all three values in a single row, read by column position 0 to 2; any
        ' exception gives False.
        Try
            Using cn As New SqlConnection(m_ReportDBConnectionString)
                cn.Open()
                Using cmd As New SqlCommand("SELECT @@SERVERNAME, SERVERPROPERTY('Edition'), SERVERPROPERTY('ProductLevel')", cn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader()
                        rdr.Read()
                        m_strSqlServerInstance = rdr(0) & ""
                        m_strSqlServerEdition = rdr(1) & ""
                        m_strSqlServerServicePack = rdr(2) & ""
                    End Using
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>True when the reports database holds a table of that name.</summary>
    Public Function GetTableExists(ByVal strTable As String) As Boolean
        Try
            ' The name is passed as a parameter, and a table of that name in any schema counts;
            ' COUNT(*) is compared with 0 late-bound.
            Return SqlScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @name", "@name", strTable) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Debug information"

    ''' <summary>
    ''' Gathers the items ticked in frmSelectDebug (flags on frmBase) into the .zip strFile,
    ''' telling its progress through frmBase's bgwGetDebug.
    ''' </summary>
    Public Function getDebugInformation(ByVal strFile As String, ByVal frm As Form) As ResultInformation
        ' Report wraps bgwGetDebug.ReportProgress with a percentage of 0, so progress is told by
        ' text alone, and ResultBool False marks an error message. ResultString returns the file
        ' path on success or the exception message on failure.
        Dim rsInfo As New ResultInformation
        Dim base As frmBase = frm
        Dim Report = Sub(bolText As Boolean, strText As String)
                         Dim r As New ResultInformation
                         r.ResultBool = bolText
                         r.ResultString = strText
                         base.bgwGetDebug.ReportProgress(0, r)
                     End Sub
        Try
            ' Deleted first because ZipArchiveMode.Create cannot open an existing file.
            If File.Exists(strFile) Then File.Delete(strFile)
            ' Using closes the archive, which writes its directory, before success is reported.
            Using zip As ZipArchive = ZipFile.Open(strFile, ZipArchiveMode.Create)
                If base.bolDbgAgentLog Then
                    Report(True, "Collecting agent log...")
                    ' The pattern matches the log itself and any file whose name continues after
                    ' .txt.
                    AddFiles(zip, "AgentLog", m_strAgentDir, "StruxureWareReportingAgentLog.txt*")
                End If
                If base.bolDbgConfigurationFiles Then
                    Report(True, "Collecting configuration files...")
                    AddFiles(zip, "Configuration", m_strAgentDir, "*.config")
                End If
                If base.bolDbgInstallationLogs Then
                    Report(True, "Collecting installation logs...")
                    AddFiles(zip, "InstallationLogs", m_strInstallerDir, "*.log")
                End If
                If base.bolDbgSqlLogs Then
                    Report(True, "Collecting SQL Server logs...")
                    AddQuery(zip, "SqlServer/ErrorLog.txt", "EXEC xp_readerrorlog")
                End If
                If base.bolDbgSystemInformation Then
                    Report(True, "Collecting system information...")
                    Dim strInfo As String = "Machine: " & Environment.MachineName & m_nl &
                        "OS: " & Environment.OSVersion.ToString & m_nl &
                        ".NET: " & Environment.Version.ToString & m_nl &
                        "Processors: " & Environment.ProcessorCount & m_nl &
                        "Agent folder: " & m_strAgentDir & m_nl &
                        "Agent version: " & m_evbetixVersion & m_nl &
                        "Database version: " & m_strDbVersion & m_nl
                    AddText(zip, "SystemInformation.txt", strInfo)
                End If
                If base.bolDbgWindowsLogs Then
                    Report(True, "Collecting Windows logs...")
                    ' Each log has its own Try, so a log that can't be read is reported and
                    ' skipped while the other is still added.
                    For Each strLog As String In {"Application", "System"}
                        Try
                            Dim sb As New Text.StringBuilder
                            For Each entry As EventLogEntry In New EventLog(strLog).Entries
                                sb.AppendLine(entry.TimeGenerated & vbTab & entry.EntryType.ToString & vbTab & entry.Source & vbTab & entry.Message)
                            Next
                            AddText(zip, "WindowsLogs/" & strLog & ".txt", sb.ToString)
                        Catch ex As Exception
                            Report(False, "Could not read the Windows log " & strLog & ": " & ex.Message)
                        End Try
                    Next
                End If
                If base.bolDbgTrendData Then
                    Report(True, "Collecting trend data...")
                    AddQuery(zip, "TrendData.csv", "SELECT * FROM tbLoggedEntities")
                End If
                If base.bolDbgEventData Then
                    Report(True, "Collecting event data...")
                    ' Only the event data is limited, to the newest 10000 rows by SeqNo; the trend
                    ' table is exported whole.
                    AddQuery(zip, "EventData.csv", "SELECT TOP 10000 * FROM tbEvents ORDER BY SeqNo DESC")
                End If
            End Using
            rsInfo.ResultBool = True
            rsInfo.ResultString = strFile
        Catch ex As Exception
            rsInfo.ResultBool = False
            rsInfo.ResultString = ex.Message
            Report(False, ex.Message)
        End Try
        Return rsInfo
    End Function

    ''' <summary>
    ''' Only files directly in strDir match, not subfolders, and a missing folder adds nothing.
    ''' Entries are named strFolder/file name, so a.config under "Configuration" becomes
    ''' "Configuration/a.config".
    ''' </summary>
    Private Sub AddFiles(zip As ZipArchive, strFolder As String, strDir As String, strPattern As String)
        If Not Directory.Exists(strDir) Then Return
        For Each strFile As String In Directory.GetFiles(strDir, strPattern)
            zip.CreateEntryFromFile(strFile, strFolder & "/" & Path.GetFileName(strFile))
        Next
    End Sub

    ''' <summary>
    ''' In Create mode only one entry can be open at a time, so the writer is disposed, closing the
    ''' entry, before the next one is made. StreamWriter writes with its default UTF-8 encoding.
    ''' </summary>
    Private Sub AddText(zip As ZipArchive, strName As String, strText As String)
        Using w As New StreamWriter(zip.CreateEntry(strName).Open())
            w.Write(strText)
        End Using
    End Sub

    ''' <summary>Writes a query's result as CSV; an error is written in its place.</summary>
    Private Sub AddQuery(zip As ZipArchive, strName As String, strSql As String)
        ' The output is a header of column names, then one line per row, with fields joined by
        ' semicolons. On an error the message is appended after what was already read, so a query
        ' that fails midway still yields a file with its partial rows followed by the message.
        Dim sb As New Text.StringBuilder
        Try
            Using cn As New SqlConnection(m_ReportDBConnectionString)
                cn.Open()
                Using rdr As SqlDataReader = New SqlCommand(strSql, cn).ExecuteReader()
                    sb.AppendLine(String.Join(";", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr.GetName(i))))
                    While rdr.Read()
                        sb.AppendLine(String.Join(";", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr(i).ToString)))
                    End While
                End Using
            End Using
        Catch ex As Exception
            sb.AppendLine(ex.Message)
        End Try
        AddText(zip, strName, sb.ToString)
    End Sub

#End Region

End Class
