''' <summary>
''' Shows the output of a SQL script (sqlcmd) run by a fix or maintenance job.
''' </summary>
Public Class frmResultView

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class

''' <summary>
''' The report of frmMaintDelETLogRecords: the same text viewer.
''' </summary>
Public Class frmMaintResetETLog_Report
    Inherits frmResultView
End Class
