' Shows the rows of tbReportGroups in a grid and lets the user reset every isWinEsLinked flag,
' running all database work on two BackgroundWorker components so the form stays responsive.
' ReadNewData clears the grid and lstRows, bgWork fills lstRows off the UI thread, and its
' completion handler copies the list into dgvEvt. Progress code 1 carries an error message and
' code 2 asks the UI thread to show the database version in the title. A resync runs bgWorkChange,
' whose completion reloads the grid when the update succeeded and bgWork is idle.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmSqlReports
    Dim clsFunc As New ClassFunc
    ''' <summary>
    ''' Written by bgWork's worker thread and read in its completion handler on the UI thread.
    ''' </summary>
    Public lstRows As New List(Of SqlReportGroup)
    ''' <summary>
    ''' Makes the title update happen once per form instance, not on every refresh.
    ''' </summary>
    Dim bolDbVer As Boolean = False
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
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
        Me.dgvEvt.Rows.Clear()
        lstRows.Clear()
        ' Refresh stays disabled until the load completes, because RunWorkerAsync throws if bgWork
        ' is still busy.
        Me.btnRefresh.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub
    Private Sub bgWork_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWork.DoWork
        ' If no version is known yet, GetDbVersion fetches it and the title changes only when that
        ' returns True; a version already known is shown once.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        ElseIf Not bolDbVer Then
            bgWork.ReportProgress(2)
            bolDbVer = True
        End If
        Try
            Using DbConn As New SqlClient.SqlConnection
            DbConn.ConnectionString = m_ReportDBConnectionString
            Dim OdbcCmd As New SqlCommand
            DbConn.Open()
            OdbcCmd.Connection = DbConn
            OdbcCmd.CommandText = "SELECT * from tbReportGroups ORDER BY UserReportName ASC"
            Dim OdbReader As SqlDataReader = OdbcCmd.ExecuteReader()
            While OdbReader.Read
                Dim Row As New SqlReportGroup
                ' Columns are read by position 0 to 5, so the table's column order must match; a
                ' DBNull in any of them throws, leaving lstRows with the rows read before it.
                Row.ID = OdbReader(0)
                Row.UserReportName = OdbReader(1)
                Row.SSRSReportLink = OdbReader(2)
                Row.isDashBoard = OdbReader(3)
                Row.isSystemOwned = OdbReader(4)
                Row.isWinEsLinked = OdbReader(5)
                lstRows.Add(Row)
            End While
            OdbReader.Close()
            DbConn.Close()
            DbConn.Dispose()
            End Using
        Catch ex As Exception
            ' The error goes to the UI thread as progress code 1, so DoWork ends normally and the
            ' completion handler still shows any rows read and re-enables Refresh.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub
    Private Sub bgWork_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Report Group" + " - Db Version " + m_strDbVersion
        End If
    End Sub
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Runs on the UI thread, so it can fill dgvEvt directly.
        For Each rowData In lstRows
            ' Mono: its check box cells show only Boolean values ticked, not the text "True"
            dgvEvt.Rows.Add(rowData.ID,
                            rowData.UserReportName,
                            rowData.SSRSReportLink,
                            CBool(rowData.isDashBoard),
                            CBool(rowData.isSystemOwned),
                            CBool(rowData.isWinEsLinked))
        Next
        Me.btnRefresh.Enabled = True
    End Sub

    Private Sub btnResync_Click(sender As Object, e As EventArgs) Handles btnResync.Click
        If MessageBox.Show("By resyncing reports to the ES, all values in ""isWinEsLinked"" will be set to ""False""." + Environment.NewLine + Environment.NewLine +
                            "This will make the agent check if all reports are present in the ES on next update which happens after max 5 minutes." + Environment.NewLine + Environment.NewLine +
                            "Are you sure you want to do this?", "Resync reports to ES", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Both buttons stay disabled while the update runs, so no worker can be started a
            ' second time.
            Me.btnRefresh.Enabled = False
            Me.btnResync.Enabled = False
            bgWorkChange.RunWorkerAsync()
        End If
    End Sub

    Private Sub bgWorkChange_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWorkChange.DoWork
        'Change all isWinEsLinked to 0
        Try
            Using DbConn As New SqlClient.SqlConnection
            DbConn.ConnectionString = m_ReportDBConnectionString
            Dim OdbcCmd As New SqlCommand
            DbConn.Open()
            OdbcCmd.Connection = DbConn
            OdbcCmd.CommandText = "UPDATE tbReportGroups SET isWinEsLinked = 0 WHERE isWinEsLinked = 1"
            OdbcCmd.ExecuteNonQuery()
            DbConn.Close()
            DbConn.Dispose()
            End Using
            ' Set only when the update finished; after an exception Result stays Nothing, which
            ' the completion handler uses to skip the reload.
            e.Result = True
        Catch ex As Exception
            bgWorkChange.ReportProgress(1, ex.Message)
        End Try
    End Sub

    Private Sub bgWorkChange_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgWorkChange.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error writing data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub bgWorkChange_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgWorkChange.RunWorkerCompleted
        dgvEvt.ClearSelection()
        Me.btnRefresh.Enabled = True
        Me.btnResync.Enabled = True
        ' Reloads only after a successful update and only when no load is running, since
        ' ReadNewData would otherwise clear lstRows mid-read and RunWorkerAsync would throw.
        If e.Error Is Nothing AndAlso e.Result IsNot Nothing AndAlso Not bgWork.IsBusy Then
            ReadNewData()
        End If
    End Sub
End Class
