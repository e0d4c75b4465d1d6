''' <summary>
''' Main window: the XIF file whose header frmAnalyze reads from txtFile.
''' </summary>
Public Class baseForm

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            txtFile.Text = dlgOpenFile.FileName
        End If
    End Sub

    Private Sub btnAnalyze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnalyze.Click
        frmAnalyze.ShowDialog()
    End Sub

End Class
