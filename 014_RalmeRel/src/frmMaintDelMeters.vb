' Lists the rows of tbMeter in a grid, lets the user tick meters and deletes them along with
' related rows in other tables. bgWork loads every meter into dt on a background thread.
' PaintResult then copies dt, either whole or filtered to meters sharing a LoggedEntityGUID, into
' dtWork for display. The delete button collects the ticked GUIDs into strGuids, bgWorkDel runs
' four dependent DELETE statements, and its completion reloads the grid through ReadNewData.
Imports System.Data.SqlClient

Public Class frmMaintDelMeters
    'Declarations
    Private clsFunc As ClassFunc = New ClassFunc
    ''' <summary>
    ''' Holds every meter read from the database; dtWork is the filtered copy bound to the grid.
    ''' </summary>
    Private dt As DataTable = New DataTable
    Private dtWork As DataTable = New DataTable
    Public lstRows As List(Of SqlMeter) = New List(Of SqlMeter)
    ''' <summary>
    ''' Set once the database version has been reported to the title bar; until then filter changes
    ''' do not repaint the grid.
    ''' </summary>
    Private bolDbVer As Boolean = False
    ''' <summary>
    ''' Built on the UI thread by the delete handler and read by bgWorkDel_DoWork, so they must be
    ''' filled before RunWorkerAsync is called.
    ''' </summary>
    Private strIds As String = ""
    Private strGuids As String = ""

    Private Sub CreateDataTable()
        ' The guard lets ReadNewData call this on every refresh without adding the same columns
        ' twice. The column order matters because the grid code refers to columns 0 to 3 by index.
        If dt.Columns.Count <= 0 Then
            dt.Columns.Add("Select", GetType(Boolean))
            dt.Columns.Add("ID", Type.GetType("System.Int32"))
            dt.Columns.Add("GUID", Type.GetType("System.String"))
            dt.Columns.Add("LoggedEntityGUID", Type.GetType("System.String"))
            dt.Columns.Add("Path", Type.GetType("System.String"))
            dt.Columns.Add("MPAN", Type.GetType("System.String"))
            dt.Columns.Add("MeterSerialNumber", Type.GetType("System.String"))
            dt.Columns.Add("UtilityType", Type.GetType("System.String"))
            dt.Columns.Add("Name", Type.GetType("System.String"))
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try    'Stop Thread BG Worker
            ' Any exception here is ignored so the form always closes.
            bgWork.CancelAsync()
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub frmMaintDelMeters_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frmBase.EnblMaintBtns(True)
        GC.Collect()
    End Sub

    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting the index raises SelectedIndexChanged, but bolDbVer is still False on first
        ' load, so only ReadNewData fills the grid.
        cbxFilter.SelectedIndex = 0
        'Load data
        ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If MessageBox.Show("Are you sure you want to delete the reference to the selected meter(s)?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            strIds = ""
            strGuids = ""
            'Disable controls
            btnClose.Enabled = False
            btnDelete.Enabled = False
            cbxFilter.Enabled = False

            'Construct ids info
            For Each row As DataGridViewRow In dgvEvt.Rows
                ' Cell 0 is the Select checkbox, cell 1 the ID and cell 2 the GUID.
                If row.Cells(0).Value = True Then
                    strIds &= row.Cells(1).Value & ","
                    ' Single quotes inside a GUID are doubled so each value stays one quoted
                    ' literal. For ticked rows with IDs 5 and 9 and GUIDs a and b, the loop gives
                    ' "5,9," and "'a','b',", which become "(5,9)" and "('a','b')".
                    strGuids &= "'" & Replace(Convert.ToString(row.Cells(2).Value), "'", "''") & "',"
                End If
            Next

            strIds = strIds.Trim(",")
            strGuids = strGuids.Trim(",")

            ' strIds only decides whether anything was ticked; the delete itself uses strGuids.
            ' With nothing ticked the controls are simply enabled again.
            If strIds <> "" Then
                strIds = "(" & strIds.Trim(",") & ")"
                strGuids = "(" & strGuids.Trim(",") & ")"

                'Go ahead
                bgWorkDel.RunWorkerAsync()
            Else
                btnClose.Enabled = True
                btnDelete.Enabled = True
                cbxFilter.Enabled = True
            End If
        End If
    End Sub

    Private Sub ReadNewData()
        dgvEvt.DataSource = Nothing
        'Create the data table
        CreateDataTable()
        'Disable button refresh
        btnDelete.Enabled = False
        cbxFilter.Enabled = False

        ' Controls disabled here are enabled again in bgWork_RunWorkerCompleted.
        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' The title is updated through ReportProgress(2) because this runs off the UI thread. With
        ' an empty version string GetDbVersion is called first; otherwise the title is set only on
        ' the first load.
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

        'Get data from db
        Dim cnSQL As New SqlConnection
        Dim dtrSQL As SqlDataReader = Nothing
        Try
            cnSQL.ConnectionString = m_ReportDBConnectionString
            Dim cmSQL As New SqlCommand

            'Open connection to db
            cnSQL.Open()
            cmSQL.Connection = cnSQL
            cmSQL.CommandText = "SELECT * from tbMeter ORDER BY Path ASC"
            dtrSQL = cmSQL.ExecuteReader

            ' Rows are emptied but the schema from CreateDataTable is kept, so each reload
            ' replaces the previous list.
            dt.Clear()

            'Insert into table
            While dtrSQL.Read
                ' Reader columns are taken by position: 0 to ID, 1 to GUID, 2 to LoggedEntityGUID,
                ' 7 to Path, and 3 to 6 to MPAN, MeterSerialNumber, UtilityType and Name. The
                ' Select column starts False.
                dt.Rows.Add(False, dtrSQL.Item(0), dtrSQL.Item(1), dtrSQL.Item(2), dtrSQL.Item(7), dtrSQL.Item(3), dtrSQL.Item(4), dtrSQL.Item(5), dtrSQL.Item(6))
            End While
            dtrSQL.Close()
            cnSQL.Close()
            cnSQL.Dispose()
        Catch ex As Exception
            ' Progress value 1 marks an error, and the message is shown on the UI thread by
            ' bgWork_ProgressChanged.
            bgWork.ReportProgress(1, ex.Message)
        Finally
            If dtrSQL IsNot Nothing Then dtrSQL.Close()
            cnSQL.Dispose()
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Meters" & " - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        Try
            PaintResult()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error generating table", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        dgvEvt.ClearSelection()
        btnDelete.Enabled = True
        cbxFilter.Enabled = True
    End Sub

    Private Sub PaintResult()
        'Fill dgv with the data
        dgvEvt.DataSource = Nothing
        dtWork = New DataTable
        ' Clone copies only the schema, so dtWork starts empty and filter 1 adds just the matching
        ' rows.
        dtWork = dt.Clone

        If cbxFilter.SelectedIndex = 1 Then
            ' Keeps each LoggedEntityGUID that appears on more than one meter. Rows with X, X and
            ' Y give {X}, and the Select below returns the two X rows ordered by Path.
            Dim result As IEnumerable(Of String) = dt.AsEnumerable() _
                .GroupBy(Function(i) i.Field(Of String)("LoggedEntityGUID")) _
                .Where(Function(g) g.Count > 1) _
                .Select(Function(g) g.Key)

            Dim strAux As String = ""

            ' With no shared LoggedEntityGUID, dtWork stays empty and the grid shows no rows.
            If result.Count > 0 Then
                For Each s As String In result
                    Console.WriteLine(s)
                    strAux &= "'" & s & "',"
                Next
                strAux = strAux.Trim(",")

                For Each row As DataRow In dt.Select("LoggedEntityGUID IN (" & strAux & ")", "Path ASC")
                    dtWork.ImportRow(row)
                Next
            End If
        Else
            dtWork = dt.Copy
        End If
        dgvEvt.DataSource = dtWork

        'Set columns
        dgvEvt.ClearSelection()
        For i As Integer = 0 To dgvEvt.Columns.Count - 1
            dgvEvt.Columns.Item(i).SortMode = DataGridViewColumnSortMode.Automatic
            dgvEvt.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
            dgvEvt.Columns.Item(i).Resizable = DataGridViewTriState.False
            ' Every column is read-only except Select, so the checkbox is the only editable cell.
            ' GUID is hidden, and LoggedEntityGUID is shown only under the shared-entity filter.
            dgvEvt.Columns.Item(i).[ReadOnly] = True
        Next
        dgvEvt.Columns.Item(0).[ReadOnly] = False
        dgvEvt.Columns.Item(2).Visible = False
        If cbxFilter.SelectedIndex = 1 Then
            dgvEvt.Columns.Item(3).Visible = True
        Else
            dgvEvt.Columns.Item(3).Visible = False
        End If
    End Sub

    Private Sub bgWorkDel_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkDel.DoWork
        Dim cn As SqlConnection = Nothing
        Dim cmdSQL As SqlCommand
        'Delete the selected meters
        Try
            cn = New SqlConnection
            cn.ConnectionString = m_ReportDBConnectionString
            cmdSQL = New SqlCommand

            cn.Open()
            cmdSQL.Connection = cn
            ' The four statements run one after another on this connection with no transaction
            ' around them, so an error in a later step leaves the earlier deletes in place.
            cmdSQL.CommandTimeout = 90000
            'Delete from tbMeter
            bgWorkDel.ReportProgress(1, "Executing query 1/4 - Deleting meter")
            cmdSQL.CommandText = "DELETE FROM tbMeter WHERE GUID IN " & strGuids
            cmdSQL.ExecuteNonQuery()

            'Delete from tbServerObjects > energy.meter.HHmeter
            bgWorkDel.ReportProgress(2, "Executing query 2/4 - Deleting meter server object")
            ' Removes every energy.meter.% server object whose GUID is no longer in tbMeter, not
            ' only those of the meters just deleted. It depends on step 1 having run first.
            cmdSQL.CommandText = "DELETE FROM tbServerObjects WHERE GUID NOT IN (SELECT GUID FROM tbMeter) AND TYPE LIKE 'energy.meter.%'"
            cmdSQL.ExecuteNonQuery()

            'Delete from tbEntityRelation > Meter
            bgWorkDel.ReportProgress(3, "Executing query 3/4 - Deleting entity relation")
            ' Same orphan cleanup for Meter rows of tbEntityRelation, also relying on step 1.
            cmdSQL.CommandText = "DELETE FROM tbEntityRelation WHERE GUID NOT IN (SELECT GUID FROM tbMeter) AND EntityType = 'Meter'"
            cmdSQL.ExecuteNonQuery()

            'Delete structuring bits
            'Delete entities which are the leaf (which are not parent of children nodes), until there's no parent from entity type site
            bgWorkDel.ReportProgress(4, "Executing query 4/4 - Cleaning tree structure")
            ' Each pass deletes Site rows that no row names as ParentGUID, and the loop repeats
            ' while any such row remains. Sites whose only children were the Meter rows removed in
            ' step 3 are removed here.
            cmdSQL.CommandText = "WHILE ((SELECT COUNT(GUID) from tbEntityRelation WHERE GUID not in (SELECT DISTINCT ParentGUID from tbEntityRelation WHERE ParentGUID IS NOT NULL) AND EntityType = 'Site') > 0) " & _
                                "	DELETE from tbEntityRelation WHERE GUID not in (SELECT DISTINCT ParentGUID from tbEntityRelation WHERE ParentGUID IS NOT NULL) AND EntityType = 'Site'"
            cmdSQL.ExecuteNonQuery()

            cn.Close()
            cn.Dispose()
        Catch ex As Exception
            ' Progress 100 is reserved as the error signal; values below it carry step text.
            bgWorkDel.ReportProgress(100, ex.Message)
        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try
    End Sub

    Private Sub bgWorkDel_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkDel.ProgressChanged
        ' Values 1 to 4 are step descriptions for the label; 100 carries an exception message.
        If e.ProgressPercentage < 100 Then
            lblProgress.Text = e.UserState
        Else
            MessageBox.Show(e.UserState, "Error deleting data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub bgWorkDel_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkDel.RunWorkerCompleted
        btnClose.Enabled = True
        btnDelete.Enabled = True
        lblProgress.Text = ""
        cbxFilter.Enabled = True
        ' Reloading after the delete makes the grid match the database, even when a step failed
        ' part way.
        ReadNewData()
    End Sub

    Private Sub cbxFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxFilter.SelectedIndexChanged
        ' Repaints from the data already in dt without going back to the database.
        If bolDbVer = True Then
            PaintResult()
        End If
    End Sub
End Class
