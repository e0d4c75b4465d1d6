''' <summary>
''' Drives the main form on a DBDump and an InTouch print output written by each test.
''' </summary>
Public Class PelmeDorTests
    Implements IDisposable

    ''' <summary>
    ''' HKCU key where the form remembers DBDumpName. Dispose removes it and any parent keys left
    ''' empty.
    ''' </summary>
    Private Const RegKey As String = "Software\ExampleVendor\Control Suite\PelmeDor"
    Private ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "pelmedor-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Dump As String = Path.Combine(Scratch, "dump.csv")
    Private ReadOnly Print As String = Path.Combine(Scratch, "print.txt")
    Private ReadOnly Form As PelmeDor.frmMainPelmeDor

    Public Sub New()
        Directory.CreateDirectory(Scratch)
        ' Lines starting with ":" open a section, giving the tag type and the column names. The
        ' file is joined with bare CR characters.
        Dim rows As New List(Of String) From {":mode=ask", ":IODisc,Group,ItemName,Comment"}
        For i = 1 To 10
            rows.Add("Big" & i & ",$System,E:012.TORRIDOR_03.LCM_04.Point" & i & ",x")
        Next
        ' The ten Big rows share one item prefix and form the controller with 10 tags. The
        ' lower-case fan row and the IOReal Temp row share another prefix, giving 2. The Q: row
        ' joins no controller.
        rows.AddRange({"Fan,$System,e:001.torridor_11.lcm_02.fan1,x", "Local,$System,Q:001.OTHER_11.x,x",
                       ":IOReal,Group,ItemName", "Temp,$System,E:001.TORRIDOR_11.LCM_02.AI5"})
        File.WriteAllText(Dump, String.Join(vbCr, rows) & vbCr)
        ' Each "Database entries used in" line starts a window. Only names found in the dump count
        ' toward a window, so Main gets Fan, Temp and Big3 (3), Local is ignored, and Empty is
        ' left out.
        File.WriteAllLines(Print, {"Print of application", "", "Database entries used in ""Main""",
            "Fan   Temp", "Local", "Big3 R", "", "Database entries used in ""Empty""", "Local", "", "Database entries used in ""Last""", "Big1"})
        Form = PelmeDor.My.MyProject.Forms.frmMainPelmeDor
        Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Form.Dispose()
        DeleteKey(Microsoft.Win32.Registry.CurrentUser, RegKey)
        Directory.Delete(Scratch, True)
    End Sub

    Private Function Rows(name As String) As String()
        ' Each row becomes its subitem texts joined with "|", giving a single string per row to
        ' compare.
        Return Ctl(Of ListView)(Form, name).Items.Cast(Of ListViewItem)().
            Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    Private Sub ClickRow(list As String, row As Integer)
        Dim lvw = Ctl(Of ListView)(Form, list)
        ' The row is selected first and mouse-up is raised afterwards, as a click produces them.
        lvw.Items(row).Selected = True
        Raise(lvw, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    <Fact>
    Public Sub DBDumpGivesControllersWithTagCountsAndTheirTags()
        Answer(Sub() Ctl(Of Button)(Form, "cmdBrowseForDBDump").PerformClick(), Sub(d) ChooseFile(d, Dump))
        ' 10 + 2 gives the 12 tags. Item names come back upper-cased, so fan1 is shown as FAN1.
        Assert.Equal({"N012G03|10", "N001G11|2"}, Rows("lvwGCMs"))
        Assert.Equal("2 GCMs, 12 Tags", Ctl(Of Label)(Form, "lblGCMs").Text)
        ClickRow("lvwGCMs", 1)
        Assert.Equal({"Fan|IODisc|FAN1", "Temp|IOReal|AI5"}, Rows("lvwTagsByController"))
        Assert.Equal("N001G11", Ctl(Of TabControl)(Form, "tabGCMS").SelectedTab.Text)
        Assert.Equal(Dump, Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & RegKey, "DBDumpName", ""))
    End Sub

    <Fact>
    Public Sub PrintOutputGivesWindowsWithTheirKnownTags()
        Answer(Sub() Ctl(Of Button)(Form, "cmdBrowseForDBDump").PerformClick(), Sub(d) ChooseFile(d, Dump))
        Answer(Sub() Ctl(Of Button)(Form, "cmdBrowseForApplicationPrintFile").PerformClick(), Sub(d) ChooseFile(d, Print))
        ' The last window runs to the end of the file.
        Assert.Equal({"Main|3", "Last|1"}, Rows("lvwWindows"))
        Assert.Equal("2 Windows, 4 Tags", Ctl(Of Label)(Form, "lblWindows").Text)
        ClickRow("lvwWindows", 0)
        Assert.Equal({"Fan|IODisc|FAN1", "Temp|IOReal|AI5", "Big3|IODisc|POINT3"}, Rows("lvwTagsByWindow"))
    End Sub

    <Fact>
    Public Sub CountColumnSortsAsNumbersAndNamesAsText()
        Answer(Sub() Ctl(Of Button)(Form, "cmdBrowseForDBDump").PerformClick(), Sub(d) ChooseFile(d, Dump))
        Dim gcms = Ctl(Of ListView)(Form, "lvwGCMs")
        ' The counts are already in descending order, so the first click leaves them unchanged and
        ' the second reverses them. The counts compare as numbers, putting 2 before 10 ascending,
        ' where text comparison would give the opposite.
        Raise(gcms, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"N012G03|10", "N001G11|2"}, Rows("lvwGCMs"))
        Raise(gcms, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"N001G11|2", "N012G03|10"}, Rows("lvwGCMs"))
        Raise(gcms, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"N001G11|2", "N012G03|10"}, Rows("lvwGCMs"))
        ' After a click on the name column, the count column's header arrow is reset.
        Assert.Equal("NoArrow", gcms.Columns(1).ImageKey)
    End Sub
End Class
