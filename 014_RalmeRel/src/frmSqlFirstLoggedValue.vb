' Lists each logged entity's earliest log time stamp in a grid. Form load and Refresh both call
' ReadNewData, which unbinds the grid, makes sure the shared DataTable has its columns, disables
' Refresh and starts the background worker. DoWork fills that table off the UI thread and signals
' the UI through progress codes: 1 carries an error message and 2 asks for the title to show the
' database version. RunWorkerCompleted binds the table, lays out the columns and enables Refresh
' again.
Imports System.Data.SqlClient

Public Class frmSqlFirstLoggedValue
    Dim clsFunc As New ClassFunc
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Any exception from the cancel request is ignored, so the form still closes.
            bgWork.CancelAsync()
        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' One table is kept for the form's lifetime; its columns are created once and its rows are
    ''' cleared on each read.
    ''' </summary>
    Dim dt As New DataTable
    Public lstRows As New List(Of SqlMeter)
    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Clear Datagrid
        ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ReadNewData()
    End Sub

    Private Sub ReadNewData()
        dgvEvt.DataSource = Nothing
        CreateDataTable()
        ' Refresh stays disabled while the worker runs, because calling RunWorkerAsync on a busy
        ' worker throws.
        btnRefresh.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' If the version is already known, this flag limits the title update to the first read.
    ''' </summary>
    Dim bolDbVer As Boolean = False
    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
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

            Using cnStr As New SqlConnection
            cnStr.ConnectionString = m_ReportDBConnectionString

            Using cmd = New SqlCommand
            cnStr.Open()
            cmd.Connection = cnStr
            cmd.CommandTimeout = 90000
            ' Because of the left outer join, log rows with no matching entity are grouped
            ' together under a null ID and Path. Results are sorted by earliest time stamp.
            cmd.CommandText = "SELECT MIN(dbo.tbLogTimeValues.DateTimeStamp) AS DateTimeStamp, dbo.tbLoggedEntities.ID, dbo.tbLoggedEntities.Path" &
                                " FROM dbo.tbLogTimeValues LEFT OUTER JOIN" &
                                " dbo.tbLoggedEntities ON dbo.tbLogTimeValues.ParentID = dbo.tbLoggedEntities.ID" &
                                " GROUP BY dbo.tbLoggedEntities.ID, dbo.tbLoggedEntities.Path" &
                                " ORDER BY DateTimeStamp"

            Using dr = cmd.ExecuteReader

            ' Rows are cleared here, so a refresh replaces the earlier results instead of
            ' appending to them.
            dt.Clear()
            While dr.Read
                dt.Rows.Add(New Object() {clsFunc.CheckDbNull(dr(0)), Convert.ToInt32(clsFunc.CheckDbNull(dr(1))), clsFunc.CheckDbNull(dr(2))})
            End While
            dr.Close()
            End Using
            cnStr.Close()

            cnStr.Dispose()
            End Using
            End Using

        Catch ex As Exception
            ' The message goes to the UI thread as UserState, where ProgressChanged shows it. Any
            ' rows already read stay in the table.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub


    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(CStr(e.UserState), "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - First time stamp for each log - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        dgvEvt.DataSource = dt
        dgvEvt.ClearSelection()


        dgvEvt.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Columns are addressed by position, in the order CreateDataTable adds them: time stamp,
        ' ID, then Path, which fills the remaining width.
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
        ' This guard stops later refreshes from adding the same column names again, which would
        ' throw.
        If dt.Columns.Count <= 0 Then
            dt.Columns.Add("DateTimeStamp", Type.GetType("System.String"))
            dt.Columns.Add("ID", Type.GetType("System.Int32"))
            dt.Columns.Add("Path", Type.GetType("System.String"))
        End If
    End Sub

End Class
