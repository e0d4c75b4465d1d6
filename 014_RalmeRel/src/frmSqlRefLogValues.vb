' Lists the newest 1000 rows of tbRefLogTimeValues in a grid, by descending ID, and follows the
' same flow as the meters form. ReadNewData unbinds the grid, prepares the three string columns of
' the shared DataTable and starts the worker. DoWork reads the version and the rows off the UI
' thread. ProgressChanged shows errors or the version title, and RunWorkerCompleted rebinds the
' grid and re-enables refresh.
Imports System.Data.SqlClient

Public Class frmSqlRefLogValues
    Dim clsFunc As New ClassFunc
    Dim dt As New DataTable
    Public lstRows As New List(Of SqlMeter)
    ''' <summary>
    ''' Keeps the version title from being reported more than once per form instance.
    ''' </summary>
    Dim bolDbVer As Boolean = False

#Region "Form Events"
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
#End Region

#Region "Background Worker Events"
    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        'Get database version
        If m_strDbVersion = "" Then
            'Get database version because we don't have it yet
            If clsFunc.GetDbVersion Then
                ' Code 2 makes ProgressChanged write the version into the title; when GetDbVersion
                ' returns False, the next refresh retries.
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If bolDbVer = False Then
                'We have it, update the form
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If

        Dim CN As New Data.SqlClient.SqlConnection
        Dim cmd As New Data.SqlClient.SqlCommand
        Dim dataReader As Data.SqlClient.SqlDataReader = Nothing
        Try
            CN.ConnectionString = m_ReportDBConnectionString
            CN.Open()
            cmd.Connection = CN

            'Create command
            cmd.CommandText = "SELECT TOP 1000 * from tbRefLogTimeValues ORDER BY ID DESC"

            'Execute command
            dataReader = cmd.ExecuteReader()


            'Clean data table
            dt.Clear()

            'Read the recordsets.
            Do While dataReader.Read()
                ' Only the first three reader columns are kept, in the order RefIndex, ID, Date;
                ' every table column is a String, so each value must convert to String.
                dt.Rows.Add(dataReader.Item(0), dataReader.Item(1), dataReader.Item(2))
            Loop

            'Clean variables
            dataReader.Close()
            CN.Close()
            CN.Dispose()

        Catch ex As Exception
            ' Code 1 shows the message in a box on the UI thread. Completion still rebinds dt,
            ' which may hold rows from an earlier read if the failure came before dt.Clear.
            bgWork.ReportProgress(1, ex.Message)
        Finally
            If dataReader IsNot Nothing Then dataReader.Close()
            cmd.Dispose()
            CN.Dispose()
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Ref. Log Values - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        dgvEvt.DataSource = dt
        dgvEvt.ClearSelection()

        ' Each column is sized to its contents and then locked, and programmatic sort mode keeps
        ' header clicks from sorting.
        For i As Integer = 0 To dgvEvt.Columns.Count - 1
            dgvEvt.Columns(i).SortMode = DataGridViewColumnSortMode.Programmatic
            dgvEvt.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
            dgvEvt.Columns(i).Resizable = DataGridViewTriState.False
        Next

        dgvEvt.ClearSelection()
        btnRefresh.Enabled = True
    End Sub
#End Region

#Region "My Functions"
    Private Sub CreateDataTable()
        ' Adds the columns only when the table has none, so repeated refreshes don't duplicate
        ' them.
        If dt.Columns.Count <= 0 Then
            'RefIndex, ID, Date

            dt.Columns.Add("RefIndex", Type.GetType("System.String"))
            dt.Columns.Add("ID", Type.GetType("System.String"))
            dt.Columns.Add("Date", Type.GetType("System.String"))

        End If
    End Sub

    ''' <summary>
    ''' Refresh is disabled before RunWorkerAsync so that a second click can't start the worker
    ''' while it is busy, which would throw; RunWorkerCompleted enables it again.
    ''' </summary>
    Private Sub ReadNewData()
        'Reset datagridview
        dgvEvt.DataSource = Nothing

        'Create the data table
        CreateDataTable()

        'Disable button
        btnRefresh.Enabled = False

        'Launch background worker
        bgWork.RunWorkerAsync()
    End Sub
#End Region

End Class
