' Parses the agent's rotating log text files in a background worker and shows what it finds on a
' tabbed form: statistics blocks, per-ETLog read details, detected read issues, event reads,
' warnings, errors and data-processing lines. Load and Refresh both call ReadNewData, which clears
' every list, grid and known-issue flag, then starts the worker and a timer that copies the
' worker's shared status message into the status label. The worker copies the log files to the
' temp folder, passes every line through several small trackers keyed on marker text, and fills
' form-level lists and the known-issue flags. When it completes, the results are reversed to
' newest-first, written to the grids and tab captions, and a message box is shown for each
' detected known issue. Closing the form sets a flag that the worker checks on every line, and
' removes the temporary copies.
#Region "Imports"
Imports System.IO

#End Region

Public Class frmLogEvt

#Region "#   Declarations   #"
    ''' <summary>
    ''' Set by FormClosing and cleared by ReadNewData. DoWork checks it before each line, so a close
    ''' stops the read within one line, and RunWorkerCompleted skips all rendering while it is set.
    ''' </summary>
    Private bolExitBgWorker As Boolean = False
    ''' <summary>
    ''' Highest numeric suffix probed when collecting rotated log files. DoWork counts down from
    ''' this value to 1, so with 10 it looks for the .10 file first and the unsuffixed current file
    ''' last.
    ''' </summary>
    Private startAgentLogFile As Integer = 10

    ''' <summary>
    ''' Log times of the first and last completed statistics blocks. Both stay Date.MinValue when no
    ''' block was found, which makes the status label show only "Done".
    ''' </summary>
    Private dtFirst As Date
    Private dtLast As Date
    ''' <summary>
    ''' Running totals summed during rendering from the LogTimeValues, Events and AlarmEvents
    ''' columns of every statistics block.
    ''' </summary>
    Private cntLogXfers As Integer
    Private cntEvtXfers As Integer
    Private cntAlrXfers As Integer

    Private clsFunc As New ClassFunc
    ''' <summary>
    ''' True between the BEGIN and END STATISTICS markers. Because it is a field, a block that
    ''' begins near the end of one file keeps collecting values from the next file.
    ''' </summary>
    Private bolInStat As Boolean = False
    Private lstLinesStat As New List(Of StatLine)
    ''' <summary>
    ''' One detail row per completed historical ETLog read; UpdateEtLogs shows only the rows for the
    ''' path chosen in the filter.
    ''' </summary>
    Private lstLinesEtLog As New List(Of EtLogLine)
    ''' <summary>
    ''' Issue rows produced by AnalyzeEtLogs. They are the same EtLogStat objects held in
    ''' lstEtLogsStat, flagged and commented in place.
    ''' </summary>
    Private lstLinesEtLogIssues As New List(Of EtLogStat)
    ''' <summary>
    ''' One entry per distinct ETLog path, used for the path grid and the filter combo box. AddEtLog
    ''' adds to it only when a path is new.
    ''' </summary>
    Private lstEtLogs As New List(Of EtLog)
    ''' <summary>
    ''' One aggregate per ETLog path, tracking the read count and the first, previous and last
    ''' database positions and request sizes.
    ''' </summary>
    Private lstEtLogsStat As New List(Of EtLogStat)
    Private lstLinesEvt As New List(Of EvtLine)
    Private lstWarns As New List(Of WarnLine)
    Private lstErrors As New List(Of ErrorLine)
    Private lstDebug As New ArrayList
    ''' <summary>
    ''' Index 0 to 5 of the last-event date format that ConvertLastEventTime most recently parsed.
    ''' ReadNewData does not reset it, so the detected format carries over to later refreshes.
    ''' </summary>
    Private intLastEventTimeFormat As Integer = 0
    ''' <summary>
    ''' Event read index values taken from "incrementing index" lines. -1 means none seen yet, so
    ''' the first index never triggers the loop check.
    ''' </summary>
    Private intNewIndex As Integer
    Private intLastIndex As Integer

    ''' <summary>
    ''' Data-processing lines reuse WarnLine because only a time and a message are kept for them.
    ''' </summary>
    Private lstDataProcess As New List(Of WarnLine)

    ''' <summary>
    ''' Known-issue flags raised during parsing and turned into message boxes after the read;
    ''' ReadNewData clears them all before each run.
    ''' </summary>
    Dim errChk As New KnownErrors
