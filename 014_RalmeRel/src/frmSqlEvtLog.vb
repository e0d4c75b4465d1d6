''' <summary>
''' Shows the newest 1000 rows of tbEventLogs in a grid, reading them on a BackgroundWorker. Load
''' and Refresh both go through ReadNewData, which empties the grid and lstRows, disables Refresh
''' and starts the worker. DoWork fills lstRows off the UI thread and sends errors (code 1) and the
''' database version (code 2) through ReportProgress, because only ProgressChanged may touch the
''' form. RunWorkerCompleted then copies lstRows into the grid and re-enables Refresh, so the UI
''' reads the shared list only after the worker has finished with it.
''' </summary>
Public Class frmSqlEvtLog
    Dim clsFunc As New ClassFunc
    Public lstRows As New List(Of SqlEvtLogRow)
    ''' <summary>
    ''' Set once the version title has been reported, so later refreshes skip it.
    ''' </summary>
    Dim bolDbVer As Boolean = False

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' CancelAsync throws when the worker does not support cancellation; the empty Catch
            ' lets the form close anyway.
            bgWork.CancelAsync()
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ReadNewData()
    End Sub

    Private Sub ReadNewData()
        dgvEvtLog.Rows.Clear()
        lstRows.Clear()
        ' Keeps a second RunWorkerAsync from starting while the worker is busy, which would throw.
        btnRefresh.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' With no stored version, the title updates only if clsFunc.GetDbVersion returns True;
        ' with a stored version, it is reported on the first run only.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion = True Then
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
            Using SqlConn As New SqlClient.SqlConnection
            SqlConn.ConnectionString = m_ReportDBConnectionString
            Using SqlCmd As New SqlClient.SqlCommand
            Dim SqlReader As SqlClient.SqlDataReader
            SqlConn.Open()
            SqlCmd.Connection = SqlConn
            ' Columns below are read by position 0 to 10, so the mapping depends on the table's
            ' column order.
            SqlCmd.CommandText = "SELECT TOP 1000 * from tbEventLogs ORDER BY SeqNo DESC"
            SqlReader = SqlCmd.ExecuteReader
            While SqlReader.Read
                Dim row As New SqlEvtLogRow
                With row
                    .ID = SqlReader.Item(0)
                    .StartTime = SqlReader.Item(1)
                    .EndTime = SqlReader.Item(2)
                    .EventType = SqlReader.Item(3)
                    ' Only Descr is checked for DBNull; it is shown as the text "NULL".
                    If IsDBNull(SqlReader.Item(4)) Then
                        .Descr = "NULL"
                    Else
                        .Descr = SqlReader.Item(4)
                    End If
                    .Status = SqlReader.Item(5)
                    .ServerType = SqlReader.Item(6)
                    .ReadInterval = SqlReader.Item(7)
                    .NumberOfRecords = SqlReader.Item(8)
                    .TotalReadTime = SqlReader.Item(9)
                    .SeqNo = SqlReader.Item(10)
                End With
                lstRows.Add(row)
            End While
            SqlReader.Close()
            SqlConn.Close()
            SqlConn.Dispose()
            End Using
            End Using
        Catch ex As Exception
            ' Rows read before the failure stay in lstRows, so the grid may show a partial list.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Event Log - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        For Each r In lstRows
            dgvEvtLog.Rows.Add(r.ID, r.StartTime, r.EndTime, r.EventType, r.Descr,
                               r.Status, r.ServerType, r.ReadInterval, r.NumberOfRecords,
                               r.TotalReadTime, r.SeqNo)
        Next
        ' Leaves no row highlighted after the reload.
        dgvEvtLog.ClearSelection()
        btnRefresh.Enabled = True
    End Sub
End Class
