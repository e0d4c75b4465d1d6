Imports System.IO
Imports Xunit
Imports App = EVBETIX_Search_and_Replace_GUI

''' <summary>
''' A folder of graphics standing in for the server (TGML_SERVER_DIR of the tool's stand-in), a scratch
''' application-data folder, and the recording explorer.exe of stubs/WindowsShell first on the PATH.
''' </summary>
Public Class Setup032
    Implements IDisposable
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "snr-tests-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Server As String = Path.Combine(Dir, "server")
    Public ReadOnly Opened As String = Path.Combine(Dir, "opened.log")
    ''' <summary>
    ''' Lies beside the program's assembly, outside Dir, so Dispose deletes it on its own.
    ''' </summary>
    Public ReadOnly Library As String = Path.Combine(Path.GetDirectoryName(GetType(App.frmBase).Assembly.Location), "EVBETIX Search and Replace Library.xml")
    Public ReadOnly Repo As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        IO.Directory.CreateDirectory(Path.Combine(Server, "subservers", "s1"))
        ' Walks up one folder at a time until it finds one containing stubs. The trailing slash is
        ' trimmed so that GetDirectoryName drops a whole level rather than only the slash.
        While Not IO.Directory.Exists(Path.Combine(Repo, "stubs"))
            Repo = Path.GetDirectoryName(Repo.TrimEnd("/"c))
        End While
        ' Prepending the stub folder to PATH, with a colon separator, makes its explorer.exe the
        ' first one found. STUB_SHELL_LOG names the file that explorer.exe records into.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Repo, "stubs", "WindowsShell") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("STUB_SHELL_LOG", Opened)
        ' The search tool reads graphics from Server. XDG_CONFIG_HOME moves the application-data
        ' folder under Dir, where the work-folder test looks for it.
        Environment.SetEnvironmentVariable("TGML_SERVER_DIR", Server)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Dir, "appdata"))
    End Sub

    ''' <summary>
    ''' Writes the file when text is given, and always returns the file's current contents. One call
    ''' can seed a graphic and another can read it back. The name may include a subfolder.
    ''' </summary>
    Public Function Graphic(ByVal name As String, Optional ByVal text As String = Nothing) As String
        Dim f As String = Path.Combine(Server, name)
        If text IsNot Nothing Then File.WriteAllText(f, text)
        Return File.ReadAllText(f)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Library)
        IO.Directory.Delete(Dir, True)
    End Sub
End Class

Public Class FrmBaseTests
    Implements IClassFixture(Of Setup032), IDisposable
    Private ReadOnly s As Setup032
    Private f As App.frmBase

    Public Sub New(ByVal setup As Setup032)
        s = setup
        ' A BackgroundWorker captures the current synchronization context when it starts. With a
        ' Windows Forms context, its completion is posted back, and the DoEvents loop in Run
        ' delivers it.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' Reseeded for each test because execute runs rewrite the graphics.
        s.Graphic("a.tgml", "<Text Content=""Pump 1"" Fill=""#FF0000""/>")
        s.Graphic("subservers/s1/b.tgml", "<Text Content=""Pump 2"" Fill=""#FF0000""/>")
        ' Three entries: a plain text replace, a regex replace (UseRegEx TRUE) that uses a $1
        ' group, and one whose replace text holds a line feed.
        File.WriteAllText(s.Library, "<SnRs>" &
            "<SnR><Name>Red to green</Name><Search>#FF0000</Search><Replace>#00FF00</Replace><UseRegEx>0</UseRegEx></SnR>" &
            "<SnR><Name>Pump to fan</Name><Search>Pump (\d)</Search><Replace>Fan $1</Replace><UseRegEx>TRUE</UseRegEx></SnR>" &
            "<SnR><Name>Two lines</Name><Search>x</Search><Replace>a" & vbLf & "b</Replace><UseRegEx>0</UseRegEx></SnR></SnRs>")
    End Sub

    Private Function Open() As App.frmBase
        f = App.My.MyProject.Forms.frmBase
        f.Show()
        Application.DoEvents()
        ' Run checks that this password never appears in the result text.
        f.txtPassword.Text = "secret"
        Return f
    End Function

    ''' <summary>Runs the tool as the Replace button does and returns the result text.</summary>
    Private Function Run(ByVal execute As Boolean) As String
        ' Chooses dry run or execute. The click starts the run and disables Replace until the run
        ' ends.
        If execute Then f.rbnExecute.Checked = True Else f.rbnDryRun.Checked = True
        f.btnReplace.PerformClick()
        ' Polls for up to 60 seconds, pumping messages with 20 ms sleeps in between, until
        ' completion re-enables Replace.
        Dim until As Date = Date.Now.AddSeconds(60)
        While Not f.btnReplace.Enabled AndAlso Date.Now < until
            ' The status timer can tick after the worker ended and before its completion is handled;
            ' ReportProgress then throws (the program's own race), and the run goes on.
            Try
                Application.DoEvents()
            Catch ex As InvalidOperationException
            End Try
            Threading.Thread.Sleep(20)
        End While
        Assert.DoesNotContain("secret", f.txtResult.Text)
        Return f.txtResult.Text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        App.My.MyProject.Forms.frmBase = Nothing
        DisposeForms()
    End Sub

    <Fact>
    Public Sub Custom_DryRunReportsAndExecuteReplaces()
        Open()
        f.rbnCust.Checked = True
        f.txtSearch.Text = "Pump 1"
        f.txtReplace.Text = "Pump 9"

        Dim dry As String = Run(False)
        ' The echoed arguments mask the password as *** and include /includeSubservers, even
        ' though this test leaves chkInclude as the form set it.
        Assert.StartsWith("Running with arguments: /server:""localhost:443"" /user:""admin"" /pass:""***"" /search:""Pump 1"" /replace:""Pump 9"" /dryrun /includeSubservers" & Environment.NewLine, dry)
        Assert.Contains("Found 1 match(es) of ""Pump 1"" in a.tgml", dry)
        ' A dry run leaves the graphic unchanged; only the execute run below rewrites it.
        Assert.Contains("Pump 1", s.Graphic("a.tgml"))

        Assert.Contains("/execute", Run(True))
        Assert.Contains("Pump 9", s.Graphic("a.tgml"))
    End Sub

    <Fact>
    Public Sub Custom_RegExWithSubservers()
        Open()
        f.rbnCust.Checked = True
        ' The pattern matches both Pump 1 and Pump 2, and $1 carries the digit over, so a.tgml
        ' gets Fan 1 and b.tgml gets Fan 2.
        f.txtSearch.Text = "P\w+p (\d)"
        f.txtReplace.Text = "Fan $1"
        f.chkRegEx.Checked = True
        f.chkInclude.Checked = True

        Assert.Contains("/execute /useregex /includeSubservers", Run(True))
        Assert.Contains("Fan 1", s.Graphic("a.tgml"))
        Assert.Contains("Fan 2", s.Graphic("subservers/s1/b.tgml"))
    End Sub

    <Fact>
    Public Sub Predefined_RunsTheChosenLibraryEntry()
        Open()
        Assert.Equal({"Red to green", "Pump to fan", "Two lines"}, f.cbxReplaces.Items.Cast(Of String))
        f.rbnReplaces.Checked = True
        ' Index 1 is Pump to fan. With subservers off, b.tgml is expected to still read Pump 2.
        f.cbxReplaces.SelectedIndex = 1
        f.chkInclude.Checked = False

        Assert.Contains("/search:""Pump (\d)"" /replace:""Fan $1"" /execute /useregex", Run(True))
        Assert.Contains("Fan 1", s.Graphic("a.tgml"))
        Assert.Contains("Pump 2", s.Graphic("subservers/s1/b.tgml"))
    End Sub

    <Fact>
    Public Sub Predefined_ShippedEntriesReplaceWhatTheirNamesSay()
        ' Overwrites the test library with the shipped one for this test only; the constructor
        ' writes the test library again for the next test.
        File.Copy(Path.Combine(s.Repo, "032_EVBETIXSearchandReplaceGUI", "src", "EVBETIX Search and Replace Library.xml"), s.Library, True)
        s.Graphic("a.tgml", "<Text Fill=""#FF0000"" FontSize=""10.0""/>")
        Open()
        f.rbnReplaces.Checked = True
        ' Runs one entry per Run call, so the second entry works on the first one's output. The
        ' exact final text shows that FontSize 10.0 became 12.
        For Each entry As String In {"Red fill to green", "Font size 10 to 12"}
            f.cbxReplaces.SelectedItem = entry
            Run(True)
        Next
        Assert.Equal("<Text Fill=""#00FF00"" FontSize=""12""/>", s.Graphic("a.tgml"))
    End Sub

    <Fact>
    Public Sub MultiplePredefined_RunsTheEntriesPicked()
        Open()
        f.rbnMultiple.Checked = True
        Dim picked As Form = Answer(Sub() f.btnSelect.PerformClick(),
                                    Sub(d)
                                        ' The selection dialog's list is found by control type
                                        ' rather than by name.
                                        Dim l As CheckedListBox = ModalDialogs.AllControls(d).OfType(Of CheckedListBox).First()
                                        ' An entry whose replace holds a line break can't be one of them.
                                        Assert.Equal({"Red to green", "Pump to fan"}, l.Items.Cast(Of String))
                                        l.SetItemChecked(0, True)
                                        l.SetItemChecked(1, True)
                                        ModalDialogs.Click(d, "OK")
                                    End Sub).FirstOrDefault()
        Assert.IsType(Of App.frmSelect)(picked)

        Dim result As String = Run(True)
        ' The picked entries reach the tool through an input file. After the run, that file must
        ' not remain beside the library.
        Assert.Contains("/pass:""***"" /execute /includeSubservers /inputFile:MultipleSnR.txt", result)
        ' Both picked entries are applied to a.tgml in one run: Pump 1 becomes Fan 1, and the red
        ' fill turns green.
        Assert.Equal("<Text Content=""Fan 1"" Fill=""#00FF00""/>", s.Graphic("a.tgml"))
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(s.Library), "MultipleSnR.txt")))
    End Sub

    <Fact>
    Public Sub NothingToSearch_AsksForASearch()
        Open()
        f.rbnCust.Checked = True
        f.txtSearch.Text = ""
        Dim box As Form = Answer(Sub() f.btnReplace.PerformClick(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.Equal("Define search", box.Text)
        ' After the refusal, Replace and its group stay enabled so the search can be filled in and
        ' the run retried.
        Assert.True(f.btnReplace.Enabled And f.grpRepl.Enabled)
    End Sub

    <Fact>
    Public Sub NoLibrary_OnlyCustomCanBeChosen()
        File.Delete(s.Library)
        Open()
        Assert.False(f.rbnReplaces.Enabled Or f.rbnMultiple.Enabled)
        Assert.Equal("No library file found", f.cbxReplaces.SelectedItem)
    End Sub

    <Fact>
    Public Sub BrokenLibrary_IsReportedAndTheFormStillOpens()
        File.WriteAllText(s.Library, "<SnRs><SnR>")
        ' The load error appears while Open shows the form, so the OK handler runs inside that
        ' call.
        Dim box As Form = Answer(Sub() Open(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.Equal("Load error", box.Text)
        Assert.True(f.Visible)
    End Sub

    <Fact>
    Public Sub Menus_WorkFolderHelpAndAbout()
        Open()
        f.rbnCust.Checked = True
        f.txtSearch.Text = "nothing here"
        ' A dry run comes first so the work folder exists before the menu asks the shell to open
        ' it.
        Run(False)   ' the tool makes its work folder
        f.WorkingFolderToolStripMenuItem.PerformClick()
        ' explorer.exe runs as a separate process, so its log is polled for up to ten seconds.
        Dim until As Date = Date.Now.AddSeconds(10)
        While Not File.Exists(s.Opened) AndAlso Date.Now < until
            Threading.Thread.Sleep(50)
        End While
        Dim opened As String = File.ReadAllText(s.Opened).Trim()
        Assert.StartsWith("explorer.exe " & Path.Combine(s.Dir, "appdata"), opened)
        Assert.EndsWith("TgmlSearchAndReplace", opened)

        Dim help As Form = Answer(Sub() f.HelpToolStripMenuItem.PerformClick(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.Equal("EVBETIX Search and Replace GUI - Help", help.Text)
        Assert.Contains("TgmlSearchAndReplace.exe", CType(help, App.formHelp).helpBox.Text)
        Assert.IsType(Of App.frmAbout)(Answer(Sub() f.AboutToolStripMenuItem.PerformClick(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault())
    End Sub
End Class
