' Loads every row of the server entities table into a grid without freezing the form. Form load
' and the refresh button clear the grid and list, disable refresh and start the background worker.
' The worker fills lstRows off the UI thread and signals errors (code 1) or a known database
' version (code 2) through progress events, which the form handles on the UI thread. Only on
' completion are the collected rows copied into the grid and refresh enabled again.
Imports System.Data.SqlClient
Public Class frmSqlServers
    Private clsFunc As New ClassFunc
	Public lstRows As New List(Of SqlServerEntities)
	''' <summary>
	''' Set once the version has been reported, so later refreshes skip the title update.
	''' </summary>
	Private bolDbVer As Boolean = False

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' CancelAsync throws if the worker does not support cancellation; the empty Catch lets
            ' the form close anyway.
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
		dgvEvt.Rows.Clear()
		lstRows.Clear()
		' Keeps refresh from starting the worker while it is busy, which would make RunWorkerAsync
		' throw.
		btnRefresh.Enabled = False
		bgWork.RunWorkerAsync()
	End Sub
	Private Sub bgWork_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
		' The version is fetched only when none is cached yet; if it is already cached, it is
		' reported only the first time.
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
		Try
			Using sqlConn As New SqlConnection
			sqlConn.ConnectionString = m_ReportDBConnectionString
			Dim sqlCmd As New SqlCommand
			sqlConn.Open()
			sqlCmd.Connection = sqlConn
			sqlCmd.CommandText = "SELECT Guid, Type, Name, LastMod, Path, HTTPPort, HTTPSPort, TCPPort, IPAddress, OIFlags, OS from tbServerEntities ORDER BY Path ASC"
			Dim sqlDr As SqlDataReader = sqlCmd.ExecuteReader()

			Do While sqlDr.Read
				Dim tmpRow As New SqlServerEntities
				With tmpRow
                    ' Columns are read by ordinal, so they must stay in the same order as the
                    ' SELECT list.
                    .Guid = clsFunc.CheckDbNull(sqlDr.Item(0))
                    .Type = clsFunc.CheckDbNull(sqlDr.Item(1))
                    .Name = clsFunc.CheckDbNull(sqlDr.Item(2))
                    .LastMod = clsFunc.CheckDbNull(sqlDr.Item(3))
                    .Path = clsFunc.CheckDbNull(sqlDr.Item(4))
                    .HTTPPort = clsFunc.CheckDbNull(sqlDr.Item(5))
                    .HTTPSPort = clsFunc.CheckDbNull(sqlDr.Item(6))
                    .TCPPort = clsFunc.CheckDbNull(sqlDr.Item(7))
                    .IPAddress = clsFunc.CheckDbNull(sqlDr.Item(8))
                    .OIFlags = clsFunc.CheckDbNull(sqlDr.Item(9))
                    .OS = clsFunc.CheckDbNull(sqlDr.Item(10))
				End With
				lstRows.Add(tmpRow)
			Loop
			sqlDr.Close()
			sqlConn.Close()
			sqlConn.Dispose()
			End Using
		Catch ex As Exception
			' Rows read before a failure stay in lstRows and are still shown on completion.
			bgWork.ReportProgress(1, ex.Message)
		End Try
	End Sub
	Private Sub bgWork_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
		If e.ProgressPercentage = 1 Then
			MessageBox.Show(CStr(e.UserState), "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
		End If
		If e.ProgressPercentage = 2 Then
			Me.Text = "EVBETIX Reports Agent Config - SQL Information - Servers - Db Version " & m_strDbVersion
		End If
	End Sub

	Private Sub bgWork_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
		' This runs on the UI thread, so the grid is touched here and never in DoWork.
		For Each row In lstRows
			dgvEvt.Rows.Add(row.Guid, row.Type, row.Name, row.LastMod, row.Path, row.HTTPPort, row.HTTPSPort, row.TCPPort, row.IPAddress, row.OIFlags, row.OS)
		Next
		dgvEvt.ClearSelection()
		btnRefresh.Enabled = True
	End Sub
End Class
