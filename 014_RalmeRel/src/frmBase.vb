' This is the main window of an administration tool for a reporting agent that runs as a Windows
' service. On load it checks whether the agent is installed and reads its configuration into
' shared module-level m_ settings through ClassFunc. It then splits the stored server URI into the
' address and port boxes and starts a timer that polls the service. Buttons open query and
' maintenance forms, launch links, start, stop or register the service, and save edited settings
' back through ClassFunc. Database fixes and maintenance jobs put their command in strSqlQuery,
' disable their button group and pass a tag string to the bgwSql worker, whose completion handler
' shows script output or errors and re-enables both groups; debug collection runs on a second
' worker, bgwGetDebug.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceProcess

''' <summary>
''' Other forms are reached through their VB default instances (frmLive, frmAgentConfig, frmSqlEvt
''' and so on), so each is one shared window that the handlers below refocus when visible or reset
''' and show when hidden.
''' </summary>
Public Class frmBase
    'Variables
    Private bolDebug As Boolean = False                              'Running in debug
    ''' <summary>
    ''' True only while the Ctrl key is held down and the agent is not installed; it makes the log
    ''' buttons use strInstallDirDebug or a folder the user picks instead of the agent directory.
    ''' </summary>
    Private bolLocalFiles As Boolean = False                         'Use local files
    ''' <summary>
    ''' Replaced by the first command-line argument when one is given, and copied into
    ''' m_ReportDBConnectionString only when the agent is not installed and debug mode is on.
    ''' </summary>
    Private strSqlConnDebug As String = "Data Source=.\SQL2014;Initial Catalog=StruxureWareReportsDB_160_Jalretia_wrk;Integrated Security=True;" 'SQL connection to use when debugging
    ''' <summary>
    ''' Base directory of the running executable, used as agent directory and log directory in debug
    ''' and local-file mode.
    ''' </summary>
    Private strInstallDirDebug As String = AppDomain.CurrentDomain.BaseDirectory 'The install directory when debugging

    'Classes
    Dim bolChkOk As Boolean = True
    ''' <summary>
    ''' bolChkOk above becomes False only when load finds the agent not installed; that state
    ''' unlocks the Ctrl-key local log mode and blocks the F7 advanced configuration dialog. clsFunc
    ''' is the single helper used for configuration, service and connection work, and the m_
    ''' settings read below are the values its ReadConfig has loaded.
    ''' </summary>
    Dim clsFunc As New ClassFunc
    ''' <summary>
    ''' Used only to build the reindex query text for the database named in the connection string.
    ''' </summary>
    Dim clsSqlQ As New SqlQueries

    ''' <summary>
    ''' Written by a click handler just before bgwSql.RunWorkerAsync and read by ExecuteSql on the
    ''' worker thread. Depending on the job it holds plain SQL, a stored procedure name with
    ''' ';'-separated parameter specs, or the path of a script file for SQLCMD.
    ''' </summary>
    Dim strSqlQuery As String = ""
    ''' <summary>
    ''' Return value of ExecuteSql: empty after a successful non-query or script run, the scalar
    ''' result of a stored procedure, or an exception message.
    ''' </summary>
    Dim strSqlResult As String = ""
    ''' <summary>
    ''' Standard output captured from SQLCMD; when it is not empty the completion handler shows it
    ''' in the result view and then clears it.
    ''' </summary>
    Dim strSqlScriptOutput As String = ""

    'Resources for writing SQL script to file
    Private ReadOnly Data_Deletion As String = My.Resources.Data_Deletion
    ''' <summary>
    ''' SQL script text embedded as resources. The handlers write it to a temp file before each run,
    ''' because SQLCMD reads its input script from a file path.
    ''' </summary>
    Private ReadOnly Delete_Duplicate_Alarms As String = My.Resources.Delete_duplicate_AlarmsEvents

    'Debug information
    Public bolDbgSystemInformation = False
    ''' <summary>
    ''' Declared without As, so each field is typed Object and holds a Boolean; none of them is read
    ''' in this class.
    ''' </summary>
    Public bolDbgConfigurationFiles = False
    Public bolDbgAgentLog = False
    Public bolDbgInstallationLogs = False
    Public bolDbgSqlLogs = False
    Public bolDbgWindowsLogs = False
    Public bolDbgTrendData = False
    Public bolDbgEventData = False

    ''' <summary>
    ''' Order matters here: debug detection first, then the install check, then reading the config,
    ''' parsing the server URI, checking service registration and the SQL connection, and finally
    ''' enabling the controls.
    ''' </summary>
    Private Sub frmBase_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Running under a debugger turns on debug mode even with no arguments.
        If System.Diagnostics.Debugger.IsAttached() Then
            bolDebug = True
        End If

        ' Element 0 of GetCommandLineArgs is the executable path, so Count > 1 means at least one
        ' user argument; that first argument is taken as the debug connection string.
        Dim args() As String = Environment.GetCommandLineArgs
        If args.Count > 1 Then
            bolDebug = True
            strSqlConnDebug = args(1).ToString
        End If

        ' m_bolInstalled is shared state; btnServReg_Click also requires it before trying to
        ' register the service.
        m_bolInstalled = clsFunc.isProgramInstalled                 'Check if the program is installed

        If m_bolInstalled Then
            ' When ReadConfig returns False none of the steps below run, so the controls keep
            ' their designer state and the service timer stays off.
            If clsFunc.ReadConfig Then
                cbxLogLevel.SelectedItem = m_logLevel                   'Set the log level from the config

                'Get the connection type http/https
                If m_ESServerURI.ToLower.StartsWith("https://") Then
                    cbxPort.SelectedIndex = 1
                Else
                    cbxPort.SelectedIndex = 0
                End If

                Dim strEsUri As String = m_ESServerURI.Replace("http://", "").Replace("https://", "").Replace("/csp", "") 'Clean up
                'Check config errors, happens if manually edited
                Dim bolAddressError As Boolean = False
                If strEsUri.Contains("/") Then
                    strEsUri = strEsUri.Replace("/", "")
                    bolAddressError = True
                End If
                If Not strEsUri.Contains(":") Then 'If no port is configured the agent does not run
                    If cbxPort.SelectedIndex = 1 Then 'HTTPS
                        strEsUri += ":443"
                    Else
                        strEsUri += ":80"
                    End If
                    bolAddressError = True
                End If
                ' Only the first two ':'-separated parts are used, as address and port.
                txtSetESIP.Text = strEsUri.Split(":")(0)
                txtSetESPort.Text = strEsUri.Split(":")(1)

                If bolChkOk Then
                    ' When the service is registered, the ServiceController gets its name and the
                    ' timer polls it through ServCheck. Otherwise the register image and button
                    ' are shown so btnServReg_Click can install it.
                    m_bolRegistered = clsFunc.isServiceRegistered(m_ServiceName)    'Check if the service is registered
                    If m_bolRegistered Then
                        servCtrl.ServiceName = m_ServiceName                            'Set the service name
                        servTim.Enabled = True                                          'Start the timer
                    Else
                        imgReg.Visible = True                                           'Show the register image
                        btnServReg.Visible = True                                       'Show the register button
                    End If

                    ' The corrected address and port appear only in the text boxes; the file on
                    ' disk keeps the old value until the user applies the settings.
                    If bolAddressError Then
                        MessageBox.Show("Error(s) found in the configuration file was automatically corrected." & Environment.NewLine & Environment.NewLine & "Please save the configuration and restart the agent service.", "EVBETIX Reports Agent config - Configuration Error", MessageBoxButtons.OK)
                    End If
                    ' The SQL connection is checked before EnableElements runs.
                    clsFunc.CheckSqlConnection()                                        'Check if the SQL server can be connected
                    clsFunc.EnableElements()                                            'Enable the elements
                Else
                    lblStatus.Text = "Error reading the configuration"
                End If

                ' The menu item appears only when the administrator executable is in the agent
                ' directory; its click handler starts that same path.
                If File.Exists(m_strAgentDir & "\SE.WebReports.Administrator.exe") Then 'If the Web Reports Administrator is installed
                    WebReportsAdministratorToolStripMenuItem.Visible = True
                End If

                ' The version is read from the agent executable into the shared m_evbetixVersion.
                m_evbetixVersion = clsFunc.GetFileVersion(m_strAgentDir & "\SE.WebReports.StruxureWareReportingAgent.exe") 'Get the EVBETIX Rep version number
            End If
        Else
            ' Not installed: bolChkOk goes False, which disables the F7 dialog and lets Ctrl
            ' switch the log buttons to local files.
            lblStatus.Text = "EVBETIX Reports Agent not installed"
            bolChkOk = False
            ' Debug fallback: point the agent directory at the executable's own folder, enable the
            ' controls and read the config from there. The debug connection string is assigned
            ' after ReadConfig so the value ReadConfig loaded cannot replace it.
            If bolDebug Then
                m_strAgentDir = strInstallDirDebug  'Use the debug folder instead
                clsFunc.EnableElements()
                clsFunc.ReadConfig()
                m_ReportDBConnectionString = strSqlConnDebug
            End If
        End If

    End Sub

#Region "Form background"

    ''' <summary>
    ''' Paints a horizontal gradient from a lightened BackColor to BackColor over the whole client
    ''' area, in place of the default background fill. Any exception is swallowed; for example, a
    ''' zero-size client area while minimised makes the LinearGradientBrush constructor throw, and
    ''' the paint is then skipped.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim rect As New Rectangle(New Point(0, 0), Me.ClientSize)
            Using brush As New Drawing2D.LinearGradientBrush(rect, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
                ' A triangular blend with focus 0.0 places the blend's peak at the left edge of
                ' the rectangle.
                brush.SetBlendTriangularShape(0.0F)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Menu"

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Modal, so the main form waits until About closes; Help below opens without blocking.
        frmAbout.ShowDialog()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        frmHelp.Show()
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Links"

    Private Sub WebServiceURLToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WebServiceURLToolStripMenuItem.Click
        ' StartProcess returns False when the URL could not be opened, and the user is told.
        If Not clsFunc.StartProcess(m_ReportingServerURL) Then
            MessageBox.Show("Could not launch browser", "Error opening link", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ReportManagerURLToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ReportManagerURLToolStripMenuItem.Click
        If Not clsFunc.StartProcess(m_ReportingServerURL.Replace("/ReportServer", "/Reports")) Then
            MessageBox.Show("Could not launch browser", "Error opening link", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub WebReportsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WebReportsToolStripMenuItem.Click
        If Not clsFunc.StartProcess("http://" & m_ReportingServerURL.Replace("http://", "").Split("/")(0) & "/ZallanexElectric/" & m_DataSourceName) Then
            MessageBox.Show("Could not launch browser", "Error opening link", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub WebReportsAdministratorToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WebReportsAdministratorToolStripMenuItem.Click
        ' Failures such as a missing executable are ignored without a message.
        Try
            Dim myProcess As New Process
            myProcess.StartInfo.FileName = m_strAgentDir & "\SE.WebReports.Administrator.exe"
            myProcess.Start()
        Catch ex As Exception
            'Nothing to do
        End Try
    End Sub

#End Region

#Region "Settings"

    ''' <summary>
    ''' Only digits, backspace (ChrW(8)) and '.' reach the port box; any other key is marked handled
    ''' and dropped. Char.IsNumber also accepts non-ASCII numeric characters.
    ''' </summary>
    Private Sub txtSetESPort_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtSetESPort.KeyPress
        If Char.IsNumber(e.KeyChar) Or e.KeyChar = ChrW(8) Or e.KeyChar = "." Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Log files"

    ''' <summary>
    ''' Holding Ctrl while the agent is not installed enables the two log buttons in local-file
    ''' mode, and frmBase_KeyUp disables them again on release. The buttons can only be clicked
    ''' while Ctrl is held, and btnLogOpen_Click and btnLogAnalyze_Click also disable them after one
    ''' use.
    ''' </summary>
    Private Sub frmBase_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.ControlKey And bolChkOk = False Then
            bolLocalFiles = True
            btnLogOpen.Enabled = True
            btnLogAnalyze.Enabled = True
        End If

        If e.KeyCode = Keys.F1 Then  'Help file
            frmHelp.Show()
        End If

        If e.KeyCode = Keys.F7 Then  'Edit advanced agent configurationvalues
            If bolChkOk Then
                ' The current settings are copied into the dialog first so it opens with live
                ' values instead of designer defaults.
                setConfigValues()
                frmAgentConfig.ShowDialog()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the interval and count settings into the advanced config form's NumericUpDown
    ''' controls. Setting Value outside a control's Minimum to Maximum range throws
    ''' ArgumentOutOfRangeException; the message is shown and the remaining assignments in the block
    ''' are skipped.
    ''' </summary>
    Private Sub setConfigValues()
        Try
            With frmAgentConfig
                .nudESReadInterval.Value = m_ESReadInterval
                .nudHistoricalDataReadInterval.Value = m_HistoricalDataReadInterval
                .nudEntityDataUpdateInterval.Value = m_EntityDataUpdateInterval
                .nudASReadInterval.Value = m_ASReadInterval
                .nudFailureRetryInterval.Value = m_FailureRetryInterval
                .nudASReadCount.Value = m_ASReadCount
                .nudmaxHistoricalReadAttempt.Value = m_maxHistoricalReadAttempt
                .nudnumLogTimeRecordToRead.Value = m_numLogTimeRecordToRead
                .nudnumEventRecordToRead.Value = m_numEventRecordToRead
                .nudmaxTotalRecordsHistorical.Value = m_maxTotalRecordsHistorical
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error setting config values", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmBase_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ControlKey And bolChkOk = False Then
            If bolChkOk = False Then
                bolLocalFiles = False
                btnLogOpen.Enabled = False
                btnLogAnalyze.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' In local mode the log is taken from the executable's folder and both buttons are disabled
    ''' again; otherwise it comes from the agent directory. Process.Start opens the text file with
    ''' its associated program, and a missing file does nothing.
    ''' </summary>
    Private Sub btnLogOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnLogOpen.Click
        If bolLocalFiles Then
            m_strLogWorkDir = strInstallDirDebug
            btnLogOpen.Enabled = False
            btnLogAnalyze.Enabled = False
        Else
            m_strLogWorkDir = m_strAgentDir
        End If

        Try
            If File.Exists(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt") Then
                Process.Start(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnLive_Click(sender As System.Object, e As System.EventArgs) Handles btnLogLive.Click
        ' A visible live-log window only gets focus; a hidden one has its output cleared before it
        ' is shown again.
        If frmLive.Visible Then
            frmLive.Focus()
        Else
            frmLive.txtOutput.Text = ""
            frmLive.Show()
        End If
    End Sub

    ''' <summary>
    ''' In local mode the debug folder is used when it holds the agent log; otherwise the user picks
    ''' a folder. If the dialog is cancelled, or the chosen folder has no log, m_strLogWorkDir keeps
    ''' whatever value it had, which may come from an earlier call.
    ''' </summary>
    Private Sub btnLogAnalyze_Click(sender As System.Object, e As System.EventArgs) Handles btnLogAnalyze.Click
        If frmLogEvt.Visible Then
            frmLogEvt.Focus()
        Else
            If bolLocalFiles Then
                If File.Exists(strInstallDirDebug & "\StruxureWareReportingAgentLog.txt") Then  'Use the debug folder if the log file exists there
                    m_strLogWorkDir = strInstallDirDebug
                Else
                    Dim dlgFolder As New FolderBrowserDialog
                    dlgFolder.Description = "Select the agent log path"
                    If dlgFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
                        If Not dlgFolder.SelectedPath = "" Then
                            If File.Exists(dlgFolder.SelectedPath & "\StruxureWareReportingAgentLog.txt") Then
                                m_strLogWorkDir = dlgFolder.SelectedPath
                            End If
                        End If
                    End If
                    dlgFolder = Nothing
                End If
                btnLogOpen.Enabled = False
                btnLogAnalyze.Enabled = False
            Else
                m_strLogWorkDir = m_strAgentDir
            End If

            ' The analysis window opens only once some log folder has been set.
            If Not m_strLogWorkDir = "" Then
                frmLogEvt.Show()
            End If

        End If
    End Sub

    Private Sub btnLogCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnLogCopy.Click
        ' And evaluates both operands, so the SelectedPath test runs even when the dialog was
        ' cancelled.
        If dlgFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK And Not dlgFolderBrowser.SelectedPath = "" Then
            Try
                ' Every file in the agent directory whose full path contains the agent log file
                ' name is copied, including names that only extend it. File.Copy does not
                ' overwrite, so an existing target file throws, the loop stops at that file and
                ' the message is shown.
                Dim files() As String = Directory.GetFiles(m_strAgentDir)
                For Each sFile As String In files
                    If sFile.Contains("StruxureWareReportingAgentLog.txt") Then
                        File.Copy(sFile, dlgFolderBrowser.SelectedPath & "\" & Path.GetFileName(sFile))
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Could not copy log files", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

#End Region

#Region "General"

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click

        If clsFunc.IsIpAddress(txtSetESIP.Text) Then

            ' The "/csp" suffix added here is the one frmBase_Load strips when it parses the
            ' config.
            If cbxPort.SelectedIndex = 1 Then 'HTTPS
                m_ESServerURI = "https://" & txtSetESIP.Text & ":" & txtSetESPort.Text & "/csp"
            Else
                m_ESServerURI = "http://" & txtSetESIP.Text & ":" & txtSetESPort.Text & "/csp"
            End If

            m_logLevel = cbxLogLevel.SelectedItem
            ' EsConnection returns a ResultInformation whose ResultBool tells success and whose
            ' ResultString carries the detail shown to the user.
            Dim rsInfo As ResultInformation = clsFunc.EsConnection(m_ESServerURI)       'Check the ES connection
            If rsInfo.ResultBool = False Then
                MessageBox.Show("Could not connect to the ES using the address and port configured" & m_nl & m_nl & rsInfo.ResultString, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' SaveConfig writes the shared m_ values, including the URI and log level just
            ' assigned; the status text asks for an agent restart.
            If clsFunc.SaveConfig Then
                lblStatus.Text = "Settings saved - restart the agent"
            Else
                MessageBox.Show("Could not save the changes", "Error saving changes", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show("Please enter a valid IP address for the ES", "Invalid IP address format", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    'Prepare debug information
    Private Sub btnGetDebugInformation_Click(sender As System.Object, e As System.EventArgs) Handles btnGetDebugInformation.Click

        ' Me.Update forces a repaint so the "Collecting" text shows before the modal dialogs take
        ' over the UI thread.
        btnGetDebugInformation.Text = "Collecting information..."
        btnGetDebugInformation.Enabled = False
        Me.Update()

        ' frmSelectDebug must return Yes, not OK, for collection to go ahead; every other result
        ' restores the button.
        If frmSelectDebug.ShowDialog = Windows.Forms.DialogResult.Yes Then
            ' Keeps only the file name from the previous choice and drops its folder.
            dlgSaveDebug.FileName = Path.GetFileName(dlgSaveDebug.FileName)
            If dlgSaveDebug.ShowDialog = Windows.Forms.DialogResult.OK And Not dlgSaveDebug.FileName = "" Then
                ' The form itself travels to the worker as e.Argument; the button stays disabled
                ' until bgwGetDebug_RunWorkerCompleted.
                bgwGetDebug.RunWorkerAsync(Me)
            Else
                btnGetDebugInformation.Text = "Get Debug Information"
                btnGetDebugInformation.Enabled = True
                Me.Update()
            End If
        Else
            btnGetDebugInformation.Text = "Get Debug Information"
            btnGetDebugInformation.Enabled = True
            Me.Update()
        End If

    End Sub

    Private Sub bgwGetDebug_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwGetDebug.DoWork
        Dim rsInfo As New ResultInformation
        ' Runs on a thread-pool thread. The saved file name and the form from e.Argument are
        ' handed to getDebugInformation.
        rsInfo = clsFunc.getDebugInformation(dlgSaveDebug.FileName, CType(e.Argument, Form))
    End Sub

    Private Sub bgwGetDebug_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwGetDebug.ProgressChanged
        ' Runs on the UI thread. UserState is read late-bound through ResultBool and ResultString:
        ' True puts the progress text on the button, False shows it in a message box.
        If e.UserState.ResultBool Then
            btnGetDebugInformation.Text = e.UserState.ResultString
        Else
            MessageBox.Show(e.UserState.ResultString)
        End If
    End Sub

    Private Sub bgwGetDebug_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwGetDebug.RunWorkerCompleted
        ' Restores the button however the worker ended.
        btnGetDebugInformation.Text = "Get Debug Information"
        btnGetDebugInformation.Enabled = True
    End Sub

#End Region

#Region "Service"

    Private Sub btnServStart_Click(sender As System.Object, e As System.EventArgs) Handles btnServStart.Click
        Try
            ' Errors are ignored; for example, ServiceController.Start throws
            ' InvalidOperationException when the service cannot be started.
            servCtrl.Start()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnServStop_Click(sender As System.Object, e As System.EventArgs) Handles btnServStop.Click
        Try
            servCtrl.Stop()
            ' The status label is cleared only when Stop did not throw.
            lblStatus.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registration runs InstallUtil from the agent directory with the quoted agent executable path
    ''' as argument, and only when the agent is installed but not registered. Standard output is
    ''' read to the end before WaitForExit, so a full redirected output buffer cannot block the
    ''' child process.
    ''' </summary>
    Private Sub btnServReg_Click(sender As Object, e As System.EventArgs) Handles btnServReg.Click
        If m_bolRegistered = False And m_bolInstalled Then
            Try
                Dim proc As New Process
                With proc.StartInfo
                    .FileName = m_strAgentDir & "\InstallUtil.exe"
                    .Arguments = """" & m_strAgentDir & "\SE.WebReports.StruxureWareReportingAgent.exe" & """"
                    .UseShellExecute = False
                    .CreateNoWindow = True
                    .RedirectStandardInput = False
                    .RedirectStandardOutput = True
                End With
                proc.Start()
                Dim strOutput As String = proc.StandardOutput.ReadToEnd
                proc.WaitForExit()
                proc.Close()
                ' Success needs both phrases in the lower-cased output. The service is then set up
                ' as in frmBase_Load; otherwise the raw installer output is shown unchanged.
                If strOutput.ToLower.Contains("the commit phase completed successfully") And strOutput.ToLower.Contains("the transacted install has completed") Then
                    strOutput = "Service registered successfully"
                    m_bolRegistered = True
                    servCtrl.ServiceName = m_ServiceName 'Set the service name
                    servTim.Enabled = True
                End If
                MessageBox.Show(strOutput, "Registering the Agent Service", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Registering the Agent Service", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

#End Region

    Private Sub servTim_Tick(sender As System.Object, e As System.EventArgs) Handles servTim.Tick
        ' Each tick hands the service state check to ClassFunc.ServCheck.
        clsFunc.ServCheck()
    End Sub

#Region "Query menu"

    Private Sub btnLogSqlEvtLog_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlEvtLog.Click
        ' Every query button follows one pattern: a visible window only gets focus; otherwise its
        ' grid is emptied and the window is shown.
        If frmSqlEvtLog.Visible Then
            frmSqlEvtLog.Focus()
        Else
            frmSqlEvtLog.dgvEvtLog.Rows.Clear()
            frmSqlEvtLog.Show()
        End If
    End Sub

    Private Sub btnLogSqlEvt_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlEvt.Click
        If frmSqlEvt.Visible Then
            frmSqlEvt.Focus()
        Else
            frmSqlEvt.dgvEvt.Rows.Clear()
            frmSqlEvt.Show()
        End If
    End Sub

    Private Sub btnLogSqlServ_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlServ.Click
        If frmSqlServers.Visible Then
            frmSqlServers.Focus()
        Else
            frmSqlServers.dgvEvt.Rows.Clear()
            frmSqlServers.Show()
        End If
    End Sub

    Private Sub btnLogSqlRep_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlRep.Click
        If frmSqlReports.Visible Then
            frmSqlReports.Focus()
        Else
            frmSqlReports.dgvEvt.Rows.Clear()
            frmSqlReports.Show()
        End If
    End Sub

    Private Sub btnLogSqlEntity_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlEntity.Click
        If frmSqlEntity.Visible Then
            frmSqlEntity.Focus()
        Else
            frmSqlEntity.dgvEvt.Rows.Clear()
            frmSqlEntity.Show()
        End If
    End Sub

    Private Sub btnLogSqlLogVal_Click(sender As Object, e As System.EventArgs) Handles btnLogSqlLogVal.Click
        If frmSqlLogValues.Visible Then
            frmSqlLogValues.Focus()
        Else
            frmSqlLogValues.dgvEvt.Rows.Clear()
            frmSqlLogValues.Show()
        End If
    End Sub

    Private Sub btnLogSqlMeters_Click(sender As Object, e As System.EventArgs) Handles btnLogSqlMeters.Click
        If frmSqlMeters.Visible Then
            frmSqlMeters.Focus()
        Else
            ' Grids fed through DataSource are reset by unbinding, because DataGridView.Rows.Clear
            ' throws on a data-bound grid.
            frmSqlMeters.dgvEvt.DataSource = Nothing
            frmSqlMeters.Show()
        End If
    End Sub

    Private Sub btnLogSqlRefLogVal_Click(sender As Object, e As System.EventArgs) Handles btnLogSqlRefLogVal.Click
        If frmSqlRefLogValues.Visible Then
            frmSqlRefLogValues.Focus()
        Else
            frmSqlRefLogValues.dgvEvt.DataSource = Nothing
            frmSqlRefLogValues.Show()
        End If
    End Sub

    Private Sub btnLogSqlServerInformation_Click(sender As Object, e As System.EventArgs) Handles btnLogSqlServerInformation.Click
        If frmSqlServerInformation.Visible Then
            frmSqlServerInformation.Focus()
        Else
            ' This window has no grid reset before it is shown.
            frmSqlServerInformation.Show()
        End If
    End Sub

    Private Sub btnLogSqlFirstLogged_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlFirstLogged.Click
        If frmSqlFirstLoggedValue.Visible Then
            frmSqlFirstLoggedValue.Focus()
        Else
            frmSqlFirstLoggedValue.dgvEvt.DataSource = Nothing
            frmSqlFirstLoggedValue.Show()
        End If
    End Sub

    Private Sub btnLogSqlLastLogged_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlLastLogged.Click
        If frmSqlLastLoggedValue.Visible Then
            frmSqlLastLoggedValue.Focus()
        Else
            frmSqlLastLoggedValue.dgvEvt.DataSource = Nothing
            frmSqlLastLoggedValue.Show()
        End If
    End Sub

    Private Sub btnLogSqlEventSequence_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlEventSequence.Click
        If frmSqlSeqNoGaps.Visible Then
            frmSqlSeqNoGaps.Focus()
        Else
            frmSqlSeqNoGaps.dgvEvt.DataSource = Nothing
            frmSqlSeqNoGaps.Show()
        End If
    End Sub

    Private Sub btnLogSqlEventAlarmLast_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlEventAlarmLast.Click
        ' No visibility check: Show on a window that is already open just leaves it open.
        frmSqlEvtAlrInfo.Show()
    End Sub

    Private Sub btnLogSqlTop10Alr_Click(sender As System.Object, e As System.EventArgs) Handles btnLogSqlTop10Alr.Click
        frmSqlAlrTop.Show()
    End Sub

#End Region

#Region "Fixes menu"

    ''' <summary>
    ''' Enables or disables all fix buttons together. Handlers pass False before a job starts, and
    ''' bgwSql_RunWorkerCompleted passes True when it ends.
    ''' </summary>
    Sub EnblFixBtns(bolEnbl As Boolean)
        btnFixResyncRep.Enabled = bolEnbl
        btnFixUpdateBase.Enabled = bolEnbl
        btnFixUpdateValue.Enabled = bolEnbl
        btnFixEntityUpdate.Enabled = bolEnbl
        btnFixEntityDelete.Enabled = bolEnbl
        btnFixEventsNotUpdating.Enabled = bolEnbl
        btnFixDeleteDuplicateEvents.Enabled = bolEnbl
        btnFixIndexOutOfRange.Enabled = bolEnbl
        btnFixAppuserPermission.Enabled = bolEnbl
        btnFixAddIUSR.Enabled = bolEnbl
        btnFixAppPool.Enabled = bolEnbl
        btnFixSPUpdate.Enabled = bolEnbl
    End Sub

    Private Sub btnFixResyncRep_Click(sender As System.Object, e As System.EventArgs) Handles btnFixResyncRep.Click
        If MessageBox.Show("By resyncing reports to the ES, all values in ""isWinEsLinked"" will be set to ""False""." & Environment.NewLine & Environment.NewLine & "This will make the agent check if all reports are present in the ES on next update which happens after max 5 minutes." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Resync reports to ES", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btn
            ' The "syncreports" tag is not listed in bgwSql_DoWork, so this runs as a plain
            ' ExecuteNonQuery.
            strSqlQuery = "UPDATE tbReportGroups SET isWinEsLinked = 0 WHERE isWinEsLinked = 1"
            bgwSql.RunWorkerAsync("syncreports")
        End If
    End Sub

    Private Sub btnFixUpdateBase_Click(sender As System.Object, e As System.EventArgs) Handles btnFixUpdateBase.Click
        If MessageBox.Show("By updating the base values you will write 0  to the column ""BaseValue"" in the table ""tbLoggedEntities"" if the value in ""BaseValue"" is NULL." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Update base values", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' Only rows with a NULL BaseValue change; a second run finds none.
            strSqlQuery = "UPDATE tbLoggedEntities SET BaseValue = 0 WHERE BaseValue is NULL"
            bgwSql.RunWorkerAsync("updatebase")
        End If
    End Sub

    Private Sub btnFixUpdateValue_Click(sender As System.Object, e As System.EventArgs) Handles btnFixUpdateValue.Click
        If MessageBox.Show("By updating the log values you will copy the values from the column ""OdometerValue"" to the column ""FloatVALUE"" in the table ""tbLogTimeValues"" if the value in ""FloatVALUE"" is NULL." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Update log values", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' Copies OdometerValue into FloatVALUE only where FloatVALUE is NULL, so existing
            ' values are kept.
            strSqlQuery = "UPDATE tbLogTimeValues SET FloatVALUE = OdometerValue WHERE FloatVALUE is NULL"
            bgwSql.RunWorkerAsync("updatevalue")
        End If
    End Sub

    Private Sub btnFixEntityUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnFixEntityUpdate.Click
        If MessageBox.Show("By updating entity data you will be running the stored procedure ""spEntityDataUpdate""." & Environment.NewLine & Environment.NewLine & "This can be a very slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Update entity data", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' A bare procedure name with no ';', so ExecuteSql adds no parameters and runs it with
            ' ExecuteScalar under the stored-procedure path picked by the "entityupdate" tag.
            strSqlQuery = "spEntityDataUpdate"
            bgwSql.RunWorkerAsync("entityupdate")
        End If
    End Sub

    Private Sub btnFixEntityDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnFixEntityDelete.Click
        If MessageBox.Show("This will delete all data from tbEntityData, if the data does not have a meter associated with it." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete invalid entity data", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            'Write the resource to a temp file
            Dim TempFolderPath As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim DeleteFilePath As String = TempFolderPath & "\Data_Deletion.sql"
            Dim objWriter As New System.IO.StreamWriter(DeleteFilePath, False, System.Text.Encoding.Default)
            objWriter.Write(Data_Deletion)
            objWriter.Close()
            objWriter.Dispose()

            ' For script jobs strSqlQuery holds a file path, which ExecuteSql passes to SQLCMD
            ' with -i.
            strSqlQuery = TempFolderPath & "\Data_Deletion.sql"

            bgwSql.RunWorkerAsync("entitydelete")
        End If
    End Sub

    Private Sub btnFixEventsNotUpdating_Click(sender As System.Object, e As System.EventArgs) Handles btnFixEventsNotUpdating.Click
        ' No worker starts here, so the fix buttons stay disabled after the form opens; in this
        ' class only bgwSql_RunWorkerCompleted turns them back on.
        If MessageBox.Show("Fix for this error: UpdateAlarmsEvent() Exception occurred Cannot insert duplicate key row in object 'dbo.tbAlarmsEvents' with unique index 'IX_tbAlarmsEvents_SeqNo'" & Environment.NewLine & Environment.NewLine & "By applying this fix, you will momentarily change an event entry in the SQL database." & Environment.NewLine & Environment.NewLine & "After all events have been updated you need to reset this change!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Events not updating", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            frmSqlEvtUpdate.Show()
        End If
    End Sub

    Private Sub btnFixDeleteDuplicateEvents_Click(sender As System.Object, e As System.EventArgs) Handles btnFixDeleteDuplicateEvents.Click
        If MessageBox.Show("Clean up after correcting the issue where the same alarm events are written repeatedly to the table tbAlarmsEvents." & Environment.NewLine & Environment.NewLine & "Permanently deletes entries from the tbAlarmsEvents table if they do not exist in the tbEvents table." & Environment.NewLine & Environment.NewLine & "This can be a slow process." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete duplicate alarm events", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns

            'Write the resource to a temp file
            Dim TempFolderPath As String = My.Computer.FileSystem.SpecialDirectories.Temp
            ' Same temp-file pattern as the entity deletion: write the resource, then pass the
            ' path to SQLCMD through the "deleteduplicateevents" script tag.
            Dim DeleteFilePath As String = TempFolderPath & "\Delete_duplicate_AlarmsEvents.sql"
            Dim objWriter As New System.IO.StreamWriter(DeleteFilePath, False, System.Text.Encoding.Default)
            objWriter.Write(Delete_Duplicate_Alarms)
            objWriter.Close()
            objWriter.Dispose()

            strSqlQuery = TempFolderPath & "\Delete_duplicate_AlarmsEvents.sql"

            bgwSql.RunWorkerAsync("deleteduplicateevents")
        End If
    End Sub

    Private Sub btnFixIndexOutOfRange_Click(sender As System.Object, e As System.EventArgs) Handles btnFixIndexOutOfRange.Click
        If MessageBox.Show("Fix for the error 'System.IndexOutOfRangeException' when logging in to Web Reports" & Environment.NewLine & Environment.NewLine & "By applying this fix, you will check the table 'tbReportGroups' for reports with a faulty name, and define the report path as the report name." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Index Out Of Range", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' Adds a leading slash to report names that lack one, e.g. "Sales" becomes "/Sales";
            ' names already starting with '/' are left alone.
            strSqlQuery = "UPDATE tbReportGroups SET UserReportName = '/'+UserReportName WHERE NOT UserReportName LIKE '/%'"
            bgwSql.RunWorkerAsync("indexoutofrange")
        End If
    End Sub

    Private Sub btnFixAppuserPermission_Click(sender As System.Object, e As System.EventArgs) Handles btnFixAppuserPermission.Click
        If MessageBox.Show("Fix the permissions for 'appuser'" & Environment.NewLine & Environment.NewLine & "After restoring a backup of the database or moving the database to another server the user 'appuser' sometimes enters an erroneous state." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Appuser permissions", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' Parameter spec format parsed by ExecuteSql: procedure name, then one
            ' ";@name,type,size,value" group per parameter. Here that gives two input parameters,
            ' a varchar of size 10 and an nvarchar of size 128.
            strSqlQuery = "sp_change_users_login;@Action,varchar,10,Auto_Fix;@UserNamePattern,nvarchar,128,appuser"
            bgwSql.RunWorkerAsync("appuserpermission")
        End If
    End Sub

    Private Sub btnFixAddIUSR_Click(sender As System.Object, e As System.EventArgs) Handles btnFixAddIUSR.Click
        If MessageBox.Show("Give access to 'NT AUTHORITY\IUSR'" & Environment.NewLine & Environment.NewLine & "In some cases where the SQL Server and/or reports server has been incorrectly installed, the reports can't be accessed and a message is shown that the user 'NT AUTHORITY\IUSR' does not have access." & Environment.NewLine & Environment.NewLine & "Do you want to add and configure this user?", "No access for 'NT AUTHORITY\IUSR'", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' A single T-SQL batch: the login name is looked up from a binary SID with
            ' suser_sname, quoted with QUOTENAME, and used in dynamic CREATE LOGIN, CREATE USER
            ' and sp_addrolemember statements.
            strSqlQuery = "DECLARE @login as varchar(50); DECLARE @S as nvarchar(100); SET @login = suser_sname(0x010100000000000511000000); SET @S = 'CREATE LOGIN ' + QUOTENAME(@login) + ' FROM WINDOWS'; EXEC(@S); SET @S = 'CREATE USER ' + QUOTENAME(@login) + ' FOR LOGIN ' + QUOTENAME(@login); EXEC(@S); SET @S = 'EXEC sp_addrolemember N''db_datareader'', N''' + @login + ''''; EXEC(@S); SET @S = 'EXEC sp_addrolemember N''db_datawriter'', N''' + @login + ''''; EXEC(@S); SET @S = 'EXEC sp_addrolemember N''db_owner'', N''' + @login + ''''; EXEC(@S);"
            ' "addiusr" is not among the tags bgwSql_DoWork lists, so this batch runs through the
            ' plain ExecuteNonQuery path as one command.
            bgwSql.RunWorkerAsync("addiusr")
        End If
    End Sub

    Private Sub btnFixAppPool_Click(sender As System.Object, e As System.EventArgs) Handles btnFixAppPool.Click
        If MessageBox.Show("This will reset the SmartStruxure related application pools .NET version." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Reset application pools .NET version", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' Runs on the UI thread without a worker. SetAppPool returns error text, and an empty
            ' string means every pool was set; the buttons are re-enabled right after.
            Dim strErrors As String = clsFunc.SetAppPool("v4.0")
            If Not strErrors = "" Then
                MessageBox.Show(strErrors, "Error configuring application pools", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            EnblFixBtns(True) 'Enable the btns
        End If
    End Sub

    Private Sub btnFixSPUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnFixSPUpdate.Click
        If MessageBox.Show("This will allow you to apply a SQL database hotfix file." & Environment.NewLine & Environment.NewLine & "It is important that you only use the correct file as instructed from Product Support!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Apply SQL database hotfix file", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblFixBtns(False) 'Disable the btns
            ' The file name is cleared so the dialog opens empty; the chosen path goes to SQLCMD
            ' under the "hotfix" script tag, and a cancel re-enables the buttons at once.
            dlgOpenFile.FileName = ""
            If dlgOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Not dlgOpenFile.FileName = "" Then
                strSqlQuery = dlgOpenFile.FileName
                bgwSql.RunWorkerAsync("hotfix")
            Else
                EnblFixBtns(True) 'Enable the btns
            End If
        End If
    End Sub

#End Region

#Region "Maintenance menu"

    ''' <summary>
    ''' Enables or disables all maintenance buttons together, the same way EnblFixBtns does for the
    ''' fix group.
    ''' </summary>
    Sub EnblMaintBtns(bolEnbl As Boolean)
        btnMaintDefrag.Enabled = bolEnbl
        btnMaintShrink.Enabled = bolEnbl
        btnMaintDelReport.Enabled = bolEnbl
        btnMaintDelServ.Enabled = bolEnbl
        btnMaintDelMeter.Enabled = bolEnbl
        btnMaintDelEtLog.Enabled = bolEnbl
        btnMaintDelEtLogRecords.Enabled = bolEnbl
        btnMaintResLogVal.Enabled = bolEnbl
        btnMaintDelFutureEvents.Enabled = bolEnbl
        btnMaintDelEventOlderThan.Enabled = bolEnbl
    End Sub

    Private Sub btnMaintDefrag_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDefrag.Click
        If MessageBox.Show("By reindexing all tables, you will run a deep reindex on all tables in the reports database." & Environment.NewLine & Environment.NewLine & "This can be a very slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Reindex tables", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            Try
                ' The SqlConnection is never opened; it only parses the connection string so that
                ' Database returns the Initial Catalog name. An invalid string throws into the
                ' Catch below.
                Dim sqlRepCon As New SqlConnection
                sqlRepCon.ConnectionString = m_ReportDBConnectionString
                strSqlQuery = clsSqlQ.setDefragQuery(sqlRepCon.Database)
                bgwSql.RunWorkerAsync("defrag")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub btnMaintShrink_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintShrink.Click
        If MessageBox.Show("By shrinking the database, you will release unused space in the database." & Environment.NewLine & Environment.NewLine & "This can be a slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Shrink database", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            Try
                Dim sqlRepCon As New SqlConnection
                sqlRepCon.ConnectionString = m_ReportDBConnectionString
                ' Closing brackets in the database name are doubled so the bracket-quoted name
                ' stays intact, e.g. "a]b" becomes "[a]]b]". The second argument, 1, is the
                ' percent of free space to leave.
                strSqlQuery = "DBCC SHRINKDATABASE ([" & sqlRepCon.Database.Replace("]", "]]") & "],1)"
                bgwSql.RunWorkerAsync("shrink")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub btnMaintDelReport_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelReport.Click
        If MessageBox.Show("This maintenance tool will allow you to delete one or more report references from the database." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete report references", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            ' Like the other maintenance tools here, the form is shown without starting bgwSql, so
            ' the maintenance buttons stay disabled after it opens.
            frmMaintDelRep.Show()
        End If
    End Sub

    Private Sub btnMaintDelServ_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelServ.Click
        If MessageBox.Show("This maintenance tool will allow you to delete one or more server references from the database." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete server references", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            frmMaintDelServ.Show()
        End If
    End Sub

    Private Sub btnMaintDelMeter_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelMeter.Click
        If MessageBox.Show("This maintenance tool will allow you to delete one or more meter references from the database." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete meter references", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            frmMaintDelMeters.Show()
        End If
    End Sub

    Private Sub btnMaintDelEtLog_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelEtLog.Click
        If MessageBox.Show("This maintenance tool will allow you to delete one or more Extended Trend reference including logged data from the database." & Environment.NewLine & Environment.NewLine & "This can be a slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete Extended Trend", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            frmMaintDelETLog.Show()
        End If
    End Sub

    Private Sub btnMaintDelEtLogRecords_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelEtLogRecords.Click
        If MessageBox.Show("This maintenance tool will allow you to delete the records of one or more Extended Trend reference based on a timestamp." & Environment.NewLine & Environment.NewLine & "This can be a slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete Extended Trend Records", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            frmMaintDelETLogRecords.Show()
        End If
    End Sub

    Private Sub btnMaintResLogVal_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintResLogVal.Click
        If MessageBox.Show("This maintenance tool will allow you to reset the logged data of one or more Extended Trend from the database." & Environment.NewLine & Environment.NewLine & "This can be a slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Reset Extended Trend", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            frmMaintResetETLog.Show()
        End If
    End Sub

    Private Sub btnMaintDelFutureEvents_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelFutureEvents.Click
        If MessageBox.Show("This will delete all events, alarms and logs with a time stamp in the future." & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete future events, alarms and logs", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            ' Four DELETE statements in one batch with no separators, which T-SQL allows. Each one
            ' removes rows whose timestamp is later than the server's GETDATE().
            strSqlQuery = "DELETE FROM tbEvents WHERE DateTimeStamp > GETDATE() DELETE FROM tbAlarmsEvents WHERE TriggeredTimestamp > GETDATE() DELETE FROM tbLogTimeValues WHERE DateTimeStamp > GETDATE()  DELETE FROM tbEntityData WHERE RecordDate > GETDATE()"
            bgwSql.RunWorkerAsync("deletefutureevents")
        End If
    End Sub

    Private Sub btnMaintDelEventOlderThan_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintDelEventOlderThan.Click
        If MessageBox.Show("This maintenance tool will allow you to delete events and alarms older than a specified date." & Environment.NewLine & Environment.NewLine & "This can be a slow process depending on the size of the database!" & Environment.NewLine & Environment.NewLine & "Are you sure you want to do this?", "Delete events and alarms", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            EnblMaintBtns(False) 'Disable the btns
            frmMaintDelEvt.Show()
        End If
    End Sub

#End Region

#Region "SQL background worker"

    ''' <summary>
    ''' Runs strSqlQuery in one of three modes. script runs SQLCMD on a file; sp runs a stored
    ''' procedure with ExecuteScalar, optionally with parameters parsed from the string; otherwise
    ''' the text runs with ExecuteNonQuery. Any exception becomes the returned message, so callers
    ''' see errors as text.
    ''' </summary>
    Private Function ExecuteSql(Optional sp As Boolean = False, Optional script As Boolean = False) As String
        Dim strResult As String = ""
        Try
            If script Then 'Executes a SQL script
                strSqlScriptOutput = ""
                Dim SqlCmd As New Process
                Dim strOutput As String
                With SqlCmd.StartInfo
                    Dim sqlConnString As New SqlConnection
                    sqlConnString.ConnectionString = m_ReportDBConnectionString
                    ' SQLCMD is given without a folder, so it is found through the system search
                    ' path.
                    .FileName = "SQLCMD.EXE"
                    ' Server and database come from the connection string with double quotes
                    ' removed, so they cannot break the quoted arguments. -E uses Windows
                    ' authentication, and -i names the script file.
                    .Arguments = "-S""" & sqlConnString.DataSource.Replace("""", "") & """ -d""" & sqlConnString.Database.Replace("""", "") & """ -E -i""" & strSqlQuery & """"
                    .UseShellExecute = False
                    .CreateNoWindow = True
                    .RedirectStandardInput = False
                    .RedirectStandardOutput = True
                End With
                SqlCmd.Start()
                ' Output is read to the end before WaitForExit, so a full redirected buffer cannot
                ' block SQLCMD. In this mode the function returns an empty string and the output
                ' goes back through strSqlScriptOutput.
                strOutput = SqlCmd.StandardOutput.ReadToEnd
                strSqlScriptOutput = strOutput
                SqlCmd.WaitForExit()
                SqlCmd.Close()
            Else
                Using sqlConnection As New SqlConnection
                sqlConnection.ConnectionString = m_ReportDBConnectionString
                Dim sqlCmd As New SqlCommand
                sqlConnection.Open()
                sqlCmd.Connection = sqlConnection

                ' Example: "sp_change_users_login;@Action,varchar,10,Auto_Fix;..." gives
                ' CommandText "sp_change_users_login" and an input parameter @Action of type
                ' VarChar, size 10, value "Auto_Fix". Any type other than "varchar" becomes
                ' NVarChar, and parameter values cannot contain ';' or ','.
                If sp And strSqlQuery.Contains(";") Then
                    sqlCmd.CommandText = strSqlQuery.Split(";")(0)
                    For i As Integer = 1 To strSqlQuery.Split(";").Length - 1
                        With strSqlQuery.Split(";")(i)
                            Dim param1 As New SqlParameter
                            param1.ParameterName = .Split(",")(0)
                            If .Split(",")(1) = "varchar" Then
                                param1.SqlDbType = SqlDbType.VarChar
                            Else
                                param1.SqlDbType = SqlDbType.NVarChar
                            End If
                            ' The size text is converted to an integer implicitly.
                            param1.Size = .Split(",")(2)
                            param1.Direction = ParameterDirection.Input
                            param1.Value = .Split(",")(3)
                            sqlCmd.Parameters.Add(param1)
                        End With
                    Next
                Else
                    sqlCmd.CommandText = strSqlQuery
                End If

                ' CommandTimeout is in seconds, so 90000 allows about 25 hours for long reindex or
                ' delete jobs.
                sqlCmd.CommandTimeout = 90000

                If sp Then
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    ' ExecuteScalar returns the first column of the first row, or Nothing when
                    ' there are no rows. A Nothing result compares equal to "" in the completion
                    ' check, so it counts as success.
                    strResult = sqlCmd.ExecuteScalar()
                Else
                    sqlCmd.ExecuteNonQuery()
                End If
                sqlConnection.Close()
                sqlConnection.Dispose()
                End Using
            End If
        Catch ex As Exception
            strResult = ex.Message
        End Try
        Return strResult
    End Function

    Private Sub bgwSql_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwSql.DoWork
        ' The tag chooses the mode: the two stored-procedure jobs, the four listed script jobs,
        ' and every other tag as a plain command. A tag must match one of these strings exactly to
        ' leave the plain path.
        If e.Argument = "entityupdate" Or e.Argument = "appuserpermission" Then
            strSqlResult = ExecuteSql(True, False)
        ElseIf e.Argument = "hotfix" Or e.Argument = "addisur" Or e.Argument = "entitydelete" Or e.Argument = "deleteduplicateevents" Then
            strSqlResult = ExecuteSql(False, True)
        Else
            strSqlResult = ExecuteSql()
        End If
    End Sub

    Private Sub bgwSql_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwSql.ProgressChanged
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. Script output takes priority and is shown in the result view.
    ''' Otherwise a result that is neither empty nor numeric is treated as an error message; a
    ''' numeric scalar, such as a procedure's count, counts as success.
    ''' </summary>
    Private Sub bgwSql_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwSql.RunWorkerCompleted
        If Not strSqlScriptOutput = "" Then
            frmResultView.txtResult.Text = strSqlScriptOutput
            frmResultView.ShowDialog()
            strSqlScriptOutput = ""
        ElseIf Not (strSqlResult = "" Or IsNumeric(strSqlResult)) Then
            MessageBox.Show(strSqlResult, "Error during operation", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Both button groups are re-enabled whichever group started the job.
        EnblFixBtns(True) 'Enable the btns
        EnblMaintBtns(True) 'Enable the btns

    End Sub

#End Region

End Class
