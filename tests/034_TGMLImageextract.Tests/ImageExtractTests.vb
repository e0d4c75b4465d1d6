Imports System.IO
Imports Xunit

Public Class ImageExtractTests

    ''' <summary>
    ''' Saves a 3x2 bitmap with one red pixel at (1, 1) in the given format and returns the encoded
    ''' bytes as base64, which serve both as TGML Content and as a picture file's bytes.
    ''' </summary>
    Private Shared Function Base64Of(format As Imaging.ImageFormat) As String
        Using bmp As New Bitmap(3, 2), ms As New MemoryStream()
            bmp.SetPixel(1, 1, Color.Red)
            bmp.Save(ms, format)
            Return Convert.ToBase64String(ms.ToArray())
        End Using
    End Function

    ' Starts Extract and pumps messages until the background read and the saving have finished.
    Private Shared Sub Extract(w As TGML_Image_extract.baseForm, folder As String, ParamArray responders() As Action(Of Form))
        ' The folder is preset on the dialog, so a responder that is handed the folder dialog only
        ' has to click OK.
        w.FolderBrowserDialog.SelectedPath = folder
        Answer(Sub()
                   w.btnExtract.PerformClick()
                   ' The wait runs inside Answer, so the timer's ticks can hand over dialogs
                   ' during DoEvents; the 20-second deadline ends a hung run, and the assertions
                   ' then fail instead of blocking.
                   Dim deadline = Date.Now.AddSeconds(20)
                   Do
                       Application.DoEvents()
                       Threading.Thread.Sleep(20)
                   Loop Until (w.btnExtract.Enabled AndAlso Not w.bgWorker.IsBusy AndAlso Application.OpenForms.Count = 1) OrElse Date.Now > deadline
               End Sub, responders)
    End Sub

    ' Two frames of 3x2 pixels: a red, then a blue, pixel at (1, 1) on white.
    Private Const TwoFrameGif As String = "R0lGODlhAwACAPABAP8AAP///yH5BAAyAAAAIf8LTkVUU0NBUEUyLjADAQAAACwAAAAAAwACAAACA4wDUQAh+QQAMgAAACwAAAAAAwACAIAAAP////8CA4wDUQA7"

    <Fact>
    Public Sub ExtractWritesEveryImageAndAnimatedImageIntoATimestampedFolder()
        Dim tgml = Path.Combine(Path.GetTempPath(), "imageextract.tgml")
        ' One Image sits at the top level and one AnimatedImage is nested in a Group, so both
        ' levels must be searched for the expected count of 2.
        File.WriteAllText(tgml, "<Tgml><Image><Content>" & Base64Of(Imaging.ImageFormat.Png) & "</Content></Image>" &
                                "<Group><AnimatedImage><Content>" & TwoFrameGif & "</Content></AnimatedImage></Group></Tgml>")
        Dim folder = Path.Combine(Path.GetTempPath(), "imageextract-out")
        ' The folder starts empty, so Assert.Single sees only the directory this run made.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Dim w = TGML_Image_extract.My.MyProject.Forms.baseForm
        w.Show()
        Try
            ' ChooseFile opens the file's folder in the dialog, types the path and clicks Open.
            Answer(Sub() w.btnBrowse.PerformClick(), Sub(d) ChooseFile(d, tgml))
            Assert.Equal(tgml, w.txtFile.Text)
            Extract(w, folder, Sub(d) Click(d, "OK"))
            Assert.Equal("2 image(s) found", w.lblStatus.Text)
            Dim made = Assert.Single(Directory.GetDirectories(folder))
            ' Only the prefix and the year are checked, so the assertion does not depend on the
            ' exact time of the run.
            Assert.StartsWith("TGML Image Extract " & Date.Now.Year, Path.GetFileName(made))
            ' The names are sorted before comparing, so the order of the directory listing does
            ' not matter; the expected names number the images from 0, with an extension matching
            ' each format.
            Assert.Equal({"Image 0.png", "Image 1.gif"}, Directory.GetFiles(made).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray())
            Using img = Image.FromFile(Path.Combine(made, "Image 0.png"))
                Assert.Equal(New Size(3, 2), img.Size)
            End Using
            Using gif As New Bitmap(Path.Combine(made, "Image 1.gif"))
                Assert.Equal(2, gif.GetFrameCount(Imaging.FrameDimension.Time))
                ' GetPixel reads the first frame, which holds the red pixel.
                Assert.Equal(Color.Red.ToArgb(), gif.GetPixel(1, 1).ToArgb())
            End Using
        Finally
            ' Closed in Finally, so a failed assertion does not leave the default instance open
            ' for the next test.
            w.Close()
        End Try
    End Sub

    ' ChooseFile for a folder of pictures: Mono makes their thumbnails on a thread that deadlocks with a dialog closed
    ' before it ends, so the file is chosen once they are made.
    Private Shared Sub ChoosePicture(dialog As Form, file As String)
        Dim owner = Member(Of Object)(dialog, "owner"), view = Member(Of Object)(owner, "mwfFileView")
        view.GetType().GetMethod("ChangeDirectory", {GetType(Object), GetType(String)}).Invoke(view, {Nothing, Path.GetDirectoryName(file)})
        ' Two seconds of pumping give the thumbnail thread time to finish before the dialog is
        ' closed.
        Dim until = Date.Now.AddSeconds(2)
        Do While Date.Now < until
            Application.DoEvents()
        Loop
        Member(Of ComboBox)(owner, "fileNameComboBox").Text = file
        Member(Of Button)(owner, "openSaveButton").PerformClick()
    End Sub

    <Fact>
    Public Sub ConvertSourceTurnsAnOpenedPictureIntoADataUriAndBack()
        Dim png = Path.Combine(Path.GetTempPath(), "convertsource.png")
        File.WriteAllBytes(png, Convert.FromBase64String(Base64Of(Imaging.ImageFormat.Png)))
        Using w As New TGML_Image_extract.ConvertSource
            w.Show()
            Answer(Sub() w.btnOpen.PerformClick(), Sub(d) ChoosePicture(d, png))
            Assert.Equal(png, w.txtPath.Text)
            ' The preview loads the picture in the background.
            Dim deadline = Date.Now.AddSeconds(10)
            ' Waiting for width 3 means the picture written above is loaded; the deadline bounds
            ' the wait at 10 seconds.
            Do Until (w.pbPreview.Image IsNot Nothing AndAlso w.pbPreview.Image.Width = 3) OrElse Date.Now > deadline
                Application.DoEvents()
            Loop
            w.btnImagetoBase64.PerformClick()
            Assert.StartsWith("data:image/png;base64,", w.txtSourceCode.Text)
            ' Decoding the text back must give the original 3x2 size.
            w.btnBase64toImage.PerformClick()
            Assert.Equal(New Size(3, 2), w.pbPreview.Image.Size)
        End Using
    End Sub

    <Fact>
    Public Sub BrokenImageDataAndBrokenFilesAreReported()
        Dim tgml = Path.Combine(Path.GetTempPath(), "imageextract-bad.tgml")
        Dim folder = Path.Combine(Path.GetTempPath(), "imageextract-bad-out")
        Directory.CreateDirectory(folder)
        Dim w = TGML_Image_extract.My.MyProject.Forms.baseForm
        w.Show()
        Try
            ' Dropped files: only the .tgml one is taken.
            Dim dropped As New DataObject(DataFormats.FileDrop, New String() {tgml, Path.Combine(folder, "notes.txt")})
            ' The DragDrop handler is not public, so it is called through reflection with a drop
            ' of two files.
            GetType(TGML_Image_extract.baseForm).GetMethod("txtFile_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(w, {w.txtFile, New DragEventArgs(dropped, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal(tgml, w.txtFile.Text)
            ' The content is written after the drop; only the path was taken.
            File.WriteAllText(tgml, "<Tgml><Text/></Tgml>")
            Extract(w, folder)
            Assert.Equal("No images found", w.lblStatus.Text)

            ' The Content is base64 that does not load as a picture.
            File.WriteAllText(tgml, "<Tgml><Image><Content>bm90IGFuIGltYWdl</Content></Image></Tgml>")
            Dim title As String = Nothing
            ' The first responder answers the first window with OK; the second takes the error box
            ' and any later windows, recording the title.
            Extract(w, folder, Sub(d) Click(d, "OK"), Sub(box)
                                                         title = box.Text
                                                         Click(box, "OK")
                                                     End Sub)
            ' The error counts images from #1, while saved files are numbered from 0.
            Assert.Equal("Error extracting image #1", title)

            ' A file that fails to load, after one with images: the error shows and no folder is asked for.
            File.WriteAllText(tgml, "<Tgml><Image/>")
            Dim titles As New List(Of String)
            Dim answer As Action(Of Form) = Sub(d)
                                                titles.Add(d.Text)
                                                ' Any window other than the load error gets Cancel
                                                ' but is still recorded, so a folder dialog would
                                                ' make the assertion fail.
                                                Click(d, If(d.Text = "Error loading TGML file", "OK", "Cancel"))
                                            End Sub
            Extract(w, folder, answer)
            Assert.Equal({"Error loading TGML file"}, titles)
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AboutOpens()
        Dim w = TGML_Image_extract.My.MyProject.Forms.baseForm
        w.Show()
        Try
            w.AboutToolStripMenuItem.PerformClick()
            Assert.True(TGML_Image_extract.My.MyProject.Forms.frmAbout.Visible)
        Finally
            ' frmAbout is closed in Finally too, so it does not stay open for the next test.
            TGML_Image_extract.My.MyProject.Forms.frmAbout.Close()
            w.Close()
        End Try
    End Sub
End Class
