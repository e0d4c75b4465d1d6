' Provides a form that runs an external search-and-replace executable against a server and shows
' its output. On load it reads a library XML file into lstSnR and fills both the combo box and the
' multiple-selection checklist. The Replace button turns the chosen mode into a command line,
' writing an input file for multiple mode, then starts bgWork. While bgWork runs, timChk ticks
' raise ProgressChanged to show the latest output line. When the worker completes, the full output
' is shown and endRun restores the controls.
Imports System.Text
Imports System.IO
Public Class frmBase

#Region "Declares"
    Private strRunMode As String            'Does the user wish to execute or run as a dryrun.
    Private strRegEx As String              'Are we going to use regex print match as search string?
    Private strSearch As String             'What is the search string?
    Private strReplace As String            'What is the replace string?
    ''' <summary>
    ''' Full command line passed to the executable, rebuilt on every Replace click.
    ''' </summary>
    Private strArguments As String          'We will glue together the arguments in here
    ''' <summary>
    ''' Same command line with the password written as *** so it can be shown in the result box.
    ''' </summary>
    Private strArgumentsNoPwd As String     'We will glue together the arguments in here
    ''' <summary>
    ''' Each of these holds either an empty string or a switch with a leading space, so they can be
    ''' appended directly.
    ''' </summary>
    Private strSubServers As String
    Private strMulFPath As String

    ''' <summary>
    ''' Folder of the running assembly; the library XML, the executable and MultipleSnR.txt are all
    ''' resolved against it.
    ''' </summary>
    Private path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Private xmldoc As New System.Xml.XmlDocument()
    ''' <summary>
    ''' Filled in the same loop as cbxReplaces, so a combo index is also an index into this list;
    ''' btnReplace relies on that.
    ''' </summary>
    Public lstSnR As New List(Of SnRs)
    ''' <summary>
    ''' Created once, so checked items persist between openings of the dialog and between runs.
    ''' </summary>
    Private fSelect As New frmSelect
#End Region

#Region "Design helpers"
    ''' <summary>
    ''' Redraws the background gradient only when the client size differs from the current image;
    ''' for example, resizing from 400x300 to 500x300 disposes the old bitmap and paints a new
    ''' 500x300 one. Any exception is swallowed, leaving the form without a background image.
    ''' </summary>
    Protected Overrides Sub OnLayout(e As System.Windows.Forms.LayoutEventArgs)
        MyBase.OnLayout(e)
        Try

            If Not (Me.BackgroundImage Is Nothing) Then

                ' If form size is the same as the image size then done
                If (Me.BackgroundImage.Size = Me.ClientSize) Then
                    Return
                Else
                    ' The old bitmap is disposed before being replaced, so each resize does not
                    ' keep an extra image alive.
                    Me.BackgroundImage.Dispose()
                    Me.BackgroundImage = Nothing
                End If
            End If

            ' Sets up the gradient area
            Dim rect As New Rectangle(New Drawing.Point(0, 0), Me.ClientSize)
            Dim bmap As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)

            ' Makes a graphic environment 
            Dim graph As Drawing.Graphics = Drawing.Graphics.FromImage(bmap)

            ' Create gradient objects, choosing your path
            Dim BckColor As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(rect, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
            ' A triangular blend with focus 0 puts the ending colour (BackColor) at the left edge
            ' and fades to the lightened colour at the right.
            BckColor.SetBlendTriangularShape(0.0F)
            ' Paint the background
            graph.FillRectangle(BckColor, rect)

            ' Release objects
            graph.Dispose()
            BckColor.Dispose()

            ' Sets the form background as the image
            Me.BackgroundImage = bmap

        Catch exp As Exception

        End Try
    End Sub
#End Region

#Region "Formload"
    Private Sub frmBase_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Each SnR element is read by child position: 0 name, 1 search, 2 replace, 3 regex flag,
        ' so the element order in the XML matters.
        If IO.File.Exists(path & "\EVBETIX Search and Replace Library.xml") Then
            Try
                Dim nodeList As System.Xml.XmlNodeList
                Dim rootNode As System.Xml.XmlNode
                'Get data
                xmldoc.Load(path & "\EVBETIX Search and Replace Library.xml")
                rootNode = xmldoc.SelectSingleNode("//SnRs")

                ' The leading // searches the whole document, not only below rootNode; a missing
                ' SnRs root leaves rootNode Nothing and the exception is reported by the catch.
                nodeList = rootNode.SelectNodes("//SnR")

                For i = 0 To nodeList.Count - 1
                    Dim SnR As New SnRs
                    With SnR
                        .Name = nodeList(i).ChildNodes(0).InnerText
                        .Search = nodeList(i).ChildNodes(1).InnerText
                        .Replace = nodeList(i).ChildNodes(2).InnerText
                        ' Kept as text; btnReplace treats "1" or "true" in any letter case as on.
                        .UseRegEx = nodeList(i).ChildNodes(3).InnerText
                        cbxReplaces.Items.Add(.Name)
                        ' Each multiple-selection entry becomes exactly two lines of the input
                        ' file. An entry whose Search or Replace holds a line break would split
                        ' that pair, so it is kept out of the checklist.
                        If (.Search & .Replace).IndexOfAny({ControlChars.Cr, ControlChars.Lf}) < 0 Then
                            fSelect.chkLstReplaces.Items.Add(.Name)
                        End If

                    End With
                    lstSnR.Add(SnR)
                Next

            Catch ex As Exception
                ' Entries read before the failing one stay loaded in the lists.
                MessageBox.Show("Could not load library" & Environment.NewLine & Environment.NewLine & ex.Message, "Load error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Else
            ' Without a library only custom mode can be used, and the placeholder item has no
            ' matching lstSnR entry.
            rbnReplaces.Enabled = False
            rbnMultiple.Enabled = False
            cbxReplaces.Items.Add("No library file found")
        End If

        ' Selecting the first item keeps SelectedIndex valid for the index lookup in btnReplace.
        If cbxReplaces.Items.Count > 0 Then cbxReplaces.SelectedIndex = 0
    End Sub
#End Region

#Region "Form control"
    Private Sub AboutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.ShowDialog()
    End Sub
    ''' <summary>
    ''' All three radio buttons share this handler; the Else branch is multiple mode, where only the
    ''' select button stays enabled.
    ''' </summary>
    Private Sub rbn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbnCust.CheckedChanged, rbnMultiple.CheckedChanged, rbnReplaces.CheckedChanged
        If rbnCust.Checked = True Then
            chkRegEx.Enabled = True
            txtSearch.Enabled = True
            txtReplace.Enabled = True
            cbxReplaces.Enabled = False
            btnSelect.Enabled = False
        ElseIf rbnReplaces.Checked Then
            chkRegEx.Enabled = False
            txtSearch.Enabled = False
            txtReplace.Enabled = False
            cbxReplaces.Enabled = True
            btnSelect.Enabled = False
        Else
            chkRegEx.Enabled = False
            txtSearch.Enabled = False
            txtReplace.Enabled = False
            cbxReplaces.Enabled = False
            btnSelect.Enabled = True
        End If

    End Sub
#End Region

#Region "Main action"
    Private Sub btnReplace_Click(sender As System.Object, e As System.EventArgs) Handles btnReplace.Click

        ' Checked before any control is disabled, so an early exit leaves the form usable.
        If (Not File.Exists(path & "\TgmlSearchAndReplace.exe")) Then
            MessageBox.Show("Please place the GUI in the same folder as the ""TgmlSearchAndReplace.exe"" file", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        pgBar.Style = ProgressBarStyle.Marquee
        grpCon.Enabled = False
        grpRepl.Enabled = False
        lblCurOp.Visible = True
        lblCurOpTitle.Visible = True
        rbnDryRun.Enabled = False
        rbnExecute.Enabled = False
        btnReplace.Enabled = False

        ' Clearing these stops values from a previous run leaking into the new command line.
        txtResult.Text = ""
        strSearch = ""
        strReplace = ""
        strRegEx = ""
        strSubServers = ""
        strMulFPath = ""

        Dim sw As StreamWriter
        If rbnDryRun.Checked Then
            strRunMode = "/dryrun"
        Else
            strRunMode = "/execute"
        End If
        If rbnCust.Checked = True Then
            strSearch = txtSearch.Text
            strReplace = txtReplace.Text

            If chkRegEx.Checked = True Then
                strRegEx = " /useregex"
            End If
        ElseIf rbnReplaces.Checked Then
            strSearch = lstSnR.Item(cbxReplaces.SelectedIndex).Search
            strReplace = lstSnR.Item(cbxReplaces.SelectedIndex).Replace

            ' ToLower lets "True" or "TRUE" match as well as "1".
            If lstSnR.Item(cbxReplaces.SelectedIndex).UseRegEx.ToLower = "1" Or lstSnR.Item(cbxReplaces.SelectedIndex).UseRegEx.ToLower = "true" Then
                strRegEx = " /useregex"
            End If

            'Create replace file and modify argument
        Else
            ' Writes two lines per checked name: the search text, prefixed with "regex:" when the
            ' entry uses regex, and then the replace text. If names repeat, the first matching
            ' library entry is used.
            Dim sLine As String = ""
            With fSelect.chkLstReplaces
                For Each s As String In .CheckedItems
                    For Each SnR In lstSnR
                        If s = SnR.Name Then
                            If SnR.UseRegEx.ToLower = "1" Or SnR.UseRegEx.ToLower = "true" Then
                                sLine = sLine & "regex:"
                            End If
                            ' Doubled quote characters collapse to one, so a stored search of say
                            ' ""hi"" is written as say "hi".
                            sLine = sLine & SnR.Search.Replace("""""", """") & Environment.NewLine
                            sLine = sLine & SnR.Replace.Replace("""""", """") & Environment.NewLine
                            Exit For
                        End If
                    Next
                Next
            End With
            ' The old file is removed and a new one written in the system default ANSI encoding.
            If IO.File.Exists(path & "\MultipleSnR.txt") = True Then IO.File.Delete(path & "\MultipleSnR.txt")
            sw = New StreamWriter(path & "\MultipleSnR.txt", False, System.Text.Encoding.Default)
            sw.Write(sLine)
            sw.Close()
            sw.Dispose()
            strMulFPath = " /inputFile:MultipleSnR.txt"


        End If

        If chkInclude.Checked = True Then strSubServers = " /includeSubservers"

        ' A non-empty search wins; multiple mode never sets strSearch, so it falls through to the
        ' input-file branch. For server srv and port 443, the command starts /server:"srv:443".
        If Not strSearch = "" Then
            strArguments = "/server:""" & txtServer.Text & ":" & txtHttpsPort.Text & """ /user:""" & txtUsername.Text & """ /pass:""" & txtPassword.Text & """ " & "/search:""" & strSearch & """ /replace:""" & strReplace & """ " & strRunMode & strRegEx & strSubServers
            strArgumentsNoPwd = "/server:""" & txtServer.Text & ":" & txtHttpsPort.Text & """ /user:""" & txtUsername.Text & """ /pass:""***"" " & "/search:""" & strSearch & """ /replace:""" & strReplace & """ " & strRunMode & strRegEx & strSubServers
            'Execute the program
            bgWork.RunWorkerAsync()
            timChk.Start()
        ElseIf Not strMulFPath = "" Then
            strArguments = "/server:""" & txtServer.Text & ":" & txtHttpsPort.Text & """ /user:""" & txtUsername.Text & """ /pass:""" & txtPassword.Text & """ " & strRunMode & strSubServers & strMulFPath
            strArgumentsNoPwd = "/server:""" & txtServer.Text & ":" & txtHttpsPort.Text & """ /user:""" & txtUsername.Text & """ /pass:""***"" " & strRunMode & strSubServers & strMulFPath
            bgWork.RunWorkerAsync()
            timChk.Start()
        Else
            MessageBox.Show("Make sure you have defined something to search for", "Define search", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' endRun re-enables the controls disabled above.
            endRun()
        End If
        
    End Sub

    ''' <summary>
    ''' processOutput collects every line, while processLine holds only the latest one. Both are
    ''' written from the process's event threads and read on the UI thread under outputLock.
    ''' </summary>
    Private Shared processOutput As StringBuilder = Nothing
    Private Shared processLine As StringBuilder = Nothing
    Private Shared ReadOnly outputLock As New Object

    ''' <summary>
    ''' Empty lines are skipped, as is the Nothing that marks the end of a stream.
    ''' </summary>
    Private Shared Sub OutputHandler(sendingProcess As Object, outLine As DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(outLine.Data) Then


            SyncLock outputLock
                processLine.Clear()
                processLine.AppendLine(outLine.Data)
                processOutput.AppendLine(outLine.Data)
            End SyncLock

        End If
    End Sub

#Region "BackGroundWorker"

    ''' <summary>
    ''' Runs on the worker thread; output and error share one handler, so their lines interleave in
    ''' arrival order.
    ''' </summary>
    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork

        Dim proc As Process = New Process()
        AddHandler proc.OutputDataReceived, AddressOf OutputHandler
        AddHandler proc.ErrorDataReceived, AddressOf OutputHandler

        ' Fresh builders for each run, created before the process can raise any output events.
        processOutput = New StringBuilder
        processLine = New StringBuilder

        Dim outputEncoding As System.Text.Encoding
        ' When the console input code page is either of these two values, the child's output is
        ' decoded with code page 850; otherwise the system default is used.
        If Console.InputEncoding.CodePage = 1252 Or Console.InputEncoding.CodePage = 850 Then
            outputEncoding = System.Text.Encoding.GetEncoding(850)
        Else
            outputEncoding = System.Text.Encoding.Default
        End If

        Try

            With proc.StartInfo
                .FileName = System.IO.Path.Combine(path, "TgmlSearchAndReplace.exe")
                .Arguments = strArguments
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
                .StandardOutputEncoding = outputEncoding
                .RedirectStandardError = True
                .StandardErrorEncoding = outputEncoding
            End With

            proc.Start()
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
            ' The parameterless WaitForExit also waits for the asynchronous output and error
            ' readers to drain, so processOutput is complete before the worker finishes.
            proc.WaitForExit()
            proc.Close()

        Catch exp As Exception
            ' A failure such as an unstartable executable appears in the result box instead of
            ' being raised.
            processOutput.AppendLine(exp.Message)
        End Try
            
    End Sub
    ''' <summary>
    ''' Raised on the UI thread for each timChk tick. The text after ", saving as filename" is cut
    ''' off, so "Processing a.tgml, saving as filename b" shows as "Processing a.tgml".
    ''' </summary>
    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged
        Dim strCurOP As String
        Try
            SyncLock outputLock
                strCurOP = processLine.ToString
            End SyncLock
            If strCurOP.Contains(", saving as filename") Then strCurOP = strCurOP.Substring(0, strCurOP.IndexOf(", saving as filename"))
            lblCurOp.Text = strCurOP
        Catch ex As Exception
        End Try
    End Sub
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Stopping the timer first means no further ticks update the label once the run has ended.
        timChk.Stop()
        txtResult.Text = "Running with arguments: " & strArgumentsNoPwd & Environment.NewLine & Environment.NewLine & processOutput.ToString()
        endRun()

    End Sub
    ''' <summary>
    ''' Shared cleanup for both a finished run and a rejected start; it also deletes the temporary
    ''' input file.
    ''' </summary>
    Private Sub endRun()
        If IO.File.Exists(path & "\MultipleSnR.txt") Then
            IO.File.Delete(path & "\MultipleSnR.txt")
        End If
        lblCurOp.Visible = False
        lblCurOpTitle.Visible = False
        pgBar.Style = ProgressBarStyle.Blocks
        pgBar.Value = 0
        grpCon.Enabled = True
        grpRepl.Enabled = True
        rbnDryRun.Enabled = True
        rbnExecute.Enabled = True
        btnReplace.Enabled = True

    End Sub

    ''' <summary>
    ''' Giving Process.Start a web address lets the shell open it in the default browser.
    ''' </summary>
    Private Sub RegexMatchTracerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RegexMatchTracerToolStripMenuItem.Click
        Dim proc As New Process
        With proc.StartInfo
            .FileName = "http://www.regex-match-tracer.com/"
        End With
        proc.Start()
    End Sub

    Private Sub RegExLabNETToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RegExLabNETToolStripMenuItem.Click
        Dim proc As New Process
        With proc.StartInfo
            .FileName = "https://regexlab.codeplex.com/"
        End With
        proc.Start()
    End Sub

    ''' <summary>
    ''' Only triggers ProgressChanged; the percentage value is ignored by the handler.
    ''' </summary>
    Private Sub timChk_Tick(sender As System.Object, e As System.EventArgs) Handles timChk.Tick
        bgWork.ReportProgress(1)

    End Sub
#End Region

    Private Sub WorkingFolderToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WorkingFolderToolStripMenuItem.Click
        ' Explorer is opened only when the folder exists under the roaming application data
        ' folder.
        If IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TgmlSearchAndReplace") = True Then
            Dim proc As New Process
            With proc.StartInfo
                .FileName = "explorer.exe"
                .Arguments = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\TgmlSearchAndReplace"
            End With
            proc.Start()
        End If
    End Sub

#End Region

    Private Sub HelpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        formHelp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Modal; whatever is checked when it closes is read by btnReplace on the next multiple-mode
    ''' run.
    ''' </summary>
    Private Sub btnSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnSelect.Click
        fSelect.ShowDialog()
    End Sub
End Class
