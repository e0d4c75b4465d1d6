Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports EVBETIX_Reports_Preparation

Public Class ReportsPreparationTests
    Const NetKey = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
    ''' <summary>
    ''' Neither key is expected to exist before a test. The first test relies on that absence for
    ''' its ".NET Framework 4 is not installed" message.
    ''' </summary>
    Const FipsKey = "SYSTEM\CurrentControlSet\Control\Lsa\FipsAlgorithmPolicy"

    ' Answers a message box with Yes where it offers Yes, else OK, and keeps its text.
    Private Shared Function Reply(texts As List(Of String)) As Action(Of Form)
        ' Each call adds one message's text to texts in the order the boxes appear, so tests can
        ' check both the count and the order.
        Return Sub(box)
                   texts.Add(MessageText(box))
                   Click(box, "Yes", "OK")
               End Sub
    End Function

    ' The main form as the start creates it, its load checks answered with Yes / OK.
    Private Shared Function Open(Optional texts As List(Of String) = Nothing) As frmBase
        ' The start's application object signs the program in with the Windows (here: Unix) account.
        Dim start As New EVBETIX_Reports_Preparation.My.MyApplication()
        ' Four replies are passed to Answer. The load tests expect two or three boxes depending on
        ' what the registry and "net accounts" report.
        Dim w = EVBETIX_Reports_Preparation.My.MyProject.Forms.frmBase
        texts = If(texts, New List(Of String))
        Answer(Sub() w.Show(), Reply(texts), Reply(texts), Reply(texts), Reply(texts))
        Return w
    End Function

    ' Removes the value, then each key of the path left empty by it (HKLM is shared by all tests).
    Private Shared Sub Unseed(key As String, name As String)
        ' The ?. skips a missing key, and DeleteValue with False does not throw when the value is
        ' absent.
        Registry.LocalMachine.OpenSubKey(key, True)?.DeleteValue(name, False)
        ' The loop walks up the path one key at a time. For FipsKey it tries FipsAlgorithmPolicy,
        ' then Lsa, then Control, and so on, and stops at the first key that is missing or still
        ' has subkeys or values. When no backslash is left, LastIndexOf gives -1, Math.Max turns
        ' that into 0, and the empty key ends the loop.
        Do While key <> ""
            Using k = Registry.LocalMachine.OpenSubKey(key)
                ' The Using block closes the opened handle before DeleteSubKey removes that key.
                If k Is Nothing OrElse k.SubKeyCount > 0 OrElse k.ValueCount > 0 Then Exit Do
            End Using
            Registry.LocalMachine.DeleteSubKey(key)
            key = key.Substring(0, Math.Max(0, key.LastIndexOf("\"c)))
        Loop
    End Sub

    <Fact>
    Public Sub LoadWarnsOfUnsupportedOsAndMissingDotNet()
        Dim texts As New List(Of String)
        Dim w = Open(texts)
        Try
            ' The two messages, in order, are the operating-system warning and the .NET one, since
            ' NetKey is not seeded here.
            Assert.Equal(2, texts.Count)
            Assert.StartsWith("Your operating system """ & My.Computer.Info.OSFullName.Trim() & """ is not supported", texts(0))
            Assert.Contains("Information: .NET Framework 4 is not installed.", texts(1))
            ' The load warnings leave the Prepare button enabled.
            Assert.True(Member(Of Button)(w, "btnPrepare").Enabled)
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LoadWarnsOfFipsAndPasswordPolicyFromRegistryAndNetAccounts()
        ' With the Release value present, no .NET message is expected, leaving three boxes in all.
        Registry.LocalMachine.CreateSubKey(NetKey).SetValue("Release", 394802, RegistryValueKind.DWord)
        Registry.LocalMachine.CreateSubKey(FipsKey).SetValue("Enabled", 1, RegistryValueKind.DWord)
        ' "net accounts" as Windows prints it, from a net on the PATH.
        Dim bin = Path.Combine(Path.GetTempPath(), "evbetix-net-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(bin)
        ' The script prints three lines in the layout of "net accounts". The test expects the form
        ' to turn this output into the password-policy warning.
        File.WriteAllText(Path.Combine(bin, "net"), "#!/bin/sh" & vbLf & "printf 'Minimum password age (days):  0\nMinimum password length:  12\nLength of password history maintained:  None\n'" & vbLf)
        ' A shell script needs its execute bit before the process start can run it as "net".
        Process.Start("chmod", "+x " & Path.Combine(bin, "net")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        ' Prepending the folder, with the Unix ":" separator, makes this script the first "net"
        ' found on the PATH.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Dim texts As New List(Of String)
        Try
            Open(texts).Close()
            Assert.Equal(3, texts.Count)
            Assert.StartsWith("Your operating system", texts(0))
            Assert.StartsWith("FIPS compliant algorithms enabled", texts(1))
            Assert.StartsWith("The Windows password policy inhibits installing WebReports", texts(2))
        Finally
            ' PATH and both registry values are restored in Finally because HKLM and the process
            ' environment are shared by all tests.
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Directory.Delete(bin, True)
            Unseed(NetKey, "Release")
            Unseed(FipsKey, "Enabled")
        End Try
    End Sub

    <Fact>
    Public Sub PrepareStopsAtTheMissingWindowsToolAndLogsIt()
        Dim w = Open()
        Try
            Member(Of Button)(w, "btnPrepare").PerformClick()
            ' The loop pumps messages for up to 60 seconds, until Prepare is enabled again. This
            ' lets the background preparation end and its status and log updates reach the form.
            Dim until = Now.AddSeconds(60)
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop Until Member(Of Button)(w, "btnPrepare").Enabled OrElse Now > until
            Assert.Equal("Couldn't check all Roles and Features", Member(Of ToolStripStatusLabel)(w, "lblStatus").Text)
            ' The log is read from a fixed name in the temp folder.
            Dim log = File.ReadAllText(Path.Combine(Path.GetTempPath(), "EvbetixReportsPreparation.log"))
            Assert.Contains("Operating system version: " & My.Computer.Info.OSFullName.Trim(), log)
            Assert.Contains("*** Checking roles and features ***", log)
            ' The log is expected to show NetFX3 being enabled and no NetFx4 line before the
            ' exception stops preparation.
            Assert.Contains("- Enabling feature: NetFX3", log)
            Assert.DoesNotContain("- Enabling feature: NetFx4", log)
            Assert.Contains("*** Exception caught during preparation ***", log)
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SqlHelperFindsInstallerBesideProgramAndStartsItUnattended()
        ' setup.exe is copied under the installer's name beside the program, so the SQL helper
        ' finds it. The test expects the copy, when started, to write its arguments one per line
        ' to the ".args" file.
        Dim setup = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQLEXPRADV_x64_ENU.exe")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "setup.exe"), setup, True)
        ' The arguments file is deleted first so the wait below cannot read one left by an earlier
        ' run.
        File.Delete(setup & ".args")
        Dim w = Open()
        Try
            Dim found As String = Nothing, enabled As New List(Of Boolean)
            Answer(Sub() Member(Of Button)(w, "btnSqlHelper").PerformClick(),
                   Sub(d)
                       Dim f = DirectCast(d, frmDefaultSqlInstall)
                       found = f.txtFile.Text
                       enabled.Add(f.btnInstall.Enabled)
                       ' The install button is enabled before any password is typed, disabled
                       ' after only the first, and enabled again once both match.
                       f.txtPass1.Text = "Se""cret\"
                       enabled.Add(f.btnInstall.Enabled)
                       f.txtPass2.Text = "Se""cret\"
                       enabled.Add(f.btnInstall.Enabled)
                       f.btnInstall.PerformClick()
                   End Sub)
            Assert.Equal(setup, found)
            Assert.Equal({True, False, True}, enabled)
            Dim until = Now.AddSeconds(30)
            ' The loop waits up to 30 seconds for the arguments file, then 500 ms more so it is
            ' fully written before it is read.
            While Not File.Exists(setup & ".args") AndAlso Now < until
                Threading.Thread.Sleep(100)
            End While
            Threading.Thread.Sleep(500)
            Assert.Equal({"/ACTION=Install", "/IAcceptSQLServerLicenseTerms", "/ENU=True", "/UIMODE=Normal", "/FEATURES=SQLENGINE,RS,SSMS",
                          "/HELP=False", "/INSTANCENAME=SQLEXPRESS", "/RSINSTALLMODE=DefaultNativeMode", "/ERRORREPORTING=0",
                          "/INSTANCEDIR=C:\Program Files\Microsoft SQL Server",
                          "/AGTSVCACCOUNT=NT AUTHORITY\NETWORK SERVICE", "/AGTSVCSTARTUPTYPE=Disabled", "/RSSVCACCOUNT=NT AUTHORITY\SYSTEM",
                          "/RSSVCSTARTUPTYPE=Automatic", "/SQLSVCSTARTUPTYPE=Automatic", "/SQLSVCACCOUNT=NT AUTHORITY\SYSTEM",
                          "/SQLSYSADMINACCOUNTS=BUILTIN\ADMINISTRATORS", Environment.UserDomainName & "\" & Environment.UserName,
                          "/BROWSERSVCSTARTUPTYPE=Automatic", "/SECURITYMODE=SQL", "/SAPWD=Se""cret\"},
                         File.ReadAllLines(setup & ".args"))
        Finally
            w.Close()
            File.Delete(setup)
            File.Delete(setup & ".args")
        End Try
    End Sub

    <Fact>
    Public Sub SqlHelperTakesOnlyInstallerFilesByDropOrBrowse()
        Dim dir = Path.Combine(Path.GetTempPath(), "evbetix-sql-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The empty file only needs an accepted installer name for the browse step.
        Dim sp2 = Path.Combine(dir, "SQLEXPRADVSP2_x64_ENU.exe")
        File.WriteAllText(sp2, "")
        Dim w = Open()
        Try
            Dim seen As New List(Of String)
            Answer(Sub() Member(Of Button)(w, "btnSqlHelper").PerformClick(),
                   Sub(d)
                       Dim f = DirectCast(d, frmDefaultSqlInstall)
                       Dim note = Sub() seen.Add(f.txtFile.Text & "|" & f.btnInstall.Enabled)
                       ' The drop carries two files, and the expected result keeps SETUP.EXE in
                       ' capitals. This shows that the name check ignores case and that a
                       ' non-installer file in the drop is passed over.
                       Dim drop As New DataObject(DataFormats.FileDrop, New String() {"/x/SETUP.EXE", "/x/readme.txt"})
                       ' The effect starts as None, so the "Copy" recorded after OnDragEnter comes
                       ' from the form's handler.
                       Dim enter As New DragEventArgs(drop, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                       ' OnDragEnter and OnDragDrop are protected members of Control, so they are
                       ' called by reflection on the text box.
                       Dim raise = Sub(name As String, e As DragEventArgs) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtFile, {e})
                       raise("OnDragEnter", enter)
                       seen.Add(enter.Effect.ToString())
                       raise("OnDragDrop", New DragEventArgs(drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                       note()
                       ' A name that only begins like an installer, such as one ending in ".bak",
                       ' disables Install.
                       f.txtFile.Text = "/x/setup.exe.bak"
                       note()
                       f.dlgOpenFile.InitialDirectory = dir    ' the dialog lists the test's own folder, not the one last used
                       Answer(Sub() f.btnBrowse.PerformClick(), Sub(o) ChooseFile(o, sp2))
                       note()
                       f.btnClose.PerformClick()
                   End Sub)
            ' Each entry records the file box text and whether Install was enabled, after the
            ' drop, the typed name and the browse in turn.
            Assert.Equal({"Copy", "/x/SETUP.EXE|True", "/x/setup.exe.bak|False", sp2 & "|True"}, seen)
        Finally
            w.Close()
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub MenusOpenLinksHelpAndAbout()
        Dim w = Open()
        Try
            ' Every menu lies on the strip at the window's designed size.
            Dim strip = Member(Of MenuStrip)(w, "MenuStrip1")
            ' Every top-level menu must sit on the strip itself, not in the overflow, and end
            ' within the strip's client width.
            Assert.All(strip.Items.Cast(Of ToolStripItem)(), Sub(i) Assert.True(i.Placement = ToolStripItemPlacement.Main AndAlso i.Bounds.Right <= strip.ClientSize.Width, i.Text))
            ' Mono has no shell opener for a URL: Process.Start throws, which shows that each link starts one.
            Dim menus = {"LinksToolStripMenuItem", "TipsStripMenuItem1"}.SelectMany(
                Function(m) Member(Of ToolStripMenuItem)(w, m).DropDownItems.OfType(Of ToolStripMenuItem)()).
                SelectMany(Function(i) If(i.HasDropDownItems, i.DropDownItems.OfType(Of ToolStripMenuItem)(), {i})).ToList()
            Assert.Equal(15, menus.Count)
            For Each item In menus
                Assert.Throws(Of Win32Exception)(Sub() item.PerformClick())
            Next

            Dim help As String = Nothing, title As String = Nothing, about As String = Nothing
            ' F1 is sent through the protected OnKeyDown by reflection, and the help window it
            ' opens is read and closed with OK.
            Answer(Sub() GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, {New KeyEventArgs(Keys.F1)}),
                   Sub(h)
                       ' Single also checks that the help window holds exactly one rich text box.
                       help = AllControls(h).OfType(Of RichTextBox)().Single().Text
                       title = h.Text
                       Click(h, "OK")
                   End Sub)
            Assert.StartsWith("EVBETIX Reports Preparation prepares", help)
            Assert.Equal("EVBETIX Reports Preparation - Help", title)
            Answer(Sub() Member(Of ToolStripMenuItem)(w, "AboutToolStripMenuItem").PerformClick(),
                   Sub(a)
                       about = a.Text
                       Click(a, "OK")
                   End Sub)
            Assert.Equal("About EVBETIXReportsPreparation", about)
        Finally
            w.Close()
        End Try
    End Sub
End Class
