' Shows the rows of the logged-entities table in a grid, reading them on a background worker so
' the form stays responsive. Form load and the refresh button both call ReadNewData, which clears
' the grid, disables refresh and starts the worker. DoWork fills the shared DataTable and signals
' errors and the database version through progress codes. RunWorkerCompleted binds the table and
' re-enables refresh. The meter management button is shown only when the replacement table exists,
' and it is enabled only while exactly one row is selected.
Imports System.Data.SqlClient

Public Class frmSqlEntity

#Region "Declarations"

    Dim clsFunc As New ClassFunc
    ''' <summary>
    ''' The same table is reused on every refresh: its columns are created once and only its rows
    ''' are cleared.
    ''' </summary>
    Dim dt As New DataTable
    Public lstRows As New List(Of SqlMeter)
    ''' <summary>
    ''' Makes sure the title update (progress code 2) is sent only once for this form instance.
    ''' </summary>
    Dim bolDbVer As Boolean = False
    Dim bolMeterTableExists = False

#End Region

#Region "Form"
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            'Cancels the thread on close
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

#Region "Procedures"

    'Clears the grid and starts reading the data
    Private Sub ReadNewData()
        dgvEvt.DataSource = Nothing

        btnRefresh.Enabled = False

        ' RunWorkerAsync throws if the worker is still busy, so refresh stays disabled until
        ' RunWorkerCompleted turns it back on.
        bgWork.RunWorkerAsync()
        'Starts the thread

    End Sub

    ' Executes on bgWork.RunworkerAsync()
    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork

        ' With no version stored yet, the title is reported only if GetDbVersion succeeds;
        ' otherwise the stored version is reported once.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If Not bolDbVer Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If

        ' Checked on every run; the result is used in RunWorkerCompleted to decide whether to show
        ' the meter management button.
        bolMeterTableExists = clsFunc.GetTableExists("tbMeterReplacement")

        Try
            'Open a new connection
            Using FOB_connection As New SqlConnection()
            'sets the connection string
            FOB_connection.ConnectionString = m_ReportDBConnectionString
            'Creates the command variable
            Dim cmd As New SqlCommand
            'Opens the connection
            FOB_connection.Open()
            'Set the query
            cmd.Connection = FOB_connection
            cmd.CommandText = "SELECT * from tbLoggedEntities ORDER BY ID ASC"
            'Executes command and reads result
            Dim dReader As SqlDataReader = cmd.ExecuteReader()

            ' Clear keeps the columns, so CreateDataTable only adds them on the first read.
            dt.Clear()

            Dim iColumn As Int32 = dReader.FieldCount
            CreateDataTable(dReader)
            While dReader.Read()
                Dim objRows As DataRow = dt.NewRow()
                For i = 0 To iColumn - 1
                    ' Null fields are skipped, which leaves the new row's column at its default
                    ' null value.
                    If Not IsDBNull(dReader(i)) Then objRows(i) = dReader(i)
                Next

                dt.Rows.Add(objRows)
            End While

            'Closes the reader
            dReader.Close()
            'Closes the connection
            FOB_connection.Close()
            FOB_connection.Dispose()
            End Using

        Catch ex As Exception
            ' Code 1 carries the exception message as the user state to the UI thread.
            bgWork.ReportProgress(1, ex.Message)
        End Try

    End Sub

    'Executes on bgWork.ReportProgress
    'In case an error is reported the message gets shown here too
    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        ' Code 1 means an error message and code 2 means the version is ready for the title.
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Logged Entities - Db Version " & m_strDbVersion
        End If
    End Sub

    'Executed when the bgWork.runworkerasync() completes
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Controls are bound here and not in DoWork, because this handler runs on the UI thread.
        dgvEvt.DataSource = dt
        dgvEvt.ClearSelection()

        ' Each column is sized to its content and then locked against user resizing.
        For c = 0 To dgvEvt.Columns.Count - 1
            dgvEvt.AutoResizeColumn(c, DataGridViewAutoSizeColumnMode.AllCells)
            dgvEvt.Columns(c).Resizable = DataGridViewTriState.False
        Next
        dgvEvt.ClearSelection()

        If bolMeterTableExists Then
            btnMeterManagement.Visible = True
        End If

        btnRefresh.Enabled = True
    End Sub

    'Creates the data table
    Private Sub CreateDataTable(ByVal SQLdr As SqlDataReader)
        ' Column names and CLR types come from the reader on the first load; later loads assume
        ' the same column layout.
        If dt.Columns.Count <= 0 Then
            For c = 0 To SQLdr.FieldCount - 1
                dt.Columns.Add(SQLdr.GetName(c), SQLdr.GetFieldType(c))
            Next
        End If
    End Sub

    Private Sub dgvEvt_SelectionChanged(sender As Object, e As EventArgs) Handles dgvEvt.SelectionChanged
        If dgvEvt.SelectedRows.Count = 1 Then
            btnMeterManagement.Enabled = True
        Else
            btnMeterManagement.Enabled = False
        End If
    End Sub

#End Region

    Private Sub btnMeterManagement_Click(sender As Object, e As EventArgs) Handles btnMeterManagement.Click
        Try
            ' The ID comes from the first cell and the key from cell index 10; failures such as a
            ' missing cell are caught and shown below.
            Dim intID As Int32 = dgvEvt.SelectedRows(0).Cells(0).Value
            Dim strKey As String = dgvEvt.SelectedRows(0).Cells(10).Value

            Dim frm As New frmSqlMeterManagement(intID, strKey)
            frm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error opening Meter Management", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
