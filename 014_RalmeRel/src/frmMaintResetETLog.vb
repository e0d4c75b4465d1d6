''' <summary>
''' Reset extended trendlog values: frmMaintDelETLogRecords with the time limit fixed at the end
''' of the picker's range, so every value of the ticked logs is deleted and their last read value
''' reset by the same script. Closing it re-enables frmBase's maintenance buttons.
''' </summary>
Public Class frmMaintResetETLog
    Inherits frmMaintDelETLogRecords

    Private Sub frmMaintResetETLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rbnBefore.Checked = True
        dtpDate.Value = dtpDate.MaxDate.Date
        dtpTime.Value = dtpDate.MaxDate.Date
        For Each ctl As Control In New Control() {dtpDate, dtpTime, rbnBefore, rbnAfter}
            ctl.Visible = False
        Next
        btnDelete.Text = "Reset"
    End Sub

End Class
