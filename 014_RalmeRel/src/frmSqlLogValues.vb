' Shows the latest logged time values from the reporting database in a grid. Loading or refreshing
' clears the grid and the shared row list, then starts the background worker. The worker first
' makes sure the database version is known, then reads up to 1000 rows, newest first, into
' lstRows. It talks to the UI only through progress codes: 1 carries an error message, and 2 asks
' for the window title to show the version. When the worker finishes, the collected rows are
' copied into the grid on the UI thread and refresh is enabled again.
Imports System.Data.SqlClient

Public Class frmSqlLogValues

    Dim clsFunc As New ClassFunc
    Public lstRows As New List(Of SqlLogValue)
    Dim bolDbVer As Boolean = False

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Any exception from cancelling is ignored, so the form still closes.
            bgWork.CancelAsync()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    Private Sub frmSqlEvtLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadNewData()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ReadNewData()
    End Sub

    Private Sub ReadNewData()
        dgvEvt.Rows.Clear()
        lstRows.Clear()

        ' Refresh stays disabled until RunWorkerCompleted, so the button cannot start a second run
        ' while the worker is busy.
        btnRefresh.Enabled = False
        bgWork.RunWorkerAsync()

    End Sub

    Private Sub bgWork_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork

        If m_strDbVersion = "" Then
            Dim bolRet As Boolean = clsFunc.GetDbVersion()
            If bolRet = True Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        Else
            ' The version is already known, and the flag makes this form report code 2 only once.
            If bolDbVer = False Then
                bgWork.ReportProgress(2)
                bolDbVer = True
            End If
        End If

        Dim myConnection As New SqlConnection
        Dim rdr As SqlDataReader = Nothing
        Try
            myConnection.ConnectionString = m_ReportDBConnectionString
            ' The ordinals 0 to 4 read below assume the order and count of tbLogTimeValues' own
            ' columns, with Path at 5. The right outer join keeps values whose ParentID has no
            ' entity, leaving Path null.
            Dim mySelectQuery As String = "SELECT TOP 1000 dbo.tbLogTimeValues.*, dbo.tbLoggedEntities.Path" & _
                    " FROM dbo.tbLoggedEntities RIGHT OUTER JOIN" & _
                    " dbo.tbLogTimeValues ON dbo.tbLoggedEntities.ID = dbo.tbLogTimeValues.ParentID" & _
                    " ORDER BY DateTimeStamp DESC"

            Dim myCommand As New SqlCommand()

            myConnection.Open()
            myCommand.Connection = myConnection
            myCommand.CommandText = mySelectQuery
            rdr = myCommand.ExecuteReader

            Dim s As SqlLogValue
            Do While rdr.Read
                s = New SqlLogValue
                With s
                    .DateTimeStamp = Convert.ToDateTime(rdr(0))
                    .SeqNo = Convert.ToInt64(rdr(1))
                    ' Database nulls become the text "NULL", so the grid shows them literally.
                    If IsDBNull(rdr(2)) Then .FloatVALUE = "NULL" Else .FloatVALUE = rdr(2)
                    .ParentID = Convert.ToInt64(rdr(3))
                    If IsDBNull(rdr(4)) Then .OdometerValue = "NULL" Else .OdometerValue = rdr(4)
                    If IsDBNull(rdr(5)) Then .LoggedEntity = "NULL" Else .LoggedEntity = rdr(5)
                End With
                lstRows.Add(s)
            Loop
            rdr.Close()
            myConnection.Close()
            myConnection.Dispose()

        Catch ex As Exception

            ' Rows read before the failure stay in lstRows and are still shown on completion.
            bgWork.ReportProgress(1, ex.Message)

        Finally
            If rdr IsNot Nothing Then rdr.Close()
            myConnection.Dispose()
        End Try

    End Sub

    Private Sub bgWork_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        If e.ProgressPercentage = 1 Then
            MessageBox.Show(e.UserState, "Error reading data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If e.ProgressPercentage = 2 Then
            Me.Text = "EVBETIX Reports Agent Config - SQL Information - Log Time Values - Db Version " + m_strDbVersion
        End If
    End Sub

    Private Sub bgWork_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        For Each a As SqlLogValue In lstRows
            dgvEvt.Rows.Add(a.DateTimeStamp, a.SeqNo, a.FloatVALUE, a.ParentID, a.OdometerValue, a.LoggedEntity)
        Next
        dgvEvt.ClearSelection()
        btnRefresh.Enabled = True
    End Sub

End Class
