''' <summary>
''' Drives the main form on a DBDump written by each test, with rows whose alarm and logging fields
''' are set or unset.
''' </summary>
Public Class AlarmGrabberTests
    Implements IDisposable

    ''' <summary>
    ''' Each test ends by deleting this key, so the next test's form starts without the window
    ''' bounds and file name saved here.
    ''' </summary>
    Private Const RegKey As String = "Software\ENE\Control Suite\AlarmGrabber"
    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so every test gets its own scratch
    ''' folder and dump file.
    ''' </summary>
    Private ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "alarmgrabber-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Dump As String = Path.Combine(Scratch, "dump.csv")
    ''' <summary>
    ''' Set only by Start; Dispose closes the form only when a test has opened one.
    ''' </summary>
    Private Form As AlarmGrabber.frmMain_AlarmCompare

    ''' <summary>A data row: the name, then fields 2 to count; the fields given (1-based, like the code's Items) are overridden.</summary>
    Private Shared Function Row(name As String, count As Integer, filler As String, ParamArray fields() As Object) As String
        ' The array has count + 1 slots, so index 0 is unused and indices 1 to count match the
        ' 1-based field numbers. For example, Row("GroupOn", 9, "0", 8, "1.5") gives
        ' "GroupOn,0,0,0,0,0,0,1.5,0".
        Dim f = Enumerable.Repeat(filler, count + 1).ToArray()
        f(1) = name
        ' Overrides arrive as (field number, value) pairs, so fields must hold an even number of
        ' entries.
        For i = 0 To fields.Length - 1 Step 2
            f(CInt(fields(i))) = CStr(fields(i + 1))
        Next
        Return String.Join(",", f.Skip(1))
    End Function

    ''' <summary>
    ''' The two rows differ in field 4 ("No" against "Yes") and field 26 ("On" against the filler
    ''' "Off"). The tests expect the first in the alarm output and the second in the logged output.
    ''' </summary>
    Private Shared ReadOnly Alarmed As String = Row("IntHi", 36, "Off", 4, "No", 26, "On")
    Private Shared ReadOnly Quiet As String = Row("IntQuiet", 36, "Off", 4, "Yes")
    ''' <summary>
    ''' The dump mixes, per section, rows expected to be picked with rows that are not. GroupOn has
    ''' a nonzero field 8, DiscAlarm has "On" in field 11, and RealLo has "On" in field 36. The IO
    ''' sections' rows keep their fillers, and the :IOMsg header has no rows at all.
    ''' </summary>
    Private Shared ReadOnly Lines As String() = {
        ":mode=replace",
        ":AlarmGroup,Comment,a,b,c,d,e,f,g",
        Row("GroupOn", 9, "0", 8, "1.5"), Row("GroupOff", 9, "0"),
        ":MemoryDisc,Group", Row("DiscAlarm", 11, "x", 4, "No", 11, "On"), Row("DiscNone", 11, "x", 11, "None"),
        ":IODisc,Group", Row("IODiscNone", 11, "No", 11, "None"),
        ":MemoryInt,Group", Alarmed, Quiet,
        ":IOInt,Group", Row("IOIntOff", 36, "Off", 4, "No"),
        ":MemoryReal,Group", Row("RealLo", 36, "Off", 4, "No", 36, "On"),
        ":IOReal,Group", Row("IORealOff", 36, "Off", 4, "No"),
        ":MemoryMsg,Group", Row("Msg", 5, """a, b""", 4, "Yes"),
        ":IOMsg,Group"}

    Public Sub New()
        Directory.CreateDirectory(Scratch)
        ' Lines are joined with CRLF and end with one, so index n of Lines is line n of the file.
        File.WriteAllText(Dump, String.Join(vbCrLf, Lines) & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then
            Form.Close()
            Form.Dispose()
        End If
        ' DeleteKey removes what the form saved, so the next test starts from the default size and
        ' an empty file name.
        DeleteKey(Microsoft.Win32.Registry.CurrentUser, RegKey)
        ' The recursive delete also removes the "ALARMS FROM" and "LOGGED TAGS FROM" files the
        ' tests write.
        Directory.Delete(Scratch, True)
    End Sub

    Private Sub Start()
        ' This is VB's default form instance. After the form is disposed, the next access returns
        ' a new one, which the restart test below relies on.
        Form = AlarmGrabber.My.MyProject.Forms.frmMain_AlarmCompare
        Form.Show()
    End Sub

    <Fact>
    Public Sub BrowsedDumpGivesTheAlarmedTagsBesideIt()
        Start()
        Answer(Sub() Ctl(Of Button)(Form, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, Dump))
        Assert.Equal(Dump, Ctl(Of TextBox)(Form, "txtCSVFileName").Text)
        Ctl(Of Button)(Form, "cmdAlarmed").PerformClick()
        ' The expected output shows the mode line upper-cased and the alarmed rows kept in dump
        ' order. Each section header appears only where at least one of its rows is kept, so no IO
        ' section header appears.
        Assert.Equal({":MODE=REPLACE", ":AlarmGroup,Comment,a,b,c,d,e,f,g", Lines(2), ":MemoryDisc,Group", Lines(5), ":MemoryInt,Group", Alarmed, ":MemoryReal,Group", Lines(15)},
                     File.ReadAllLines(Path.Combine(Scratch, "ALARMS FROM dump.csv")))
        ' Only GroupOn of the two AlarmGroup rows has a nonzero field.
        Assert.Contains("1 of 2 AlarmGroup entries copied.", Ctl(Of TextBox)(Form, "txtReport").Text)
        ' The written file reads back as a DBDump.
        Ctl(Of TextBox)(Form, "txtCSVFileName").Text = Path.Combine(Scratch, "ALARMS FROM dump.csv")
        Assert.True(Ctl(Of Button)(Form, "cmdAlarmed").Enabled)
    End Sub

    <Fact>
    Public Sub TypedPathGivesTheLoggedTags()
        Start()
        Ctl(Of TextBox)(Form, "txtCSVFileName").Text = Dump
        Ctl(Of Button)(Form, "cmdLogged").PerformClick()
        Assert.Equal({":MODE=REPLACE", ":MemoryMsg,Group", Lines(19), ":MemoryInt,Group", Quiet, ":MemoryDisc,Group", Lines(6)},
                     File.ReadAllLines(Path.Combine(Scratch, "LOGGED TAGS FROM dump.csv")))
        Ctl(Of TextBox)(Form, "txtCSVFileName").Text = Path.Combine(Scratch, "LOGGED TAGS FROM dump.csv")
        Assert.True(Ctl(Of Button)(Form, "cmdLogged").Enabled)
    End Sub

    <Fact>
    Public Sub AFieldWhoseQuoteIsNotClosedEndsTheSplit()
        Start()
        Dim getItems = GetType(AlarmGrabber.frmMain_AlarmCompare).GetMethod("GetItems", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Invoke copies the ByRef output back into args(1). The rest after the unclosed quote,
        ' "a,Off,No", is expected to come back as one field.
        Dim args As Object() = {"Tag,""a,Off,No", Nothing}
        ' Running the split on a task with a 5-second wait turns an endless loop into a failed
        ' assertion instead of a stuck test run.
        Dim split = Threading.Tasks.Task.Run(Function() CInt(getItems.Invoke(Form, args)))
        Assert.True(split.Wait(5000), "the split never ends")
        ' Skip(1) drops the unused slot 0 of the 1-based items.
        Assert.Equal({"Tag", "a,Off,No"}, CType(args(1), String()).Skip(1))
    End Sub

    <Fact>
    Public Sub ReadFailuresAreReportedAndKeepTheButtonsOff()
        Start()
        Dim box = Ctl(Of TextBox)(Form, "txtCSVFileName")
        box.Text = Dump & ".missing"
        Assert.False(Ctl(Of Button)(Form, "cmdAlarmed").Enabled)
        ' The error label is padded to 20 characters before the message.
        Assert.EndsWith(" ERROR : ".PadRight(20) & "File does not exist" & vbCrLf, Ctl(Of TextBox)(Form, "txtReport").Text)
        ' The rewrite drops the mode line and uses bare CR line ends, so the first line read is no
        ' longer a mode value.
        File.WriteAllText(Dump, String.Join(vbCr, Lines.Skip(1)) & vbCr)
        box.Text = Dump
        Assert.False(Ctl(Of Button)(Form, "cmdLogged").Enabled)
        Assert.EndsWith("The file does not start with a 'mode' value." & vbCrLf, Ctl(Of TextBox)(Form, "txtReport").Text)
    End Sub

    <Fact>
    Public Sub WindowPlaceAndFileAreKeptForTheNextStart()
        Start()
        ' With no saved key, the form opens at its default 600 by 300 size.
        Assert.Equal(New Size(600, 300), Form.Size)
        Ctl(Of TextBox)(Form, "txtCSVFileName").Text = Dump
        ' Close saves these bounds and the file name under RegKey, and the next Start restores
        ' them and rereads the file, which enables the button.
        Form.Bounds = New Rectangle(40, 50, 700, 480)
        Form.Close()
        Form.Dispose()
        Start()
        Assert.Equal(New Rectangle(40, 50, 700, 480), Form.Bounds)
        Assert.Equal(Dump, Ctl(Of TextBox)(Form, "txtCSVFileName").Text)
        Assert.True(Ctl(Of Button)(Form, "cmdAlarmed").Enabled)
    End Sub
End Class
