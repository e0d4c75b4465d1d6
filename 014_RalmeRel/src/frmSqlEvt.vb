' Loads up to 1000 of the newest rows from tbEvents on a background worker and shows them in a
' grid. Load and Refresh both clear the grid and lstRows, disable Refresh and start the worker.
' DoWork fills lstRows off the UI thread and sends progress code 1 for an error or 2 to show the
' database version in the caption. RunWorkerCompleted then copies lstRows into the grid on the UI
' thread and re-enables Refresh.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class frmSqlEvt
    Dim clsFunc As New ClassFunc
    Public lstRows As New List(Of SqlEvtRow)
    ''' <summary>
    ''' Makes the version caption update happen only once per form instance.
    ''' </summary>
    Dim bolDbVer As Boolean = False

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' The empty Catch lets the form close even if CancelAsync throws.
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

        ' Keeps RunWorkerAsync from being called while the worker is busy, which would throw.
        Me.btnRefresh.Enabled = False

        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' If no version is stored yet, it is fetched and reported only on success.
        If m_strDbVersion = "" Then
            If clsFunc.GetDbVersion() Then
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
            Using sqlConn As New SqlConnection
            Dim sqlCmd As New SqlCommand
            Dim sqlDr As SqlDataReader

            sqlConn.ConnectionString = m_ReportDBConnectionString

            sqlConn.Open()
            sqlCmd.Connection = sqlConn

            sqlCmd.CommandText = "SELECT TOP 1000 DateTimeStamp, TYPE, SeqNo, OriginatedDevice, OriginalSeqNo, SystemEventId, UserName from tbEvents ORDER BY DateTimeStamp DESC"

            sqlDr = sqlCmd.ExecuteReader

            Do While sqlDr.Read() = True
                Dim lstLogRow As New SqlEvtRow

                ' Ordinals follow the SELECT list; only Type, OriginatedDevice, SystemEventId and
                ' UserName pass through CheckDbNull.
                lstLogRow.DateTimeStamp = sqlDr(0)
                lstLogRow.Type = clsFunc.CheckDbNull(sqlDr(1))
                lstLogRow.SeqNo = sqlDr(2)
                lstLogRow.OriginatedDevice = clsFunc.CheckDbNull(sqlDr(3))
                lstLogRow.OriginalSeqNo = sqlDr(4)
                lstLogRow.SystemEventId = clsFunc.CheckDbNull(sqlDr(5))
                lstLogRow.UserName = clsFunc.CheckDbNull(sqlDr(6))

                lstRows.Add(lstLogRow)
            Loop

            sqlDr.Close()

            sqlConn.Close()
            sqlConn.Dispose()
            End Using

        Catch ex As Exception
            ' Rows read before the failure stay in lstRows and still reach the grid.
            bgWork.ReportProgress(1, ex.Message)
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Events - Db Version " & m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Runs after DoWork ends, including after an error.
        For Each lstLogRow As SqlEvtRow In lstRows
            Me.dgvEvt.Rows.Add(lstLogRow.DateTimeStamp, _
                               lstLogRow.Type, _
                               lstLogRow.SeqNo, _
                               lstLogRow.OriginatedDevice, _
                               lstLogRow.OriginalSeqNo, _
                               lstLogRow.SystemEventId, _
                               lstLogRow.UserName)
        Next
        ' Removes the default highlight on the first row.
        Me.dgvEvt.ClearSelection()

        Me.btnRefresh.Enabled = True
    End Sub
End Class
