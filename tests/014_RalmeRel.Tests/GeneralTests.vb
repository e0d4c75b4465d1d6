Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports RalmeRel

''' <summary>The agent's file, configuration and help jobs of frmBase (no database).</summary>
Public Class GeneralTests

    ''' <summary>
    ''' The agent's current log file. Rotated copies are named with a numeric suffix such as ".1" or
    ''' ".2", and the tests below write both kinds.
    ''' </summary>
    Private Const LogName As String = "StruxureWareReportingAgentLog.txt"
    ''' <summary>
    ''' The configuration file is copied from the test output folder into each agent folder, so that
    ''' ReadConfig and the settings jobs have a real file to read and rewrite.
    ''' </summary>
    Private Const ConfigName As String = "SE.WebReports.StruxureWareReportingAgent.exe.config"

    ''' <summary>
    ''' Builds one log line in the agent's layout: the level padded to five characters, a fixed
    ''' date, the time with ",000" appended, then "[1] Agent - " and the message. For example,
    ''' L("WARN", "09:00:00", "x") gives "WARN  2024-05-01 09:00:00,000 [1] Agent - x", with two
    ''' spaces after WARN, while "ERROR" is already five characters and gets only the one separating
    ''' space.
    ''' </summary>
    Private Shared Function L(level As String, time As String, msg As String) As String
        Return level.PadRight(5) & " 2024-05-01 " & time & ",000 [1] Agent - " & msg
    End Function

    ''' <summary>An agent folder holding the shipped configuration.</summary>
    Private Shared Function AgentFolder() As String
        ' A fresh temporary folder for each call keeps log files written by one test out of the
        ' next. File.Copy throws if the configuration is missing from the build output.
        Dim dir As String = Ui.NewFolder()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigName), Path.Combine(dir, ConfigName))
        Return dir
    End Function

    <Fact>
    Public Sub LogsAnalyzeReadsTheLogAndItsRotatedFileAndReportsKnownErrors()
        Ui.Run(Sub()
                   Dim dir As String = AgentFolder()
                   ' The rotated file holds one warning and the current file holds a second, so
                   ' the warnings grid counts 2 only if the analysis reads both files.
                   File.WriteAllLines(Path.Combine(dir, LogName & ".1"), {L("WARN", "09:00:00", "Old warning")})
                   File.WriteAllLines(Path.Combine(dir, LogName), {
                       L("INFO", "10:00:00", "#   BEGIN STATISTICS    #"),
                       L("INFO", "10:00:00", "Statistics for Historical Read"),
                       L("INFO", "10:00:00", "Read ASObjects = 12"),
                       L("INFO", "10:00:00", "Read Events = 5"),
                       L("INFO", "10:00:01", "#   END STATISTICS    #"),
                       L("INFO", "10:01:00", "# BEGIN Historical READ #"),
                       L("INFO", "10:01:00", "The log /Server 1/Trend Log 1 has IncludeInReports = true"),
                       L("INFO", "10:01:00", "Trend LoggArray.LastRecordInSource = 40"),
                       L("INFO", "10:01:02", "# END Historical  READ #"),
                       L("WARN", "10:02:00", "Slow read"),
                       L("ERROR", "10:03:00", "Cannot insert duplicate key in object 'dbo.tbLoggedEntities'")})
                   ' StartBase points the shared agent folder at dir and sets a connection string
                   ' that reaches no server, so only the file-based jobs can succeed.
                   Dim base As frmBase = Ui.StartBase(dir)
                   Ui.Click(base.btnLogAnalyze)
                   Dim f As frmLogEvt = Ui.Forms.frmLogEvt
                   ' The test waits up to 20 seconds until the form is visible and btnClose is
                   ' enabled, which it takes as the sign that the analysis has finished.
                   Assert.True(Ui.Pump(Function() f.Visible AndAlso f.btnClose.Enabled))
                   ' An extra half second of message pumping lets the last grid updates land
                   ' before the rows are counted.
                   Ui.Pump(500)
                   ' The log has one BEGIN/END STATISTICS block, so one result row is expected;
                   ' the blank new-row placeholder is excluded. Cell 2 of that row carries the 12
                   ' from "Read ASObjects = 12".
                   Assert.Equal(1, f.dgvResult.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                   Assert.Equal("12", CStr(f.dgvResult.Rows(0).Cells(2).Value))
                   ' The trend log path is taken from the "The log ... has IncludeInReports =
                   ' true" line inside the Historical READ block.
                   Assert.Contains(f.dgvLogPaths.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(0).Value) = "/Server 1/Trend Log 1")
                   Assert.Equal(2, f.dgvWarns.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                   Assert.Equal(1, f.dgvErrors.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                   ' The duplicate-key error line must raise a message box, which Respond records
                   ' in Ui.Messages.
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("defect #26668"))
               End Sub)
    End Sub

    <Fact>
    Public Sub LogsLiveFollowsTheGrowingLog()
        Ui.Run(Sub()
                   Dim dir As String = AgentFolder()
                   Dim log As String = Path.Combine(dir, LogName)
                   ' The line ends in CRLF so the live view sees a complete first line before
                   ' following the file.
                   File.WriteAllText(log, L("INFO", "10:00:00", "first line") & vbCrLf)
                   Dim base As frmBase = Ui.StartBase(dir)
                   Ui.Click(base.btnLogLive)
                   Dim f As frmLive = Ui.Forms.frmLive
                   Assert.True(Ui.Pump(Function() f.txtOutput.Text.Contains("first line")))
                   ' The line is appended while the live form is open, so it appears only if the
                   ' reader keeps following the file as it grows.
                   File.AppendAllText(log, L("WARN", "10:00:05", "second line") & vbCrLf)
                   Assert.True(Ui.Pump(Function() f.txtOutput.Text.Contains("second line")))
                   f.Close()
                   ' Closing the live form must set the shared m_bolStopThread flag.
                   Assert.True(m_bolStopThread)
               End Sub)
    End Sub

    <Fact>
    Public Sub LogsCopyCopiesTheLogFilesToTheChosenFolder()
        Ui.Run(Sub()
                   Dim dir As String = AgentFolder()
                   File.WriteAllText(Path.Combine(dir, LogName), "now")
                   File.WriteAllText(Path.Combine(dir, LogName & ".2"), "older")
                   Dim target As String = Ui.NewFolder()
                   Dim base As frmBase = Ui.StartBase(dir)
                   ' The folder browser starts at target; the Handler below only confirms it with
                   ' OK.
                   base.dlgFolderBrowser.SelectedPath = target
                   ' Searches the top-level controls and their direct children for a button whose
                   ' text, with the mnemonic "&" removed, is "OK". If none is found it returns
                   ' False, and Respond then closes the form.
                   Ui.Handler = Function(f)
                                    Dim ok As Button = f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control).Concat({c})).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK")
                                    If ok Is Nothing Then Return False
                                    ok.PerformClick()
                                    Return True
                                End Function
                   ' The click returns only after its modal dialog has been answered, so the files
                   ' can be checked straight away.
                   Ui.Click(base.btnLogCopy)
                   Assert.Equal("now", File.ReadAllText(Path.Combine(target, LogName)))
                   Assert.Equal("older", File.ReadAllText(Path.Combine(target, LogName & ".2")))
                   Assert.False(File.Exists(Path.Combine(target, ConfigName)))
               End Sub)
    End Sub

    <Fact>
    Public Sub SettingsApplyTestsTheEsAddressAndSavesTheConfiguration()
        Ui.Run(Sub()
                   Dim dir As String = AgentFolder()
                   Dim base As frmBase = Ui.StartBase(dir)
                   ' Loads the copied configuration into the shared fields before Apply rewrites
                   ' it.
                   Call New ClassFunc().ReadConfig()
                   ' Random.Next excludes its upper bound, so the port is between 20000 and 29999,
                   ' which lowers the chance of clashing with a previous run.
                   Dim port As Integer = New Random().Next(20000, 30000)
                   Dim es As New HttpListener
                   ' A local listener on the "/csp/" prefix stands in for the ES, so the Apply
                   ' button's address probe has something that answers.
                   es.Prefixes.Add("http://127.0.0.1:" & port & "/csp/")
                   es.Start()
                   Dim asked As String = Nothing
                   ' Accepts exactly one request, records its path and closes the response, so the
                   ' probe gets an answer without any body.
                   es.BeginGetContext(Sub(ar)
                                          Dim ctx = es.EndGetContext(ar)
                                          asked = ctx.Request.Url.AbsolutePath
                                          ctx.Response.Close()
                                      End Sub, Nothing)
                   base.txtSetESIP.Text = "127.0.0.1"
                   base.txtSetESPort.Text = port.ToString
                   base.cbxPort.SelectedIndex = 0
                   base.cbxLogLevel.SelectedItem = "DEBUG"
                   Ui.Click(base.btnApply)
                   es.Stop()
                   ' The probe is expected to request "/csp", the path of the address that gets
                   ' saved.
                   Assert.Equal("/csp", asked)
                   Assert.Empty(Ui.Messages)
                   Assert.Equal("Settings saved - restart the agent", base.lblStatus.Text)
                   ' The fields are cleared so that the next ReadConfig proves the values came
                   ' from the saved file, not from memory.
                   m_ESServerURI = "" : m_logLevel = ""
                   Assert.True(New ClassFunc().ReadConfig())
                   Assert.Equal("http://127.0.0.1:" & port & "/csp", m_ESServerURI)
                   Assert.Equal("DEBUG", m_logLevel)

                   ' A host name is refused and nothing is saved; an ES that does not answer only warns.
                   base.txtSetESIP.Text = "es.example"
                   ' A host name instead of an IP address is refused with a message.
                   Ui.Click(base.btnApply)
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("valid IP address"))
                   base.txtSetESIP.Text = "127.0.0.1"
                   ' Nothing listens on loopback port 1, so the probe fails. The saved address
                   ' shows that Apply still writes the configuration after only warning.
                   base.txtSetESPort.Text = "1"
                   base.cbxPort.SelectedIndex = 1
                   Ui.Click(base.btnApply)
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Could not connect to the ES"))
                   Assert.True(New ClassFunc().ReadConfig())
                   Assert.Equal("https://127.0.0.1:1/csp", m_ESServerURI)
               End Sub)
    End Sub

    <Fact>
    Public Sub AdvancedConfigSavesTheTenIntervals()
        Ui.Run(Sub()
                   Dim dir As String = AgentFolder()
                   ' Only the folder setup of StartBase is needed; the form is not used.
                   Ui.StartBase(dir)
                   Call New ClassFunc().ReadConfig()
                   Dim f As frmAgentConfig = Ui.Forms.frmAgentConfig
                   f.Show()
                   Ui.Click(f.btnDefaults)
                   f.nudASReadCount.Value = 250
                   Ui.Click(f.btnOk)
                   ' Clearing both fields proves that the reload reads them back from the file.
                   m_ASReadCount = "" : m_ESReadInterval = ""
                   Assert.True(New ClassFunc().ReadConfig())
                   Assert.Equal("250", m_ASReadCount)
                   Assert.Equal("300000", m_ESReadInterval)
                   Assert.Equal("50000", m_maxTotalRecordsHistorical)
               End Sub)
    End Sub

    <Fact>
    Public Sub GetDebugInformationZipsTheTickedItems()
        Ui.Run(Sub()
                   Dim dir As String = AgentFolder()
                   File.WriteAllText(Path.Combine(dir, LogName), "log text")
                   Dim base As frmBase = Ui.StartBase(dir)
                   Dim sel As frmSelectDebug = Ui.Forms.frmSelectDebug
                   sel.Show()
                   ' Three items are ticked and trend data is not, so the archive must contain
                   ' exactly the first three kinds of entry.
                   sel.chkAgentLog.Checked = True
                   sel.chkConfigurationFiles.Checked = True
                   sel.chkSystemInformation.Checked = True
                   sel.chkTrendData.Checked = False
                   Ui.Click(sel.btnCollect)
                   ' The save dialog blocks: its code behind runs with the file the test chose.
                   Dim zip As String = Path.Combine(Ui.NewFolder(), "debug.zip")
                   ' The worker takes its target from the save dialog's FileName, so setting it
                   ' here replaces the user's choice.
                   base.dlgSaveDebug.FileName = zip
                   ' The worker is started directly with the main form as its argument, skipping
                   ' the blocking dialog.
                   base.bgwGetDebug.RunWorkerAsync(base)
                   ' The zip can be opened only after the background work has finished.
                   Assert.True(Ui.Pump(Function() Not base.bgwGetDebug.IsBusy))
                   Using archive As ZipArchive = ZipFile.OpenRead(zip)
                       Dim names = archive.Entries.Select(Function(x) x.FullName).ToList()
                       ' The log and configuration files sit under their own folder prefixes
                       ' inside the archive, while the system information sits at its root.
                       Assert.Contains("AgentLog/" & LogName, names)
                       Assert.Contains("Configuration/" & ConfigName, names)
                       Assert.Contains("SystemInformation.txt", names)
                       Assert.DoesNotContain("TrendData.csv", names)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpAndAboutOpen()
        Ui.Run(Sub()
                   Dim base As frmBase = Ui.StartBase(AgentFolder())
                   Dim shown As New List(Of String)
                   ' Records the name of every modal form and closes it, so About can be shown
                   ' without blocking the test.
                   Ui.Handler = Function(f)
                                    shown.Add(f.Name)
                                    f.Close()
                                    Return True
                                End Function
                   base.AboutToolStripMenuItem.PerformClick()
                   Assert.Contains("frmAbout", shown)
                   base.HelpToolStripMenuItem.PerformClick()
                   ' Help is expected to open as an ordinary, non-modal window that stays visible.
                   Assert.True(Ui.Forms.frmHelp.Visible)
                   Assert.Contains("Maintenance", Ui.Forms.frmHelp.txtResult.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseWindowsShowTheConnectionErrorWhenNoServerAnswers()
        Ui.Run(Sub()
                   Dim base As frmBase = Ui.StartBase(AgentFolder())
                   ' Every button in this list reads from the database. The default StartBase
                   ' connection targets port 1 with a 2-second timeout, so every attempt fails.
                   For Each b As Button In {base.btnLogSqlEvtLog, base.btnLogSqlEvt, base.btnLogSqlServ, base.btnLogSqlRep, base.btnLogSqlEntity,
                                            base.btnLogSqlLogVal, base.btnLogSqlMeters, base.btnLogSqlRefLogVal, base.btnLogSqlTop10Alr,
                                            base.btnLogSqlEventSequence, base.btnLogSqlLastLogged, base.btnLogSqlFirstLogged}
                       ' The counts are taken before each click so that every button must add its
                       ' own message box and its own window.
                       Dim before As Integer = Ui.Messages.Count
                       Dim formsBefore As Integer = Application.OpenForms.Count
                       Ui.Click(b)
                       Assert.True(Ui.Pump(Function() Ui.Messages.Count > before), b.Text)
                       ' A result window still opens after the connection error.
                       Assert.True(Application.OpenForms.Count > formsBefore, b.Text)
                   Next
                   Ui.Click(base.btnLogSqlServerInformation)
                   ' The server information window shows a fixed error text instead of a message
                   ' box.
                   Assert.Equal("Error reading from SQL server", Ui.Forms.frmSqlServerInformation.txtInfo.Text)
               End Sub)
    End Sub

End Class
