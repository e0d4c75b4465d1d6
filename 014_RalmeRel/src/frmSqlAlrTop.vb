' Finds the alarm texts that were raised most often in a date range from the report database and
' shows them in a grid, without blocking the form. Loading the form sets default filters and
' starts a read, and Refresh repeats it. ReadNewData clears old results and locks the inputs, then
' DoWork fills lstRows on a background thread. DoWork also reports progress codes: 1 carries an
' error message and 2 updates the window title. RunWorkerCompleted copies lstRows into the grid
' and unlocks the inputs, so within this class the UI thread reads the list only after the worker
' ends.
Imports System.ComponentModel
Imports System.Data.SqlClient


Public Class frmSqlAlrTop
    Private clsFunc As New ClassFunc
    Public lstRows As New List(Of SqlAlrEvtCount)
    Private bolDbVer As Boolean

    ''' <summary>
    ''' Asks the worker to stop before closing, and ignores any exception that this request throws.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            bgWork.CancelAsync()
        Catch ex As Exception

        End Try
        Close()
    End Sub

    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Defaults give the top 20 rows for the month ending today.
        nudCount.Value = 20
        dtpTo.Value = Date.Today
        dtpFrom.Value = Date.Today.AddMonths(-1)

        ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ReadNewData()
    End Sub

    Private Sub ReadNewData()
        dgvEvt.Rows.Clear()
        lstRows.Clear()
        ' The inputs stay locked until the worker completes, so the filters cannot change mid-read
        ' and RunWorkerAsync is not called again while the worker is busy.
        btnRefresh.Enabled = False
        nudCount.Enabled = False
        dtpFrom.Enabled = False
        dtpTo.Enabled = False

        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' The version is fetched only when the shared value is still empty, and the title is
        ' updated only if that fetch succeeds. Otherwise bolDbVer makes the title update happen
        ' once per form instance.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion() Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If bolDbVer = False Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If

        Try
            Using sqlConn As New SqlConnection
            sqlConn.ConnectionString = m_ReportDBConnectionString

            Dim sqlCom As New SqlCommand

            sqlConn.Open()
            sqlCom.Connection = sqlConn
            ' Rows are grouped on the selected columns only, so each device, text and priority
            ' appears on one row.
            sqlCom.CommandText = "SELECT TOP (@Count) te.OriginatedDevice, " & m_nl &
            "			tae.AlarmText, " & m_nl &
            "			tae.Priority, " & m_nl &
            "			COUNT(*) AS CountAlarm " & m_nl &
            "FROM        tbAlarmsEvents AS tae  " & m_nl &
            "			INNER JOIN tbEvents AS te ON te.SeqNo = tae.SeqNo " & m_nl &
            "            WHERE(tae.PreviousAlarmState = 3 Or tae.PreviousAlarmState = 1 Or tae.PreviousAlarmState = 0) " & m_nl &
            "			AND (te.DateTimeStamp >= @DateFrom)  " & m_nl &
            "			AND (te.DateTimeStamp < @DateTo)  " & m_nl &
            "			AND (tae.AlarmState = 1)  " & m_nl &
            "GROUP BY tae.AlarmText, tae.Priority, te.OriginatedDevice " & m_nl &
            "ORDER BY CountAlarm DESC"
            ' With a count of 20, TOP keeps only the 20 groups with the highest CountAlarm.
            sqlCom.Parameters.AddWithValue("@Count", CInt(nudCount.Value))
            sqlCom.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
            ' The upper bound is exclusive and is the start of the day after the chosen end date,
            ' so all events on that day are counted.
            sqlCom.Parameters.AddWithValue("@DateTo", dtpTo.Value.Date.AddDays(1))


            Using dbRead As SqlDataReader = sqlCom.ExecuteReader()

            While dbRead.Read()
                Dim dbRow As New SqlAlrEvtCount
                With dbRow
                    ' Columns are read by position in SELECT order, so OriginatedDevice goes into
                    ' SystemPath.
                    .SystemPath = clsFunc.CheckDbNull(dbRead(0))
                    .AlarmText = clsFunc.CheckDbNull(dbRead(1))
                    .Priority = clsFunc.CheckDbNull(dbRead(2))
                    .Count = dbRead(3)
                End With
                lstRows.Add(dbRow)

            End While

            dbRead.Close()
            End Using
            sqlConn.Close()
            sqlConn.Dispose()
            End Using
        Catch ex As Exception
            ' Errors are sent through progress code 1 so the message box opens on the UI thread.
            ' Any rows read before the failure stay in lstRows and are still shown.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If e.ProgressPercentage = 2 Then
            Text = "EVBETIX Reports Agent Config - SQL Information - Top Alarms" & " - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Stops here if the form closed while the worker was running, so disposed controls are not
        ' touched.
        If IsDisposed Then Return

        For Each dbRow In lstRows
            dgvEvt.Rows.Add(dbRow.Count, dbRow.SystemPath, dbRow.AlarmText, dbRow.Priority)
        Next

        dgvEvt.ClearSelection()

        btnRefresh.Enabled = True
        nudCount.Enabled = True
        dtpFrom.Enabled = True
        dtpTo.Enabled = True
    End Sub
End Class
