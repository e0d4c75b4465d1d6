''' <summary>
''' Help and Instruction (menu and F1): the help text of the resources in the text viewer.
''' </summary>
Public Class frmHelp
    Inherits frmResultView

    Private Sub frmHelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "EVBETIX Reports Agent Config - Help and Instruction"
        txtResult.WordWrap = True
        txtResult.Font = Me.Font
        txtResult.Text = My.Resources.Help.Replace(vbLf, vbCrLf)
        txtResult.SelectionLength = 0
    End Sub

End Class
