' Identifies an image file's type, pixel dimensions and bits per pixel by parsing its header
' bytes, and separately loads or releases a full Bitmap of it. ReadImageInfo reads the first 4096
' bytes and tries PNG, GIF, BMP and TIFF signatures in that order. Otherwise it scans for a JPEG
' start and walks its segments, storing results in Dimensions, ImageBPP and FileType. LoadBitmap
' proceeds only when FileType is not xNone, and a failed load sends the user through
' FailedImageHandler, which resets FileType. The two Mult overloads assemble the multi-byte header
' fields in either byte order.
Imports System.IO
Imports System.Drawing.Imaging

Public Class ImageLoader
    ' Supports determining image dimensions and type; load and unload image
    ' Raises error 531 if unable to determine image dimensions and type

    Public Enum ImageType
        xNone
        GIF
        JPEG
        PNG
        BMP
        TIFF
    End Enum

    ''' <summary>
    ''' Nothing until LoadBitmap succeeds, and again after UnLoadBitmap.
    ''' </summary>
    Private FullImage As Bitmap
    Private Dimensions As Size
    ''' <summary>
    ''' Bits per pixel as computed by ReadImageInfo for the detected format.
    ''' </summary>
    Private ImageBPP As Integer
    Private FilePath As String
    Private FileSize As Integer
    ''' <summary>
    ''' xNone doubles as the failure marker: LoadBitmap skips loading and ReadImageInfo raises its
    ''' error.
    ''' </summary>
    Private FileType As ImageType

    Public ReadOnly Property Bitmap() As Bitmap
        Get
            Return FullImage
        End Get
    End Property

    Public ReadOnly Property ColorDepth() As Integer
        Get
            Return ImageBPP
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return Dimensions.Height
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            Return FileSize
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when FileType is known and the Bitmap constructor succeeds; on any
    ''' exception the handler prompts the user and FullImage keeps its earlier value.
    ''' </summary>
    Public Function LoadBitmap() As Boolean
        Dim Success As Boolean = False
        If FileType <> ImageType.xNone Then
            Try
                FullImage = New Bitmap(FilePath)
                Success = True
            Catch ex As Exception
                FailedImageHandler(ex, FilePath)
            End Try
        End If
        Return Success
    End Function

    Public ReadOnly Property Path() As String
        Get
            Return FilePath
        End Get
    End Property

    Public ReadOnly Property Size() As Size
        Get
            Return Dimensions
        End Get
    End Property

    Public ReadOnly Property Type() As ImageType
        Get
            Return FileType
        End Get
    End Property

    ''' <summary>
    ''' Drops the reference without calling Dispose, so the bitmap's GDI+ resources are released
    ''' only when the object is collected.
    ''' </summary>
    Public Sub UnLoadBitmap()
        FullImage = Nothing
    End Sub

    Public ReadOnly Property Width() As Integer
        Get
            Return Dimensions.Width
        End Get
    End Property

    ''' <summary>
    ''' Shows an Abort/Retry/Ignore box naming FilePath. Abort opens the folder part of Path (up to
    ''' and including the last backslash) and ends the application. Retry appends .bad to the file
    ''' name and reports a failed rename. Ignore only leaves FileType at xNone.
    ''' </summary>
    Private Sub FailedImageHandler(ByRef ex As Exception, ByRef Path As String)
        Dim msg As String
        ' Reset before the prompt, so later LoadBitmap calls return False without retrying,
        ' whatever the user chooses.
        FileType = ImageType.xNone
        msg = My.Application.Info.Title & " was unable to render an image from" & vbCrLf
        msg &= FilePath & vbCrLf & vbCrLf
        msg &= "Click Abort to close " & My.Application.Info.Title & " and view the folder." & vbCrLf
        msg &= "Click Retry to rename the file using *.bad" & vbCrLf
        msg &= "Click Ignore to continue with the error."
        Select Case MsgBox(msg, MsgBoxStyle.AbortRetryIgnore, "Image File Problem")
            Case MsgBoxResult.Abort
                ' End stops the process at once, skipping any further code in the application.
                Process.Start(Left(Path, InStrRev(Path, "\")))
                End
            Case MsgBoxResult.Retry
                Try
                    My.Computer.FileSystem.MoveFile(Path, Path & ".bad")
                Catch error_ As Exception
                    MsgBox("Unable to rename file.  " & error_.Message, MsgBoxStyle.Information, "Rename Failed")
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Fills FileType, Dimensions and ImageBPP from header bytes; the stream is closed in Finally
    ''' even when parsing throws.
    ''' </summary>
    Private Sub ReadImageInfo()

        Const BuffLen As Integer = 4096

        ' One 4096-byte window; later reads refill it from a new file position, with Offset
        ' holding where the current window starts.
        Dim Buffer(BuffLen - 1) As Byte
        Dim BuffLoadLen As Integer
        Dim Offset As Integer
        Dim FS As FileStream
        Dim NormalByteOrder As Boolean

        Dim BMPSig() As Byte = {66, 77}
        Dim GIFSig() As Byte = {71, 73, 70}
        Dim JPEGSig() As Byte = {255, 216, 255}
        Dim PNGSig() As Byte = {137, 80, 78, 71, 13, 10, 26, 10}
        Dim II_TIFSig() As Byte = {73, 73, 42, 0}
        Dim MM_TIFSig() As Byte = {77, 77, 0, 42}
        Dim NumTIFTagsSig() As Byte = {0, 1}
        Dim IBMTagIDSig() As Byte = {1, 0}
        Dim IMWTagIDSig() As Byte = {1, 1}
        Dim LumaPixTypeSig() As Byte = {2, 1}
        Dim YCbCrPixTypeSig() As Byte = {1, 2}

        Dim count As Integer
        Dim n As Integer
        Dim Sig As Integer
        Dim Index As Integer

        'Disassemble header
        Offset = 0
        FS = New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
        Try
        BuffLoadLen = FS.Read(Buffer, 0, BuffLen)

        ' All parsing, the JPEG scan included, is skipped when fewer than 25 bytes were read.
        If BuffLoadLen >= 25 Then 'Don't decode images smaller than 25 bytes
            ' Check for PNG
            If Buffer(0) = PNGSig(0) AndAlso Buffer(1) = PNGSig(1) AndAlso Buffer(2) = PNGSig(2) AndAlso Buffer(3) = PNGSig(3) AndAlso Buffer(4) = PNGSig(4) AndAlso Buffer(5) = PNGSig(5) AndAlso Buffer(6) = PNGSig(6) AndAlso Buffer(7) = PNGSig(7) Then
                FileType = ImageType.PNG
                ' False makes Mult treat the first byte as most significant for the PNG fields.
                NormalByteOrder = False

                ' Find Bits Per Pixel and Color type (Gray, RGB, RGBA, ...)
                Select Case Buffer(25)
                    Case 0              ' IHDR(24) is bits per gray scale pixel
                        ImageBPP = Buffer(24)
                    Case 2              ' IHDR(24) is bits per color channel pixel
                        ImageBPP = Buffer(24) * 3
                    Case 3              ' Treat as 8 Bits (indexed color through palette)
                        ImageBPP = 8
                    Case 4              ' IHDR(24) is bits per gray scale pixel
                        ImageBPP = Buffer(24) * 2
                    Case 6              ' IHDR(24) is bits per color channel pixel
                        ImageBPP = Buffer(24) * 4
                    Case Else
                        FileType = ImageType.xNone
                End Select

                If FileType <> ImageType.xNone Then
                    ' Width and height are 4-byte values at offsets 16-19 and 20-23.
                    Dimensions.Width = Mult(Buffer(16), Buffer(17), Buffer(18), Buffer(19), NormalByteOrder)
                    Dimensions.Height = Mult(Buffer(20), Buffer(21), Buffer(22), Buffer(23), NormalByteOrder)
                End If

            ElseIf Buffer(0) = GIFSig(0) AndAlso Buffer(1) = GIFSig(1) AndAlso Buffer(2) = GIFSig(2) Then
                FileType = ImageType.GIF
                NormalByteOrder = True

                ' GIF dimensions are 2-byte values at offsets 6-9 with the first byte least
                ' significant.
                Dimensions.Width = Mult(Buffer(6), Buffer(7), NormalByteOrder)
                Dimensions.Height = Mult(Buffer(8), Buffer(9), NormalByteOrder)
                ' Low three bits plus one: a byte of 247 has low bits 7, giving 8.
                ImageBPP = (Buffer(10) And 7) + 1

                'Check for Bitmap
            ElseIf Buffer(0) = BMPSig(0) AndAlso Buffer(1) = BMPSig(1) Then
                FileType = ImageType.BMP
                NormalByteOrder = True

                ' Only the low two bytes of each BMP field are read, so width is Buffer(18) +
                ' Buffer(19) * 256 and height comes from offsets 22-23.
                Dimensions.Width = Mult(Buffer(18), Buffer(19), NormalByteOrder)
                Dimensions.Height = Mult(Buffer(22), Buffer(23), NormalByteOrder)
                ImageBPP = Buffer(28)

            ElseIf Buffer(0) = Buffer(1) Then 'Check for TIFF (Motorola/Intel byte alignment)
                If Buffer(0) = II_TIFSig(0) OrElse Buffer(0) = MM_TIFSig(0) Then
                    ' Matching II_TIFSig selects first-byte-least-significant reading; MM_TIFSig
                    ' selects the reverse.
                    NormalByteOrder = (Buffer(0) = II_TIFSig(0))
                    ' The next two bytes, read in the chosen order, must equal 42 for either form.
                    If Mult(Buffer(2), Buffer(3), NormalByteOrder) = 42 Then
                        FileType = ImageType.TIFF
                    Else
                        FileType = ImageType.xNone
                    End If

                    'Find first IFD
                    If FileType <> ImageType.xNone Then
                        ' Sig is the first IFD's offset from bytes 4-7. When that offset plus 50
                        ' bytes is not inside the loaded bytes, the window is reloaded from it and
                        ' Sig becomes 0, so indexes stay relative to the new window. An offset
                        ' past the file end marks the type unknown.
                        Sig = Mult(Buffer(4), Buffer(5), Buffer(6), Buffer(7), NormalByteOrder)
                        If Sig + 2 + 48 >= BuffLoadLen Then
                            Offset = Sig
                            If Offset < FS.Length Then
                                FS.Position = Offset
                                BuffLoadLen = FS.Read(Buffer, 0, BuffLen)
                                Sig = 0
                            Else
                                FileType = ImageType.xNone
                            End If
                        End If

                        'Find image width tag in first IFD
                        count = 0
                        ' Index starts after the 2-byte entry count and steps one 12-byte entry at
                        ' a time, looking for the tag bytes for this byte order. The first match
                        ' is taken as the width entry, the next entry as height, and the one after
                        ' as the bit-depth entry.
                        Index = Sig + 2
                        Do While Index < BuffLoadLen
                            If NormalByteOrder AndAlso Buffer(Index) = NumTIFTagsSig(0) AndAlso Buffer(Index + 1) = NumTIFTagsSig(1) Then
                                count = 1
                                Exit Do
                            ElseIf (Not NormalByteOrder) AndAlso Buffer(Index) = IBMTagIDSig(0) AndAlso Buffer(Index + 1) = IBMTagIDSig(1) Then
                                count = 1
                                Exit Do
                            End If
                            Index += 12
                        Loop
                        If count = 0 Then FileType = ImageType.xNone
                    End If

                    'Read image width and height
                    If FileType <> ImageType.xNone Then
                        ' Bytes 2-3 of an entry give its field type. Type 3 reads a 2-byte value
                        ' and type 4 a 4-byte value, both from entry byte 8; any other type marks
                        ' the file unknown.
                        count = Mult(Buffer(Index + 2), Buffer(Index + 3), NormalByteOrder)
                        If count = 3 Then
                            Dimensions.Width = Mult(Buffer(Index + 8), Buffer(Index + 9), NormalByteOrder)
                        ElseIf count = 4 Then
                            Dimensions.Width = Mult(Buffer(Index + 8), Buffer(Index + 9), Buffer(Index + 10), Buffer(Index + 11), NormalByteOrder)
                        Else
                            FileType = ImageType.xNone
                        End If
                    End If
                    If FileType <> ImageType.xNone Then
                        ' Height is read from the very next entry, so width and height entries
                        ' must be adjacent.
                        Index += 12
                        count = Mult(Buffer(Index + 2), Buffer(Index + 3), NormalByteOrder)
                        If count = 3 Then
                            Dimensions.Height = Mult(Buffer(Index + 8), Buffer(Index + 9), NormalByteOrder)
                        ElseIf count = 4 Then
                            Dimensions.Height = Mult(Buffer(Index + 8), Buffer(Index + 9), Buffer(Index + 10), Buffer(Index + 11), NormalByteOrder)
                        Else
                            FileType = ImageType.xNone
                        End If
                    End If

                    'Find bit depth in first IFD
                    If FileType <> ImageType.xNone Then
                        ' The entry after height must start with the pixel-type tag bytes for the
                        ' byte order; otherwise ImageBPP falls back to 1.
                        Index += 12
                        ImageBPP = 0
                        If NormalByteOrder Then
                            If Buffer(Index) <> LumaPixTypeSig(0) OrElse Buffer(Index + 1) <> LumaPixTypeSig(1) Then ImageBPP = 1
                        Else
                            If Buffer(Index) <> YCbCrPixTypeSig(0) OrElse Buffer(Index + 1) <> YCbCrPixTypeSig(1) Then ImageBPP = 1
                        End If

                        If ImageBPP = 0 Then
                            'Calculate length of bit depth array
                            count = Mult(Buffer(Index + 4), Buffer(Index + 5), Buffer(Index + 6), Buffer(Index + 7), NormalByteOrder)
                            If count <= 2 Then
                                ImageBPP = Mult(Buffer(Index + 8), Buffer(Index + 9), NormalByteOrder)
                                If count = 2 Then ImageBPP += Mult(Buffer(Index + 10), Buffer(Index + 11), NormalByteOrder)
                            Else
                                ' With more than two values, Index becomes their absolute file
                                ' offset. The window is reloaded if they fall outside it, and
                                ' Index is made relative to Offset before summing count 2-byte
                                ' values; three values of 8 give 24.
                                Index = Mult(Buffer(Index + 8), Buffer(Index + 9), Buffer(Index + 10), Buffer(Index + 11), NormalByteOrder)
                                If Index < Offset OrElse Index + count * 2 > Offset + BuffLoadLen Then
                                    Offset = Index
                                    If Offset < FS.Length Then
                                        FS.Position = Index
                                        BuffLoadLen = FS.Read(Buffer, 0, BuffLen)
                                    Else
                                        FileType = ImageType.xNone
                                    End If
                                End If
                                Index -= Offset
                                'Total bits per pixel
                                For n = 0 To count - 1
                                    ImageBPP += Mult(Buffer(Index + n * 2), Buffer(Index + n * 2 + 1), NormalByteOrder)
                                Next
                            End If

                        End If
                    End If

                    'Reset file position if reading IFD's failed
                    If Offset <> 0 AndAlso FileType = ImageType.xNone Then
                        Offset = 0
                        FS.Position = Offset
                        BuffLoadLen = FS.Read(Buffer, 0, BuffLen)
                    End If
                End If
            End If

            'Find JFIF and or EXIF File start sig
            If FileType = ImageType.xNone Then
                NormalByteOrder = False
                count = 0
                Index = 0
                ' Searches for JPEGSig anywhere in the first window, stopping 10 bytes before the
                ' end of the loaded bytes.
                Do While count = 0 And Index < BuffLoadLen - 10
                    If Buffer(Index) = JPEGSig(0) AndAlso Buffer(Index + 1) = JPEGSig(1) AndAlso Buffer(Index + 2) = JPEGSig(2) Then
                        count = 1
                    Else
                        Index += 1
                    End If
                Loop

                If count = 1 Then
                    'Find JPEG SOF Marker (FF C0 to FF CF except C4, C8 and CC)
                    Index += 2
                    count = 0

                    Do While count = 0 And Offset < FS.Length
                        Do
                            ' A 255 followed by a non-255 byte is a marker; repeated 255 bytes are
                            ' stepped over one at a time.
                            If Buffer(Index) = 255 AndAlso Buffer(Index + 1) <> 255 Then
                                Index += 1
                                Select Case Buffer(Index)
                                    Case 192, 193, 194, 195, 197, 198, 199, 201, 202, 203, 205, 206, 207
                                        'Found SOF Marker
                                        FileType = ImageType.JPEG
                                        count = 1
                                    Case Else
                                        'Find next marker
                                        Index += 1
                                        ' Index now sits on the segment's 2-byte big-endian
                                        ' length, which counts itself, so adding it lands on the
                                        ' next marker; e.g. Index 20 with length 16 moves to 36.
                                        Index += Mult(Buffer(Index), Buffer(Index + 1), NormalByteOrder)
                                        If Index > BuffLoadLen - 10 Then

                                            'Get next buffer
                                            Offset += Index
                                            If Offset < FS.Length Then
                                                FS.Position = Offset
                                                BuffLoadLen = FS.Read(Buffer, 0, BuffLen)
                                                Index = 0
                                            Else
                                                count = 1
                                            End If
                                        End If

                                End Select
                                Exit Do
                            End If
                            Index += 1
                            ' Running out of the window without finding a marker ends both loops.
                            If Index >= BuffLoadLen - 10 Then count = 1
                        Loop While count = 0
                    Loop

                    ' Index is on the SOF marker code, so height is at +4..+5, width at +6..+7 and
                    ' the component count at +8; three components give 3 * 8 = 24 bits.
                    If FileType = ImageType.JPEG Then
                        ' Find dimensions and bit depth
                        Dimensions.Height = Mult(Buffer(Index + 4), Buffer(Index + 5), NormalByteOrder)
                        Dimensions.Width = Mult(Buffer(Index + 6), Buffer(Index + 7), NormalByteOrder)
                        ImageBPP = Buffer(Index + 8) * 8

                    End If
                End If
            End If

        End If 'end of BuffLoadLen >= 25 test

        Finally
            FS.Close()
        End Try
        ' Raised after the Finally block, so the stream is already closed when the error
        ' propagates.
        If FileType = ImageType.xNone Then Err.Raise(531, "ImageParser", "Unable to decode image headers.")
    End Sub

    ''' <summary>
    ''' With NormalByteOrder the first byte is least significant: bytes 52 and 18 give 18 * 256 + 52
    ''' = 4660; otherwise the result is 52 * 256 + 18 = 13330.
    ''' </summary>
    Private Function Mult(ByVal lsb As Byte, ByVal msb As Byte, ByVal NormalByteOrder As Boolean) As Integer
        If NormalByteOrder Then
            Return (CInt(msb) << 8) Or lsb
        Else
            Return (CInt(lsb) << 8) Or msb
        End If
    End Function

    ''' <summary>
    ''' Four-byte form: with NormalByteOrder the last argument is the top byte, otherwise the first
    ''' is. Bytes 0, 0, 1, 0 give 65536 when True and 256 when False.
    ''' </summary>
    Private Function Mult(ByVal lsb As Byte, ByVal m2b As Byte, ByVal m3b As Byte, ByVal msb As Byte, ByVal NormalByteOrder As Boolean) As Integer
        If NormalByteOrder Then
            Return (CInt(msb) << 24) Or (CInt(m3b) << 16) Or (CInt(m2b) << 8) Or lsb
        Else
            Return (CInt(lsb) << 24) Or (CInt(m2b) << 16) Or (CInt(m3b) << 8) Or msb
        End If
    End Function
End Class
