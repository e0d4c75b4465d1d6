''' <summary>
''' Main window: the XIF file whose header frmAnalyze reads from txtFile.
''' </summary>
Public Class baseForm

    ''' <summary>
    ''' Only an OK choice changes txtFile; cancelling keeps the earlier path.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            txtFile.Text = dlgOpenFile.FileName
        End If
    End Sub

    ''' <summary>
    ''' File.Exists is false for an empty text or a folder path, so frmAnalyze opens only for an
    ''' existing file.
    ''' </summary>
    Private Sub btnAnalyze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnalyze.Click
        If IO.File.Exists(txtFile.Text) Then
            frmAnalyze.ShowDialog()
        Else
            MessageBox.Show("The XIF file does not exist.", "Header Analysis", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class
