Imports System.IO
Imports RalmeRel

''' <summary>The database jobs of frmBase and the forms it opens, against the SQL Server stand-in.</summary>
Public Class DatabaseTests
    Implements IClassFixture(Of StandIn)

    ''' <summary>
    ''' One database is shared across the class, so most tests clear and reseed the tables they use
    ''' before acting.
    ''' </summary>
    Private ReadOnly db As StandIn

    Public Sub New(fixture As StandIn)
        db = fixture
    End Sub

    Private Function Base() As frmBase
        Return Ui.StartBase(Ui.NewFolder(), db.ConnectionString)
    End Function

    Private Function Count(sql As String) As Long
        ' Convert.ToInt64 also serves single-value queries that are not counts, such as BaseValue
        ' or LastReadValue. It throws on DBNull, which is why the NULL LastReadValue further down
        ' is checked with IsDBNull instead.
        Return Convert.ToInt64(db.Sql(sql))
    End Function

    Private Shared Function Rows(g As DataGridView) As Integer
        ' Leaves out the grid's placeholder row for new entries, so the result is the number of
        ' data rows.
        Return g.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
    End Function

    ''' <summary>Clicks a button of frmBase whose job runs in bgwSql and waits for it.</summary>
    Private Shared Sub RunFix(b As Button)
        Ui.Click(b)
        ' A job counts as finished only once its button is enabled again and bgwSql is no longer
        ' busy. The assertion fails if Ui.Pump returns False for that condition.
        Assert.True(Ui.Pump(Function() b.Enabled AndAlso Not Ui.Forms.frmBase.bgwSql.IsBusy))
        Ui.Pump(200)
    End Sub

    Private Sub SeedTrendLogs()
        ' Log 1 (GUID g1) is a kWh meter with a NULL BaseValue and LastReadValue 7. Log 2 (g2) is
        ' in m3 with BaseValue 1 and LastReadValue 9. Log 1 has four values: SeqNo 1 and 4 on its
        ' first day (10, then 16), SeqNo 2 on the next day with a NULL FloatVALUE but odometer 25,
        ' and SeqNo 3 two months later at 40. Log 2 has a single value of 5. Meter m1 points at
        ' g1, and the DELETEs first empty every table seeded here.
        db.Sql("DELETE FROM tbLoggedEntities; DELETE FROM tbLogTimeValues; DELETE FROM tbEntityData; DELETE FROM tbTrendLogRelation; DELETE FROM tbMeter; DELETE FROM tbServerObjects; DELETE FROM tbLogPointEntities; DELETE FROM tbEntityRelation; DELETE FROM tbMeterReplacement
            INSERT INTO tbLoggedEntities (ID, GUID, Path, LogPoint, Descr, Type, BaseValue, LastReadValue, MaxRead, IsMeter, Unit) VALUES (1, 'g1', '/S/Log 1', '/S/P1', 'one', 'trend.ETLog', NULL, 7, 100, 1, 'kWh'), (2, 'g2', '/S/Log 2', '/S/P2', 'two', 'trend.ETLog', 1, 9, 100, 0, 'm3')
            INSERT INTO tbTrendLogRelation (EntityID, GUID, ParentGUID, Path, Name, Description, Type) VALUES (1, 'g1', 'site', '/S/Log 1', 'Log 1', 'one', 'trend.ETLog'), (2, 'g2', 'site', '/S/Log 2', 'Log 2', 'two', 'trend.ETLog')
            INSERT INTO tbLogTimeValues (DateTimeStamp, SeqNo, FloatVALUE, ParentID, OdometerValue) VALUES ('2024-05-01 10:00:00', 1, 10, 1, 10), ('2024-05-01 18:00:00', 4, 16, 1, 16), ('2024-05-02 10:00:00', 2, NULL, 1, 25), ('2024-07-01 10:00:00', 3, 40, 1, 40), ('2024-05-01 10:00:00', 1, 5, 2, 5)
            INSERT INTO tbEntityData (EntityID, RecordDate, Value) VALUES (1, '2024-05-01', 1), (2, '2024-05-01', 2)
            INSERT INTO tbMeter (ID, GUID, LoggedEntityGUID, MPAN, MeterSerialNumber, UtilityType, Name, Path) VALUES (1, 'm1', 'g1', 'MP1', 'SN1', 'Electricity', 'Meter 1', '/S/Meter 1')
            INSERT INTO tbServerObjects (GUID, TYPE) VALUES ('g1', 'trend.ETLog'), ('m1', 'energy.meter.electric')
            INSERT INTO tbLogPointEntities (GUID) VALUES ('g1')")
    End Sub

#Region "Tables and queries"

    <Fact>
    Public Sub TableWindowsShowTheRowsOfTheirTables()
        SeedTrendLogs()
        db.Sql("DELETE FROM tbEventLogs; DELETE FROM tbEvents; DELETE FROM tbServerEntities; DELETE FROM tbReportGroups; DELETE FROM tbRefLogTimeValues
            INSERT INTO tbEventLogs VALUES (1, '2024-05-01 10:00:00', '2024-05-01 10:00:05', 'Event', NULL, 'OK', 'ES', 300, 10, 5, 100), (2, '2024-05-01 11:00:00', '2024-05-01 11:00:05', 'Alarm', 'd', 'OK', 'ES', 300, 20, 5, 200)
            INSERT INTO tbEvents (DateTimeStamp, TYPE, SeqNo, OriginatedDevice, OriginalSeqNo, SystemEventId, UserName, Guid) VALUES ('2024-05-01 10:00:00', 'Alarm', 1, '/S/Dev', 11, 'e1', 'admin', 'A'), ('2024-05-01 10:05:00', 'Alarm', 2, '/S/Dev', 12, 'e2', 'admin', 'B')
            INSERT INTO tbServerEntities VALUES ('s1', 'server.es', 'ES 1', '2024-05-01 10:00:00', '/ES 1', 80, 443, 4444, '127.0.0.1', 0, 'Linux')
            INSERT INTO tbReportGroups VALUES (1, '/Energy', 'http://r/1', 0, 0, 1), (2, '/Alarms', 'http://r/2', 1, 1, 1)
            INSERT INTO tbRefLogTimeValues VALUES (1, 1, '2024-05-01 10:00:00')")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   ' Each entry pairs a button with a function that finds the grid the button
                   ' fills, plus the expected number of data rows. The function runs only at check
                   ' time, after the click. The counts follow the seeded tables; for example, 5 is
                   ' every row of tbLogTimeValues.
                   Dim views = New List(Of Tuple(Of Button, Func(Of DataGridView), Integer)) From {
                       Tuple.Create(b.btnLogSqlEvtLog, CType(Function() Ui.Forms.frmSqlEvtLog.dgvEvtLog, Func(Of DataGridView)), 2),
                       Tuple.Create(b.btnLogSqlEvt, CType(Function() Ui.Forms.frmSqlEvt.dgvEvt, Func(Of DataGridView)), 2),
                       Tuple.Create(b.btnLogSqlServ, CType(Function() Ui.Forms.frmSqlServers.dgvEvt, Func(Of DataGridView)), 1),
                       Tuple.Create(b.btnLogSqlRep, CType(Function() Ui.Forms.frmSqlReports.dgvEvt, Func(Of DataGridView)), 2),
                       Tuple.Create(b.btnLogSqlEntity, CType(Function() Ui.Forms.frmSqlEntity.dgvEvt, Func(Of DataGridView)), 2),
                       Tuple.Create(b.btnLogSqlLogVal, CType(Function() Ui.Forms.frmSqlLogValues.dgvEvt, Func(Of DataGridView)), 5),
                       Tuple.Create(b.btnLogSqlMeters, CType(Function() Ui.Forms.frmSqlMeters.dgvEvt, Func(Of DataGridView)), 1),
                       Tuple.Create(b.btnLogSqlRefLogVal, CType(Function() Ui.Forms.frmSqlRefLogValues.dgvEvt, Func(Of DataGridView)), 1)}
                   For Each v In views
                       Ui.Click(v.Item1)
                       ' The failure message carries the button text, the row count actually seen
                       ' and Ui.Messages, so a failure shows which window fell short.
                       Assert.True(Ui.Pump(Function() Rows(v.Item2()()) = v.Item3), v.Item1.Text & ": " & Rows(v.Item2()()) & " " & String.Join("|", Ui.Messages))
                   Next
                   ' Row 0 holds the later event log (value 200) and row 1 the earlier one, whose
                   ' NULL column comes back as the text "NULL". The window therefore lists the
                   ' later entry first.
                   Assert.Equal("200", CStr(Ui.Forms.frmSqlEvtLog.dgvEvtLog.Rows(0).Cells(10).Value))
                   Assert.Equal("NULL", CStr(Ui.Forms.frmSqlEvtLog.dgvEvtLog.Rows(1).Cells(4).Value))
                   Assert.EndsWith("Db Version 2.0.0.0", Ui.Forms.frmSqlEvtLog.Text)
                   Assert.Equal("/S/Log 1", CStr(Ui.Forms.frmSqlLogValues.dgvEvt.Rows(0).Cells(5).Value))
                   ' Reports: the bit columns come as Booleans, which the check boxes show ticked.
                   Assert.Equal(New Object() {True, True, True, False, False, True}, Ui.Forms.frmSqlReports.dgvEvt.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell).Skip(3).Select(Function(c) c.Value)).ToArray())
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub MeterManagementInsertsThenUpdatesTheReplacement()
        SeedTrendLogs()
        Ui.Run(Sub()
                   Ui.Click(Base().btnLogSqlEntity)
                   Dim f As frmSqlEntity = Ui.Forms.frmSqlEntity
                   Assert.True(Ui.Pump(Function() Rows(f.dgvEvt) = 2))
                   Dim endValue As String = "100"
                   Dim units As New List(Of String)
                   ' Answers each frmSqlMeterManagement that opens and returns False for any other
                   ' form. It records the unit label and fills in start 5 and max 99999 before the
                   ' two OK clicks. endValue is read through the closure, so the second pass
                   ' enters 250.
                   Ui.Handler = Function(m)
                                    Dim mm = TryCast(m, frmSqlMeterManagement)
                                    If mm Is Nothing Then Return False
                                    units.Add(mm.lblUnit.Text)
                                    mm.txtValueEnd.Text = endValue
                                    mm.txtValueStart.Text = "5"
                                    mm.txtValueMax.Text = "99999"
                                    ' an empty value is refused and the form stays for the next try
                                    mm.txtValueEnd.Text = ""
                                    mm.btnOk.PerformClick()
                                    mm.txtValueEnd.Text = endValue
                                    mm.btnOk.PerformClick()
                                    Return True
                                End Function
                   For Each value As String In {"100", "250"}
                       endValue = value
                       f.dgvEvt.ClearSelection()
                       ' Row 0 is log 1, so both passes work on the kWh meter.
                       f.dgvEvt.Rows(0).Selected = True
                       Ui.Click(f.btnMeterManagement)
                   Next
                   Assert.Equal({"kWh", "kWh"}, units)
                   Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Failed to update meter data"))
                   ' After the passes with 100 and then 250 there is still one replacement row,
                   ' holding 250 and 99999. The second pass therefore updated the row the first
                   ' pass inserted.
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbMeterReplacement WHERE EntityID = 1"))
                   Assert.Equal(250L, Count("SELECT OldMeterEndValue FROM tbMeterReplacement WHERE EntityID = 1"))
                   Assert.Equal(99999L, Count("SELECT MaxValue FROM tbMeterReplacement WHERE EntityID = 1"))
               End Sub)
    End Sub

    <Fact>
    Public Sub QueryWindowsAnswerFromTheDatabase()
        SeedTrendLogs()
        db.Sql("DELETE FROM tbEvents; DELETE FROM tbAlarmsEvents
            INSERT INTO tbEvents (DateTimeStamp, TYPE, SeqNo, OriginatedDevice, OriginalSeqNo, Guid) VALUES ('2024-05-01 10:00:00', 'Alarm', 1, '/S/Pump', 1, 'A'), ('2024-05-01 11:00:00', 'Alarm', 2, '/S/Pump', 2, 'B'), ('2024-05-02 10:00:00', 'Alarm', 5, '/S/Fan', 5, 'C')
            INSERT INTO tbAlarmsEvents VALUES (1, '2024-05-01 10:00:00', 0, 1, '/S/Pump/Alarm', 'Pump fault', 2), (2, '2024-05-01 11:00:00', 1, 1, '/S/Pump/Alarm 2', 'Pump fault', 2), (5, '2024-05-02 10:00:00', 0, 1, '/S/Fan/Alarm', 'Fan fault', 3)")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   Ui.Click(b.btnLogSqlServerInformation)
                   Assert.Contains("EVBETIX database version: 2.0.0.0", Ui.Forms.frmSqlServerInformation.txtInfo.Text)
                   Assert.Contains("SQL Server instance: ", Ui.Forms.frmSqlServerInformation.txtInfo.Text)

                   Dim top As frmSqlAlrTop = Ui.Forms.frmSqlAlrTop
                   Ui.Click(b.btnLogSqlTop10Alr)
                   Assert.True(Ui.Pump(Function() top.btnRefresh.Enabled))
                   top.dtpFrom.Value = New Date(2024, 4, 1)
                   top.dtpTo.Value = New Date(2024, 5, 2)
                   Ui.Click(top.btnRefresh)
                   ' Three alarms in range give two rows, because the two Pump alarms merge into
                   ' one.
                   Assert.True(Ui.Pump(Function() Rows(top.dgvEvt) = 2 AndAlso top.btnRefresh.Enabled))
                   ' the whole end day counts, and one device's alarm text is one row whatever point raised it
                   Assert.Equal({"2|/S/Pump|Pump fault|2", "1|/S/Fan|Fan fault|3"},
                                top.dgvEvt.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))))

                   Ui.Click(b.btnLogSqlEventAlarmLast)
                   Dim info As frmSqlEvtAlrInfo = Ui.Forms.frmSqlEvtAlrInfo
                   ' Three events and three alarms were seeded, so both counts read 3 once the
                   ' window has loaded.
                   Assert.True(Ui.Pump(Function() info.txtEvtCount.Text = "3"))
                   Assert.Equal("3", info.txtAlrCount.Text)
                   Assert.Contains("2024", info.txtEvtLast.Text)

                   Ui.Click(b.btnLogSqlEventSequence)
                   Dim gaps As frmSqlSeqNoGaps = Ui.Forms.frmSqlSeqNoGaps
                   Assert.True(Ui.Pump(Function() Rows(gaps.dgvEvt) = 1))
                   ' The events carry SeqNo 1, 2 and 5, which leaves one gap. The row's second and
                   ' third cells hold 5 and 2, the numbers on either side of that gap.
                   Assert.Equal({"5", "2"}, gaps.dgvEvt.Rows(0).Cells.Cast(Of DataGridViewCell).Skip(1).Take(2).Select(Function(c) CStr(c.Value)).ToArray())
                   Assert.Equal(108, gaps.dgvEvt.Columns(1).Width)

                   Ui.Click(b.btnLogSqlFirstLogged)
                   Ui.Click(b.btnLogSqlLastLogged)
                   Dim first As frmSqlFirstLoggedValue = Ui.Forms.frmSqlFirstLoggedValue
                   Dim last As frmSqlLastLoggedValue = Ui.Forms.frmSqlLastLoggedValue
                   ' Each window lists one row per log, so two rows each. The stamp helper finds
                   ' log 1's row by Path and reads its DateTimeStamp.
                   Assert.True(Ui.Pump(Function() Rows(first.dgvEvt) = 2 AndAlso Rows(last.dgvEvt) = 2))
                   Dim stamp = Function(g As DataGridView) CStr(g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Path").Value) = "/S/Log 1").Cells("DateTimeStamp").Value)
                   Assert.StartsWith("2024-05-01", stamp(first.dgvEvt))
                   ' Log 1's first value is on its first day, and its last value is the row two
                   ' months later.
                   Assert.StartsWith("2024-07-01", stamp(last.dgvEvt))
               End Sub)
    End Sub

