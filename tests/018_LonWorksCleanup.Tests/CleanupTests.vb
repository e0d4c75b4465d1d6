''' <summary>
''' Drives the main form from its start (its Load opens the DBDump dialog) on a DBDump and a LonWorks
''' report written by each test.
''' </summary>
Public Class CleanupTests
    Implements IDisposable

    ''' <summary>
    ''' The form stores its settings under this local-machine key; Dispose deletes it.
    ''' </summary>
    Private Const RegKey As String = "Software\ExampleVendor\Control Suite\LonWorksCleanup"
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own scratch folder and
    ''' fresh files.
    ''' </summary>
    Private ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "lonclean-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Dump As String = Path.Combine(Scratch, "dump.csv")
    Private ReadOnly Report As String = Path.Combine(Scratch, "report.csv")
    ''' <summary>
    ''' Kept so that Dispose can close the form even when a test fails.
    ''' </summary>
    Private Form As LonWorksCleanup.frmMainLonWorksCleanup

    ' Access AccL (LMNV) and AccD (DevNV) name the same subsystem; AccX is another one, left unselected.
    Private Shared ReadOnly DumpLines As String() = {
        ":mode=ask",
        ":IOAccess,Application,Topic,AdviseActive",
        "AccD,C:\InTouch\VELNORELDde,Site.AHU1.DevNV,Yes",
        "AccL,C:\InTouch\VELNORELDde,Site.AHU1.LMNV,Yes",
        "AccX,C:\InTouch\VELNORELDde,Site.AHU2.DevNV,Yes",
        "Other,C:\InTouch\OTHERDde,Plant,Yes",
        ":IOReal,Group,AccessName,ItemName",
        "T1,$System,AccL,Dev1.Dev1.nvoTemp",
        "T2,$System,AccL,Dev1.Dev1.nvoNone",
        "T3,$System,AccL,Dev9.Dev1.nvoTemp",
        "T4,$System,AccL,Dev1.Blk.nvoFlow",
        ":IOInt,Group,AccessName,ItemName",
        "T5,$System,AccD,Dev1.nvoStatus 1",
        "T6,$System,AccD,Dev1",
        "T7,$System,AccX,Dev5.nvoA",
        ":IODisc,Group,AccessName,ItemName",
        "T8,$System,AccL,Dev1",
        ":IOMsg,Group,AccessName,ItemName"}

    Private Shared ReadOnly ReportLines As String() = {
        "C,""LonWorks network report""",
        "H,Name,AppDeviceName,(ObjectPath),ClassID,Path",
        "O,AHU1,,Net.Sub-AHU1,lcaClassIdSubsystem,Site.AHU1",
        "O,Dev1,,Net.Sub-AHU1.Dev1.Interface.LonMarkObject-1,lcaClassIdLonMarkObject,",
        "O,nvoTemp,Dev1,Net.Sub-AHU1.Dev1.Interface.LonMarkObject-1.nvoTemp,lcaClassIdNetworkVariable,",
        "O,Blk,,Net.Sub-AHU1.Dev1.Interface.LonMarkObject-2,lcaClassIdLonMarkObject,",
        "O,nvoFlow,Dev1,Net.Sub-AHU1.Dev1.Interface.LonMarkObject-2.nvoFlow,lcaClassIdNetworkVariable,",
        "O,nvoStatus,Dev1,Net.Sub-AHU1.Dev1.Interface.nvoStatus,lcaClassIdNetworkVariable,",
        "O,Chan,,Net.Channel-1,lcaClassIdChannel,",
        "O,AHU2,,Net.Sub-AHU2,lcaClassIdSubsystem,Site.AHU2",
        "O,nvoA,Dev5,Net.Sub-AHU2.Dev5.nvoA,lcaClassIdNetworkVariable,"}

    Public Sub New()
        Directory.CreateDirectory(Scratch)
        ' The dump is joined with bare CR and the report with CRLF, so the reader must accept both
        ' line endings.
        File.WriteAllText(Dump, String.Join(vbCr, DumpLines) & vbCr)
        File.WriteAllText(Report, String.Join(vbCrLf, ReportLines) & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then
            Form.Close()
            Form.Dispose()
        End If
        DeleteKey(Microsoft.Win32.Registry.LocalMachine, RegKey)
        Directory.Delete(Scratch, True)
    End Sub

    ''' <summary>
    ''' Showing the form runs its Load, which opens the DBDump dialog; Answer supplies the dump
    ''' path.
    ''' </summary>
    Private Sub Start()
        Form = LonWorksCleanup.My.MyProject.Forms.frmMainLonWorksCleanup
        Answer(Sub() Form.Show(), Sub(d) ChooseFile(d, Dump))
    End Sub

    Private Function Rows(name As String) As String()
        Return Ctl(Of ListView)(Form, name).Items.Cast(Of ListViewItem)().
            Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>
    ''' Selects AccD and AccL, leaving AccX out, before reading the report.
    ''' </summary>
    Private Sub ReadReport()
        Dim accesses = Ctl(Of ListView)(Form, "lvwAccesses")
        accesses.Items(0).Selected = True
        accesses.Items(1).Selected = True
        Answer(Sub() Ctl(Of Button)(Form, "cmdReadVELNORELReport").PerformClick(), Sub(d) ChooseFile(d, Report))
    End Sub

    <Fact>
    Public Sub BrowseOnStartListsTheVelnorelAccesses()
        Start()
        Assert.Equal(Dump, Ctl(Of TextBox)(Form, "txtDBDumpFile").Text)
        ' Only accesses whose Application is the VELNORELDde one are listed, so "Other" is absent.
        ' The AdviseActive column is not shown.
        Assert.Equal({"AccD|C:\InTouch\VELNORELDde|Site.AHU1.DevNV", "AccL|C:\InTouch\VELNORELDde|Site.AHU1.LMNV", "AccX|C:\InTouch\VELNORELDde|Site.AHU2.DevNV"}, Rows("lvwAccesses"))
        ' The chosen dump path is remembered as DBDumpName under the local-machine key.
        Assert.Equal(Dump, Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\" & RegKey, "DBDumpName", ""))
    End Sub

    <Fact>
    Public Sub ReportFillsSubsystemsBlocksDevicesAndNotesEachTagOfTheSelectedAccesses()
        Start()
        ReadReport()
        ' Both AHU1 accesses map to the subsystem whose Path is Site.AHU1. AHU2's only access,
        ' AccX, is unselected, so its last column is empty.
        Assert.Equal({"AHU1|Site.AHU1|Net.Sub-AHU1|3|AccL, AccD", "AHU2|Site.AHU2|Net.Sub-AHU2|10|"}, Rows("lvwSubsystems"))
        Assert.Equal({"Dev1|AccL|4", "Blk|AccL|6"}, Rows("lvwFunctionBlocks"))
        Assert.Equal({"Dev1"}, Rows("lvwDevices"))
        ' Traced from the report: T1's Dev1 block holds nvoTemp, so it passes. nvoNone does not
        ' exist. Dev9 is not a device. T4 is flagged even though Blk holds nvoFlow. T5 names an
        ' interface-level variable. The bare "Dev1" items are invalid. T7 belongs to the
        ' unselected AccX and is not checked.
        Assert.Equal({
            "T1|Dev1.Dev1.nvoTemp|AccL|IOReal| ",
            "T2|Dev1.Dev1.nvoNone|AccL|IOReal|Point name does not exist",
            "T3|Dev9.Dev1.nvoTemp|AccL|IOReal|Invalid device name",
            "T4|Dev1.Blk.nvoFlow|AccL|IOReal|Non-standard naming conventions!",
            "T5|Dev1.nvoStatus 1|AccD|IOInt| ",
            "T6|Dev1|AccD|IOInt|Invalid LonWorks item name",
            "T8|Dev1|AccL|IODisc|Invalid LonWorks item name"}, Rows("lvwPoints"))
    End Sub

    <Fact>
    Public Sub SaveWritesTheDBDumpWithoutTheFaultyTagsAndAnErrorsFile()
        Start()
        ReadReport()
        Dim saved = Path.Combine(Scratch, "checked.csv")
        Answer(Sub() Ctl(Of Button)(Form, "cmdSaveDBDump").PerformClick(), Sub(d) ChooseFile(d, saved))
        Dim kept = File.ReadAllLines(saved)
        ' The saved dump is the original minus the five flagged tags. T7, which was never checked,
        ' is kept.
        Assert.Equal(DumpLines.Where(Function(l) Not {"T2,", "T3,", "T4,", "T6,", "T8,"}.Any(Function(t) l.StartsWith(t))), kept)
        ' The errors file is named after the saved file with "_ERRORS" added. It repeats every tag
        ' section header, including the empty IOMsg one, prefixed by "ERROR_MESSAGE", and puts
        ' each failed tag under its header with its quoted message. The IOAccess section is not
        ' included.
        Assert.Equal({
            """ERROR_MESSAGE"",:IOReal,Group,AccessName,ItemName",
            """Point name does not exist"",T2,$System,AccL,Dev1.Dev1.nvoNone",
            """Invalid device name"",T3,$System,AccL,Dev9.Dev1.nvoTemp",
            """Non-standard naming conventions!"",T4,$System,AccL,Dev1.Blk.nvoFlow",
            """ERROR_MESSAGE"",:IOInt,Group,AccessName,ItemName",
            """Invalid LonWorks item name"",T6,$System,AccD,Dev1",
            """ERROR_MESSAGE"",:IODisc,Group,AccessName,ItemName",
            """Invalid LonWorks item name"",T8,$System,AccL,Dev1",
            """ERROR_MESSAGE"",:IOMsg,Group,AccessName,ItemName"}, File.ReadAllText(Path.Combine(Scratch, "checked_ERRORS.csv")).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))

        ' The saved DBDump reads back at the next start: only the tags that passed are left.
        Form.Close()
        ' After disposal, My.Forms returns a new instance, whose Load opens the dump dialog again.
        Form.Dispose()
        Form = LonWorksCleanup.My.MyProject.Forms.frmMainLonWorksCleanup
        Answer(Sub() Form.Show(), Sub(d) ChooseFile(d, saved))
        ReadReport()
        ' Only the two tags that passed remain in the saved dump.
        Assert.Equal({"T1|Dev1.Dev1.nvoTemp|AccL|IOReal| ", "T5|Dev1.nvoStatus 1|AccD|IOInt| "}, Rows("lvwPoints"))
    End Sub

    <Fact>
    Public Sub ANarrowerReadAgainListsAndWritesOnlyTheTagsOfItsAccess()
        Start()
        ReadReport()
        ' AccD alone: the report's LonMark object rows belong to no selected access.
        Ctl(Of ListView)(Form, "lvwAccesses").Items(1).Selected = False
        Answer(Sub() Ctl(Of Button)(Form, "cmdReadVELNORELReport").PerformClick(), Sub(d) ChooseFile(d, Report))
        ' Only the AccD tags are listed this time.
        Assert.Equal({"T5|Dev1.nvoStatus 1|AccD|IOInt| ", "T6|Dev1|AccD|IOInt|Invalid LonWorks item name"}, Rows("lvwPoints"))
        Dim saved = Path.Combine(Scratch, "checked.csv")
        Answer(Sub() Ctl(Of Button)(Form, "cmdSaveDBDump").PerformClick(), Sub(d) ChooseFile(d, saved))
        ' Only T6 is removed. The AccL tags flagged by the earlier read are kept, because this
        ' read did not check them.
        Assert.Equal(DumpLines.Where(Function(l) Not l.StartsWith("T6,")), File.ReadAllLines(saved))
    End Sub

    <Fact>
    Public Sub ListsSortByTheClickedColumnAndCopyTheirRowsAsText()
        Start()
        ReadReport()
        Dim points = Ctl(Of ListView)(Form, "lvwPoints")
        ' Raise calls the protected handler with column 4, the note column. The first click puts
        ' "Point name does not exist" first (descending order); the second reverses it to
        ' ascending, with the blank notes first.
        Raise(points, "OnColumnClick", New ColumnClickEventArgs(4))
        Assert.Equal("Point name does not exist", points.Items(0).SubItems(4).Text)
        Raise(points, "OnColumnClick", New ColumnClickEventArgs(4))
        Assert.Equal({" ", " ", "Invalid device name", "Invalid LonWorks item name", "Invalid LonWorks item name", "Non-standard naming conventions!", "Point name does not exist"},
                     points.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(4).Text))

        ' A right mouse-down prepares the context menu. Item 2 selects all seven rows and item 0
        ' copies the selected rows.
        Raise(points, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        points.ContextMenu.MenuItems(2).PerformClick()
        Assert.Equal(7, points.SelectedItems.Count)
        Raise(points, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        points.ContextMenu.MenuItems(0).PerformClick()
        Dim lines = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(7, lines.Length)
        ' Each copied line pads the name to 35, the access to 12 and the item to 50 characters,
        ' separated by tabs and followed by the type. The note column is not copied.
        Assert.Equal("T1".PadRight(35) & vbTab & "AccL".PadRight(12) & vbTab & "Dev1.Dev1.nvoTemp".PadRight(50) & vbTab & "IOReal", lines(0))
    End Sub
    <Fact>
    Public Sub ReadingWarnsOfOddAccessesAndBrokenSections()
        ' AccQ has an odd topic and a quoted comment containing a comma. T1's item opens a quote
        ' that is never closed. The file ends with a bare IOAccess header.
        File.WriteAllText(Dump, String.Join(vbCr, {
            ":mode=ask",
            ":IOAccess,Application,Topic,Comment",
            "AccQ,C:\InTouch\VELNORELDde,Site.AHU3.Odd,""a, b""",
            "AccL,C:\InTouch\VELNORELDde,Site.AHU1.LMNV,""plain""",
            ":IOReal,Group,AccessName,ItemName",
            "T1,$System,AccL,""Dev1.Dev1.nvoTemp",
            ":IOAccess,Application,Topic"}) & vbCr)
        Form = LonWorksCleanup.My.MyProject.Forms.frmMainLonWorksCleanup
        ' Answer returns the forms it met, in order: the file dialog first, then the two message
        ' boxes, each answered with OK.
        Dim seen = Answer(Sub() Form.Show(), Sub(d) ChooseFile(d, Dump), Sub(d) Click(d, "OK"), Sub(d) Click(d, "OK"))
        Assert.StartsWith("Invalid format, reading IOReal section.", MessageText(seen(1)))
        Assert.Equal("Invalid Access found." & vbCrLf & "Application = C:\InTouch\VELNORELDde" & vbCrLf & "Topic = Site.AHU3.Odd", MessageText(seen(2)))
        Assert.Equal({"AccQ|C:\InTouch\VELNORELDde|Site.AHU3.Odd", "AccL|C:\InTouch\VELNORELDde|Site.AHU1.LMNV"}, Rows("lvwAccesses"))

        ' A quoted field whose last quote is one of a doubled pair is never closed.
        File.WriteAllText(Dump, String.Join(vbCr, {":mode=ask", ":IOAccess,Application,Topic,Comment", "AccL,C:\InTouch\VELNORELDde,Site.AHU1.LMNV,""say """"hi"""""}) & vbCr)
        ' Browsing again reads the new dump in the already open form.
        seen = Answer(Sub() Ctl(Of Button)(Form, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, Dump), Sub(d) Click(d, "OK"))
        Assert.StartsWith("Invalid format, reading IOAccess section.", MessageText(seen(1)))
    End Sub
End Class
