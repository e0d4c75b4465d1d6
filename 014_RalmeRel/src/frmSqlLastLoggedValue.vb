' Shows, for each logged entity, the newest timestamp found in the log-values table. Loading the
' form or pressing Refresh unbinds the grid, makes sure the three-column table exists, disables
' Refresh and starts the background worker. The worker may fetch the database version, then fills
' the shared table from a data reader. It talks to the UI thread through progress codes: 1 carries
' an error message and 2 updates the title. Only on completion is the table rebound to the grid,
' its columns laid out and Refresh re-enabled.
Imports System.Data.SqlClient

Public Class frmSqlLastLoggedValue
    Private clsFunc As New ClassFunc
    Private dt As New DataTable
    Public lstRows As New List(Of SqlMeter)
    ''' <summary>
    ''' Set once the title has been refreshed through progress code 2, so later refreshes with a
    ''' known version do not send it again.
    ''' </summary>
    Private bolDbVer As Boolean = False

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' CancelAsync throws InvalidOperationException when the worker does not support
            ' cancellation; swallowing it lets the form close regardless.
            bgWork.CancelAsync()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles Me.Load
        ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ReadNewData()
    End Sub

    Private Sub ReadNewData()
        ' Unbinding first keeps the grid from reading the table while the worker thread clears and
        ' refills it.
        dgvEvt.DataSource = Nothing
        CreateDataTable()
        ' RunWorkerAsync throws if the worker is still busy, so Refresh stays disabled until
        ' RunWorkerCompleted.
        btnRefresh.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        '   Get Db Version
        If m_strDbVersion = "" Then
            ' get Db Version
            If clsFunc.GetDbVersion Then
                ' The title is set from ProgressChanged, which runs on the UI thread, rather than
                ' from this worker thread.
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If bolDbVer = False Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If

        Dim cnSQL As New SqlConnection
        Dim dr As SqlDataReader = Nothing
        Try

            cnSQL.ConnectionString = m_ReportDBConnectionString
            Dim cmd As New SqlCommand
            Dim strSQLWhere As String = ""

            ' The LEFT OUTER JOIN keeps values whose ParentID has no entity row; those fall into
            ' one group with null ID and Path. Rows come out oldest first.
            strSQLWhere = "SELECT MAX(dbo.tbLogTimeValues.DateTimeStamp) AS DateTimeStamp, dbo.tbLoggedEntities.ID, dbo.tbLoggedEntities.Path " & _
            "FROM dbo.tbLogTimeValues LEFT OUTER JOIN dbo.tbLoggedEntities ON dbo.tbLogTimeValues.ParentID = dbo.tbLoggedEntities.ID " & _
            "GROUP BY dbo.tbLoggedEntities.ID, dbo.tbLoggedEntities.Path " & _
            "ORDER BY DateTimeStamp"

            cnSQL.Open()
            cmd.Connection = cnSQL
            cmd.CommandTimeout = 90000



            cmd.CommandText = strSQLWhere

            dr = cmd.ExecuteReader()

            dt.Clear()
            While (dr.Read())

                ' Values are added in the column order set up by CreateDataTable: timestamp as
                ' string, ID as Int32, Path as string.
                dt.Rows.Add(clsFunc.CheckDbNull(dr(0)), Convert.ToInt32(clsFunc.CheckDbNull(dr(1))), clsFunc.CheckDbNull(dr(2)))
                '   mmm, looks ugly, dont it? But beats mucking around with 1700 rows in a recordset
                '   using SQLDataReader to minimise memory usage - no caching like DataTable fill seems to do...).
            End While

            dr.Close()
            cnSQL.Close()
            cnSQL.Dispose()

        Catch ex As Exception

            ' The worker still ends normally, so RunWorkerCompleted binds any rows read before the
            ' failure and re-enables Refresh.
            bgWork.ReportProgress(1, ex.Message)

        Finally
            ' Closes the reader and connection on the error path too.
            If dr IsNot Nothing Then dr.Close()
            cnSQL.Dispose()
        End Try

    End Sub


    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged

        If e.ProgressPercentage = 1 Then
            MessageBox.Show(CStr(e.UserState), "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Last time stamp for each log - Db Version " & m_strDbVersion
        End If

    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted

        '   fill dgv
        dgvEvt.DataSource = dt
        dgvEvt.ClearSelection()
        dgvEvt.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Indexes follow CreateDataTable's order, and Path takes the remaining width.
        dgvEvt.Columns(0).Width = 150
        dgvEvt.Columns(0).Resizable = DataGridViewTriState.True
        dgvEvt.Columns(1).Width = 50
        dgvEvt.Columns(1).Resizable = DataGridViewTriState.False
        dgvEvt.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgvEvt.Columns(2).Resizable = DataGridViewTriState.False
        dgvEvt.ClearSelection()

        btnRefresh.Enabled = True

    End Sub

    Private Sub CreateDataTable()
        ' Columns are added only on the first read. Later refreshes reuse them, and dt.Clear in
        ' the worker removes only rows.
        If Not dt.Columns.Count > 0 Then
            dt.Columns.Add("DateTimeStamp", Type.GetType("System.String"))
            dt.Columns.Add("ID", Type.GetType("System.Int32"))
            dt.Columns.Add("Path", Type.GetType("System.String"))
        End If
    End Sub

End Class
