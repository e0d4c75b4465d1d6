' Turns a base64 string into an in-memory image, and maps an image's raw format to a MIME type by
' matching it against the installed decoders.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Public Class ClassExtract

    Public Function Base64ToImage(ByVal base64Code As String) As Image
        Dim imageBytes As Byte() = System.Convert.FromBase64String(base64Code)
        Dim ms As New MemoryStream(imageBytes, 0, imageBytes.Length)
        Return Image.FromStream(ms, True)
    End Function

    Public Function getImageType(ByVal imgFormat As Imaging.ImageFormat) As Object
        Dim ImageType As String = "unknown"
        For Each encoder As ImageCodecInfo In ImageCodecInfo.GetImageDecoders()
            ' If no decoder matches, the result stays "unknown", which contains no slash.
            If encoder.FormatID = imgFormat.Guid Then
                ImageType = encoder.MimeType
                Exit For
            End If
        Next
        Return ImageType
    End Function

End Class