#End Region

#Region "Fixes"

    <Fact>
    Public Sub FixesUpdateTheReportsDatabase()
        SeedTrendLogs()
        ' 'Energy' lacks the leading slash that '/Alarms' has, and after the jobs both names are
        ' expected to start with exactly one '/'.
        db.Sql("DELETE FROM tbReportGroups; INSERT INTO tbReportGroups VALUES (1, 'Energy', 'http://r/1', 0, 0, 1), (2, '/Alarms', 'http://r/2', 0, 0, 1)")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   RunFix(b.btnFixResyncRep)
                   RunFix(b.btnFixUpdateBase)
                   RunFix(b.btnFixUpdateValue)
                   RunFix(b.btnFixIndexOutOfRange)
                   RunFix(b.btnFixEntityUpdate)
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbReportGroups WHERE isWinEsLinked = 1"))
                   ' Log 1's NULL BaseValue is expected to become 0, and the NULL FloatVALUE of
                   ' SeqNo 2 is expected to take its odometer value, 25.
                   Assert.Equal(0L, Count("SELECT BaseValue FROM tbLoggedEntities WHERE ID = 1"))
                   Assert.Equal(25L, Count("SELECT FloatVALUE FROM tbLogTimeValues WHERE SeqNo = 2 AND ParentID = 1"))
                   Assert.Equal(2L, Count("SELECT COUNT(*) FROM tbReportGroups WHERE UserReportName LIKE '/%' AND UserReportName NOT LIKE '//%'"))
                   ' spEntityDataUpdate: one row a log and day, the day's rise of the values.
                   Assert.Equal(6L, Count("SELECT Value FROM tbEntityData WHERE EntityID = 1 AND RecordDate = '2024-05-01'"))
                   ' Log 1 has values on three days and log 2 on one, so there are 3 + 1 rows. The
                   ' 6 above is log 1's first day going from 10 to 16.
                   Assert.Equal(4L, Count("SELECT COUNT(*) FROM tbEntityData"))
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.StartsWith("Error during operation"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ScriptFixesRunThroughSqlcmdAndShowItsOutput()
        SeedTrendLogs()
        db.Sql("DELETE FROM tbEvents; DELETE FROM tbAlarmsEvents
            INSERT INTO tbEvents (DateTimeStamp, TYPE, SeqNo) VALUES ('2024-05-01 10:00:00', 'Alarm', 1)
            INSERT INTO tbAlarmsEvents VALUES (1, '2024-05-01 10:00:00', 0, 1, '/a', 'kept', 1), (2, '2024-05-01 10:00:00', 0, 1, '/b', 'orphan', 1), (3, '2024-05-01 10:00:00', 0, 1, '/c', 'orphan', 1)")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   Dim outputs As New List(Of String)
                   ' Collects the text of each frmResultView that opens, then closes it. Any other
                   ' form gets False.
                   Ui.Handler = Function(f)
                                    If TypeOf f IsNot frmResultView Then Return False
                                    outputs.Add(CType(f, frmResultView).txtResult.Text)
                                    f.Close()
                                    Return True
                                End Function
                   RunFix(b.btnFixEntityDelete)
                   RunFix(b.btnFixDeleteDuplicateEvents)
                   ' EntityDelete leaves only the tbEntityData row of EntityID 1.
                   ' DeleteDuplicateEvents removes the two alarm rows marked 'orphan' and keeps
                   ' the 'kept' one. The trimmed outputs report those row counts.
                   Assert.Equal({"(1 row affected)", "(2 rows affected)"}, outputs.Select(Function(o) o.Trim()).ToArray())
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbEntityData"))
                   Assert.Equal(1L, Count("SELECT EntityID FROM tbEntityData"))
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbAlarmsEvents"))

                   ' Apply SQL hotfix: the open dialog blocks, so its code behind runs with the file the test wrote.
                   Dim hotfix As String = Path.Combine(Ui.NewFolder(), "hotfix.sql")
                   ' The file holds two batches with LF line ends, each ended by a GO line: an
                   ' UPDATE and then a SELECT. The SELECT's output must hold 'fixed', which shows
                   ' that the batches ran in that order.
                   File.WriteAllText(hotfix, "UPDATE tbAlarmsEvents SET AlarmText = 'fixed'" & vbLf & "GO" & vbLf & "SELECT AlarmText FROM tbAlarmsEvents" & vbLf & "GO" & vbLf)
                   ' strSqlQuery is a private instance field, hence the NonPublic and Instance
                   ' binding flags.
                   GetType(frmBase).GetField("strSqlQuery", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(b, hotfix)
                   ' The argument "hotfix" selects the job that bgwSql runs.
                   b.bgwSql.RunWorkerAsync("hotfix")
                   ' The third output, after the two collected above, is the one from this script.
                   Assert.True(Ui.Pump(Function() outputs.Count = 3))
                   Assert.Contains("fixed", outputs(2))
               End Sub)
    End Sub

    <Fact>
    Public Sub PermissionFixesMendAppuserAndAddIusr()
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   ' Before the job, no user named appuser is tied to the appuser login;
                   ' afterwards exactly one is.
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM standin_users WHERE name = 'appuser' AND login = 'appuser'"))
                   RunFix(b.btnFixAppuserPermission)
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM standin_users WHERE name = 'appuser' AND login = 'appuser'"))
                   RunFix(b.btnFixAddIUSR)
                   ' The added login is expected as a member of three roles.
                   Assert.Equal(3L, Count("SELECT COUNT(*) FROM standin_rolemembers WHERE member = 'NT AUTHORITY\IUSR'"))
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.StartsWith("Error during operation"))
                   ' The login exists now: a second run ends in the server's error.
                   RunFix(b.btnFixAddIUSR)
                   Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Error during operation") AndAlso m.Contains("already exists"))
                   ' The web server's application pools can't be had: the fix reports its error.
                   RunFix(b.btnFixAppPool)
                   Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Error configuring application pools"))
               End Sub)
    End Sub

    <Fact>
    Public Sub EventsNotUpdatingSetsAndResetsTheEventGuid()
        ' SeqNo 2 and 4 share OriginalSeqNo 42 and the GUID SQLGUID, while SeqNo 1 has a different
        ' GUID and number. The log written below names AGENTGUID as the first event GUID and
        ' SQLGUID as the last.
        db.Sql("DELETE FROM tbEvents
            INSERT INTO tbEvents (DateTimeStamp, TYPE, SeqNo, OriginalSeqNo, Guid) VALUES ('2024-05-01 10:00:00', 'Alarm', 1, 41, 'OLD'), ('2024-05-01 11:00:00', 'Alarm', 2, 42, 'SQLGUID'), ('2024-05-01 11:00:00', 'Alarm', 4, 42, 'SQLGUID')")
        Ui.Run(Sub()
                   Dim dir As String = Ui.NewFolder()
                   File.WriteAllText(Path.Combine(dir, "StruxureWareReportingAgentLog.txt"),
                       "INFO  2024-05-01 12:00:00,000 [1] Agent - Events record mismatch - resetting index to 1" & vbLf &
                       "INFO  2024-05-01 12:00:00,000 [1] Agent - First event GUID {AGENTGUID} last event GUID {SQLGUID}" & vbLf)
                   ' Started on the folder that holds that log, rather than on an empty folder
                   ' from Base.
                   Dim b As frmBase = Ui.StartBase(dir, db.ConnectionString)
                   Ui.Click(b.btnFixEventsNotUpdating)
                   Dim f As frmSqlEvtUpdate = Ui.Forms.frmSqlEvtUpdate
                   Assert.True(f.Visible)
                   f.timCheck.Interval = 300
                   Ui.Click(f.btnReadSetGuid)
                   ' 42 is the OriginalSeqNo of the rows that carry SQLGUID, the last GUID named
                   ' in the log.
                   Assert.Equal("42", f.txtOriginalSeqNo.Text)
                   ' both rows of the sequence number take the agent's GUID and get their own back
                   Assert.Equal(2L, Count("SELECT COUNT(*) FROM tbEvents WHERE Guid = 'AGENTGUID' AND OriginalSeqNo = 42"))
                   ' A newer event with OriginalSeqNo 43 is added before the test waits for
                   ' btnResetGuid to become enabled.
                   db.Sql("INSERT INTO tbEvents (DateTimeStamp, TYPE, SeqNo, OriginalSeqNo, Guid) VALUES ('2024-05-01 12:30:00', 'Alarm', 3, 43, 'NEW')")
                   Assert.True(Ui.Pump(Function() f.btnResetGuid.Enabled))
                   Ui.Click(f.btnResetGuid)
                   ' The reset gives both rows with OriginalSeqNo 42 their SQLGUID back.
                   Assert.Equal(2L, Count("SELECT COUNT(*) FROM tbEvents WHERE Guid = 'SQLGUID' AND OriginalSeqNo = 42"))
                   f.Close()
                   ' Closing the form enables the button that opened it again.
                   Assert.True(b.btnFixEventsNotUpdating.Enabled)
               End Sub)
    End Sub

#End Region

#Region "Maintenance"

    <Fact>
    Public Sub ReindexShrinkAndDeleteFutureEventsRun()
        ' One event and the only alarm lie far in the future, so after the jobs only the present
        ' event is to remain.
        db.Sql("DELETE FROM tbEvents; DELETE FROM tbAlarmsEvents
            INSERT INTO tbEvents (DateTimeStamp, SeqNo) VALUES ('2024-05-01 10:00:00', 1), ('2999-01-01 10:00:00', 2)
            INSERT INTO tbAlarmsEvents (SeqNo, TriggeredTimestamp) VALUES (1, '2999-01-01 10:00:00')")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   RunFix(b.btnMaintDefrag)
                   RunFix(b.btnMaintShrink)
                   RunFix(b.btnMaintDelFutureEvents)
                   Assert.DoesNotContain(Ui.Messages, Function(m) m.StartsWith("Error during operation"))
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbEvents"))
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbAlarmsEvents"))
               End Sub)
    End Sub

    <Fact>
    Public Sub AFailingStatementEndsInTheErrorBox()
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   ' Renaming tbEntityData away makes the delete-future-events job fail, and the
                   ' error is expected to name that table. Finally renames the table back even
                   ' when the job or an assertion throws, so later tests still find it.
                   db.Sql("ALTER TABLE tbEntityData RENAME TO tbEntityDataAway")
                   Try
                       RunFix(b.btnMaintDelFutureEvents)
                   Finally
                       db.Sql("ALTER TABLE tbEntityDataAway RENAME TO tbEntityData")
                   End Try
                   Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Error during operation") AndAlso m.Contains("tbEntityData"))
                   ' The button is enabled again after the failure.
                   Assert.True(b.btnMaintDelFutureEvents.Enabled)
               End Sub)
    End Sub

    ''' <summary>Opens a maintenance form, ticks the rows whose cell matches, deletes and waits for the reload.</summary>
    Private Shared Sub DeleteTicked(b As Button, grid As Func(Of DataGridView), delete As Func(Of Button), column As Integer, value As String)
        Ui.Click(b)
        ' The grid and the delete button are looked up through the functions at each use, after
        ' the click has opened the form.
        Assert.True(Ui.Pump(Function() Rows(grid()) > 0 AndAlso delete().Enabled))
        For Each r As DataGridViewRow In grid().Rows
            ' Column 0 is the tick box, and a row is ticked by the value in the chosen column.
            If Not r.IsNewRow AndAlso CStr(r.Cells(column).Value) = value Then r.Cells(0).Value = True
        Next
        Ui.Click(delete())
        Assert.True(Ui.Pump(Function() delete().Enabled))
        Ui.Pump(300)
    End Sub

    <Fact>
    Public Sub DeleteReportAndServerReferences()
        db.Sql("DELETE FROM tbReportGroups; DELETE FROM tbReportParameters; DELETE FROM tbServerEntities; DELETE FROM tbServerObjects
            INSERT INTO tbReportGroups VALUES (1, '/Energy', 'l', 0, 0, 1), (2, '/Alarms', 'l', 0, 0, 1)
            INSERT INTO tbReportParameters VALUES (1, 'p', 'v'), (2, 'p', 'v')
            INSERT INTO tbServerEntities VALUES ('s1', 'server.es', 'ES 1', '2024-05-01 10:00:00', '/ES 1', 80, 443, 4444, '10.0.0.1', 0, 'W'), ('s2', 'server.as', 'AS 2', '2024-05-01 10:00:00', '/ES 1/AS 2', 80, 443, 4444, '10.0.0.2', 0, 'W')
            INSERT INTO tbServerObjects VALUES ('s1', 'server.es'), ('s2', 'server.as')")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   DeleteTicked(b.btnMaintDelReport, Function() Ui.Forms.frmMaintDelRep.dgv, Function() Ui.Forms.frmMaintDelRep.btnDelete, 2, "/Alarms")
                   ' Report group 2 is "/Alarms", so its group row and its parameter must both go.
                   ' That leaves group 1 and its one parameter, two rows in all.
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbReportGroups WHERE ID = 2") + Count("SELECT COUNT(*) FROM tbReportParameters WHERE ReportGroup = 2"))
                   Assert.Equal(2L, Count("SELECT COUNT(*) FROM tbReportGroups") + Count("SELECT COUNT(*) FROM tbReportParameters"))
                   Ui.Forms.frmMaintDelRep.Close()
                   Assert.True(b.btnMaintDelReport.Enabled)
                   ' s2 is removed from both tbServerEntities and tbServerObjects, and s1 remains
                   ' in each.
                   DeleteTicked(b.btnMaintDelServ, Function() Ui.Forms.frmMaintDelServ.dgvEvt, Function() Ui.Forms.frmMaintDelServ.btnDelete, 1, "s2")
                   Assert.Equal("s1", CStr(db.Sql("SELECT group_concat(Guid) FROM tbServerEntities")))
                   Assert.Equal("s1", CStr(db.Sql("SELECT group_concat(GUID) FROM tbServerObjects")))
               End Sub)
    End Sub

    <Fact>
    Public Sub AReportDeleteThatFailsHalfWayKeepsTheParameters()
        db.Sql("DELETE FROM tbReportGroups; DELETE FROM tbReportParameters
            INSERT INTO tbReportGroups VALUES (1, '/Energy', 'l', 0, 0, 1), (2, '/Alarms', 'l', 0, 0, 1)
            INSERT INTO tbReportParameters VALUES (1, 'p', 'v'), (2, 'p', 'v')")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   Dim f As frmMaintDelRep = Ui.Forms.frmMaintDelRep
                   Ui.Click(b.btnMaintDelReport)
                   Assert.True(Ui.Pump(Function() Rows(f.dgv) = 2 AndAlso f.btnDelete.Enabled))
                   For Each r As DataGridViewRow In f.dgv.Rows
                       If Not r.IsNewRow AndAlso CStr(r.Cells(2).Value) = "/Alarms" Then r.Cells(0).Value = True
                   Next
                   ' The table is renamed after the rows are ticked, so the delete fails on the
                   ' group table. The test expects both parameter rows still present, so group 2's
                   ' parameters must not stay deleted.
                   db.Sql("ALTER TABLE tbReportGroups RENAME TO tbReportGroupsAway")
                   Try
                       Ui.Click(f.btnDelete)
                       Assert.True(Ui.Pump(Function() Ui.Messages.Any(Function(m) m.StartsWith("Error deleting data")) AndAlso Not f.bgWorkDel.IsBusy))
                   Finally
                       db.Sql("ALTER TABLE tbReportGroupsAway RENAME TO tbReportGroups")
                   End Try
                   Assert.Equal(2L, Count("SELECT COUNT(*) FROM tbReportParameters"))
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteMeterAndExtendedTrendLogReferences()
        SeedTrendLogs()
        ' m1 relates to site1, which has no parent, and the meter delete is expected to remove
        ' both relation rows.
        db.Sql("INSERT INTO tbEntityRelation VALUES ('m1', 'site1', 'Meter'), ('site1', NULL, 'Site')")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   DeleteTicked(b.btnMaintDelMeter, Function() Ui.Forms.frmMaintDelMeters.dgvEvt, Function() Ui.Forms.frmMaintDelMeters.btnDelete, 2, "m1")
                   ' The meter, the relations and the server objects typed as meters all drop to
                   ' zero. g1's own server object is not counted here.
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbMeter") + Count("SELECT COUNT(*) FROM tbEntityRelation") + Count("SELECT COUNT(*) FROM tbServerObjects WHERE TYPE LIKE 'energy.meter.%'"))
                   Ui.Forms.frmMaintDelMeters.Close()
                   ' Select all, then the second log unticked.
                   Dim et As frmMaintDelETLog = Ui.Forms.frmMaintDelETLog
                   Ui.Click(b.btnMaintDelEtLog)
                   Assert.True(Ui.Pump(Function() Rows(et.dgv) = 2 AndAlso et.btnDelete.Enabled))
                   ' Ticking chkAll keeps both rows listed. The second row, log 2, is then
                   ' unticked so that only log 1 is deleted.
                   et.chkAll.Checked = True
                   Assert.Equal(2, Rows(et.dgv))
                   et.dgv.Rows(1).Cells(0).Value = False
                   Ui.Click(et.btnDelete)
                   Assert.True(Ui.Pump(Function() et.btnDelete.Enabled AndAlso et.lblProgress.Text = ""))
                   Assert.True(Ui.Pump(Function() Rows(et.dgv) = 1))
                   ' Everything tied to log 1 is gone across five tables, while log 2 keeps its
                   ' row and its single value.
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbLoggedEntities WHERE ID = 1") + Count("SELECT COUNT(*) FROM tbLogTimeValues WHERE ParentID = 1") +
                                     Count("SELECT COUNT(*) FROM tbTrendLogRelation WHERE GUID = 'g1'") + Count("SELECT COUNT(*) FROM tbLogPointEntities") + Count("SELECT COUNT(*) FROM tbEntityData WHERE EntityID = 1"))
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbLoggedEntities"))
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbLogTimeValues"))
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteAndResetExtendedTrendLogRecords()
        SeedTrendLogs()
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   Dim recs As frmMaintDelETLogRecords = Ui.Forms.frmMaintDelETLogRecords
                   Ui.Click(b.btnMaintDelEtLogRecords)
                   Assert.True(Ui.Pump(Function() Rows(recs.dgv) = 2 AndAlso recs.btnDelete.Enabled))
                   ' The cut-off falls after log 1's first two days but before its later value.
                   ' With log 2 unticked, log 1 is expected to keep one of its four values, lose
                   ' its tbEntityData row and get LastReadValue 3, while log 2 stays at 9.
                   recs.rbnBefore.Checked = True
                   recs.dtpDate.Value = New Date(2024, 6, 1)
                   recs.dtpTime.Value = New Date(2024, 6, 1)
                   recs.chkAll.Checked = True
                   Assert.Equal(2, Rows(recs.dgv))
                   recs.dgv.Rows(1).Cells(0).Value = False
                   Ui.Click(recs.btnDelete)
                   Assert.True(Ui.Pump(Function() recs.btnDelete.Enabled AndAlso recs.lblProgress.Text = ""))
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbLogTimeValues WHERE ParentID = 1"))
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbEntityData WHERE EntityID = 1"))
                   Assert.Equal(3L, Count("SELECT LastReadValue FROM tbLoggedEntities WHERE ID = 1"))
                   Assert.Equal(9L, Count("SELECT LastReadValue FROM tbLoggedEntities WHERE ID = 2"))
                   Dim report As String = Nothing
                   Ui.Handler = Function(f)
                                    ' The type check uses frmMaintResetETLog_Report, but the text
                                    ' is read after a cast to frmResultView. The report form must
                                    ' therefore convert to frmResultView.
                                    If TypeOf f IsNot frmMaintResetETLog_Report Then Return False
                                    report = CType(f, frmResultView).txtResult.Text
                                    f.Close()
                                    Return True
                                End Function
                   Ui.Click(recs.btnReport)
                   ' The report names the reset, the one affected row and log 1's path.
                   Assert.Contains("LastReadValue reset", report)
                   Assert.Contains("(1 row affected)", report)
                   Assert.Contains("/S/Log 1", report)
                   recs.Close()

                   Dim reset As frmMaintResetETLog = Ui.Forms.frmMaintResetETLog
                   Ui.Click(b.btnMaintResLogVal)
                   Assert.True(Ui.Pump(Function() Rows(reset.dgv) = 2 AndAlso reset.btnDelete.Enabled))
                   ' The base button stays disabled while the reset form is open and is enabled
                   ' again once the form closes.
                   Assert.False(b.btnMaintResLogVal.Enabled)
                   ' Row 1 is log 2. Its values and entity data are expected to go and its
                   ' LastReadValue to become NULL, while log 1 keeps its one value.
                   reset.dgv.Rows(1).Cells(0).Value = True
                   Ui.Click(reset.btnDelete)
                   Assert.True(Ui.Pump(Function() reset.btnDelete.Enabled AndAlso reset.lblProgress.Text = ""))
                   Assert.Equal(0L, Count("SELECT COUNT(*) FROM tbLogTimeValues WHERE ParentID = 2") + Count("SELECT COUNT(*) FROM tbEntityData WHERE EntityID = 2"))
                   Assert.True(IsDBNull(db.Sql("SELECT LastReadValue FROM tbLoggedEntities WHERE ID = 2")))
                   Assert.Equal(1L, Count("SELECT COUNT(*) FROM tbLogTimeValues WHERE ParentID = 1"))
                   reset.Close()
                   Assert.True(b.btnMaintResLogVal.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteEventsAndAlarmsOlderThanADate()
        db.Sql("DELETE FROM tbEvents; DELETE FROM tbAlarmsEvents
            INSERT INTO tbEvents (DateTimeStamp, SeqNo) VALUES ('2024-01-01 10:00:00', 1), ('2024-06-01 10:00:00', 2)
            INSERT INTO tbAlarmsEvents (SeqNo, TriggeredTimestamp) VALUES (1, '2024-01-01 10:00:00'), (2, '2024-06-01 10:00:00')")
        Ui.Run(Sub()
                   Dim b As frmBase = Base()
                   Ui.Click(b.btnMaintDelEventOlderThan)
                   Dim f As frmMaintDelEvt = Ui.Forms.frmMaintDelEvt
                   ' The form starts at the day of the oldest seeded event. Moving the cut-off to
                   ' between the two events removes SeqNo 1 from both tables and keeps SeqNo 2.
                   Assert.Equal(New Date(2024, 1, 1), f.dtDate.Value.Date)
                   f.dtDate.Value = New Date(2024, 3, 1)
                   Ui.Click(f.btnDelete)
                   Assert.Equal("2", CStr(db.Sql("SELECT group_concat(SeqNo) FROM tbEvents")))
                   Assert.Equal("2", CStr(db.Sql("SELECT group_concat(SeqNo) FROM tbAlarmsEvents")))
               End Sub)
    End Sub

#End Region

End Class
