Imports System.IO.Compression

''' <summary>
''' Drives the program's main form, frmConfigure, and the Backup and Restore screens it hosts, on
''' files and folders made under a scratch folder. No licence file exists, so every test runs behind
''' the demonstration timer.
''' </summary>
Public Class BackupRestoreTests
    Implements IDisposable

    ''' <summary>
    ''' HKLM key where the program keeps its settings, such as FileListPath, which the file-menu
    ''' test reads. Dispose removes it with DeleteKey, along with any parent keys left empty.
    ''' </summary>
    Private Const RegKey As String = "Software\ENE\Control Suite\Backup"
    ''' <summary>
    ''' A new GUID for each instance gives every test its own scratch tree, because xUnit builds a
    ''' fresh instance per test. Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "solbeno-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Src As String = Path.Combine(Scratch, "src")
    Private ReadOnly Dest As String = Path.Combine(Scratch, "dest")
    Private ReadOnly ShellLog As String = Path.Combine(Scratch, "shell.log")
    ''' <summary>
    ''' Cfg is the My.Forms default instance of the main form. Bak and Rst are the Backup and
    ''' Restore screens found among its controls, not separate windows.
    ''' </summary>
    Private ReadOnly Cfg As SolbeNo.frmConfigure
    Private ReadOnly Bak As SolbeNo.frmBackup
    Private ReadOnly Rst As SolbeNo.frmRestore

    ''' <summary>
    ''' The fixture sizes drive the totals checked later: a.txt is 5 bytes, sub/b.txt is 11 (so src
    ''' holds 16), and c.log is 2000 bytes, kept outside src.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Src, "sub"))
        Directory.CreateDirectory(Dest)
        File.WriteAllText(Path.Combine(Src, "a.txt"), "alpha")
        File.WriteAllText(Path.Combine(Src, "sub", "b.txt"), "bravo bravo")
        File.WriteAllText(Path.Combine(Scratch, "c.log"), New String("c"c, 2000))
        ' An empty Default.bkup is written beside the program. Dispose deletes it together with
        ' any SolbeNoSearch.ini a test wrote there.
        File.WriteAllText(Path.Combine(Application.StartupPath, "Default.bkup"), "")
        ' Each stub command found on PATH appends its command line to this log. The help-menu test
        ' reads the log to see which shell commands the program ran.
        Environment.SetEnvironmentVariable("STUB_SHELL_LOG", ShellLog)
        ' The stubs folder sits four levels above the test binaries. It is put first on PATH with
        ' a colon separator, so the stubs win over any real command of the same name.
        Dim stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "WindowsShell"))
        Environment.SetEnvironmentVariable("PATH", stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        Cfg = SolbeNo.My.MyProject.Forms.frmConfigure
        Cfg.Show()
        ' Single() fails the test unless the main form hosts exactly one Backup screen. The same
        ' holds for the Restore screen on the next line.
        Bak = Cfg.Controls.OfType(Of SolbeNo.frmBackup)().Single()
        Rst = Cfg.Controls.OfType(Of SolbeNo.frmRestore)().Single()
        ' The constructor does not return until the File > Save tooltip carries the text the form
        ' sets on load, so no test starts against a half-loaded form.
        Assert.True(WaitFor(Function() Cfg.mnuBackupFileSave.ToolTipText.StartsWith("Save the curent file list as")))
    End Sub

    ''' <summary>
    ''' Any background sizing still running must finish before the form closes. The close question
    ''' is answered No. Afterwards the registry, the CSRestore settings, the startup-folder files
    ''' and the scratch tree are all removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        WaitFor(Function() Total() <> "Processing...")
        Answer(Sub() Cfg.Close(), Sub(d) Click(d, "No"))
        Cfg.Dispose()
        DeleteKey(Microsoft.Win32.Registry.LocalMachine, RegKey)
        ' DeleteSetting raises an error when the section was never written, which happens when no
        ' backup succeeded, so the failure is ignored.
        Try : DeleteSetting("CSRestore") : Catch : End Try
        For Each f In {"Default.bkup", "SolbeNoSearch.ini"}
            File.Delete(Path.Combine(Application.StartupPath, f))
        Next
        Directory.Delete(Scratch, True)
    End Sub

    ''' <summary>
    ''' Reads "Processing..." while the screen is still sizing its list. WaitFor loops on this label
    ''' until the final total appears.
    ''' </summary>
    Private Function Total() As String
        Return Ctl(Of Label)(Bak, "lblTotal").Text
    End Function

    ''' <summary>
    ''' Returns the first-column texts in display order, so assertions on this array also check the
    ''' sort.
    ''' </summary>
    Private Function Listed() As String()
        Return Bak.lvwBackup.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' Sends a FileDrop DataObject through the protected OnDragDrop, as a real drop would. It then
    ''' waits up to WaitFor's default ten seconds for the total to settle, and fails otherwise.
    ''' </summary>
    Private Sub Drop(ParamArray paths() As String)
        Dim data As New DataObject(DataFormats.FileDrop, paths)
        Raise(Bak, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.True(WaitFor(Function() Total() <> "Processing..."))
    End Sub

    ''' <summary>
    ''' Clicks Backup, hands each dialog that appears to the next answer in turn, and returns the
    ''' dialogs' texts. An empty list means the backup raised no dialog.
    ''' </summary>
    Private Function Backup(ParamArray answers() As Action(Of Form)) As List(Of String)
        Return Answer(Sub() Ctl(Of Button)(Bak, "cmdBackup").PerformClick(), answers).Select(AddressOf MessageText).ToList()
    End Function

    ''' <summary>
    ''' Entry names come back sorted, so the assertions compare them with a sorted expected list
    ''' whatever order the archive stored them in.
    ''' </summary>
    Private Shared Function Entries(zip As String) As String()
        Using z = ZipFile.OpenRead(zip)
            Return z.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n).ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Strips the root, turning "/tmp/x/a.txt" into "tmp/x/a.txt". This is the form in which the
    ''' archive stores each full path.
    ''' </summary>
    Private Shared Function Rooted(p As String) As String
        Return p.Substring(Path.GetPathRoot(p).Length)
    End Function

    <Fact>
    Public Sub ListTakesFilesFoldersAndDropsSizesSortsAndRemoves()
        Dim a = Path.Combine(Src, "a.txt"), c = Path.Combine(Scratch, "c.log"), b = Path.Combine(Src, "sub", "b.txt")
        ' Both files are chosen at once as one string of quoted paths, the way a multi-select file
        ' dialog returns them.
        Answer(Sub() Ctl(Of Button)(Bak, "cmdAddFiles").PerformClick(), Sub(d) ChooseFile(d, """" & a & """ """ & c & """"))
        Answer(Sub() Ctl(Of Button)(Bak, "cmdAddAFolder").PerformClick(), Sub(d) ChooseFile(d, Src))
        Assert.True(WaitFor(Function() Total() <> "Processing..."))
        Drop(b)
        ' A folder appears as a single row whose path ends in "/", listed beside the files.
        Assert.Equal({a, c, Src & "/", b}.OrderBy(Function(x) x), Listed())
        Dim folder = Bak.lvwBackup.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = Src & "/")
        ' The folder row shows the sum of its files: 5 + 11 = 16 bytes.
        Assert.Equal("16 bytes", folder.SubItems(2).Text)
        ' 5 + 2000 + 16 + 11 = 2032 bytes, and 2032 / 1024 = 1.984, shown as 1.98 KB.
        Assert.Equal("Total: 1.98 KB", Total())

        ' Column 2 holds the sizes. Sorting ascending by it gives a (5), b (11), src (16), c.log
        ' (2000).
        Raise(Bak.lvwBackup, "OnColumnClick", New ColumnClickEventArgs(2))
        Assert.Equal({a, b, Src & "/", c}, Listed())

        ' After the size sort, row 3 is c.log, so removing the selection drops only that row.
        Bak.lvwBackup.Items(3).Selected = True
        Ctl(Of Button)(Bak, "cmdRemove").PerformClick()
        Assert.Equal({a, b, Src & "/"}, Listed())
        Ctl(Of Button)(Bak, "cmdRemoveAll").PerformClick()
        Assert.Empty(Listed())
        Assert.Equal("Total: 0 Bytes", Total())
    End Sub

    <Fact>
    Public Sub BackupZipsTheListWithPathsAndRestoreUnzipsItOverExistingFiles()
        ' The folder and c.log together make 16 + 2000 = 2016 bytes, and 2016 / 1024 = 1.96875,
        ' shown as 1.97 KB in the completion message.
        Drop(Src, Path.Combine(Scratch, "c.log"))
        Answer(Sub() Ctl(Of Button)(Bak, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, Dest))
        Assert.Equal(Dest, Ctl(Of TextBox)(Bak, "txtDestination").Text)
        Assert.Empty(Backup())
        ' With a folder as destination, the archive is named from today's date as "Backup
        ' yyyy-MM-dd.zip" inside it.
        Dim zip = Path.Combine(Dest, "Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")
        Assert.Equal("Backup Complete: 1.97 KB Copied to: " & zip, Ctl(Of Label)(Bak, "lblMessage").Text)
        Assert.EndsWith(" MB", Ctl(Of Label)(Bak, "lblBytesSoFar").Text)
        ' The dropped folder is expanded into its files, and each file is stored under its
        ' root-stripped full path.
        Dim expected = {Path.Combine(Scratch, "c.log"), Path.Combine(Src, "a.txt"), Path.Combine(Src, "sub", "b.txt")}.Select(AddressOf Rooted).OrderBy(Function(x) x)
        Assert.Equal(expected, Entries(zip))

        ' Tab index 1 shows the Restore screen. It already holds the path of the archive just
        ' made.
        Cfg.Controls.OfType(Of TabControl)().Single().SelectedIndex = 1
        Assert.True(Rst.Visible)
        Dim target = Path.Combine(Scratch, "restored")
        ' A stale file is placed exactly where a.txt will be restored. The restore must overwrite
        ' it without asking, since Answer is given no handlers and must return empty.
        Dim old = Path.Combine(target, Rooted(Path.Combine(Src, "a.txt")))
        Directory.CreateDirectory(Path.GetDirectoryName(old))
        File.WriteAllText(old, "old")
        Assert.Equal(zip, Ctl(Of TextBox)(Rst, "txtBackupZipFile").Text)
        Answer(Sub() Ctl(Of Button)(Rst, "cmdDestination").PerformClick(), Sub(d) ChooseFile(d, target))
        Assert.Equal(target, Ctl(Of TextBox)(Rst, "txtDestination").Text)
        Assert.Empty(Answer(Sub() Ctl(Of Button)(Rst, "cmdRestore").PerformClick()))
        Assert.Equal("alpha", File.ReadAllText(old))
        Assert.Equal("bravo bravo", File.ReadAllText(Path.Combine(target, Rooted(Path.Combine(Src, "sub", "b.txt")))))
        Assert.EndsWith("% finished.", Ctl(Of Label)(Rst, "lblPctDone").Text)

        ' A file that only looks like a zip is reported, and the screen leaves its busy state.
        Dim bad = Path.Combine(Scratch, "bad.zip")
        File.WriteAllText(bad, "not a zip")
        Ctl(Of TextBox)(Rst, "txtBackupZipFile").Text = bad
        ' The unreadable archive raises exactly one dialog. Afterwards the Restore button is
        ' visible again, so the screen has left its busy state.
        Assert.Single(Answer(Sub() Ctl(Of Button)(Rst, "cmdRestore").PerformClick(), Sub(d) Click(d, "OK")))
        Assert.True(Ctl(Of Button)(Rst, "cmdRestore").Visible)
    End Sub
    <Fact>
    Public Sub BackupOffersToMakeAMissingFolderAndAsksBeforeOverwriting()
        Drop(Path.Combine(Src, "a.txt"))
        ' The folder does not exist yet. Answering OK to the offer lets the program create it and
        ' write the dated archive inside.
        Dim folder = Path.Combine(Scratch, "new")
        Ctl(Of TextBox)(Bak, "txtDestination").Text = folder
        Dim seen = Backup(Sub(d) Click(d, "OK"))
        Assert.StartsWith("Folder " & folder & " does not exist.", seen.Single())
        Dim zip = Path.Combine(folder, "Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")
        Assert.Equal({Rooted(Path.Combine(Src, "a.txt"))}, Entries(zip))

        Dim stamp As New Date(2020, 1, 2)
        ' A known old timestamp shows whether the second backup rewrote the archive. Answering
        ' Cancel to the overwrite question must leave the timestamp unchanged.
        File.SetLastWriteTime(zip, stamp)
        seen = Backup(Sub(d) Click(d, "Cancel"))
        Assert.StartsWith(zip & " already exists.", seen.Single())
        Assert.Equal(stamp, File.GetLastWriteTime(zip))

        Dim named = Path.Combine(Scratch, "named.zip")
        ' A destination ending in a .zip name is used as the archive's own name instead of the
        ' dated one.
        Ctl(Of TextBox)(Bak, "txtDestination").Text = named
        Assert.Empty(Backup())
        Assert.Equal({Rooted(Path.Combine(Src, "a.txt"))}, Entries(named))
    End Sub

    <Fact>
    Public Sub FileErrorsRenameTheArchiveOrCancelTheBackup()
        Dim held = Path.Combine(Src, "sub", "b.txt")
        Dim zip = Path.Combine(Dest, "Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")
        Drop(Src)
        Ctl(Of TextBox)(Bak, "txtDestination").Text = Dest

        ' FileShare.None keeps b.txt unreadable while the backup runs. This gives a compressor
        ' error, then a summary naming one skipped file. The archive is then kept as "Incomplete
        ' Backup ..." holding only a.txt, and the plain name is never written.
        Using lock As New FileStream(held, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Dim seen = Backup(Sub(d) Click(d, "OK"), Sub(d) Click(d, "OK"))
            Assert.StartsWith("The file compression program has been unable", seen(0))
            Assert.Contains("One file was not copied.", seen(1))
        End Using
        Assert.False(File.Exists(zip))
        Assert.Equal({Rooted(Path.Combine(Src, "a.txt"))}, Entries(Path.Combine(Dest, "Incomplete Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")))

        ' The link points at a path never created, so a dangling link now sits inside src. The
        ' backup reports the compressor's error, then "Serious problems", and keeps the archive
        ' under the "Failed Backup" name.
        Process.Start("ln", "-s """ & Path.Combine(Scratch, "nowhere") & """ """ & Path.Combine(Src, "link.txt") & """").WaitForExit()
        Dim failed = Backup(Sub(d) Click(d, "OK"), Sub(d) Click(d, "OK"))
        Assert.Contains("reported the following error", failed(0))
        Assert.StartsWith("Serious problems", failed(1))
        Assert.True(File.Exists(Path.Combine(Dest, "Failed Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")))

        ' Cancelling the first dialog stops the run, and no second failed archive appears under
        ' the numbered name.
        Backup(Sub(d) Click(d, "Cancel"))
        Assert.Equal("Backup cancelled", Ctl(Of Label)(Bak, "lblMessage").Text)
        Assert.False(File.Exists(Path.Combine(Dest, "Failed (2) Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")))

        ' An archive that cannot be made is reported, and is not remembered as the last backup.
        Dim unmade = Path.Combine(Scratch, "gone", "unmade.zip")
        ' The parent folder "gone" does not exist and the name ends in .zip, so the archive cannot
        ' be made. The run ends cancelled, and the CSRestore setting is not pointed at the missing
        ' archive.
        Ctl(Of TextBox)(Bak, "txtDestination").Text = unmade
        Assert.Single(Backup(Sub(d) Click(d, "OK")))
        Assert.Equal("Backup cancelled", Ctl(Of Label)(Bak, "lblMessage").Text)
        Assert.NotEqual(unmade, GetSetting("CSRestore", "Files", "BackupZipFile"))
    End Sub
    <Fact>
    Public Sub FileMenuSavesAndOpensTheListAndRemembersItsFolder()
        Dim a = Path.Combine(Src, "a.txt"), list = Path.Combine(Scratch, "mine.bkup")
        Drop(a, Src)
        Answer(Sub() Cfg.mnuBackupFileSaveAs.PerformClick(), Sub(d) ChooseFile(d, list))
        ' Each entry is saved on its own CRLF-terminated line in list order, with folders keeping
        ' their trailing "/".
        Assert.Equal(Src & "/" & vbCrLf & a & vbCrLf, File.ReadAllText(list))
        ' Saving also records the list's folder under FileListPath in the program's HKLM key.
        Assert.Equal(Scratch, Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\" & RegKey, "FileListPath", ""))

        File.WriteAllText(list, Path.Combine(Scratch, "c.log") & vbCrLf & Path.Combine(Scratch, "missing.txt") & vbCrLf)
        ' The first form Answer sees is the file dialog and the second is the missing-items
        ' message, which is why Skip(1) is used. Only entries that exist are loaded.
        Dim seen = Answer(Sub() Cfg.mnuBackupFileOpen.PerformClick(), Sub(d) ChooseFile(d, list), Sub(d) Click(d, "OK"))
        Assert.StartsWith("These items do not exist: " & vbCrLf & Path.Combine(Scratch, "missing.txt"), MessageText(seen.Skip(1).Single()))
        Assert.Equal({Path.Combine(Scratch, "c.log")}, Listed())

        Drop(a)
        ' Save uses the list file opened last, without a dialog. The file then holds both the
        ' loaded entry and the newly dropped one.
        Cfg.mnuBackupFileSave.PerformClick()
        Assert.Equal(Path.Combine(Scratch, "c.log") & vbCrLf & a & vbCrLf, File.ReadAllText(list))
    End Sub

    <Fact>
    Public Sub HelpMenuSearchesRemovesRedundantItemsTotalsAndHandsOnConfigureAndView()
        Dim a = Path.Combine(Src, "a.txt"), b = Path.Combine(Src, "sub", "b.txt"), c = Path.Combine(Scratch, "c.log")
        ' The search file mixes a plain file, a wildcard that matches c.log, a wildcard that
        ' matches nothing, a folder, and a.txt given twice.
        File.WriteAllText(Path.Combine(Application.StartupPath, "SolbeNoSearch.ini"),
            String.Join(vbCrLf, {b, Path.Combine(Scratch, "*.log"), Path.Combine(Scratch, "nothing*.x"), a, Src, a}))
        Cfg.mnuBackupHelpSearch.PerformClick()
        Assert.True(WaitFor(Function() Total() <> "Processing..."))
        Assert.Equal({a, a, b, c, Src & "/"}.OrderBy(Function(x) x), Listed().OrderBy(Function(x) x))

        ' Both duplicates and files inside a listed folder are removed: a.txt and b.txt lie under
        ' src. What remains is 2000 + 16 = 2016 bytes, shown as 1.97 KB.
        Cfg.mnuBackupHelpRemoveDuplicates.PerformClick()
        Assert.Equal({c, Src & "/"}, Listed())
        Assert.Equal("Total: 1.97 KB", Total())

        ' c.log grows to 2004 bytes, which 2004 / 1024 = 1.957 shows as 1.96 KB. The total becomes
        ' 2020 / 1024 = 1.973, still shown as 1.97 KB, so only a recount changes the row.
        File.AppendAllText(c, "more")
        Cfg.mnuBackupHelpTotalSize.PerformClick()
        Assert.True(WaitFor(Function() Total() = "Total: 1.97 KB" AndAlso Bak.lvwBackup.Items(0).SubItems(2).Text = "1.96 KB"))

        Bak.mnuHelpConfigure_Click(Nothing, EventArgs.Empty)
        Ctl(Of TextBox)(Bak, "txtDestination").Text = Dest
        Ctl(Of Button)(Bak, "cmdViewDestination").PerformClick()
        Assert.True(WaitFor(Function() File.Exists(ShellLog) AndAlso File.ReadAllLines(ShellLog).Length = 2))
        ' The stubs record that the configure command opened the search file in notepad, with a
        ' backslash-joined path, and that viewing the destination ran explorer on Dest.
        Assert.Equal({"notepad " & Application.StartupPath & "\SolbeNoSearch.ini", "explorer " & Dest}, File.ReadAllLines(ShellLog))
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndWithoutALicenceTheDemonstrationTimerRuns()
        Dim timer = Member(Of Timer)(Cfg, "tmrLicense")
        Assert.True(timer.Enabled)
        ' With no licence file the timer runs, with an interval of 3600000 ms, one hour.
        Assert.Equal(3600000, timer.Interval)
        Dim title As String = Nothing
        Answer(Sub() Member(Of ToolStripMenuItem)(Cfg, "mnuHelpAbout").PerformClick(),
               Sub(f)
                   ' The About form's type name and caption are recorded, then the form is closed
                   ' so that Answer can return.
                   title = f.GetType().Name & ": " & f.Text
                   f.Close()
               End Sub)
        Assert.Equal("frmAbout: About SolbeNo", title)
    End Sub
    <Fact>
    Public Sub AutoSwitchSearchesRemovesRedundantItemsBacksUpToTheRootBackupFolderAndEnds()
        Dim exeDir = AppDomain.CurrentDomain.BaseDirectory
        ' In /auto mode the archive goes to a Backup folder at the root of the drive holding the
        ' program. The folder is removed afterwards only if this test created it.
        Dim backupDir = Path.Combine(Path.GetPathRoot(exeDir), "Backup")
        Dim made = Not Directory.Exists(backupDir)
        Directory.CreateDirectory(backupDir)
        Dim zip = Path.Combine(backupDir, "Backup " & Date.Now.ToString("yyyy-MM-dd") & ".zip")
        Dim ini = Path.Combine(exeDir, "SolbeNoSearch.ini")
        ' The search file beside the program lists a.txt and also src, which already contains it.
        ' The archive must therefore hold a.txt exactly once, plus b.txt.
        File.WriteAllText(ini, Path.Combine(Src, "a.txt") & vbCrLf & Src & vbCrLf)
        Try
            Assert.False(File.Exists(zip))
            Dim started = Date.Now
            ' The real program runs as a separate Mono process with /auto. It must exit with code
            ' 0 within 90 seconds and take at least 9 seconds.
            Using p = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(exeDir, "SolbeNo.exe") & """ /auto") With {.UseShellExecute = False, .WorkingDirectory = exeDir})
                Assert.True(p.WaitForExit(90000))
                Assert.Equal(0, p.ExitCode)
            End Using
            Assert.True((Date.Now - started).TotalSeconds >= 9)
            Assert.Equal({Rooted(Path.Combine(Src, "a.txt")), Rooted(Path.Combine(Src, "sub", "b.txt"))}, Entries(zip))
        Finally
            File.Delete(ini)
            File.Delete(zip)
            If made Then Directory.Delete(backupDir)
        End Try
    End Sub
End Class
