' Edits the single meter-replacement row that tbMeterReplacement keeps for one entity, using the
' database named by m_ReportDBConnectionString. On load, the form reads any existing row into its
' fields and copies those fields into the date/time pickers and text boxes. The OK button reads
' the controls back into the same fields. It then inserts or updates the row and closes the form.
' The bolNew flag links the two steps: it stays True only if the load query returned no row, and
' that choice decides between INSERT and UPDATE.
Imports System.Data.SqlClient

Public Class frmSqlMeterManagement

    Private EntityId As Integer

    ''' <summary>
    ''' Starts True and is cleared by the load step as soon as any row is read, so it selects UPDATE
    ''' instead of INSERT when saving.
    ''' </summary>
    Private bolNew As Boolean = True

#Region " Skin "
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Using backBrush As New System.Drawing.Drawing2D.LinearGradientBrush( _
                New Rectangle(New Point(0, 0), Me.ClientSize), _
                ControlPaint.LightLight(MyBase.BackColor), _
                MyBase.BackColor, _
                Drawing2D.LinearGradientMode.Horizontal)
            ' Focus 0 puts the full ending colour (BackColor) at the left edge and fades toward
            ' the lightened colour at the right.
            backBrush.SetBlendTriangularShape(0)
            e.Graphics.FillRectangle(backBrush, Me.ClientRectangle)
            End Using
        Catch ex As Exception

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' These are the defaults shown when there is no row or a column is NULL. valueMin and
    ''' valueConstant only fill text boxes; they are not in the query or the save.
    ''' </summary>
    Dim dtEndDateTime As DateTime = Now
    Dim dtStartDateTime As DateTime = Now
    Dim valueEnd As Double = 0
    Dim valueStart As Double = 0
    Dim valueConstant As Double = 1
    Dim valueMin As Double = 0
    Dim valueMax As Double = 0

    Public Sub New(ByVal EntityId As Integer, ByVal Unit As String)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The entity id keys both the SELECT and the INSERT/UPDATE. The unit string is only
        ' displayed.
        Me.EntityId = EntityId
        lblUnit.Text = Unit


        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSqlMeterManagement_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Using cnDB As New SqlConnection
            cnDB.ConnectionString = m_ReportDBConnectionString
            Dim cmDB As New SqlCommand
            cnDB.Open()
            cmDB.Connection = cnDB

            ' CONVERT style 20 returns the times as 'yyyy-mm-dd hh:mi:ss' text. That text is
            ' turned back into a DateTime when it is assigned to the DateTime fields.
            cmDB.CommandText = "SELECT CONVERT(varchar,OldMeterEndTime,20), OldMeterEndValue, CONVERT(varchar,NewMeterStartTime,20), StartValue, MaxValue FROM tbMeterReplacement WHERE EntityID = @EntityID"
            cmDB.Parameters.AddWithValue("@EntityID", CStr(EntityId))
            Using dr As SqlDataReader = cmDB.ExecuteReader
            ' If several rows match, later rows overwrite earlier values.
            While dr.Read()
                If Not IsDBNull(dr.Item(0)) Then
                    dtEndDateTime = dr.Item(0)
                End If
                If Not IsDBNull(dr.Item(1)) Then
                    valueEnd = dr.Item(1)
                End If
                If Not IsDBNull(dr.Item(2)) Then
                    dtStartDateTime = dr.Item(2)
                End If
                If Not IsDBNull(dr.Item(3)) Then
                    valueStart = dr.Item(3)
                End If
                If Not IsDBNull(dr.Item(4)) Then
                    valueMax = dr.Item(4)
                End If
                bolNew = False
            End While
            dr.Close()
            End Using

            cnDB.Close()
            cnDB.Dispose()
            End Using

            ' Each DateTime feeds both its date picker and its time picker. The OK handler later
            ' takes the date part from one picker and the time part from the other.
            dtpEndDate.Value = dtEndDateTime
            dtpEndTime.Value = dtEndDateTime
            dtpStartDate.Value = dtStartDateTime
            dtpStartTime.Value = dtStartDateTime
            txtValueEnd.Text = valueEnd
            txtValueStart.Text = valueStart
            txtValueMax.Text = valueMax
            txtValueMin.Text = valueMin
            txtValueConstant.Text = valueConstant

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Failed to load meter data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' OK is disabled so the defaults cannot be saved over a row that failed to load.
            btnOk.Enabled = False
        End Try
        Me.Focus()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' For example, a date picker at day D and a time picker at 14:30:00 give D at 14:30:00.
        ' The time parts of the date pickers are discarded.
        dtEndDateTime = dtpEndDate.Value.Date + dtpEndTime.Value.TimeOfDay
        dtStartDateTime = dtpStartDate.Value.Date + dtpStartTime.Value.TimeOfDay

        Try
        ' Text is converted to Double implicitly. Non-numeric input throws into the Catch, which
        ' shows the error and leaves the form open.
        valueEnd = txtValueEnd.Text
        valueStart = txtValueStart.Text
        valueMax = txtValueMax.Text
            Using cnDB As New SqlConnection
            cnDB.ConnectionString = m_ReportDBConnectionString
            Dim cmDB As New SqlCommand
            cnDB.Open()
            cmDB.Connection = cnDB
            ' CommandTimeout is measured in seconds.
            cmDB.CommandTimeout = 90000
            If bolNew Then
                cmDB.CommandText = "INSERT INTO tbMeterReplacement" & _
                    " (EntityID,OldMeterEndTime,OldMeterEndValue,NewMeterStartTime,StartValue,MaxValue)" & _
                    " VALUES (@EntityID,@OldMeterEndTime,@OldMeterEndValue," & _
                    "@NewMeterStartTime,@StartValue,@MaxValue)"
            Else
                cmDB.CommandText = "UPDATE tbMeterReplacement" & _
                    " SET OldMeterEndTime=@OldMeterEndTime, " & _
                    "OldMeterEndValue=@OldMeterEndValue, " & _
                    "NewMeterStartTime=@NewMeterStartTime, " & _
                    "StartValue=@StartValue, " & _
                    "MaxValue=@MaxValue " & _
                    "WHERE EntityID = @EntityID"
            End If
            cmDB.Parameters.AddWithValue("@EntityID", CStr(EntityId))
            cmDB.Parameters.AddWithValue("@OldMeterEndTime", DateTime2Sql(dtEndDateTime))
            cmDB.Parameters.AddWithValue("@OldMeterEndValue", valueEnd)
            cmDB.Parameters.AddWithValue("@NewMeterStartTime", DateTime2Sql(dtStartDateTime))
            cmDB.Parameters.AddWithValue("@StartValue", valueStart)
            cmDB.Parameters.AddWithValue("@MaxValue", valueMax)

            cmDB.ExecuteNonQuery()
            cnDB.Close()
            cnDB.Dispose()
            End Using
            ' The form closes only after ExecuteNonQuery succeeds.
            bolNew = False
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Failed to update meter data", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function DateTime2Sql(ByVal dt As DateTime) As Object
        ' Uses the same 24-hour layout as the style-20 text read on load. The value is sent as a
        ' string parameter for the server to convert.
        Return dt.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

End Class
