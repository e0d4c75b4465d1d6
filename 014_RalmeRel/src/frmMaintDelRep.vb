' A maintenance form that lists the rows of tbReportGroups in a grid with a tick-box column and
' deletes the ticked report groups together with their parameter rows. Loading calls ReadNewData,
' which starts bgWork to fill the shared DataTable off the UI thread. The table is bound to the
' grid only in bgWork's completion handler. Deleting gathers the ticked IDs into strIds and
' lstIds, and bgWorkDel runs both DELETE statements in one transaction. When it finishes,
' ReadNewData reloads the grid. Each worker reports status and errors through ProgressChanged
' codes.
Imports System.Data.SqlClient
Imports System.Security.AccessControl
Imports System.ComponentModel

Public Class frmMaintDelRep

    Dim clsFunc As New ClassFunc
    Dim dt As New DataTable
    Public lstRows As New List(Of SqlReportGroup)
    ''' <summary>
    ''' Set once the version has been pushed to the title bar, so later reloads do not report it
    ''' again.
    ''' </summary>
    Dim bolDbVer As Boolean = False
    Dim strIds As String = ""
    Dim lstIds As New List(Of Object)

    Private Sub CreateDataTable()
        ' Columns are added only on the first call, because adding a column name that already
        ' exists throws on every reload.
        If dt.Columns.Count <= 0 Then
            ' The grid code depends on this order: index 0 is the editable tick box and index 1 is
            ' the hidden ID.
            dt.Columns.Add("Select", GetType(Boolean))
            dt.Columns.Add("ID", GetType(String))
            dt.Columns.Add("UserReportName", GetType(String))
            dt.Columns.Add("SSRSReportLink", GetType(String))
            dt.Columns.Add("isDashboard", GetType(Boolean))
            dt.Columns.Add("isSystemOwned", GetType(Boolean))
            dt.Columns.Add("isWinESLinked", GetType(Boolean))
        End If
    End Sub

    Private Sub frmMaintDelETLog_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frmBase.EnblMaintBtns(True)
        GC.Collect()
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            ' Any exception from the cancel request is swallowed so the form still closes.
            bgWork.CancelAsync()
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub frmSqlEvtLog_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ReadNewData()
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        If MessageBox.Show("Are you sure you want to delete the reference to the selected report?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            strIds = ""
            lstIds.Clear()
            ' Both buttons stay disabled until bgWorkDel completes, or until no ticked row is
            ' found.
            btnClose.Enabled = False
            btnDelete.Enabled = False
            For Each dr As DataGridViewRow In dgv.Rows
                ' Cell 0 is the Select tick box and cell 1 holds the row's ID.
                If dr.Cells(0).Value = True Then
                    ' Example: with two rows ticked, strIds becomes "@id0,@id1," and lstIds holds
                    ' their two IDs in the same order.
                    strIds &= "@id" & lstIds.Count & ","
                    lstIds.Add(dr.Cells(1).Value)
                End If
            Next
            strIds = strIds.Trim(",")
            ' An empty string means nothing was ticked, so the buttons are restored and nothing
            ' runs. Otherwise the list is wrapped as "(@id0,@id1)" for the IN clauses.
            If strIds <> "" Then
                strIds = "(" & strIds.Trim(",") & ")"
                bgWorkDel.RunWorkerAsync()
            Else
                btnClose.Enabled = True
                btnDelete.Enabled = True
            End If
        End If
    End Sub

    Private Sub ReadNewData()
        ' The grid is unbound before the worker clears and refills dt on another thread.
        dgv.DataSource = Nothing
        CreateDataTable()

        btnDelete.Enabled = False
        ' Delete is enabled again only in bgWork_RunWorkerCompleted.
        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' If no version is known yet, the title is updated only when GetDbVersion returns True. If
        ' a version is already known, it is shown once, guarded by bolDbVer.
        If m_strDbVersion = "" Then
            If (clsFunc.GetDbVersion()) Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        ElseIf Not bolDbVer Then
            bgWork.ReportProgress(2)
            bolDbVer = True
        End If

        Try
            Using myConnection As New System.Data.SqlClient.SqlConnection
            myConnection.ConnectionString = m_ReportDBConnectionString
            Dim myCommand As New SqlCommand
            myConnection.Open()
            myCommand.Connection = myConnection
            myCommand.CommandText = "SELECT * from tbReportGroups ORDER BY UserReportName ASC"
            Dim myReader As System.Data.SqlClient.SqlDataReader
            myReader = myCommand.ExecuteReader()
            ' Only rows are cleared, so the columns built by CreateDataTable remain.
            dt.Clear()
            Do While myReader.Read()
                ' Reader columns 0 to 5 are mapped by position to ID through isWinESLinked, so the
                ' table's column order must match.
                dt.Rows.Add(False, myReader(0), myReader(1), myReader(2), myReader(3), myReader(4), myReader(5))
            Loop
            myReader.Close()
            myConnection.Close()
            myConnection.Dispose()
            End Using
        Catch ex As Exception
            ' Code 1 carries the error text. Rows read before the failure stay in dt and are still
            ' bound on completion.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub
    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Reports - Db Version " & m_strDbVersion
        End If
    End Sub
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        dgv.DataSource = dt
        ' The ID is kept for deletion but hidden from the user.
        dgv.Columns(1).Visible = False
        dgv.ClearSelection()
        For lngC As Integer = 0 To dgv.Columns.Count - 1
            dgv.Columns(lngC).SortMode = DataGridViewColumnSortMode.Programmatic
            dgv.AutoResizeColumn(lngC, DataGridViewAutoSizeColumnMode.AllCells)
            dgv.Columns(lngC).Resizable = DataGridViewTriState.False
            dgv.Columns(lngC).ReadOnly = True
        Next
        ' After every column is made read-only in the loop, only the tick-box column is reopened
        ' for editing.
        dgv.Columns(0).ReadOnly = False
        dgv.ClearSelection()
        btnDelete.Enabled = True
    End Sub
    Private Sub bgWorkDel_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkDel.DoWork
        Try
            Using myConnection As New System.Data.SqlClient.SqlConnection
            myConnection.ConnectionString = m_ReportDBConnectionString
            Dim myCommand As New SqlCommand
            myConnection.Open()
            myCommand.Connection = myConnection
            ' Both deletes share this transaction, so either both are committed or neither is.
            myCommand.Transaction = myConnection.BeginTransaction()
            myCommand.CommandTimeout = 90000
            For intP As Integer = 0 To lstIds.Count - 1
                ' The parameter names match the placeholders built in btnDelete_Click, so the ID
                ' values never enter the SQL text itself.
                myCommand.Parameters.AddWithValue("@id" & intP, lstIds(intP))
            Next

            bgWorkDel.ReportProgress(1, "Executing query 1/2 - Deleting parameters")
            ' Parameter rows whose ReportGroup matches are removed before the groups themselves.
            myCommand.CommandText = "DELETE FROM tbReportParameters WHERE ReportGroup IN " & strIds
            myCommand.ExecuteNonQuery()

            bgWorkDel.ReportProgress(2, "Executing query 2/2 - Deleting reports")
            myCommand.CommandText = "DELETE FROM tbReportGroups WHERE ID IN " & strIds
            myCommand.ExecuteNonQuery()
            ' Commit is reached only if both statements succeed. On an exception, disposing the
            ' connection ends the uncommitted transaction.
            myCommand.Transaction.Commit()

            myConnection.Close()
            myConnection.Dispose()
            End Using

        Catch ex As Exception
            ' Code 100 is reserved for errors, while codes 1 and 2 are step messages.
            bgWorkDel.ReportProgress(100, ex.Message)
        End Try
    End Sub

    Private Sub bgWorkDel_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkDel.ProgressChanged
        If e.ProgressPercentage < 100 Then
            lblProgress.Text = e.UserState
        Else
            MessageBox.Show(e.UserState, "Error deleting data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub bgWorkDel_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkDel.RunWorkerCompleted
        ' The grid reloads whether or not the delete succeeded. ReadNewData re-enables Delete
        ' itself when the read completes.
        ReadNewData()
        btnClose.Enabled = True
        lblProgress.Text = ""
    End Sub
End Class
