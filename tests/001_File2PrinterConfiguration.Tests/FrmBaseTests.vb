Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports App = File2Printer_Configuration

''' <summary>
''' A raw print queue (stubs/cups-raw-queue) writing to a file, two server installs in the registry and
''' a settings.xml beside the program, made for the tests and removed afterwards.
''' </summary>
Public Class Setup001
    Implements IDisposable
    ''' <summary>
    ''' Queue name shared by the stub queue, the printer element of every settings.xml written here,
    ''' and the output file name that Printed reads.
    ''' </summary>
    Public Const Queue As String = "File2Printer-Test"
    ''' <summary>
    ''' A fresh temporary folder per fixture holds the queue output and the fake installs. Dispose
    ''' deletes it as a whole.
    ''' </summary>
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "f2p-tests-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' Notification folders that the form is expected to offer, one for each install that counts.
    ''' </summary>
    Public ReadOnly DbA As String, DbB As String
    ''' <summary>
    ''' cupsd holds the scheduler process id reported by the stub script. ownRoot records whether
    ''' the root registry key was missing before setup, so Dispose knows how much to delete.
    ''' </summary>
    Private ReadOnly cupsd As Integer, ownRoot As Boolean
    Private Const Root As String = "SOFTWARE\Schneider Electric"

    ''' <summary>
    ''' Sets up the print queue, the environment variable that points at it, and three registry
    ''' installs. It runs once for the whole test class through IClassFixture.
    ''' </summary>
    Public Sub New()
        Dim repo As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up parent folders from the test binaries until one of them holds a stubs folder,
        ' which is taken as the repository root.
        While Not IO.Directory.Exists(Path.Combine(repo, "stubs"))
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        End While
        ' Runs the stub script with bash, passing Dir as its output folder. Standard output is
        ' redirected so the script can report its server and process id.
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(repo, "stubs/cups-raw-queue/queue.sh") & """ " & Dir) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        For Each line As String In p.StandardOutput.ReadToEnd().Split(ControlChars.Lf)
            ' Setting CUPS_SERVER in this process lets the program under test, and the
            ' cupsreject/cupsaccept calls below, reach the stub scheduler. The 12 skipped
            ' characters are the length of "CUPS_SERVER=".
            If line.StartsWith("CUPS_SERVER=") Then Environment.SetEnvironmentVariable("CUPS_SERVER", line.Substring(12))
            ' The 10 skipped characters are the length of "CUPSD_PID=". A missing line leaves
            ' cupsd at 0, and Dispose then kills nothing.
            If line.StartsWith("CUPSD_PID=") Then cupsd = CInt(line.Substring(10))
        Next
        ' The output is read to the end before waiting. Waiting first could block once the pipe
        ' buffer fills.
        p.WaitForExit()

        ' Install A has both files (dbpath.properties wins), B only server.properties; a key without
        ' the "StruxureWare " prefix is not an install.
        ownRoot = Registry.LocalMachine.OpenSubKey(Root) Is Nothing
        ' Install A has dbpath.properties, so its expected folder is the "-db" one.
        DbA = Install("StruxureWare T001A", True)
        DbB = Install("StruxureWare T001B", False)
        Install("StruxureWareT001C", False)
    End Sub

    ''' <summary>
    ''' Creates &lt;Dir&gt;/&lt;name with spaces as underscores&gt;/etc holding the properties
    ''' files. It registers the install folder under Root\&lt;name&gt;\Enterprise Server and returns
    ''' the notifications path expected for that install.
    ''' </summary>
    Private Function Install(ByVal name As String, ByVal dbPath As Boolean) As String
        Dim etc As String = Path.Combine(Dir, name.Replace(" ", "_"), "etc")
        IO.Directory.CreateDirectory(etc)
        ' server.properties always points at "<Dir>/<name>-server". It is the folder that counts
        ' only when dbPath is False.
        File.WriteAllText(Path.Combine(etc, "server.properties"), "server.port=80" & vbLf & "server.paths.db=" & Dir & "/" & name & "-server" & vbLf)
        If dbPath Then File.WriteAllText(Path.Combine(etc, "dbpath.properties"), "server.paths.db=" & Dir & "/" & name & "-db" & vbLf)
        Using k As RegistryKey = Registry.LocalMachine.CreateSubKey(Root & "\" & name & "\Enterprise Server")
            k.SetValue("InstallDir", Path.GetDirectoryName(etc))
        End Using
        ' Builds the expected path with every slash turned into a backslash, Dir's slashes
        ' included. For install B this gives "<Dir>\<name>-server\notifications".
        Return (Dir & "/" & name & If(dbPath, "-db", "-server")).Replace("/", "\") & "\notifications"
    End Function

    ''' <summary>
    ''' Writes settings.xml beside the test binaries. The Boolean is concatenated as "True" or
    ''' "False". crlf is a raw XML fragment placed before &lt;/settings&gt;, so passing "" leaves
    ''' the crlf element out altogether.
    ''' </summary>
    Public Sub WriteSettings(ByVal evbetixDb As Boolean, ByVal filePath As String, ByVal crlf As String)
        ' Clears the program's m_xmlDoc so the file written next is what the form reads.
        App.m_xmlDoc = Nothing
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"),
            "<settings><debug>False</debug><evbetixDb>" & evbetixDb & "</evbetixDb><filePath>" & filePath &
            "</filePath><printer>" & Queue & "</printer>" & crlf & "</settings>")
    End Sub

    ''' <summary>What the queue has printed so far, once the job count has grown to the given length.</summary>
    Public Function Printed(ByVal atLeast As Integer) As String
        ' The stub queue appends every job to <Dir>/File2Printer-Test.out. Jobs from all tests in
        ' the class pile up there.
        Dim f As String = Path.Combine(Dir, Queue & ".out")
        ' Polls at most 150 times, 100 ms apart (about 15 s), then reads whatever is there.
        ' Printed(0) returns at once with the current content.
        For i As Integer = 1 To 150
            If New FileInfo(f).Length >= atLeast Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(f)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the stub scheduler started in New.
        If cupsd > 0 Then Process.Start("kill", cupsd.ToString()).WaitForExit()
        ' Deletes the whole root only if setup created it. Otherwise it removes just the three
        ' install keys, leaving keys that were already there.
        If ownRoot Then
            Registry.LocalMachine.DeleteSubKeyTree(Root, False)
        Else
            Using k As RegistryKey = Registry.LocalMachine.OpenSubKey(Root, True)
                For Each name As String In {"StruxureWare T001A", "StruxureWare T001B", "StruxureWareT001C"}
                    k.DeleteSubKeyTree(name, False)
                Next
            End Using
        End If
        ' The save test writes settings.xml to Application.StartupPath. That copy is removed only
        ' when it is a different folder from the one WriteSettings uses.
        If Application.StartupPath.TrimEnd("/"c) <> AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) Then
            File.Delete(Path.Combine(Application.StartupPath, "settings.xml"))
        End If
        IO.Directory.Delete(Dir, True)
    End Sub
End Class

''' <summary>
''' One Setup001 instance is shared by every test here. Dispose runs after each test.
''' </summary>
Public Class FrmBaseTests
    Implements IClassFixture(Of Setup001), IDisposable
    Private ReadOnly s As Setup001

    Public Sub New(ByVal setup As Setup001)
        s = setup
    End Sub

    ''' <summary>
    ''' Takes the form's default instance, shows it, and pumps pending messages so its load handling
    ''' has run before assertions.
    ''' </summary>
    Private Function Open() As App.frmBase
        Dim f As App.frmBase = App.My.MyProject.Forms.frmBase
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the default instance makes the next Open build a new form that rereads
        ' settings.xml.
        App.My.MyProject.Forms.frmBase = Nothing
        DisposeForms()
    End Sub

    <Fact>
    Public Sub Load_ListsPrintersAndDatabasesAndAppliesSettings()
        ' Database mode with install A chosen and line-feed mode 2.
        s.WriteSettings(True, s.DbA, "<crlf>2</crlf>")
        Dim f As App.frmBase = Open()

        Assert.Contains(Setup001.Queue, f.cbxInstalledPrinters.Items.Cast(Of String))
        Assert.Equal(Setup001.Queue, f.cbxInstalledPrinters.SelectedItem)
        ' Only the two prefixed installs are listed. Sorting makes the check independent of
        ' registry enumeration order.
        Assert.Equal({s.DbA, s.DbB}, f.cbxEvbetixDb.Items.Cast(Of String).OrderBy(Function(x) x))
        Assert.True(f.rbnEvbetix.Checked)
        Assert.Equal(s.DbA, f.cbxEvbetixDb.SelectedItem)
        ' The crlf value is used directly as the combo index.
        Assert.Equal(2, f.cbxCrLf.SelectedIndex)
        Assert.True(f.btnSave.Enabled)

        ' No service here: the status check ends in its own error handling.
        Call New App.ClassFunc().ServCheck()
        Assert.False(f.btnServStart.Enabled Or f.btnServStop.Enabled Or f.imgStart.Visible Or f.imgStop.Visible)
    End Sub

    <Fact>
    Public Sub Load_SettingMissing_ReportsIt()
        ' An empty filePath and no crlf element must make loading report an error.
        s.WriteSettings(False, "", "")
        ' The error box is dismissed with OK and kept for the title check.
        Dim box As Form = Answer(Sub() Open(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.NotNull(box)
        Assert.Equal("Error reading configuration", box.Text)
    End Sub

    <Fact>
    Public Sub PrintTest_SendsTextRawWithLineFeedsOfTheMode()
        ' Directory mode with line-feed mode 2.
        s.WriteSettings(False, s.Dir, "<crlf>2</crlf>")
        Dim f As App.frmBase = Open()
        ' The output length before the click, so only this test's job is compared.
        Dim before As Integer = s.Printed(0).Length

        Answer(Sub() f.btnTestString.PerformClick(),
               Sub(d)
                   ' Fills the first text box of the prompt that the test button opens.
                   ModalDialogs.AllControls(d).OfType(Of TextBox).First().Text = "Hello F2P"
                   ModalDialogs.Click(d, "OK")
               End Sub)

        ' In mode 2 the text is wrapped in CRLF on both sides. "Hello F2P" is 9 characters, so
        ' Printed waits for before + 13.
        Dim expected As String = vbCrLf & "Hello F2P" & vbCrLf
        Assert.Equal(expected, s.Printed(before + expected.Length).Substring(before))
    End Sub

    <Fact>
    Public Sub PrintTest_QueueRefusing_ReportsTheError()
        s.WriteSettings(False, s.Dir, "<crlf>3</crlf>")
        Dim f As App.frmBase = Open()
        ' cupsreject makes the queue refuse jobs. The Finally accepts them again so later tests
        ' sharing the queue can still print.
        Process.Start("cupsreject", Setup001.Queue).WaitForExit()
        Try
            Dim box As Form = Nothing
            ' The first callback answers the text prompt. The second captures and closes the error
            ' box that follows the refused job.
            ModalDialogs.Answer(Sub() f.btnTestString.PerformClick(),
                                Sub(d)
                                    ModalDialogs.AllControls(d).OfType(Of TextBox).First().Text = "Refused"
                                    ModalDialogs.Click(d, "OK")
                                End Sub,
                                Sub(b)
                                    box = b
                                    ModalDialogs.Click(b, "OK")
                                End Sub)
            Assert.Equal("Error sending test to printer", box.Text)
        Finally
            Process.Start("cupsaccept", Setup001.Queue).WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub Save_WritesTheChoicesAndTheNewModeApplies()
        ' Starts in database mode so that saving has to switch the mode.
        s.WriteSettings(True, s.DbA, "<crlf>0</crlf>")
        Dim f As App.frmBase = Open()
        Assert.True(f.rbnEvbetix.Checked)

        f.rbnDir.Checked = True
        f.txtFilePath.Text = s.Dir
        f.cbxCrLf.SelectedIndex = 3
        f.btnSave.PerformClick()

        ' picOK is shown once the save succeeds.
        Assert.True(f.picOK.Visible)
        Dim x As New Xml.XmlDocument
        ' Reads the file the form saved in its startup folder, which may differ from the one
        ' WriteSettings wrote.
        x.Load(Path.Combine(Application.StartupPath, "settings.xml"))
        ' Values are compared in the order of the XPath list: mode, folder, printer, crlf index.
        Assert.Equal({"False", s.Dir, Setup001.Queue, "3"},
                     {"//evbetixDb", "//filePath", "//printer", "//crlf"}.Select(Function(n) x.SelectSingleNode(n).InnerText))

        Dim before As Integer = s.Printed(0).Length
        ' The new settings must take effect without reopening the form.
        Answer(Sub() f.btnTestString.PerformClick(),
               Sub(d)
                   ModalDialogs.AllControls(d).OfType(Of TextBox).First().Text = "Plain"
                   ModalDialogs.Click(d, "OK")
               End Sub)
        ' Mode 3 adds no line feeds, so the job is just the 5 characters of "Plain".
        Assert.Equal("Plain", s.Printed(before + 5).Substring(before))
    End Sub

    <Fact>
    Public Sub AboutAndHelp_Open()
        s.WriteSettings(False, s.Dir, "<crlf>0</crlf>")
        Dim f As App.frmBase = Open()

        ' The About dialog is closed with OK and must be a frmAbout.
        Dim about As Form = Answer(Sub() f.AboutToolStripMenuItem.PerformClick(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.IsType(Of App.frmAbout)(about)

        ' Under da-DK the help keeps this program's own text (011's help turns Danish there).
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("da-DK")
        Try
            f.HelpToolStripMenuItem.PerformClick()
        Finally
            ' The culture is restored even if the click throws, so later tests run under the
            ' original culture.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' The help form is read through its default instance, the one the menu shows.
        Dim help As App.formHelp = App.My.MyProject.Forms.formHelp
        Assert.True(help.Visible)
        Assert.Equal("File2Printer - Configuration - Help", help.Text)
        Assert.Contains("File2Printer", help.helpBox.Text)
        ' Closed here so it is not still open when the next test starts.
        help.Close()
    End Sub
End Class
