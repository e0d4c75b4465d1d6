' A Windows form that shows the row count and the first and last timestamps of the event and alarm
' tables in the report database, refreshed by a timer. Load enables the timer and calls ReadData.
' ReadData clears bolEnable and starts the background worker. DoWork runs one query and stores six
' strings in fields. RunWorkerCompleted copies them into the text boxes and sets bolEnable again,
' so the next tick can start another read.
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient

Public Class frmSqlEvtAlrInfo

    'Declare local variables
    Private bolEnable As Boolean = False
    ''' <summary>
    ''' Written on the worker thread and read on the UI thread after completion; they keep their
    ''' previous values when a query fails.
    ''' </summary>
    Private strEvtCount As String = ""
    Private strEvtFirst As String = ""
    Private strEvtLast As String = ""
    Private strAlrCount As String = ""
    Private strAlrFirst As String = ""
    Private strAlrLast As String = ""

    Private clsFunc As New ClassFunc

    'Paint background
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(New Point(0, 0), Me.ClientSize), _
         ControlPaint.LightLight(Me.BackColor), Me.BackColor, LinearGradientMode.Horizontal)
            ' A focus of 0 puts BackColor at the left edge, fading to the lighter colour at the
            ' right.
            brush.SetBlendTriangularShape(0)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        Catch ex As Exception
        End Try
    End Sub

#Region "Private Sub"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'CLose form
        timUpdate.Stop()

        If bgWork.IsBusy Then
            ' The Try absorbs the exception CancelAsync raises when the worker does not support
            ' cancellation.
            Try
                bgWork.CancelAsync()
            Catch ex As Exception

            End Try
        End If

        Me.Close()
    End Sub

    Private Sub frmSqlEvtAlrInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'If form loads enable timer and call sub to read data
        Me.timUpdate.Enabled = True
        ' Reads at once rather than waiting for the first tick.
        Me.ReadData()
    End Sub

    Private Sub timUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timUpdate.Tick
        'call sub to read data every 10 seconds, if enabled 
        If bolEnable Then
            ReadData()
        End If
    End Sub

#End Region

#Region "Background worker thread"

    Private Sub ReadData()
        'Disable readdata sub and enable background worker thread
        bolEnable = False
        ' Reached only while the worker is idle: from Load, or from a tick after completion
        ' re-armed the flag.
        bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' Any failure is swallowed; RunWorkerCompleted still runs and shows the previous values
        ' with a fresh update time.
        Try
            'Declare
            Using sqlConn As New SqlClient.SqlConnection()
            sqlConn.ConnectionString = m_ReportDBConnectionString
            Dim sqlCmd As New SqlCommand()
            Dim dbReader As SqlClient.SqlDataReader

            'Open database connection
            sqlConn.Open()

            'Read information from SQL
            sqlCmd.Connection = sqlConn
            ' CommandTimeout is in seconds: 90000 / 3600 = 25 hours.
            sqlCmd.CommandTimeout = 90000 ' =25 hours
            ' Six scalar subqueries give exactly one row; on an empty table COUNT gives 0 and
            ' MIN/MAX give NULL, hence CheckDbNull.
            sqlCmd.CommandText = "SELECT (SELECT COUNT(SeqNo) FROM tbEvents) AS EventCount, (SELECT MIN(DateTimeStamp) FROM tbEvents) as FirstEvent, (SELECT MAX(DateTimeStamp) FROM tbEvents) as LastEvent, (SELECT COUNT(SeqNo) FROM tbAlarmsEvents) as AlarmCount, (SELECT MIN(TriggeredTimeStamp) FROM tbAlarmsEvents) as FirstAlarm, (SELECT MAX(TriggeredTimeStamp) FROM tbAlarmsEvents) as LastAlarm"
            dbReader = sqlCmd.ExecuteReader
            Do While dbReader.Read
                strEvtCount = clsFunc.CheckDbNull(dbReader(0))
                strEvtFirst = clsFunc.CheckDbNull(dbReader(1))
                strEvtLast = clsFunc.CheckDbNull(dbReader(2))
                strAlrCount = clsFunc.CheckDbNull(dbReader(3))
                strAlrFirst = clsFunc.CheckDbNull(dbReader(4))
                strAlrLast = clsFunc.CheckDbNull(dbReader(5))
            Loop
            dbReader.Close()

            'Close database connection 
            sqlConn.Close()
            sqlConn.Dispose()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bgWork_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Runs on the UI thread, so the controls can be set here.
        Me.lblUpdate.Text = "Last update: " & Now.ToString

        Me.txtEvtCount.Text = strEvtCount
        Me.txtEvtFirst.Text = strEvtFirst
        Me.txtEvtLast.Text = strEvtLast

        Me.txtAlrCount.Text = strAlrCount
        Me.txtAlrFirst.Text = strAlrFirst
        Me.txtAlrLast.Text = strAlrLast

        bolEnable = True
    End Sub

#End Region

End Class
