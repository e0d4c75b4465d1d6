' Lists the report database's extended trend logs in a checkbox grid and deletes the checked
' trends' stored values before or after a chosen moment. Loading and deleting each run on their
' own background worker, and they share the form fields holding the selected IDs, cut-off time and
' comparison sign. When a delete finishes it calls ReadNewData, so the grid reloads and the
' controls turn back on. After the two DELETE statements, a resource script with the IDs filled in
' is run through SQLCMD.EXE, and its output is kept for the report dialog.
Imports System.Data.Sql
Imports System.Data.SqlClient
Public Class frmMaintDelETLogRecords
    Private clsFunc As New ClassFunc
    ''' <summary>
    ''' The same table is kept across reloads, so columns are added once and rows are cleared and
    ''' refilled on each load.
    ''' </summary>
    Private dt As New DataTable
    Private dtLimit As Date = Nothing
    Private bolDbVer As Boolean = False
    Private EtLogs As New List(Of EtLog)
    Private strIds As String = ""
    Private strGuids As String = ""
    ''' <summary>
    ''' Comparison sign put into both DELETE statements; "&lt;" removes values older than the
    ''' cut-off and "&gt;" removes newer ones.
    ''' </summary>
    Private strBeforeAfter = "<"
    ''' <summary>
    ''' Output of the last reset script; it stays empty until a delete reaches its reset step.
    ''' </summary>
    Private report As String = ""
    ''' <summary>
    ''' SQL template whose ###ids### placeholder is filled with the selected entity IDs before it is
    ''' run.
    ''' </summary>
    Private Reset_Fix_Script As String = My.Resources.Reset_Fix_Script
    Private Sub CreateDataTable()
        ' The guard keeps repeated calls from ReadNewData from adding duplicate columns; the blank
        ' first header leaves the checkbox column untitled.
        If dt.Columns.Count <= 0 Then
            dt.Columns.Add("     ", GetType(Boolean))
            dt.Columns.Add("EntityID", Type.GetType("System.Int32"))
            dt.Columns.Add("GUID", Type.GetType("System.String"))
            dt.Columns.Add("Path", Type.GetType("System.String"))
            dt.Columns.Add("Name", Type.GetType("System.String"))
            dt.Columns.Add("Description", Type.GetType("System.String"))
        End If
    End Sub
    Private Sub frmMaintDelETLog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frmBase.EnblMaintBtns(True)
        GC.Collect()
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Any exception from CancelAsync is ignored so the form still closes.
            bgWork.CancelAsync()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub
    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReadNewData()
    End Sub
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If MessageBox.Show("Are you sure you want to delete the data from the selected Extended Trend?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Takes the day from the date picker and the time of day from the time picker, so a
            ' chosen day plus 14:30 gives that day at 14:30.
            dtLimit = dtpDate.Value.Date + dtpTime.Value.TimeOfDay
            Console.WriteLine(dtLimit)
            If rbnBefore.Checked Then
                strBeforeAfter = "<"
            Else
                strBeforeAfter = ">"
            End If
            ' Resets the selection built by an earlier delete before the rows are scanned again.
            EtLogs.Clear()
            strIds = ""
            strGuids = ""
            ' Inputs stay locked while the worker runs; the delete button only comes back once the
            ' reload in ReadNewData completes.
            dtpDate.Enabled = False
            dtpTime.Enabled = False
            rbnBefore.Enabled = False
            rbnAfter.Enabled = False
            btnClose.Enabled = False
            btnDelete.Enabled = False
            For Each r As DataGridViewRow In dgv.Rows
                If r.Cells(0).Value = True Then
                    Dim etLogItem As New EtLog
                    etLogItem.ID = r.Cells(1).Value
                    etLogItem.GUID = r.Cells(2).Value
                    etLogItem.Path = r.Cells(3).Value
                    etLogItem.Name = r.Cells(4).Value
                    EtLogs.Add(etLogItem)
                    ' IDs are gathered as "5,9,"; Trim(",") below drops the trailing comma and the
                    ' result becomes "(5,9)" for the IN clauses.
                    strIds += etLogItem.ID & ","
                    strGuids += "'" & etLogItem.GUID & "',"
                End If
            Next
            ' When nothing is checked, no worker starts and the controls are turned back on here.
            If EtLogs.Count > 0 Then
                strIds = "(" & strIds.Trim(",") & ")"
                strGuids = "(" & strGuids.Trim(",") & ")"
                bgWorkDel.RunWorkerAsync()
            Else
                dtpDate.Enabled = True
                dtpTime.Enabled = True
                rbnBefore.Enabled = True
                rbnAfter.Enabled = True
                btnClose.Enabled = True
                btnDelete.Enabled = True
            End If
        End If
    End Sub
    Private Sub ReadNewData()
        dgv.DataSource = Nothing
        chkAll.Checked = False
        CreateDataTable()
        ' Stays disabled until bgWork_RunWorkerCompleted has bound the new rows.
        btnDelete.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub
    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' Both branches report progress 2 at most once per form, because bolDbVer records that the
        ' title has been set; the lookup only runs while the version is still empty, and the title
        ' is only updated if it succeeds.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion() Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If Not bolDbVer Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If
        Dim cn As New SqlConnection
        Try
            cn.ConnectionString = m_ReportDBConnectionString
            Dim cmd As New SqlCommand
            cn.Open()
            cmd.Connection = cn
            cmd.CommandText = "SELECT EntityID, GUID, Path, Name, Description FROM tbTrendLogRelation WHERE Type = 'trend.ETLog' ORDER BY Path ASC"
            Dim rdr As SqlDataReader = cmd.ExecuteReader
            ' Clears rows from a previous load so a reload does not duplicate them; every row
            ' starts unchecked.
            dt.Clear()
            While rdr.Read
                dt.Rows.Add(New Object() {False, Convert.ToInt32(rdr(0)), rdr(1), rdr(2), rdr(3), rdr(4)})
            End While
            rdr.Close()
            cn.Close()
            cn.Dispose()
        Catch ex As Exception
            cn.Dispose()
            ' Progress code 1 carries the error text to the UI thread, where it is shown in a
            ' message box.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub
    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Trend Log Relation - Db Version " & m_strDbVersion
        End If
    End Sub
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' The table is filled on the worker thread and bound here, on the UI thread, once loading
        ' has finished.
        dgv.DataSource = dt
        dgv.ClearSelection()
        dgv.Columns(0).Resizable = DataGridViewTriState.[False]
        dgv.Columns(0).ReadOnly = False
        dgv.Columns(0).Width = 25
        ' Only the checkbox column stays editable; EntityID, Path and Name are then switched to
        ' automatic sorting, so those three sort when their headers are clicked.
        For cols As Integer = 1 To dgv.Columns.Count - 1
            dgv.Columns(cols).SortMode = DataGridViewColumnSortMode.Programmatic
            dgv.AutoResizeColumn(cols, DataGridViewAutoSizeColumnMode.AllCells)
            dgv.Columns(cols).Resizable = DataGridViewTriState.[False]
            dgv.Columns(cols).ReadOnly = True
        Next
        dgv.Columns.Item("EntityID").SortMode = DataGridViewColumnSortMode.Automatic
        dgv.Columns.Item("Path").SortMode = DataGridViewColumnSortMode.Automatic
        dgv.Columns.Item("Name").SortMode = DataGridViewColumnSortMode.Automatic
        dgv.ClearSelection()
        btnDelete.Enabled = True
        chkAll.Visible = True
        chkAll.BringToFront() ' Mono: the box is otherwise stacked under the grid and can't be seen or clicked
        ' Select-all is only offered when the grid has rows.
        If dgv.RowCount > 0 Then
            chkAll.Enabled = True
        Else
            chkAll.Enabled = False
        End If
    End Sub

    Private Sub bgWorkDel_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkDel.DoWork
        Dim cn As New SqlConnection
        Try
            cn.ConnectionString = m_ReportDBConnectionString
            Dim cmd As New SqlCommand
            cn.Open()
            cmd.Connection = cn
            ' Large timeout in seconds, because deleting many stored values can take a long time.
            cmd.CommandTimeout = 90000
            ' One command and one @dtLimit parameter serve both statements; values are removed
            ' from tbLogTimeValues by ParentID first, then from tbEntityData by EntityID.
            cmd.Parameters.AddWithValue("@dtLimit", dtLimit)
            bgWorkDel.ReportProgress(1, "Executing query 1/2 - Deleting logtime values")
            cmd.CommandText = "DELETE FROM tbLogTimeValues WHERE ParentID IN " & strIds & " AND DateTimeStamp " & strBeforeAfter & " @dtLimit"
            Dim i As Integer = cmd.ExecuteNonQuery
            bgWorkDel.ReportProgress(2, "Executing query 2/2 - Deleting entity data")
            cmd.CommandText = "DELETE FROM tbEntityData WHERE EntityID IN " & strIds & " AND RecordDate " & strBeforeAfter & " @dtLimit"
            i = cmd.ExecuteNonQuery
            cn.Close()
            cn.Dispose()
            ' From this step on the report is rebuilt; if an earlier step fails, the report keeps
            ' the text of a previous run.
            bgWorkDel.ReportProgress(3, "Resetting last read value")
            report = "***************************************************************" & Environment.NewLine
            report &= "LastReadValue reset" & Environment.NewLine
            report &= "***************************************************************" & Environment.NewLine
            report &= Environment.NewLine
            ' Brackets are stripped so the placeholder receives a plain list such as "5,9".
            Dim content As String = Reset_Fix_Script.Replace("###ids###", strIds.Replace("(", "").Replace(")", ""))
            Dim tmpFile As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\ResetFixScript.sql"
            ' Overwrites any earlier script file and writes it in the system's default ANSI
            ' encoding.
            Dim objWriter As New System.IO.StreamWriter(tmpFile, False, System.Text.Encoding.Default)
            objWriter.Write(content)
            objWriter.Close()
            objWriter.Dispose()
            Dim sqlBlock As New System.Diagnostics.Process
            With sqlBlock.StartInfo
                ' This connection is only used to parse the server and database names out of the
                ' connection string; quotes are removed so each value can be wrapped in double
                ' quotes for SQLCMD's -S and -d switches, with -E for Windows authentication and
                ' -i for the script file.
                Dim cnn As New SqlConnection
                cnn.ConnectionString = m_ReportDBConnectionString
                .FileName = "SQLCMD.EXE"
                .Arguments = "-S" & Chr(34) & cnn.DataSource.Replace(Chr(34), "") & Chr(34) & " -d" & Chr(34) & cnn.Database.Replace(Chr(34), "") & Chr(34) & " -E -i" & Chr(34) & tmpFile & Chr(34)
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With
            sqlBlock.Start()
            ' Output is read to the end before WaitForExit, so a full redirected output buffer
            ' cannot block the child process while this thread waits.
            Dim results As String = sqlBlock.StandardOutput.ReadToEnd
            report &= results & Environment.NewLine
            report &= Environment.NewLine
            sqlBlock.WaitForExit()
            sqlBlock.Close()
        Catch ex As Exception
            cn.Dispose()
            ' Progress code 100 marks an error; lower codes are status text for the label.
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
        ' Reloading shows the remaining data and re-enables the delete button when it completes.
        ReadNewData()
        dtpDate.Enabled = True
        dtpTime.Enabled = True
        rbnBefore.Enabled = True
        rbnAfter.Enabled = True
        btnClose.Enabled = True
        lblProgress.Text = ""
    End Sub
    
    Private Sub rbnBefore_CheckedChanged(sender As Object, e As EventArgs) Handles rbnBefore.CheckedChanged
        If rbnBefore.Checked Then
            ' Selecting Before moves the cut-off to midnight on 1970-01-01; selecting After moves
            ' it to the current moment. The time picker is given the same value, so its time part
            ' matches.
            dtpDate.Value = New DateTime(1970, 1, 1, 0, 0, 0)
        Else
            dtpDate.Value = Date.Now
        End If
        dtpTime.Value = dtpDate.Value
    End Sub
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        ' Sets every row's checkbox to the state of the select-all box.
        For x As Integer = 0 To dgv.RowCount - 1
            If chkAll.Checked Then
                dgv.Rows(x).Cells(0).Value = True
            Else
                dgv.Rows(x).Cells(0).Value = False
            End If
        Next
        If dgv.RowCount > 0 Then
            ' Moving the current cell away and back commits the pending checkbox edit on the
            ' current row.
            Dim c As Integer = dgv.CurrentRow.Index
            dgv.CurrentCell = Nothing ' Mono: moving onto the new row adds a row to the bound table
            dgv.CurrentCell = dgv.Rows(c).Cells(0)
        End If
    End Sub

    Private Sub btnReport_Click(sender As Object, e As EventArgs) Handles btnReport.Click
        ' Shows the output of the last reset script.
        frmMaintResetETLog_Report.txtResult.Text = Me.report
        frmMaintResetETLog_Report.ShowDialog()
    End Sub
End Class
