''' <summary>
''' Paints the form background as a horizontal gradient and, when the collect button is clicked,
''' copies each checkbox's state into a matching Boolean flag on the frmBase default instance.
''' </summary>
Public Class frmSelectDebug
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim rect As Rectangle = New Rectangle(New Point(0, 0), Me.ClientSize)
            Using brush As System.Drawing.Drawing2D.LinearGradientBrush = New _
                   System.Drawing.Drawing2D.LinearGradientBrush(rect,
                   System.Windows.Forms.ControlPaint.LightLight(Me.BackColor), Me.BackColor,
                   System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
            ' With focus 0, the blend puts BackColor at the left edge and fades to its lighter
            ' tint at the right.
            brush.SetBlendTriangularShape(0)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
            End Using
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnCollect_Click(sender As Object, e As EventArgs) Handles btnCollect.Click
        'Let's set all the global vars these checks will affect
        My.Forms.frmBase.bolDbgAgentLog = chkAgentLog.Checked
        My.Forms.frmBase.bolDbgConfigurationFiles = chkConfigurationFiles.Checked
        My.Forms.frmBase.bolDbgInstallationLogs = chkInstallationLogs.Checked
        My.Forms.frmBase.bolDbgSqlLogs = chkSqlLogs.Checked
        My.Forms.frmBase.bolDbgSystemInformation = chkSystemInformation.Checked
        My.Forms.frmBase.bolDbgTrendData = chkTrendData.Checked
        My.Forms.frmBase.bolDbgEventData = chkEventData.Checked
        My.Forms.frmBase.bolDbgWindowsLogs = chkWindowsLogs.Checked
    End Sub
End Class
