' Lets the user browse for or drop a TGML file, then parses it on a background worker to collect
' the base64 text of its Image and AnimatedImage elements. When the worker finishes, each decoded
' image is written into a new timestamped folder. The worker and the completion handler share
' arrImages. The worker reports its outcome through ProgressChanged, using the percentage as a
' code: 0 for a load error, 1 with a count, and 100 for none. Browse and Extract stay disabled
' from the click until RunWorkerCompleted, so arrImages isn't refilled while it is being read.
Imports System.IO
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel
Public Class baseForm
    Dim clsExtract As New ClassExtract
    ''' <summary>
    ''' Filled by DoWork on the worker thread and read afterwards in RunWorkerCompleted on the UI
    ''' thread; it is cleared at the start of each run.
    ''' </summary>
    Dim arrImages As New ArrayList
    Dim MouseIsDown As Boolean = False

    Private Sub btnExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExtract.Click
        lblStatus.Text = ""
        btnBrowse.Enabled = False
        btnExtract.Enabled = False
        ' The path is passed as e.Argument, so the worker never reads the text box from its own
        ' thread.
        bgWorker.RunWorkerAsync(txtFile.Text)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.Show()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                txtFile.Text = OpenFileDialog.FileName
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub txtFile_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFile.MouseDown
        MouseIsDown = True
    End Sub

    Private Sub txtFile_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFile.DragEnter
        ' Only file-drop data gets the Copy effect; anything else is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txtFile_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFile.DragDrop
        Dim MyFiles() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim sFile As String
        ' Only names ending in .tgml, in any letter case, are taken. If several match, the last
        ' one wins; if none match, the text stays as it was.
        For Each sFile In MyFiles
            If (sFile.ToLower.EndsWith(".tgml")) Then
                txtFile.Text = sFile
            End If
        Next
    End Sub

    Private Sub txtFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFile.TextChanged
        lblStatus.Text = ""
        ' Any non-empty text enables Extract without checking that the file exists.
        If txtFile.Text.Length > 0 Then
            btnExtract.Enabled = True
        Else
            btnExtract.Enabled = False
        End If
    End Sub

    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        Try
            arrImages.Clear()
            Dim TGMLfilePath As String = e.Argument
            Dim xml As New XmlDocument
            ' With no resolver, external DTDs and entities aren't fetched while loading.
            xml.XmlResolver = Nothing
            xml.Load(TGMLfilePath)
            Dim node As XmlNodeList
            ' The first child of each match is taken as the base64 text. Image nodes are added
            ' before AnimatedImage nodes, and this order sets the numbering of the saved files.
            node = xml.SelectNodes("//Image")
            If (node.Count > 0) Then
                For i As Integer = 0 To node.Count - 1
                    arrImages.Add(node(i).FirstChild.InnerText)
                Next
            End If
            node = xml.SelectNodes("//AnimatedImage")
            If (node.Count > 0) Then
                For i As Integer = 0 To node.Count - 1
                    arrImages.Add(node(i).FirstChild.InnerText)
                Next
            End If
            ' Percentages here are result codes, not progress: 1 carries the count in UserState,
            ' and 100 means nothing was found.
            If (arrImages.Count > 0) Then
                bgWorker.ReportProgress(1, arrImages.Count)
            Else
                bgWorker.ReportProgress(100)
            End If
        Catch ex As Exception
            ' Any failure, such as a missing file, malformed XML or an element with no child,
            ' arrives as code 0 with its message. arrImages keeps whatever was added before the
            ' failure.
            bgWorker.ReportProgress(0, ex.Message)
        End Try

    End Sub

    Private Sub bgWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorker.ProgressChanged
        If (e.ProgressPercentage = 0) Then
            MessageBox.Show(CStr(e.UserState), "Error loading TGML file", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf (e.ProgressPercentage = 1) Then
            ' UserState is an Object, so the comparison and the concatenation rely on late
            ' binding.
            If (e.UserState > 0) Then
                lblStatus.Text = e.UserState & " image(s) found"
            End If
        ElseIf (e.ProgressPercentage = 100) Then
            lblStatus.Text = "No images found"
        End If
    End Sub

    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted
        btnBrowse.Enabled = True
        btnExtract.Enabled = True
        If (arrImages.Count > 0) Then

            Dim result As DialogResult = FolderBrowserDialog.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                Dim sfilePath As String = FolderBrowserDialog.SelectedPath
                ' The parts aren't zero-padded, so month 1 with day 12 and month 11 with day 2
                ' both give "112".
                Dim timeStamp As String = CStr(Date.Now.Year) & CStr(Date.Now.Month) & CStr(Date.Now.Day) & CStr(Date.Now.Hour) & CStr(Date.Now.Minute) & CStr(Date.Now.Second)
                If (Not Directory.Exists(Path.Combine(sfilePath, "TGML Image Extract " & timeStamp))) Then
                    Try
                        ' A failure to create the folder is swallowed; the later write then throws
                        ' and is reported by the catch below.
                        Directory.CreateDirectory(Path.Combine(sfilePath, "TGML Image Extract " & timeStamp))
                    Catch ex As Exception
                    End Try
                End If
                Dim imgInt As Integer = 0
                Dim errorCount As Integer = 0
                ' The Try wraps the whole loop, so the first failing image stops all the remaining
                ' ones, and imgInt still points at the one that failed.
                Try
                    For Each strCode As String In arrImages
                        ' The image is decoded only to read its format. The MIME subtype after the
                        ' slash becomes the extension, so "image/png" gives "png".
                        Dim objImage As Image = clsExtract.Base64ToImage(strCode)
                        Dim imgFormat As Imaging.ImageFormat = objImage.RawFormat
                        Dim strExtension As String = clsExtract.getImageType(imgFormat).ToString.Split("/"c)(1)
                        ' File names count from zero ("Image 0"), while the error title counts
                        ' from one.
                        ' Mono: the decoded bytes are written as they are; saving a multi-frame GIF again gives blank frames.
                        File.WriteAllBytes(Path.Combine(sfilePath, "TGML Image Extract " & timeStamp, "Image " & imgInt & "." & strExtension), Convert.FromBase64String(strCode))
                        imgInt += 1
                    Next
                Catch ex As Exception
                    ' errorCount is counted here, but nothing in the shown code reads it
                    ' afterwards.
                    errorCount += 1
                    MessageBox.Show(ex.Message, "Error extracting image #" & imgInt + 1, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If

    End Sub
End Class