#End Region

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing sets the exit flag before cancelling, so the worker stops at its next line and
    ''' RunWorkerCompleted renders nothing. It then removes any temp copies from .10 down to .1 that
    ''' an interrupted read left behind. Every exception here is ignored, so the form always closes.
    ''' </summary>
    Private Sub frmLogEvt_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            bolExitBgWorker = True
            bgWork.CancelAsync()
            bgWork.Dispose()

            For i As Integer = 10 To 1 Step -1
                If File.Exists(Path.GetTempPath & "\StruxureWareReportingAgentLog.txt." & i) Then File.Delete(Path.GetTempPath & "\StruxureWareReportingAgentLog.txt." & i)
            Next
            If File.Exists(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt") Then File.Delete(Path.GetTempPath & "\StruxureWareReportingAgentLog.txt")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmSqlEvtLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bolExitBgWorker = False
        Call ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Resets the rotation start suffix before re-reading, so every rotated file from .10 down
        ' is collected again.
        startAgentLogFile = 10
        Call ReadNewData()
    End Sub

    ''' <summary>
    ''' Resets all per-run state before starting the worker: the known-issue flags, first and last
    ''' times and totals, every grid, the tab captions, all result lists and the event index
    ''' tracker. The buttons stay disabled until RunWorkerCompleted re-enables them, so a second
    ''' read cannot start while the worker is busy. The timer mirrors the worker's status message
    ''' into the label.
    ''' </summary>
    Private Sub ReadNewData()
        With errChk
            .DuplKey = False
            .EntUpdateTimeout = False
            .EntUpdateIdOverflow = False
            .EvtRecMis = False
            .SeqNoElm = False
            .EvtReadNoObjectsReturned = False
            .spInsEvtArg = False
            .EtLogInsertOverflow = False
            .EtLogBulkCopy = False
            .EvtBulkCopy = False
            .EvtDataTruncated = False
            .EtLogInvalidColumnData = False
            .EvtReadLoop = False
            .EtLogReadLoop = False
        End With

        ' MinValue is the "no statistics block found" marker that is tested before the status text
        ' is built.
        dtFirst = Date.MinValue
        dtLast = Date.MinValue
        cntLogXfers = 0
        cntEvtXfers = 0
        cntAlrXfers = 0

        dgvResult.Rows.Clear()
        dgvLogPaths.Rows.Clear()
        dgvLogs.Rows.Clear()
        Me.dgvLogIssues.Rows.Clear()
        dgvEvents.Rows.Clear()
        dgvWarns.Rows.Clear()
        dgvErrors.Rows.Clear()
        dgvDataProcess.Rows.Clear()

        ' Captions are reset without counts; RunWorkerCompleted appends the counts once the read
        ' is done.
        tabResult.Text = "Read Operation Statistic"
        tabLogPaths.Text = "Log Paths"
        tabLogIssues.Text = "Log Read Issues"
        tabEvents.Text = "Events Reads"
        tabWarns.Text = "Warnings"
        tabErrors.Text = "Errors"
        tabDataProcess.Text = "Data Processing"

        lstLinesStat.Clear()
        lstLinesEtLog.Clear()
        lstLinesEtLogIssues.Clear()
        lstEtLogs.Clear()
        lstEtLogsStat.Clear()
        lstLinesEvt.Clear()
        lstWarns.Clear()
        lstErrors.Clear()
        lstDebug.Clear()
        lstDataProcess.Clear()

        ' -1 tells the loop check in DoWork that no previous event index exists.
        Me.intNewIndex = -1
        Me.intLastIndex = -1

        btnRefresh.Enabled = False
        btnClose.Enabled = False

        ' BackgroundWorker.RunWorkerAsync throws if the worker is still running; disabling Refresh
        ' above keeps that case from arising through the button.
        bgWork.RunWorkerAsync()
        timRead.Start()
    End Sub


    ''' <summary>
    ''' Runs on the worker thread. It copies each rotated log and then the current log to the temp
    ''' folder and reads them in that order, highest suffix first and the unsuffixed file last, so
    ''' results build up in file order and are reversed later for display. Each valid line is
    ''' classified by level and keyword, then fed to three independent trackers: statistics blocks,
    ''' historical ETLog reads and event reads. Any exception ends the whole read and is reported
    ''' through ReportProgress with percentage 1.
    ''' </summary>
    Private Sub bgWork_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork 'DoWork()
        ' Counts lines within the current file only; intStatusBar below counts lines across all
        ' files for the status text.
        Dim line As Integer = 0
        Dim stmLogFile As StreamReader = Nothing

        Try
            ' Shared with the UI thread: timRead copies this text into the status label on each
            ' tick.
            m_strStatusMessage = "Copying log files..."

            Dim listLogFiles As New ArrayList

            ' Existing temp copies are overwritten, and only files that exist are added to the
            ' list, so missing rotations are simply skipped.
            For i As Integer = startAgentLogFile To 1 Step -1
                If File.Exists(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt." & i) Then
                    File.Copy(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt." & i, Path.GetTempPath & "\StruxureWareReportingAgentLog.txt." & i, True)
                    listLogFiles.Add(Path.GetTempPath & "\StruxureWareReportingAgentLog.txt." & i)
                End If
            Next

            If File.Exists(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt") Then
                File.Copy(m_strLogWorkDir & "\StruxureWareReportingAgentLog.txt", Path.GetTempPath & "\StruxureWareReportingAgentLog.txt", True)
                listLogFiles.Add(Path.GetTempPath & "\StruxureWareReportingAgentLog.txt")
            End If

            ' Accumulators for the historical ETLog read being assembled. AddEtLog receives them
            ' ByRef and resets them after storing a row.
            Dim strLogText As String = ""
            Dim intStatusBar As Integer = 0
            Dim objStatLine As New StatLine
            Dim bolInEtLogRead As Boolean = False
            Dim strEtLogPath As String = ""
            Dim intEtFirstRecordInSource As Integer = 0
            Dim intEtLastRecordInSource As Integer = 0
            Dim intEtLastRecordInDatabase As Integer = 0
            Dim intEtTransferStartRecord As Integer = 0
            Dim intEtRequestedRecords As Integer = 0
            Dim intEtTotalHistoricalRecords As Integer = 0

            ' Accumulators for the event read being assembled. -1 marks a record number or
            ' sequence number not yet seen, and AddEvent resets them to these same values.
            Dim bolEvents As Boolean = False
            Dim intEvtFirstRecordInSource As Integer = -1
            Dim intEvtLastRecordInSource As Integer = -1
            Dim dtEvtLastEvent As DateTime
            Dim intEvtLastSeqNo As Integer = -1
            Dim strEvtEventsLastGUID As String = ""
            Dim intEvtTransferStart As Integer = 0
            Dim intEvtTransferCount As Integer = 0
            Dim intEvtReturnedObjects As Integer = 0

            For Each strLogFile As String In listLogFiles

                line = 0

                stmLogFile = New StreamReader(strLogFile, System.Text.Encoding.Default)
                Dim strText As String = stmLogFile.ReadLine

                ' ReadLine returns Nothing at end of file, which ends the loop.
                Do Until strText Is Nothing
                    line = line + 1

                    ' Cancellation is polled once per line. The reader is closed here because Exit
                    ' Sub skips the close after the loop.
                    If bolExitBgWorker Then
                        stmLogFile.Close()
                        stmLogFile.Dispose()
                        timRead.Stop()
                        Exit Sub
                    End If

                    intStatusBar = intStatusBar + 1
                    m_strStatusMessage = "Reading file: " & Path.GetFileName(strLogFile) & " - Lines read: " & intStatusBar

                    ' Lines that do not start with a level keyword are treated as continuation
                    ' text. They are still scanned for known error messages and kept in the debug
                    ' list, but nothing else is parsed from them.
                    If Not strText.StartsWith("FATAL") And Not strText.StartsWith("ERROR") And Not strText.StartsWith("WARN") And Not strText.StartsWith("INFO") And Not strText.StartsWith("DEBUG") Then
                        Call AddErrInfo(strText)
                        lstDebug.Add(strText)
                        strText = stmLogFile.ReadLine
                        Continue Do
                    End If

                    ' A level line with no " - " separator, or with nothing after it, has no
                    ' message to parse, so it is only scanned for known errors.
                    If (strText.Contains(" - ") AndAlso strText.Substring(strText.IndexOf(" - ") + 3).Trim = "") Or Not strText.Contains(" - ") Then
                        Call AddErrInfo(strText)
                        strText = stmLogFile.ReadLine
                        Continue Do
                    End If

                    ' The timestamp is read from character 5 onward, after the level name; see
                    ' ConvertLogTime for the width it expects.
                    Dim dtText As DateTime = ConvertLogTime(strText.Substring(5))

                    ' Message text after the first " - ". All keyword matching below uses this
                    ' text, except the level tests and the data-processing check, which use the
                    ' whole line.
                    strLogText = strText.Substring(strText.IndexOf(" - ") + 3).Trim
                    Call AddErrInfo(strText)

                    ' Level checks are case-insensitive, and a FATAL line goes into the same error
                    ' list as ERROR.
                    If strText.ToLower.StartsWith("debug") Then lstDebug.Add(strText)

                    If strText.ToLower.StartsWith("warn") Then
                        Dim objWarnLine As New WarnLine
                        objWarnLine.LogTime = dtText
                        objWarnLine.Message = strLogText
                        lstWarns.Add(objWarnLine)
                    End If

                    If strText.ToLower.StartsWith("error") Or strText.ToLower.StartsWith("fatal") Then
                        Dim objErrorLine As New ErrorLine
                        objErrorLine.LogTime = dtText
                        objErrorLine.Message = strLogText
                        lstErrors.Add(objErrorLine)
                    End If

                    ' Progress lines of the data transfer are copied to the Data Processing tab
                    ' whatever their level. Matching is case-insensitive on the whole line, so the
                    ' " - " in front of the last four keywords ties them to the start of the
                    ' message.
                    If strText.ToLower.Contains("number of etlog(s)") _
                    Or strText.ToLower.Contains("data transfer to database begin") _
                    Or strText.ToLower.Contains("updatelogtimevalue data transfer begin") _
                    Or strText.ToLower.Contains("logtimevalues record(s) processed") _
                    Or strText.ToLower.Contains("event record(s) processed so far") _
                    Or strText.ToLower.Contains("updateevent") _
                    Or strText.ToLower.Contains("updatealarmsevent") _
                    Or strText.ToLower.Contains("updateenumvalue") _
                    Or strText.ToLower.Contains(" - processhistoricaldata ") _
                    Or strText.ToLower.Contains(" - processasdata ") _
                    Or strText.ToLower.Contains(" - processesdata ") _
                    Or strText.ToLower.Contains(" - processentitydataupdate ") Then

                        Dim objWarnLine As New WarnLine
                        objWarnLine.LogTime = dtText
                        objWarnLine.Message = strLogText
                        lstDataProcess.Add(objWarnLine)
                    End If

                    ' This test runs before the BEGIN STATISTICS check below, so the BEGIN line
                    ' itself is never parsed as a field of the block.
                    If bolInStat = True Then
                        ' Only the first matching branch applies to a line. The leading space in
                        ' names such as " Events" keeps " AlarmEvents" from matching it, because
                        ' that text has no space directly before "Events". Each value is the text
                        ' after the first '='; a field line without '=' throws and ends the read.
                        If strLogText.Contains("Statistics for") Then
                            If strLogText.Contains("Statistics for Historical Read") Then
                                objStatLine.Type = "Historical"
                            ElseIf strLogText.Contains("Statistics for AS Read") Then
                                objStatLine.Type = "Server (AS)"
                            ElseIf strLogText.Contains("Statistics for ES Read") Then
                                objStatLine.Type = "Server (ES)"
                            ElseIf strLogText.Contains("Statistics for EC Read") Then
                                objStatLine.Type = "Server (EC)"
                            Else
                                objStatLine.Type = "Unknown"
                            End If
                        ElseIf strLogText.Contains(" ASObjects") Then
                            objStatLine.ASObjects = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" EventEntities") Then
                            objStatLine.EventEntities = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" Events") Then
                            objStatLine.Events = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" AlarmEvents") Then
                            objStatLine.AlarmEvents = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" GroupAccounts") Then
                            objStatLine.GroupAccounts = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" LoggedEntities") Then
                            objStatLine.LoggedEntities = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" LogPointEntities") Then
                            objStatLine.LogPointEntities = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" LogTimeValues") Then
                            objStatLine.LogTimeValues = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" ServerObjects") Then
                            objStatLine.ServerObjects = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" UserAccounts") Then
                            objStatLine.UserAccounts = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" ServerEntities") Then
                            objStatLine.ServerEntities = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains(" UserProfiles") Then
                            objStatLine.UserProfiles = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains("Total No of Records") Then
                            objStatLine.TotalNoOfRecords = strLogText.Split("=")(1).Trim
                        ElseIf strLogText.Contains("#   END STATISTICS    #") Then
                            If Not objStatLine Is Nothing Then
                                objStatLine.LogTime = dtText
                                lstLinesStat.Add(objStatLine)
                                objStatLine = Nothing
                            End If
                            bolInStat = False
                        End If
                    End If

                    ' A new block starts a fresh StatLine, which discards any earlier block that
                    ' never reached its END marker.
                    If strLogText.Contains("#   BEGIN STATISTICS    #") Then
                        bolInStat = True
                        objStatLine = New StatLine
                    End If

                    'Historical etlog biegin
                    If strLogText.Contains("# BEGIN Historical READ #") Then
                        ' Marks the following per-log lines as part of a historical read; a
                        ' pending log is only stored while this is set.
                        bolInEtLogRead = True
                    ElseIf strLogText.Contains("# END Historical  READ #") Or strLogText.Contains("#   BEGIN STATISTICS    #") Or strLogText.Contains("# BEGIN AS READ #") Or strLogText.Contains("# BEGIN ES READ #") Or strLogText.Contains("# BEGIN EC READ #") Then
                        If bolInEtLogRead And Not strEtLogPath = "" Then
                            Call AddEtLog(dtText, strEtLogPath, intEtFirstRecordInSource, intEtLastRecordInSource, intEtLastRecordInDatabase, intEtTransferStartRecord, intEtRequestedRecords, intEtTotalHistoricalRecords)
                        End If
                        bolInEtLogRead = False
                        'Historical etlog end

                    ElseIf strLogText.Contains("IncludeInReports = true") Then
                        ' Each "IncludeInReports = true" line names the next log, so the previous
                        ' log's values are stored before the path is replaced.
                        If bolInEtLogRead And Not strEtLogPath = "" Then
                            Call AddEtLog(dtText, strEtLogPath, intEtFirstRecordInSource, intEtLastRecordInSource, intEtLastRecordInDatabase, intEtTransferStartRecord, intEtRequestedRecords, intEtTotalHistoricalRecords)
                        End If
                        ' The path is taken from the part of the message around "The log" and "has
                        ' IncludeInReports = true"; the Replace and Trim calls on the next line
                        ' strip both phrases and the surrounding spaces.
                        strEtLogPath = strLogText.Substring(strLogText.IndexOf("The log"), strLogText.IndexOf("has IncludeInReports = true"))
                        strEtLogPath = strEtLogPath.Replace("The log", "").Replace("has IncludeInReports = true", "").Trim
                        ' Start record and requested count are reset for each log; the
                        ' record-in-source and database values depend on AddEtLog having reset
                        ' them.
                        intEtTransferStartRecord = 0
                        intEtRequestedRecords = 0

                    ElseIf strLogText.Contains("Trend LoggArray.FirstRecordInSource") Then
                        ' Record numbers are the text after the first '=', converted implicitly to
                        ' Integer. Non-numeric text throws and ends the read.
                        intEtFirstRecordInSource = strLogText.Split("=")(1).Trim

                    ElseIf strLogText.Contains("Trend LoggArray.LastRecordInSource") Then
                        intEtLastRecordInSource = strLogText.Split("=")(1).Trim

                    ElseIf strLogText.Contains("Last record stored in reports database") Then
                        intEtLastRecordInDatabase = strLogText.Split("=")(1).Trim

                    ElseIf strLogText.Contains("Getting records from server") Then
                        ' Everything from a ParentId marker onward is cut off first, so its own
                        ' '=' cannot shift the split positions. Example: a message "... = 501,
                        ' Number of recordsrequested = 100" splits into three '='-separated
                        ' pieces, giving a start record of 501 (second piece, up to the comma) and
                        ' 100 requested (third piece).
                        If strLogText.Contains("ParentId is = ") Then strLogText = strLogText.Substring(0, strLogText.IndexOf("ParentId is = "))
                        If strLogText.Contains("ParentId= ") Then strLogText = strLogText.Substring(0, strLogText.IndexOf("ParentId= "))
                        intEtTransferStartRecord = strLogText.Split("=")(1).Split(",")(0).Trim
                        If strLogText.Contains("Number of recordsrequested") = True Then intEtRequestedRecords = strLogText.Split("=")(2).Trim

                    ElseIf strLogText.Contains("Number of recordsrequested") Then
                        ' The requested count is again the third '='-separated piece, so the line
                        ' must contain two '=' signs.
                        intEtRequestedRecords = strLogText.Split("=")(2).Trim

                    ElseIf strLogText.Contains("No records to get") = True Or strLogText.Contains("No records to read") = True Then

                    ElseIf strLogText.Contains("TotalHistoricalRecords read so far") Then
                        intEtTotalHistoricalRecords = strLogText.Split("=")(1).Trim
                    End If

                    If bolEvents = False Then

                        ' Event read tracker: each branch fills one accumulator, and only the
                        ' first matching branch applies to a line. AddEvent stores a row on three
                        ' kinds of line: a date line where the last sequence number equals the
                        ' source's last record, a StreamClientObjects line, or a ##### separator
                        ' once a first record number is known.
                        If strLogText.Contains("EventDB") And strLogText.Contains("LoggArray.FirstRecordInSource") Then
                            intEvtFirstRecordInSource = strLogText.Split("=")(1).Trim

                        ElseIf strLogText.Contains("EventDB") And strLogText.Contains("LoggArray.LastRecordInSource") Then
                            intEvtLastRecordInSource = strLogText.Split("=")(1).Trim

                        ElseIf strLogText.Length = 36 And strLogText.Contains("=") = False And strLogText <> "UpdateLogTimeValue data transfer end" Then
                            strEvtEventsLastGUID = strLogText

                        ElseIf strLogText.Contains("EventsLastGUID") Then
                            strEvtEventsLastGUID = strLogText.Split("=")(1).Trim

                        ElseIf Integer.TryParse(strLogText, -1) Then
                            intEvtLastSeqNo = strLogText

                        ElseIf strLogText.Contains("EventsLastSeqNo") Then
                            intEvtLastSeqNo = strLogText.Split("=")(1).Trim

                        ElseIf (strLogText.Length = 19 And strLogText.Contains("-") And strLogText.Contains(":")) _
                        Or (strLogText.Length >= 17 And strLogText.Length <= 22 And strLogText.Contains("/") And strLogText.Contains(":")) _
                        Or (strLogText.Length >= 16 And strLogText.Length <= 22 And strLogText.Contains(".") And strLogText.Contains(":")) Then

                            dtEvtLastEvent = ConvertLastEventTime(strLogText)

                            ' When the last sequence number equals the source's last record, a row
                            ' is stored with that number as the transfer start and zero transfer
                            ' counts.
                            If intEvtLastRecordInSource = intEvtLastSeqNo Then
                                Call AddEvent(dtText, intEvtFirstRecordInSource, intEvtLastRecordInSource, dtEvtLastEvent, intEvtLastSeqNo, strEvtEventsLastGUID, intEvtLastSeqNo, 0, 0)
                            End If

                        ElseIf strLogText.Contains("StreamClientObjects") Then
                            ' The two numbers in the first parentheses give the start and the
                            ' count, and the text after ')' with "returned" and "objects" removed
                            ' gives the returned count. Example: "StreamClientObjects(1,500)
                            ' returned 0 objects" yields start 1, count 500 and returned 0, which
                            ' raises the no-objects flag because the start is at most 1.
                            intEvtTransferStart = strLogText.Split("(")(1).Split(")")(0).Split(",")(0)
                            intEvtTransferCount = strLogText.Split("(")(1).Split(")")(0).Split(",")(1)
                            intEvtReturnedObjects = strLogText.Substring(strLogText.IndexOf(")") + 1).Replace("returned", "").Replace("objects", "").Trim
                            If intEvtTransferStart <= 1 And intEvtReturnedObjects = 0 Then
                                Me.errChk.EvtReadNoObjectsReturned = True
                            End If
                            Call AddEvent(dtText, intEvtFirstRecordInSource, intEvtLastRecordInSource, dtEvtLastEvent, intEvtLastSeqNo, strEvtEventsLastGUID, intEvtTransferStart, intEvtTransferCount, intEvtReturnedObjects)

                        ElseIf strLogText.Contains("#####") And Not intEvtFirstRecordInSource = -1 Then
                            Call AddEvent(dtText, intEvtFirstRecordInSource, intEvtLastRecordInSource, dtEvtLastEvent, intEvtLastSeqNo, strEvtEventsLastGUID, intEvtTransferStart, intEvtTransferCount, intEvtReturnedObjects)

                        ElseIf strLogText.ToLower.Contains("incrementing index, new index = ") Then
                            intNewIndex = strLogText.Split("=")(1).Trim
                            If intLastIndex <> -1 Then
                                If intNewIndex = intLastIndex Then
                                    Me.errChk.EvtReadLoop = True
                                Else
                                    Me.errChk.EvtReadLoop = False
                                End If
                            End If
                            intLastIndex = intNewIndex
                        ElseIf strLogText.ToLower.Contains("last record in reports database is 0") Then
                            dtEvtLastEvent = Nothing
                            intEvtLastSeqNo = 0
                            strEvtEventsLastGUID = ""

                            intNewIndex = strLogText.Split(".")(3).Trim
                            If intLastIndex <> -1 Then
                                If intNewIndex = intLastIndex Then
                                    Me.errChk.EvtReadLoop = True
                                Else
                                    Me.errChk.EvtReadLoop = False
                                End If
                            End If
                            intLastIndex = intNewIndex
                        End If
                    End If

                    strText = stmLogFile.ReadLine
                Loop
                stmLogFile.Close()
                stmLogFile.Dispose()

                ' The temp copy is deleted once it has been read; the file in the log directory is
                ' left as it is.
                If File.Exists(strLogFile) Then File.Delete(strLogFile)
            Next

            ' Runs once after all files, when every per-path aggregate holds its final previous
            ' and last values.
            Call AnalyzeEtLogs(lstEtLogsStat)

        Catch ex As Exception
            ' Disposes a reader left open by the exception. Progress percentage 1 is the error
            ' signal that bgWork_ProgressChanged turns into a message box. RunWorkerCompleted
            ' still runs afterwards and renders whatever was parsed before the failure.
            If stmLogFile IsNot Nothing Then stmLogFile.Dispose()
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the per-path aggregates by path and checks only logs read at least twice, comparing
    ''' their last two reads. Example: a previous database position of 1000 with 100 records
    ''' requested expects 1100; a last position of 1000 is a read loop, 1050 is an incomplete read,
    ''' and 1100 is no issue. A previous request size of 0 skips both of those checks. The same log
    ''' can be added once for a database position above the source and again for a loop or
    ''' incomplete read.
    ''' </summary>
    Private Sub AnalyzeEtLogs(ByRef lst As List(Of EtLogStat))
        lst.Sort(AddressOf SortEtLogsStat)

        For Each objLine As EtLogStat In lst
            With objLine
                If .Reads > 1 Then
                    If .LastRecordInDatabaseLast > .LastRecordInSource Then
                        .Flag = True
                        .Comment = "Last record in SQL database is higher than in the ES"
                        lstLinesEtLogIssues.Add(objLine)
                    End If

                    If .LastRecordInDatabasePrevious = .LastRecordInDatabaseLast And .RequestedRecordsPrevious > 0 Then
                        .Flag = True
                        .Comment = "ETLog read loop"
                        errChk.EtLogReadLoop = True
                        lstLinesEtLogIssues.Add(objLine)
                    ElseIf Not .LastRecordInDatabasePrevious + .RequestedRecordsPrevious = .LastRecordInDatabaseLast And .RequestedRecordsPrevious > 0 Then
                        .Flag = True
                        .Comment = "ETLog incomplete read"
                        lstLinesEtLogIssues.Add(objLine)
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Stores one detail row for the finished read, then updates or creates the aggregate for its
    ''' path. For an existing path, the last database position and request size move into the
    ''' previous slots before the new values are taken, which is what AnalyzeEtLogs compares. The
    ''' accumulators are ByRef, so both exits reset the caller's values and the next log starts
    ''' clean. An aggregate's FirstRecordInSource keeps the value from its first read.
    ''' </summary>
    Private Sub AddEtLog(ByVal dtLine As DateTime, ByRef strEtLogPath As String, ByRef intEtFirstRecordInSource As Integer, ByRef intEtLastRecordInSource As Integer, ByRef intEtLastRecordInDatabase As Integer, ByRef intEtTransferStartRecord As Integer, ByRef intEtRequestedRecords As Integer, ByRef intEtTotalHistoricalRecords As Integer)
        Dim objEtLogLine As New EtLogLine
        objEtLogLine.LogTime = dtLine
        objEtLogLine.Path = strEtLogPath
        objEtLogLine.FirstRecordInSource = intEtFirstRecordInSource
        objEtLogLine.LastRecordInSource = intEtLastRecordInSource
        objEtLogLine.LastRecordInDatabase = intEtLastRecordInDatabase
        objEtLogLine.TransferStartRecord = intEtTransferStartRecord
        objEtLogLine.RequestedRecords = intEtRequestedRecords
        objEtLogLine.TotalHistoricalRecords = intEtTotalHistoricalRecords
        lstLinesEtLog.Add(objEtLogLine)

        For Each objLine As EtLogStat In lstEtLogsStat
            If objLine.Path = strEtLogPath Then
                objLine.LogTimeLast = dtLine
                objLine.Reads += 1
                objLine.LastRecordInSource = intEtLastRecordInSource
                objLine.LastRecordInDatabasePrevious = objLine.LastRecordInDatabaseLast
                objLine.LastRecordInDatabaseLast = intEtLastRecordInDatabase
                objLine.RequestedRecordsPrevious = objLine.RequestedRecordsLast
                objLine.RequestedRecordsLast = intEtRequestedRecords

                strEtLogPath = ""
                intEtFirstRecordInSource = 0
                intEtLastRecordInSource = 0
                intEtLastRecordInDatabase = 0
                intEtTransferStartRecord = 0
                intEtRequestedRecords = 0
                intEtTotalHistoricalRecords = 0

                Exit Sub
            End If
        Next

        ' The first read of a path seeds the first, previous and last slots with the same values;
        ' with Reads at 1, AnalyzeEtLogs skips it.
        Dim objEtLog As New EtLog
        objEtLog.Path = strEtLogPath
        lstEtLogs.Add(objEtLog)

        Dim objEtLogStat As New EtLogStat
        objEtLogStat.LogTimeFirst = dtLine
        objEtLogStat.Path = strEtLogPath
        objEtLogStat.Reads = 1
        objEtLogStat.FirstRecordInSource = intEtFirstRecordInSource
        objEtLogStat.LastRecordInSource = intEtLastRecordInSource
        objEtLogStat.LastRecordInDatabaseFirst = intEtLastRecordInDatabase
        objEtLogStat.LastRecordInDatabasePrevious = intEtLastRecordInDatabase
        objEtLogStat.LastRecordInDatabaseLast = intEtLastRecordInDatabase
        objEtLogStat.RequestedRecordsFirst = intEtRequestedRecords
        objEtLogStat.RequestedRecordsPrevious = intEtRequestedRecords
        objEtLogStat.RequestedRecordsLast = intEtRequestedRecords
        lstEtLogsStat.Add(objEtLogStat)

        strEtLogPath = ""
        intEtFirstRecordInSource = 0
        intEtLastRecordInSource = 0
        intEtLastRecordInDatabase = 0
        intEtTransferStartRecord = 0
        intEtRequestedRecords = 0
        intEtTotalHistoricalRecords = 0
    End Sub


    ''' <summary>
    ''' Stores one event-read row and resets the caller's accumulators through ByRef to the initial
    ''' values DoWork uses: -1 for record and sequence numbers, an empty GUID, and 0 for transfer
    ''' values.
    ''' </summary>
    Private Sub AddEvent(ByVal dtLine As DateTime, ByRef intEvtFirstRecordInSource As Integer, ByRef intEvtLastRecordInSource As Integer, ByRef dtEvtLastEvent As DateTime, ByRef intEvtLastSeqNo As Integer, ByRef strEvtEventsLastGUID As String, ByRef intEvtTransferStart As Integer, ByRef intEvtTransferCount As Integer, ByRef intEvtReturnedObjects As Integer)
        Dim objEvtLine As New EvtLine
        objEvtLine.LogTime = dtLine
        objEvtLine.FirstRecordInSource = intEvtFirstRecordInSource
        objEvtLine.LastRecordInSource = intEvtLastRecordInSource
        objEvtLine.LastLogTime = dtEvtLastEvent
        objEvtLine.EventsLastSeqNo = intEvtLastSeqNo
        objEvtLine.EventsLastGUID = strEvtEventsLastGUID
        objEvtLine.TransferStart = intEvtTransferStart
        objEvtLine.TransferCount = intEvtTransferCount
        objEvtLine.ReturnedObjects = intEvtReturnedObjects
        ' A read that returned objects clears the "no elements" and "no objects returned" flags,
        ' so only such failures after the latest successful read stay reported. This depends on
        ' lines being processed in file order.
        If intEvtReturnedObjects > 0 Then
            errChk.SeqNoElm = False
            errChk.EvtReadNoObjectsReturned = False
        End If

        lstLinesEvt.Add(objEvtLine)

        intEvtFirstRecordInSource = -1
        intEvtLastRecordInSource = -1
        dtEvtLastEvent = Nothing
        intEvtLastSeqNo = -1
        strEvtEventsLastGUID = ""
        intEvtTransferStart = 0
        intEvtTransferCount = 0
        intEvtReturnedObjects = 0
    End Sub

    ''' <summary>
    ''' Sets known-issue flags by plain substring match against the whole line, including
    ''' continuation lines. Flags are only ever set here; AddEvent is the only place that clears
    ''' SeqNoElm. The "Sequence contains no elements" message is matched in English, German,
    ''' Portuguese and Spanish.
    ''' </summary>
    Private Sub AddErrInfo(ByVal line As String)
        If line.Contains("Sequence contains no elements") _
        Or line.Contains("Die Sequenz enthält keine Elemente") _
        Or line.Contains("A sequência não contém elementos") _
        Or line.Contains("La secuencia no contiene elementos") _
         Then errChk.SeqNoElm = True

        If line.Contains("Events record mismatch - resetting index to 1") Then errChk.EvtRecMis = True
        If line.Contains("Cannot insert duplicate key in object 'dbo.tbLoggedEntities'") Then errChk.DuplKey = True
        If line.Contains("PerformEntityDataUpdate: SqlException thrown while connecting ReportDB. Timeout expired.") Then errChk.EntUpdateTimeout = True
        If line.Contains("PerformEntityDataUpdate: SqlException thrown while connecting ReportDB. Arithmetic overflow error converting IDENTITY") Then errChk.EntUpdateIdOverflow = True
        If line.Contains("Procedure or function spInsertEvents has too many arguments specified") Then errChk.spInsEvtArg = True
        If line.Contains("Arithmetic overflow error converting expression to data type bigint") Then errChk.EtLogInsertOverflow = True
        If line.Contains("SE.WebReports.StruxureWareReportingAgent.ESReader.ReportDB.InsertETlogDataUsingSqlBulkCopy") Then errChk.EtLogBulkCopy = True
        If line.Contains("SE.WebReports.StruxureWareReportingAgent.ESReader.ReportDB.InsertEventsDataUsingSqlBulkCopy") Then errChk.EvtBulkCopy = True
        If line.Contains("SE.WebReports.StruxureWareReportingAgent.ESReader.ReportDB.ProcessEventsData") Then errChk.EvtDataTruncated = True
        If line.Contains("returned invalid data for column '[!BulkInsert].OdometerValue'") Then errChk.EtLogInvalidColumnData = True

    End Sub

    ''' <summary>
    ''' Takes the first 20 characters and trims them, so the 19-character timestamp may follow one
    ''' space of padding. A string shorter than 20 characters, or one that does not match the
    ''' format, throws and ends the read through the worker's Catch. Passing Nothing as the provider
    ''' uses the current culture.
    ''' </summary>
    Private Function ConvertLogTime(ByVal strTime As String) As DateTime
        strTime = strTime.Substring(0, 20).Trim
        Return DateTime.ParseExact(strTime, "yyyy-MM-dd HH:mm:ss", Nothing)
    End Function

    ''' <summary>
    ''' Tries fixed formats in order and remembers the first one that works in
    ''' intLastEventTimeFormat. Once a format other than 0 is remembered, only that format is tried,
    ''' and a mismatch returns the default DateTime without trying the others. While the remembered
    ''' value is 0, every format is tried from the top.
    ''' </summary>
    Private Function ConvertLastEventTime(ByVal strTime As String) As DateTime
        Dim dtResult As DateTime = Nothing

        If Not intLastEventTimeFormat = 0 Then
            Try
                Dim format As String = ""
                Select Case intLastEventTimeFormat
                    Case 0 : format = "yyyy-MM-dd HH:mm:ss"
                    Case 1 : format = "dd-MM-yyyy HH:mm:ss"
                    Case 2 : format = "dd/MM/yyyy h:mm:ss tt"
                    Case 3 : format = "M/d/yyyy h:mm:ss tt"
                    Case 4 : format = "d.M.yyyy H:mm:ss"
                    ' Format 5 is the culture-based TryParse. If it fails, the empty format string
                    ' makes ParseExact throw and the Catch returns the default value.
                    Case 5 : If DateTime.TryParse(strTime, dtResult) Then Return dtResult
                End Select

                dtResult = DateTime.ParseExact(strTime, format, System.Globalization.CultureInfo.InvariantCulture)
                Return dtResult
            Catch ex As Exception
                Return dtResult
            End Try
        End If

        ' Trial order settles ambiguous input: the first format that parses wins and is
        ' remembered, so slash dates are tried day-first before month-first.
        Try
            dtResult = DateTime.ParseExact(strTime, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
            intLastEventTimeFormat = 0
            Return dtResult
        Catch ex As Exception

        End Try

        Try
            dtResult = DateTime.ParseExact(strTime, "dd-MM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
            intLastEventTimeFormat = 1
            Return dtResult
        Catch ex As Exception

        End Try

        Try
            dtResult = DateTime.ParseExact(strTime, "dd/MM/yyyy h:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            intLastEventTimeFormat = 2
            Return dtResult
        Catch ex As Exception

        End Try

        Try
            dtResult = DateTime.ParseExact(strTime, "M/d/yyyy h:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            intLastEventTimeFormat = 3
            Return dtResult
        Catch ex As Exception

        End Try

        Try
            dtResult = DateTime.ParseExact(strTime, "d.M.yyyy H:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
            intLastEventTimeFormat = 4
            Return dtResult
        Catch ex As Exception

        End Try

        Try
            If DateTime.TryParse(strTime, dtResult) Then
                intLastEventTimeFormat = 5
                Return dtResult
            End If
        Catch ex As Exception

        End Try

        ' Returns the default DateTime when no format matched.
        Return dtResult
    End Function

    ''' <summary>
    ''' Percentage 1 is used only as the error signal from DoWork's Catch, with the exception
    ''' message carried as the user state.
    ''' </summary>
    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged 'ProgressChanged()
        If e.ProgressPercentage = 1 Then MessageBox.Show(CStr(e.UserState), "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information) 'if e.ProgressPercentage = 1 then there was an error
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the worker ends, whether normally or through its Catch, and does
    ''' nothing when the form is closing. It stops the timer, fills every grid and tab caption,
    ''' shows a message box for each detected known issue, and re-enables the buttons.
    ''' </summary>
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted '#RunWorkerCompleted()
        If Not bolExitBgWorker Then
            timRead.Stop()
            lblStatus.Text = "Rendering result..."
            Refresh()

            ' The first and last blocks are taken before the lists are reversed, so they are the
            ' earliest and latest in file order.
            If lstLinesStat.Count > 0 Then
                dtFirst = lstLinesStat(0).LogTime
                dtLast = lstLinesStat(lstLinesStat.Count - 1).LogTime
            End If

            ' The lists are reversed so the grids show the newest entries first.
            lstLinesStat.Reverse()
            lstLinesEtLog.Reverse()
            lstLinesEvt.Reverse()
            lstWarns.Reverse()
            lstErrors.Reverse()
            lstDataProcess.Reverse()


            For Each resLine As StatLine In lstLinesStat
                With resLine
                    dgvResult.Rows.Add(resLine.LogTime, resLine.Type, resLine.ASObjects, resLine.EventEntities, resLine.Events, resLine.AlarmEvents, resLine.GroupAccounts, resLine.LoggedEntities, resLine.LogPointEntities, resLine.LogTimeValues, resLine.ServerObjects, resLine.UserAccounts, resLine.ServerEntities, resLine.UserProfiles, resLine.TotalNoOfRecords)
                End With
                cntLogXfers += resLine.LogTimeValues
                cntEvtXfers += resLine.Events
                cntAlrXfers += resLine.AlarmEvents
            Next

            tabResult.Text = "Read Operation Statistic [" & lstLinesStat.Count & "]"

            cbxEtLogs.Items.Clear()
            ' Paths are sorted before both the combo box and the path grid are filled, so the two
            ' list paths in the same order.
            lstEtLogs.Sort(AddressOf SortEtLogs)

            For Each resLine As EtLog In lstEtLogs
                With resLine
                    cbxEtLogs.Items.Add(resLine.Path)
                    dgvLogPaths.Rows.Add(resLine.Path)
                End With
            Next

            tabLogPaths.Text = "Log Paths [" & lstEtLogs.Count & "]"

            ' Selecting index 0 raises SelectedIndexChanged, which fills the detail grid for the
            ' first path.
            If cbxEtLogs.Items.Count > 0 Then
                cbxEtLogs.SelectedIndex = 0
                cbxEtLogs.Enabled = True
            End If

            ' Issue rows put Path in column 2, which dgvLogIssues_CellMouseDoubleClick relies on.
            For Each resLine As EtLogStat In lstLinesEtLogIssues
                With resLine
                    Me.dgvLogIssues.Rows.Add(.LogTimeFirst, .LogTimeLast, .Path, .Comment, .FirstRecordInSource, .LastRecordInSource, .LastRecordInDatabaseLast, .RequestedRecordsLast)
                End With
            Next
            tabLogIssues.Text = "Log Read Issues [" & lstLinesEtLogIssues.Count & "]"

            For Each resLine As EvtLine In lstLinesEvt
                With resLine
                    dgvEvents.Rows.Add(resLine.LogTime, resLine.FirstRecordInSource, resLine.LastRecordInSource, resLine.EventsLastSeqNo, resLine.TransferStart, resLine.TransferCount, resLine.ReturnedObjects, resLine.LastLogTime, resLine.EventsLastGUID)
                End With
            Next
            tabEvents.Text = "Event Reads [" & lstLinesEvt.Count & "]"

            For Each resLine As WarnLine In lstWarns
                With resLine
                    dgvWarns.Rows.Add(resLine.LogTime, resLine.Message)
                End With
            Next
            tabWarns.Text = "Warnings [" & lstWarns.Count & "]"

            For Each resLine As ErrorLine In lstErrors
                With resLine
                    dgvErrors.Rows.Add(resLine.LogTime, resLine.Message)
                End With
            Next
            tabErrors.Text = "Errors [" & lstErrors.Count & "]"

            For Each resLine As WarnLine In lstDataProcess
                With resLine
                    Me.dgvDataProcess.Rows.Add(resLine.LogTime, resLine.Message)
                End With
            Next
            tabDataProcess.Text = "Data Processing [" & lstDataProcess.Count & "]"

            ' Each flag gets its own message box, except the event chain below, which shows at
            ' most one.
            With errChk
                If .EvtRecMis Then
                    MessageBox.Show("A known issue was detected in the agent log: Events record mismatch - resetting index to 1" & m_nl & m_nl & "Please run the ""Events not updating"" fix in this tool.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If .DuplKey Then
                    MessageBox.Show("A known issue was detected in the agent log: Cannot insert duplicate key in object 'dbo.tbLoggedEntities'" & m_nl & m_nl & "This is defect #26668. Please request the hotfix from PSS.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If .EntUpdateTimeout Then
                    MessageBox.Show("A known issue was detected in the agent log: PerformEntityDataUpdate: SqlException thrown while connecting ReportDB. Timeout expired." & m_nl & m_nl & "Please run the ""Perform entity data update"" fix in this tool.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If .EntUpdateIdOverflow Then
                    MessageBox.Show("A known issue was detected in the agent log: PerformEntityDataUpdate: SqlException thrown while connecting ReportDB. Arithmetic overflow error converting INDENTITY to data type smallint." & m_nl & m_nl & "This is defect #29107. Please request the hotfix 1.6.1.26500 from PSS.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If .spInsEvtArg Then
                    MessageBox.Show("A known issue was detected in the agent log: Procedure or function spInsertEvents has too many arguments specified" & m_nl & m_nl & "This is defect #28101. Please request the hotfix 1.6.1.11400 from PSS.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If .EtLogInsertOverflow Then
                    MessageBox.Show("A known issue was detected in the agent log: Arithmetic overflow error converting expression to data type bigint." & m_nl & m_nl & "This is defect #32028. Please request the hotfix 1.8.1.4800 from PSS.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If .EtLogInvalidColumnData Then
                    MessageBox.Show("A known issue was detected in the agent log: returned invalid data for column '[!BulkInsert].OdometerValue'" & m_nl & m_nl & "One or more trend logs contains data which is not within the valid range of a float data type." & m_nl & m_nl & "This is defect #40418. Contact PSS for instructions.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Priority runs from no elements, to no objects returned, to truncated data, to
                ' the event read loop; EvtBulkCopy only chooses the wording of the read-loop
                ' message.
                If .SeqNoElm Then
                    MessageBox.Show("A known issue was detected in the agent log: Sequence contains no elements" & m_nl & m_nl & "Please refer to Lessons Learned article 17527 for a possible solution.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ElseIf .EvtReadNoObjectsReturned Then
                    MessageBox.Show("A known issue was detected in the agent log: No objects returned for event read" & m_nl & m_nl & "Please refer to Lessons Learned article 17527 for a solution.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ElseIf .EvtDataTruncated Then
                    MessageBox.Show("A known issue was detected in the agent log: There is an event read loop. The same events are read over and over again due to an insert failure." & m_nl & m_nl & "This can be defect #40087. Please request a hotfix for 2.0.3.1203 or later from PSS if applicable to your installed version.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ElseIf .EvtReadLoop Then
                    If .EvtBulkCopy Then
                        MessageBox.Show("A known issue was detected in the agent log: There is an event read loop. The same events are read over and over again due to an insert failure." & m_nl & m_nl & "This can be defect #32798. Please request a hotfix for 1.8.1.16101 or later from PSS if applicable to your installed version.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("A known issue was detected in the agent log: There is an event read loop. The same events are read over and over again." & m_nl & m_nl & "This can be defect #29505. Please request the hotfix 1.6.1.28300 from PSS if applicable to your installed version.", "Issue detected in the agent log", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                ' One ETLog loop message covers both flags; the bulk copy flag adds a marker to
                ' the title.
                If .EtLogReadLoop Or .EtLogBulkCopy Then
                    Dim strBulkCopy As String = ""
                    If .EtLogBulkCopy Then strBulkCopy = " *** Bulk Copy ***"
                    MessageBox.Show("A known issue was detected in the agent log: There is an ETLog read loop. The same records are read over and over again. Refer to the tab ""Log Read Issues"" for a list of logs with issues." & m_nl & m_nl & _
                                    "There can be various reasons and solutions for this:" & m_nl & m_nl & _
                                    "#1 - Monitored log changed: Set numLogTimeRecordToRead to 100000 and maxTotalRecordsHistorical to 200000 (Use the advanced settings available by pressing F7 in this tool)" & m_nl & m_nl & _
                                    "#2 - Description on Extended Trendlog longer than 80 characters: Make the description shorter" & m_nl & m_nl & _
                                    "#3 - The monitored log is not logging values because the log point is offline: Check that the ETLog has values through WorkStation." & m_nl & m_nl & _
                                    "#4 - Future log records: Request hotfix 1.6.1.30300 or 1.7.1.6500 from PSS depending on your version" & m_nl & m_nl & _
                                    "#5 - Unknown reason: Contact PSS and attach debug information", "Issue detected in the agent log" & strBulkCopy, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With

            ' Both times are set only when at least one statistics block was found; the time span
            ' is the last minus the first.
            If Not dtFirst = Date.MinValue And Not dtLast = Date.MinValue Then
                Dim datDiff As TimeSpan = dtLast.Subtract(dtFirst)
                lblStatus.Text = "First read: " & dtFirst & " - Last read: " & dtLast & " - Time span: " & datDiff.ToString & " - Log records: " & cntLogXfers & " - Event records: " & cntEvtXfers & " - Alarm records: " & cntAlrXfers
            Else
                lblStatus.Text = "Done"
            End If

            btnRefresh.Enabled = True
            btnClose.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Fills the detail grid with the reads of the path selected in the combo box. lstLinesEtLog
    ''' has already been reversed, so the newest reads come first.
    ''' </summary>
    Private Sub UpdateEtLogs()

        dgvLogs.Rows.Clear()

        For Each resLine As EtLogLine In lstLinesEtLog
            With resLine
                If resLine.Path = cbxEtLogs.SelectedItem Then
                    dgvLogs.Rows.Add(resLine.LogTime, resLine.Path, resLine.FirstRecordInSource, resLine.LastRecordInSource, resLine.LastRecordInDatabase, resLine.TransferStartRecord, resLine.RequestedRecords, resLine.TotalHistoricalRecords)
                End If
            End With
        Next

    End Sub

#Region "#   ShortFunctions   #"
    ''' <summary>
    ''' Culture-sensitive comparison of paths, used by List.Sort.
    ''' </summary>
    Private Function SortEtLogs(ByVal x As EtLog, ByVal y As EtLog) As Integer
        Return x.Path.CompareTo(y.Path)
    End Function

    Private Function SortEtLogsStat(ByVal x As EtLogStat, ByVal y As EtLogStat) As Integer

        Return x.Path.CompareTo(y.Path)
    End Function
#End Region

    ''' <summary>
    ''' Runs on the UI thread while the worker is busy, copying the status text the worker writes.
    ''' </summary>
    Private Sub timRead_Tick(sender As Object, e As System.EventArgs) Handles timRead.Tick
        lblStatus.Text = m_strStatusMessage
    End Sub

    Private Sub cbxEtLogs_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbxEtLogs.SelectedIndexChanged
        ' An index of -1 means nothing is selected, so the grid is only refilled for a real
        ' selection.
        If Not cbxEtLogs.SelectedIndex = -1 Then
            Call UpdateEtLogs()
        End If
    End Sub

    Private Sub TabControl1_TabIndexChanged(sender As Object, e As System.EventArgs) Handles tabController.SelectedIndexChanged
        ' Tab index 2 is the one the double-click handlers switch to after choosing a path, and
        ' the only tab that shows the path filter.
        If tabController.SelectedIndex = 2 Then
            lblFilter.Visible = True
            cbxEtLogs.Visible = True
        Else
            lblFilter.Visible = False
            cbxEtLogs.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a path in column 0 selects it in the filter, which refills the detail grid,
    ''' and then switches to that tab. A header double-click has row index -1, and the exception it
    ''' causes is swallowed.
    ''' </summary>
    Private Sub dgvLogPaths_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvLogPaths.CellMouseDoubleClick
        Try
            If dgvLogPaths.RowCount > 0 AndAlso e.ColumnIndex = 0 Then
                cbxEtLogs.SelectedItem = dgvLogPaths.Item(e.ColumnIndex, e.RowIndex).Value
                tabController.SelectedIndex = 2
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the path grid handler, but here the path is column 2 of the issue grid, matching
    ''' the order in which RunWorkerCompleted adds the row values.
    ''' </summary>
    Private Sub dgvLogIssues_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvLogIssues.CellMouseDoubleClick
        Try
            If dgvLogIssues.RowCount > 0 AndAlso e.ColumnIndex = 2 Then
                cbxEtLogs.SelectedItem = dgvLogIssues.Item(e.ColumnIndex, e.RowIndex).Value
                tabController.SelectedIndex = 2
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
