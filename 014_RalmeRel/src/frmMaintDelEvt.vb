Imports System.Windows.Forms

Public Class frmMaintDelEvt
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Any drawing failure is ignored so that painting the background never stops the form from
        ' showing.
        Try
            Dim rect As Rectangle = New Rectangle(New Point(0, 0), Me.ClientSize)
            Using brush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(rect, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
            ' A focus of 0 puts BackColor at the left edge and fades to the lighter shade at the
            ' right.
            brush.SetBlendTriangularShape(0.0F)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'closes the window
        Me.Close()
    End Sub


    ''' <summary>
    ''' This runs however the form closes, including the title-bar close box, so the maintenance
    ''' buttons are always enabled again.
    ''' </summary>
    Private Sub frm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Generic FormClosed handler - calls the EnblMaintBtns sub on frmBase then garbage collects
        frmBase.EnblMaintBtns(True)
        GC.Collect()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        'disables the date picker and buttons
        dtDate.Enabled = False
        ' Close is disabled too so the form can't be closed mid-delete; the query blocks the UI
        ' thread, so the form is repainted first.
        btnDelete.Enabled = False
        btnClose.Enabled = False
        'updates the form
        Me.Update()

        'grabs the value of the date chosen
        Dim dtChoice As Date = dtDate.Value
        'sets the query
        Dim sSQL As String = "DELETE FROM tbEvents WHERE DateTimeStamp < @DateLimit DELETE FROM tbAlarmsEvents WHERE TriggeredTimestamp < @DateLimit"
        Try
            'creates connection and command objects
            Using m_SQLConnection As New SqlClient.SqlConnection
            m_SQLConnection.ConnectionString = m_ReportDBConnectionString
            ' CommandTimeout is in seconds, so 90000 allows up to 25 hours.
            Dim m_SQLCmd As New SqlClient.SqlCommand
            'asks for a long time-out
            m_SQLCmd.CommandTimeout = 90000
            'sets the command to our SQL
            m_SQLCmd.CommandText = sSQL
            ' One parameter serves both DELETE statements, and the comparison is strict, so rows
            ' stamped exactly at the chosen time are kept.
            m_SQLCmd.Parameters.Add("@DateLimit", SqlDbType.DateTime).Value = dtChoice

            'opens the SQLConnection and sets m_SQLCmd connection
            m_SQLConnection.Open()
            m_SQLCmd.Connection = m_SQLConnection

            'executes and closes the connection
            m_SQLCmd.ExecuteNonQuery()
            m_SQLConnection.Close()
            'disposes of the connection
            m_SQLConnection.Dispose()
            End Using
        Catch ex As Exception
            'displays any error as a Message Box
            MessageBox.Show(ex.Message, "Error deleting alarms and events", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'enables the form
        dtDate.Enabled = True
        ' The controls are re-enabled whether the delete succeeded or failed.
        btnDelete.Enabled = True
        btnClose.Enabled = True

    End Sub

    Private Sub frmMaintDelEvt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'query to find lowest value
        Dim sSQL As String = "SELECT MIN(DateTimeStamp) FROM tbEvents"
        'reads the lowest date from the lowest value
        Try
            'creates connection and command objects
            Using m_SQLConnection As New SqlClient.SqlConnection
            m_SQLConnection.ConnectionString = m_ReportDBConnectionString
            Dim m_SQLCmd As New SqlClient.SqlCommand
            'asks for a long time-out
            m_SQLCmd.CommandTimeout = 90000
            'sets the command to our SQL
            m_SQLCmd.CommandText = sSQL

            'opens the SQLConnection and sets m_SQLCmd connection
            m_SQLConnection.Open()
            m_SQLCmd.Connection = m_SQLConnection

            'executes our reader command to read the results of the query
            Using m_SQLReader As SqlClient.SqlDataReader = m_SQLCmd.ExecuteReader()
            'reads the dataReader
            While m_SQLReader.Read
                'reads from the reader
                If Not IsDBNull(m_SQLReader(0)) Then
                    ' MIN returns one row, and it is NULL when tbEvents is empty, so the picker
                    ' then keeps its default date.
                    dtDate.Value = m_SQLReader(0)
                End If
            End While
            End Using
            'closes the connection
            m_SQLConnection.Close()
            'disposes of the connection
            m_SQLConnection.Dispose()
            End Using
        Catch ex As Exception
            'displays any error as a Message Box
            MessageBox.Show(ex.Message, "Error deleting alarms and events", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
