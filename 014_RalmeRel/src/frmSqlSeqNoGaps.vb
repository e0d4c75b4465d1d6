' Lists breaks in the numbering of events, read in ascending sequence order. Load or Refresh
' unbinds the grid, ensures the table exists, disables Refresh and starts the background worker.
' The worker reports each row whose SeqNo is not one more than the row before it, together with
' that earlier number. Errors and the title change go to the UI thread as progress codes 1 and 2.
' Completion rebinds the grid, sizes its columns and re-enables Refresh.
Imports System.Data.SqlClient

Public Class frmSqlSeqNoGaps

    ''' <summary>
    ''' With the triangular blend focused at 0, the form's back color sits at the left edge and
    ''' fades to the lightened color at the right. Any painting error is ignored.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Try
            Dim rect As New Rectangle(New Point(0, 0), Me.ClientSize)
            Using brush As New Drawing2D.LinearGradientBrush(rect, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
                brush.SetBlendTriangularShape(0.0F)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        Catch ex As Exception

        End Try
    End Sub
    Private clsFunc As New ClassFunc
    Private dt As New DataTable
    Public lstRows As New List(Of SqlMeter)
    Private bolDbVer As Boolean = False

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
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
        dgvEvt.DataSource = Nothing
        CreateDataTable()
        btnRefresh.Enabled = False
        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        '   Get Db Version
        If m_strDbVersion = "" Then
            ' get Db Version
            If clsFunc.GetDbVersion Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            If bolDbVer = False Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If

        Dim cnSQL As New SqlConnection
        Try

            cnSQL.ConnectionString = m_ReportDBConnectionString
            Dim cmd As New SqlCommand


            cnSQL.Open()
            cmd.Connection = cnSQL
            cmd.CommandTimeout = 90000


            cmd.CommandText = "SELECT DateTimeStamp, SeqNo FROM tbEvents ORDER BY SeqNo ASC"

            Dim dr As SqlDataReader = cmd.ExecuteReader()


            dt.Clear()
            ' -1 marks that no row has been read yet.
            Dim seq As Integer = -1

            While (dr.Read())

                ' Seeding seq with one less than the first SeqNo means the first row never counts
                ' as a gap. For example, a first SeqNo of 500 gives seq 499, and 500 = 499 + 1.
                If seq = -1 Then
                    seq = dr(1) - 1
                End If

                ' If 102 is followed by 105, then 105 ≠ 103, so a row is added with Event SeqNo
                ' 105 and Previous SeqNo 102. A repeated number such as 102 after 102 is reported
                ' as well.
                If Not dr(1) = (seq + 1) Then

                    dt.Rows.Add(dr(0), dr(1), seq)

                End If

                ' seq always advances to the current number, so each break is reported once and
                ' counting restarts from there.
                seq = dr(1)

            End While

            dr.Close()
            cnSQL.Close()
            cnSQL.Dispose()

        Catch ex As Exception

            ' The worker then ends normally, so the grid still shows the gaps found before the
            ' failure.
            cnSQL.Dispose()
            bgWork.ReportProgress(1, ex.Message)

        End Try

    End Sub


    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged

        If e.ProgressPercentage = 1 Then
            MessageBox.Show(CStr(e.UserState), "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Event sequence number gaps - Db Version " & m_strDbVersion
        End If

    End Sub

    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted

        '   fill dgv
        dgvEvt.DataSource = dt
        dgvEvt.ClearSelection()
        ' Fixed, non-resizable widths for all three columns.
        dgvEvt.Columns(0).Width = 110
        dgvEvt.Columns(0).Resizable = DataGridViewTriState.False
        ' Column 1 is Event SeqNo and column 2 Previous SeqNo.
        dgvEvt.Columns(1).Width = 108
        dgvEvt.Columns(1).Resizable = DataGridViewTriState.False
        dgvEvt.Columns(2).Width = 108
        dgvEvt.Columns(2).Resizable = DataGridViewTriState.False
        dgvEvt.ClearSelection()

        btnRefresh.Enabled = True

    End Sub

    Private Sub CreateDataTable()

        ' Created only on the first read. All three columns are strings, so the numeric SeqNo
        ' values are stored as text.
        If Not dt.Columns.Count > 0 Then
            dt.Columns.Add("DateTimeStamp", Type.GetType("System.String"))
            dt.Columns.Add("Event SeqNo", Type.GetType("System.String"))
            dt.Columns.Add("Previous SeqNo", Type.GetType("System.String"))
        End If

    End Sub


End Class
