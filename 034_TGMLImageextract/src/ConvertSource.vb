' Lets the user pick an image file, shows it in pbPreview, and turns it into a base64 data URI in
' txtSourceCode, or turns base64 text back into a preview image. The encode click picks an
' ImageFormat and URI prefix from the file extension, re-encodes the loaded image through
' ImageToBase64, and stores the prefix in decodingString. The decode click strips that stored
' prefix before Base64ToImage parses the text, so text that carries a prefix decodes only after an
' encode click has recorded it.
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging
Public Class ConvertSource

    ''' <summary>
    ''' Kept between clicks, so an unrecognised extension reuses the last format chosen, starting
    ''' with JPEG.
    ''' </summary>
    Dim encodeType As ImageFormat = ImageFormat.Jpeg
    Dim decodingString As String = String.Empty

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click
        Dim dialogOpen As New OpenFileDialog
        dialogOpen.Filter = "Images(*.jpg;*.png;*.gif;*.bmp)|*.jpg;*.png;*.gif;*.bmp"

        If (dialogOpen.ShowDialog() = DialogResult.OK) Then

            Me.txtPath.Text = dialogOpen.FileName
            Me.pbPreview.ImageLocation = Me.txtPath.Text

        End If

    End Sub

    Private Sub btnImagetoBase64_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImagetoBase64.Click

        ' Nothing happens until a file has been opened and assigned to ImageLocation.
        If String.IsNullOrEmpty(Me.pbPreview.ImageLocation) Then Return

        Me.txtSourceCode.Clear()

        Dim prefix As String = String.Empty

        ' Matching is case-insensitive; any other extension leaves prefix empty, so the output is
        ' bare base64.
        If Me.pbPreview.ImageLocation.ToLower().EndsWith(".jpg") Then
            encodeType = ImageFormat.Jpeg

            prefix = "data:image/jpeg;base64,"
        ElseIf Me.pbPreview.ImageLocation.ToLower().EndsWith(".png") Then
            encodeType = ImageFormat.Png

            prefix = "data:image/png;base64,"
        ElseIf Me.pbPreview.ImageLocation.ToLower().EndsWith(".gif") Then
            encodeType = ImageFormat.Gif

            prefix = "data:image/gif;base64,"
        ElseIf Me.pbPreview.ImageLocation.ToLower().EndsWith(".bmp") Then
            encodeType = ImageFormat.Bmp


            prefix = "data:image/bmp;base64,"
        End If

        decodingString = prefix
        ' Load reads the file at ImageLocation synchronously when the preview has not loaded it
        ' yet.
        If Me.pbPreview.Image Is Nothing Then Me.pbPreview.Load()
        Me.txtSourceCode.Text = prefix & ImageToBase64(Me.pbPreview.Image, encodeType)
        Me.pbPreview.Image = Nothing

    End Sub


    Function ImageToBase64(ByVal image As Image, ByVal format As System.Drawing.Imaging.ImageFormat) As String
        Using ms As New System.IO.MemoryStream()
            ' The bytes come from re-encoding the decoded bitmap, not from the file on disk.
            image.Save(ms, format)

            Return System.Convert.ToBase64String(ms.ToArray())
        End Using

    End Function

    Private Sub btnBase64ToImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBase64toImage.Click
        If Not String.IsNullOrEmpty(decodingString) Then
            ' Replace removes every occurrence of the stored prefix, not just a leading one.
            Me.txtSourceCode.Text = Me.txtSourceCode.Text.Replace(decodingString, "")
        End If
        Try
            ' The old image is disposed only after the new one is assigned, so a FormatException
            ' leaves the preview unchanged.
            Dim oldImage As Image = Me.pbPreview.Image
            Me.pbPreview.Image = Base64ToImage(Me.txtSourceCode.Text)
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As FormatException
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Function Base64ToImage(ByVal base64Code As String) As Image

        Dim imageBytes As Byte() = System.Convert.FromBase64String(base64Code)

        ' The stream is left open because an Image built with FromStream reads from it for its
        ' whole lifetime.
        Dim ms As New System.IO.MemoryStream(imageBytes, 0, imageBytes.Length)

        Return Image.FromStream(ms, True)

    End Function

End Class
