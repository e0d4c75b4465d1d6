' Lists the rows of tbServerEntities in a grid and deletes the ones the user checks, running both
' database jobs on background workers. A load clears the grid and lstRows, lets bgWork fill
' lstRows off the UI thread, then copies the list into dgvEvt when the worker completes. A delete
' builds the quoted GUID list strIds from the checked rows and hands it to bgWorkDel. That worker
' removes the matching tbServerObjects and tbServerEntities rows and then starts a fresh load.
' Buttons stay disabled while a worker runs and are re-enabled by the completion handlers.
Imports System.Data.SqlClient
Public Class frmMaintDelServ
    Dim clsFunc As New ClassFunc
    ''' <summary>
    ''' Filled on the worker thread and read only after the worker completes. It is cleared before
    ''' each load so that reloads do not duplicate rows.
    ''' </summary>
    Public lstRows As New List(Of SqlServerEntities)
    ''' <summary>
    ''' Set once the version title update has been reported, so later loads skip that update.
    ''' </summary>
    Dim bolDbVer As Boolean = False
    ''' <summary>
    ''' Holds the parenthesised, quoted GUID list that btnDelete_Click builds and bgWorkDel_DoWork
    ''' reads.
    ''' </summary>
    Dim strIds As String = ""

#Region "Events"
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Any exception from CancelAsync is swallowed so the form still closes.
            bgWork.CancelAsync()
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub frmMaintDelServ_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frmBase.EnblMaintBtns(True)
        GC.Collect()
    End Sub

    Private Sub frmSqlEvtLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReadNewData()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If MessageBox.Show("Are you sure you want to delete the reference to the selected server?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            strIds = ""

            btnClose.Enabled = False
            btnDelete.Enabled = False

            For Each Objrow As DataGridViewRow In dgvEvt.Rows()
                ' Column 0 is the check box column, which the load fills with False; column 1
                ' holds the Guid.
                If Objrow.Cells(0).Value = True Then
                    ' Embedded single quotes are doubled so each value stays one SQL literal. For
                    ' example, Guids a and b'c give 'a','b''c', which becomes ('a','b''c').
                    strIds &= "'" & Replace(CStr(Objrow.Cells(1).Value), "'", "''") & "',"
                End If
            Next

            strIds = strIds.Trim(",")

            If strIds <> "" Then
                strIds = "(" & strIds.Trim(",") & ")"
                bgWorkDel.RunWorkerAsync()
            Else
                btnClose.Enabled = True
                btnDelete.Enabled = True
            End If
        End If
    End Sub
#End Region
#Region "Subs"
    Private Sub ReadNewData()
        dgvEvt.Rows.Clear()
        lstRows.Clear()
        btnDelete.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub
#End Region
#Region "bgWork"
    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        'Check DB version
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

        Dim SQLConnectionData As New SqlConnection
        Try
            SQLConnectionData.ConnectionString = m_ReportDBConnectionString
            Dim sqlCmd As New SqlCommand
            SQLConnectionData.Open()
            sqlCmd.Connection = SQLConnectionData
            sqlCmd.CommandText = "SELECT Guid, Type, Name, LastMod, Path, HTTPPort, HTTPSPort, TCPPort, IPAddress, OIFlags, OS " & _
                                 "from tbServerEntities ORDER BY Path ASC"
            Dim rdr As SqlDataReader = sqlCmd.ExecuteReader
            ' Each row becomes one SqlServerEntities, with columns read by ordinal in SELECT
            ' order.
            Do While rdr.Read = True
                Dim oClass As New SqlServerEntities
                With oClass
                    .Guid = clsFunc.CheckDbNull(rdr(0))
                    .Type = clsFunc.CheckDbNull(rdr(1))
                    .Name = clsFunc.CheckDbNull(rdr(2))
                    .LastMod = clsFunc.CheckDbNull(rdr(3))
                    .Path = clsFunc.CheckDbNull(rdr(4))
                    .HTTPPort = clsFunc.CheckDbNull(rdr(5))
                    .HTTPSPort = clsFunc.CheckDbNull(rdr(6))
                    .TCPPort = clsFunc.CheckDbNull(rdr(7))
                    .IPAddress = clsFunc.CheckDbNull(rdr(8))
                    .OIFlags = clsFunc.CheckDbNull(rdr(9))
                    .OS = clsFunc.CheckDbNull(rdr(10))
                End With
                lstRows.Add(oClass)
            Loop
            rdr.Close()
            SQLConnectionData.Close()
            SQLConnectionData.Dispose()
        Catch ex As Exception
            ' Code 1 carries the error text to the UI thread for a message box. The completion
            ' handler still runs with whatever rows were read.
            bgWork.ReportProgress(1, ex.Message)
        Finally
            SQLConnectionData.Dispose()
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Servers - Db Version " & m_strDbVersion
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so it can fill the grid. Delete is enabled only here, so no delete
    ''' can start before a load finishes.
    ''' </summary>
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        For Each oEE As SqlServerEntities In lstRows
            dgvEvt.Rows.Add(False, oEE.Guid, oEE.Type, oEE.Name, oEE.LastMod, oEE.Path, oEE.HTTPPort, oEE.HTTPSPort, oEE.TCPPort, oEE.IPAddress, oEE.OIFlags, oEE.OS)
        Next
        dgvEvt.ClearSelection()
        btnDelete.Enabled = True
    End Sub
#End Region
#Region "bgWorkDel"
    Private Sub bgWorkDel_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkDel.DoWork
        Dim SQLConnectionData As New SqlConnection
        Try
            SQLConnectionData.ConnectionString = m_ReportDBConnectionString
            Dim sqlCmd As New SqlCommand
            SQLConnectionData.Open()
            sqlCmd.Connection = SQLConnectionData
            ' CommandTimeout is in seconds, so 90000 allows 25 hours for each DELETE.
            sqlCmd.CommandTimeout = 90000
            bgWorkDel.ReportProgress(1, "Executing query 1/2 - Deleting server objects")
            ' Object rows with the selected GUIDs are removed first, then the entity rows.
            sqlCmd.CommandText = "DELETE from tbServerObjects where GUID IN " & strIds
            sqlCmd.ExecuteNonQuery()
            bgWorkDel.ReportProgress(2, "Executing query 2/2 - Deleting server entities")
            sqlCmd.CommandText = "DELETE from tbServerEntities where GUID IN " & strIds
            sqlCmd.ExecuteNonQuery()
            SQLConnectionData.Close()
            SQLConnectionData.Dispose()
        Catch ex As Exception
            ' 100 marks an error; values below 100 are status text for lblProgress.
            bgWorkDel.ReportProgress(100, ex.Message)
        Finally
            SQLConnectionData.Dispose()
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
        ' The reload shows the result; Delete is re-enabled by the load's completion and Close is
        ' re-enabled here.
        ReadNewData()
        btnClose.Enabled = True
        lblProgress.Text = ""
    End Sub
#End Region
End Class
