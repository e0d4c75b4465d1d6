' Lists every logged entity of type trend.ETLog from the report database in a grid with a tick
' column, and deletes the ticked entities together with their logged data and related rows.
' Loading runs on bgWork: ReadNewData unbinds the grid and starts the worker, DoWork refills the
' shared DataTable dt, and RunWorkerCompleted binds it again and re-enables the buttons. Deleting
' starts in btnDelete_Click, which builds the ID and GUID lists kept in strIds and strGuids.
' bgWorkDel then runs the delete queries in a fixed order and calls ReadNewData when it completes.
' Both workers reach the UI only through ReportProgress codes.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class frmMaintDelETLog
    Private clsFunc As New ClassFunc
    ''' <summary>
    ''' Reused across reloads; DoWork fills it off the UI thread while the grid is unbound, and it
    ''' is bound again only in bgWork_RunWorkerCompleted.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Set once the title-update progress has been sent, so later reloads do not send it again.
    ''' </summary>
    Private bolDbVer As Boolean = False
    Private EtLogs As New List(Of EtLog)
    ''' <summary>
    ''' Holds a parenthesised, comma-separated ID list built in btnDelete_Click and read by
    ''' bgWorkDel_DoWork; strGuids below holds the quoted GUIDs in the same form.
    ''' </summary>
    Private strIds As String = ""
    Private strGuids As String = ""
    ''' <summary>
    ''' Refreshed on every load; decides whether the extra tbMeterReplacement delete runs.
    ''' </summary>
    Private bolMeterTableExists As Boolean = False

#Region "Functions & Subs"

    ''' <summary>
    ''' Adds the columns only on the first call. The column order matters: btnDelete_Click reads
    ''' cells 0 to 3 by index, and bgWork_RunWorkerCompleted leaves only column 0 editable.
    ''' </summary>
    Private Sub CreateDataTable()
        If dt.Columns.Count > 0 Then Exit Sub
        ' The Boolean column with a blank name is the tick box, so its header shows empty.
        dt.Columns.Add("     ", GetType(Boolean))
        dt.Columns.Add("EntityID", System.Type.GetType("System.Int32"))
        dt.Columns.Add("GUID", System.Type.GetType("System.String"))
        dt.Columns.Add("Path", System.Type.GetType("System.String"))
        dt.Columns.Add("LogPoint", System.Type.GetType("System.String"))
        dt.Columns.Add("Description", System.Type.GetType("System.String"))
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmMaintDelETLog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Calls EnblMaintBtns on frmBase with True when this form closes.
        frmBase.EnblMaintBtns(True)
        GC.Collect()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' If the worker does not accept cancellation this call throws; the empty Catch lets
            ' the form close anyway.
            bgWork.CancelAsync()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    Private Sub frmSqlEvtLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ReadNewData()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Any answer but Yes leaves everything unchanged.
        If MessageBox.Show("Are you sure you want to delete the reference and data " & _
                           "from the selected Extended Trend?", "Confirm deletion", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        Dim etLogItem As EtLog
        ' The list and both strings are appended to below, so values from an earlier delete are
        ' cleared first.
        EtLogs.Clear()
        strIds = ""
        strGuids = ""
        ' Both buttons stay off during the delete and the reload that follows it.
        btnClose.Enabled = False
        btnDelete.Enabled = False
        For Each r As DataGridViewRow In dgv.Rows
            ' Only rows whose tick cell holds True are collected.
            If r.Cells(0).Value = True Then
                etLogItem = New EtLog
                etLogItem.ID = r.Cells(1).Value
                etLogItem.GUID = r.Cells(2).Value
                etLogItem.Path = r.Cells(3).Value
                EtLogs.Add(etLogItem)
                strIds &= etLogItem.ID & ","
                ' Each GUID is quoted, with any embedded single quote doubled, so ab'c is added as
                ' 'ab''c'.
                strGuids &= "'" & Replace(etLogItem.GUID, "'", "''") & "',"
            End If
        Next
        If EtLogs.Count > 0 Then
            ' Trim drops the trailing comma, so IDs 4 and 9 collected as "4,9," become "(4,9)".
            strIds = "(" & strIds.Trim(","c) & ")"
            strGuids = "(" & strGuids.Trim(","c) & ")"
            bgWorkDel.RunWorkerAsync()
            Exit Sub
        End If
        ' When nothing is ticked no worker starts, so the buttons are turned back on here.
        btnClose.Enabled = True
        btnDelete.Enabled = True
    End Sub

    Private Sub ReadNewData()
        dgv.DataSource = Nothing
        chkAll.Checked = False
        CreateDataTable()
        btnDelete.Enabled = False
        ' RunWorkerAsync throws if bgWork is still busy.
        bgWork.RunWorkerAsync()
    End Sub

#Region "BgWorker 1"

    Private Sub bgWork_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' If no version has been read yet, the title update is reported only when GetDbVersion
        ' returns True; otherwise it is reported once, on the first load.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion Then
                ' Code 2 tells ProgressChanged to put the version in the title.
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If Not bolDbVer Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If
        bolMeterTableExists = clsFunc.GetTableExists("tbMeterReplacement")
        Dim dbConn As New SqlConnection
        Dim sqlRead As SqlClient.SqlDataReader = Nothing
        Try
            dbConn.ConnectionString = m_ReportDBConnectionString
            Dim sqlComm As New SqlClient.SqlCommand
            dbConn.Open()
            sqlComm.Connection = dbConn
            sqlComm.CommandText = "SELECT ID, GUID, Path, LogPoint, Descr " & _
            "FROM tbLoggedEntities " & _
            "WHERE Type = 'trend.ETLog' " & _
            "ORDER BY Path"
            sqlRead = sqlComm.ExecuteReader
            ' Clear removes the old rows but keeps the columns made by CreateDataTable.
            dt.Clear()
            While sqlRead.Read
                ' False fills the tick column, and the ID is converted to match the Int32 EntityID
                ' column.
                dt.Rows.Add(New Object() {False, _
                                          Convert.ToInt32(sqlRead(0)), _
                                          sqlRead(1), sqlRead(2), _
                                          sqlRead(3), sqlRead(4)})
            End While
            sqlRead.Close()
            dbConn.Close()
            dbConn.Dispose()
        Catch ex As Exception
            If sqlRead IsNot Nothing Then sqlRead.Close()
            dbConn.Dispose()
            ' Code 1 carries the error text; the worker still completes normally, so the grid
            ' binds whatever rows were read before the failure.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' Update Title including DbVersion
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Trend Log Relation - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Binding happens here on the UI thread, after DoWork has finished writing dt.
        dgv.DataSource = dt
        dgv.ClearSelection()
        ' Each column is sized to its content and fixed in width. All columns are made read-only,
        ' then column 0 is reopened so that only the tick can change.
        For i As Integer = 0 To dgv.Columns.Count - 1
            dgv.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
            dgv.Columns(i).Resizable = DataGridViewTriState.False
            dgv.Columns(i).ReadOnly = True
        Next
        dgv.Columns(0).ReadOnly = False
        dgv.ClearSelection()
        btnDelete.Enabled = True
        btnClose.Enabled = True
        chkAll.Visible = True
        ' Select-all is usable only when there are rows.
        If dgv.RowCount > 0 Then
            chkAll.Enabled = True
        Else
            chkAll.Enabled = False
        End If
    End Sub

#End Region
#Region "BgWorkerDel 2"

    Private Sub bgWorkDel_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkDel.DoWork
        Dim dbConn As New SqlConnection
        Try
            dbConn.ConnectionString = m_ReportDBConnectionString
            Dim sqlComm As New SqlClient.SqlCommand
            dbConn.Open()
            sqlComm.Connection = dbConn
            ' CommandTimeout is in seconds, so each query may run for up to 25 hours.
            sqlComm.CommandTimeout = 90000
            bgWorkDel.ReportProgress(1, "Executing query 1/11 - Deleting logged data")
            ' ID-keyed tables are matched against strIds and GUID-keyed ones against strGuids.
            sqlComm.CommandText = "DELETE FROM tbLogTimeValues WHERE ParentID IN " & strIds
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(2, "Executing query 2/11 - Deleting log server object")
            sqlComm.CommandText = "DELETE FROM tbServerObjects WHERE GUID IN " & strGuids
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(3, "Executing query 3/11 - Deleting log point")
            sqlComm.CommandText = "DELETE FROM tbLogPointEntities WHERE GUID IN " & strGuids
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(4, "Executing query 4/11 - Deleting log")
            sqlComm.CommandText = "DELETE FROM tbLoggedEntities WHERE GUID IN " & strGuids
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(5, "Executing query 5/11 - Deleting entity data")
            sqlComm.CommandText = "DELETE FROM tbEntityData WHERE EntityID IN " & strIds
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(6, "Executing query 6/11 - Deleting log relation")
            sqlComm.CommandText = "DELETE FROM tbTrendLogRelation WHERE GUID IN " & strGuids
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(7, "Executing query 7/11 - Cleaning tree structure")
            ' Each pass deletes Folder rows that no row names as its ParentGUID. Because removing
            ' a folder can leave its parent childless, the loop repeats until none remain. For
            ' example, a folder holding only a deleted log goes on the first pass, and its parent
            ' goes on the second if it had no other children. This must follow query 6, which
            ' removes the log rows.
            sqlComm.CommandText = "WHILE ((SELECT COUNT(GUID) from tbTrendLogRelation WHERE GUID not in (SELECT DISTINCT ParentGUID from tbTrendLogRelation " & _
                                  "WHERE ParentGUID IS NOT NULL) AND Type = 'system.base.Folder') > 0) " & _
                                  vbTab & "DELETE from tbTrendLogRelation WHERE GUID not in (SELECT DISTINCT " & _
                                  "ParentGUID from tbTrendLogRelation WHERE ParentGUID IS NOT NULL) AND " & _
                                  "Type = 'system.base.Folder'"
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(8, "Executing query 8/11 - Deleting meter")
            ' Queries 9 and 10 select rows whose GUID is no longer in tbMeter, so they depend on
            ' this delete running first.
            sqlComm.CommandText = "DELETE FROM tbMeter WHERE LoggedEntityGUID IN " & strGuids
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(9, "Executing query 9/11 - Deleting meter server object")
            ' Removes energy.meter server objects with no matching tbMeter row, including any that
            ' were already orphaned.
            sqlComm.CommandText = "DELETE FROM tbServerObjects WHERE GUID NOT IN (SELECT GUID FROM tbMeter) " & _
            "AND TYPE LIKE 'energy.meter.%'"
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(10, "Executing query 10/11 - Deleting entity relation")
            sqlComm.CommandText = "DELETE FROM tbEntityRelation WHERE GUID NOT IN (SELECT GUID FROM tbMeter) " & _
            "AND EntityType = 'Meter'"
            sqlComm.ExecuteNonQuery()
            bgWorkDel.ReportProgress(11, "Executing query 11/11 - Cleaning tree structure")
            ' Runs the same repeated pruning as query 7, this time on Site rows in
            ' tbEntityRelation after the Meter rows are gone.
            sqlComm.CommandText = "WHILE ((SELECT COUNT(GUID) from tbEntityRelation WHERE GUID not in " & _
                          "(SELECT DISTINCT ParentGUID from tbEntityRelation WHERE " & _
                          "ParentGUID IS NOT NULL) AND EntityType = 'Site') > 0) " & _
                          vbTab & "DELETE from tbEntityRelation WHERE GUID not in (SELECT DISTINCT " & _
                          "ParentGUID from tbEntityRelation WHERE ParentGUID IS NOT NULL) AND EntityType = 'Site'"
            sqlComm.ExecuteNonQuery()
            ' Runs only if the table was found on the last load, since a DELETE on a missing table
            ' would raise an error.
            If bolMeterTableExists Then
                ' Code 12 is still below 100, so it is shown as label text.
                bgWorkDel.ReportProgress(12, "Special query - Cleaning Meter Replacement")
                sqlComm.CommandText = "DELETE FROM tbMeterReplacement WHERE EntityID IN " & strIds
                sqlComm.ExecuteNonQuery()
            End If
            dbConn.Close()
            dbConn.Dispose()
        Catch ex As Exception
            ' DoWork runs off the UI thread, so the message is passed to the UI through
            ' ProgressChanged. The connection is disposed on this path as well.
            dbConn.Dispose()
            ' An error stops the remaining queries. The ones already run stay applied, because no
            ' transaction is used.
            bgWorkDel.ReportProgress(100, ex.Message)
        End Try
    End Sub

    Private Sub bgWorkDel_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkDel.ProgressChanged
        ' Codes below 100 carry step labels; code 100 carries an error message.
        If e.ProgressPercentage < 100 Then
            lblProgress.Text = e.UserState
        Else
            MessageBox.Show(e.UserState, "Error deleting data", _
                                      MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub bgWorkDel_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkDel.RunWorkerCompleted
        ' ReadNewData turns btnDelete off again straight away until the list has reloaded.
        btnDelete.Enabled = True
        lblProgress.Text = ""
        ' Close and Delete are turned back on by bgWork_RunWorkerCompleted once the list has loaded.
        ReadNewData()
    End Sub

#End Region

    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        ' Sets every row's tick to match chkAll.
        For vbLoopCounter As Integer = 0 To dgv.RowCount - 1
            If chkAll.Checked = True Then
                dgv.Rows(vbLoopCounter).Cells(0).Value = True
            Else
                dgv.Rows(vbLoopCounter).Cells(0).Value = False
            End If
        Next
        If dgv.RowCount > 0 Then
            ' The current row index is saved so focus can return to the same row.
            Dim intRow As Integer = dgv.CurrentRow.Index
            ' Moving away and back ends the edit on the current cell, so the ticks set above are
            ' shown.
            dgv.CurrentCell = Nothing ' Mono: moving onto the new row adds a row to the bound table
            dgv.CurrentCell = dgv.Rows(intRow).Cells(0)
        End If
    End Sub

#End Region

End Class
