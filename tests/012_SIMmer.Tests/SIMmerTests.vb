Imports Microsoft.Win32
Imports SIMmer

''' <summary>
''' The program's main form (its default instance, loaded once), the XIFs beside the program and the
''' registry key the tests point it at.
''' </summary>
Public Class SIMmerFixture
    Implements IDisposable

    ''' <summary>
    ''' Shared by every test in SIMmerTests through the class fixture, so grid rows, XIF choices and
    ''' CheckBox1 carry over between tests. The tests that read the grid open their own RPT first.
    ''' </summary>
    Public ReadOnly Main As FrmMainSIMmer
    Public ReadOnly XifDir As String = Path.Combine(Path.GetDirectoryName(GetType(FrmMainSIMmer).Assembly.Location), "XIFs")
    Public Const Key As String = "Software\SIMmer.Tests"

    ''' <summary>
    ''' The XIFs exist before the form is first touched, and RegistryEntry is set before Show, so
    ''' the form is shown only once it holds the test key.
    ''' </summary>
    Public Sub New()
        ' Entries 0..3 fit the test SIM; "bad" turns point 2 into an input and gives point 3 another SNVT index.
        WriteXif(Path.Combine(XifDir, "good.xif"), {"nviTemp 105", "nviSwitch 95", "nvoTemp 105", "nvoSwitch 95"})
        WriteXif(Path.Combine(XifDir, "bad.xif"), {"nviTemp 105", "nviSwitch 95", "nviTemp2 105", "nvoSwitch 83"})
        ' It has two entries for a four-point SIM, and the tests expect it to be offered only
        ' while CheckBox1 is ticked.
        WriteXif(Path.Combine(XifDir, "short.xif"), {"nviTemp 105", "nviSwitch 95"})
        Main = Global.SIMmer.My.MyProject.Forms.FrmMainSIMmer
        Main.RegistryEntry = Key
        Main.Show()
    End Sub

    ''' <summary>An XIF with one VAR block per "name index" entry, CRLF line ends.</summary>
    Public Shared Sub WriteXif(file As String, vars As String())
        ' Each entry gets a VAR line with its name, a fixed numeric line, a fixed quoted line,
        ' "index * 1" and a blank line. For example, "nviTemp 105" yields "VAR nviTemp 0 0 0 0"
        ' and "105 * 1". An entry without a space makes Split(" "c)(1) throw.
        Dim text As String = "File: " & Path.GetFileName(file) & vbCrLf
        For Each v As String In vars
            text &= "VAR " & v.Split(" "c)(0) & " 0 0 0 0" & vbCrLf & "0 1 63 0 0 0 0 1 0 0 0 0 0 0 0" & vbCrLf &
                    """@0|1" & vbCrLf & v.Split(" "c)(1) & " * 1" & vbCrLf & vbCrLf
        Next
        IO.File.WriteAllText(file, text)
    End Sub

    ''' <summary>
    ''' Runs after the last test of the class. AllDirectories also removes the copies made under
    ''' "user", and the False argument keeps a missing key from throwing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As String In Directory.GetFiles(XifDir, "*.xif", SearchOption.AllDirectories)
            IO.File.Delete(f)
        Next
        Registry.LocalMachine.DeleteSubKeyTree(Key, False)
    End Sub
End Class

Public Class SIMmerTests
    Implements IClassFixture(Of SIMmerFixture)

    Private ReadOnly fx As SIMmerFixture
    Private ReadOnly main As FrmMainSIMmer

    Public Sub New(fixture As SIMmerFixture)
        fx = fixture
        main = fixture.Main
    End Sub

    ''' <summary>A SIM block with two inputs, one analog and one digital output, and a PID block that reads the analog output.</summary>
    Private Shared Function WriteRpt(ParamArray changes As String()) As String
        ' DATA0 and DATA1 give the points as position#index: inputs at 0 and 1, the analog output
        ' at 2 and the digital output at 3, which match the four entries of good.xif. The PID
        ' block's IN1 names SIM:009C:AV1, which is expected to show as "PID05:IN1" on the AV1 row.
        Dim lines As String() = {
            "BLOCK DATA for SIM block", "TORRIDOR File 1", "   SIM:009C block 1 of 1",
            "SIM SIM TYPE 5", "NETAD NETWORK ADDRESS 12", "PARNT PARENT ADDRS 3", "ADDR ADDRS OF UNIT 4",
            "DATA0 BLOCK DATA 0         HEARTBEAT=5,AI=0#105,1#95,", "DATA1 BLOCK DATA 1         AO=2#105,DO=3.1#95", "",
            "AIN01 ANALOG INPUT   ROOM TEMP", "AO01 ANALOG OUTPUT  ", "DO01 DIGITAL OUTPUT  ",
            "BLOCK DATA for PID block", "TORRIDOR File 1", "   PID05 block 1 of 1", "IN1 SIM:009C:AV1", ""}
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".rpt")
        Dim text As String = String.Join(vbCrLf, lines)
        ' Applies (old, new) pairs in order, and each one replaces every occurrence in the text.
        ' The loop stops at Length - 2, so a trailing unpaired entry is skipped, and no arguments
        ' leave the text unchanged.
        For i As Integer = 0 To changes.Length - 2 Step 2
            text = text.Replace(changes(i), changes(i + 1))
        Next
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    Private Sub Open(file As String)
        Answer(Sub() main.OpenToolStripMenuItem.PerformClick(), Sub(d) ChooseFile(d, file))
    End Sub

    Private Function Cells(column As String) As String()
        ' Concatenating with "" turns Nothing into "", so empty cells compare equal to "". Row 0
        ' is the SIM row and the point rows follow it.
        Return Enumerable.Range(0, main.dgv_SIM.Rows.Count).Select(Function(i) CStr("" & main.dgv_SIM.Rows(i).Cells(column).Value)).ToArray()
    End Function

    ''' <summary>Picks an entry in the SIM row's XIF combo and leaves the cell, as a user does.</summary>
    Private Sub ChooseXif(name As String)
        main.dgv_SIM.CurrentCell = main.dgv_SIM.Rows(0).Cells("XIFName")
        main.dgv_SIM.BeginEdit(True)
        CType(main.dgv_SIM.EditingControl, ComboBox).SelectedItem = name
        main.dgv_SIM.EndEdit()
    End Sub

    Private Function XifChoices() As String()
        Return CType(main.dgv_SIM.Rows(0).Cells("XIFName"), DataGridViewComboBoxCell).Items.Cast(Of String).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub OpeningAnRptListsTheSimAndItsPoints()
        Open(WriteRpt())
        Assert.Equal({"SIM:009C", "", "", "", ""}, Cells("SIMName"))
        Assert.Equal({"5", "12", "3", "4"}, {"SIMType", "NetAddr", "Parnt", "Addr"}.Select(Function(c) Cells(c)(0)))
        ' The inputs come first, then the digital output, then the analog one, even though the RPT
        ' declares AO before DO.
        Assert.Equal({"", "AIN1", "AIN2", "DV1", "AV1"}, Cells("PointType"))
        Assert.Equal({"", "ROOM TEMP", "", "", "PID05:IN1"}, Cells("Reference"))
        Assert.Equal({"/bad", "/good", "Add a XIF..."}, XifChoices())
        Assert.True(main.SaveSIMsToolStripMenuItem.Enabled AndAlso main.ExportSNVTsToolStripMenuItem.Enabled)

        ' The heartbeat may stand anywhere in the block data, and an input may follow it with no blank line between.
        Open(WriteRpt("HEARTBEAT=5,AI=0#105,1#95,", "AI=0#105,1#95,HEARTBEAT=5,", "DO=3.1#95" & vbCrLf & vbCrLf, "DO=3.1#95" & vbCrLf))
        ' The second Open again yields exactly five rows, so opening replaces the grid instead of
        ' adding to it.
        Assert.Equal({"", "AIN1", "AIN2", "DV1", "AV1"}, Cells("PointType"))
        Assert.Equal({"", "ROOM TEMP", "", "", "PID05:IN1"}, Cells("Reference"))
    End Sub

    <Fact>
    Public Sub ChosenXifNamesTheSnvtsAndColoursMismatches()
        Open(WriteRpt())
        ChooseXif("/good")
        ' The names follow the XIF entry positions, not the row order: DV1 takes entry 3
        ' (nvoSwitch) and AV1 takes entry 2 (nvoTemp).
        Assert.Equal({"", "nviTemp", "nviSwitch", "nvoSwitch", "nvoTemp"}, Cells("SNVTName"))
        Assert.Equal("value", Cells("SNVTDetail")(3))
        ChooseXif("/bad")
        ' bad.xif gives entry 3 the index 83 against the SIM's 95 and turns entry 2 into an input.
        ' The expected LightBlue marks the index mismatch and Cyan marks the direction mismatch.
        Assert.Equal({Color.LightBlue, Color.Cyan}, {3, 4}.Select(Function(r) main.dgv_SIM.Rows(r).Cells("SNVTName").Style.BackColor))
        Assert.Equal("The XIF lists 83 as the SNVT index, but the SIM specifies 95", main.dgv_SIM.Rows(3).Cells("SNVTName").ToolTipText)
        Assert.Equal(main.dgv_SIM.Rows(1).DefaultCellStyle.BackColor, main.dgv_SIM.Rows(1).Cells("SNVTName").Style.BackColor)

        main.CheckBox1.Checked = True
        Assert.Equal({"/bad", "/good", "/short", "Add a XIF..."}, XifChoices())
        main.CheckBox1.Checked = False
        Assert.Equal({"/bad", "/good", "Add a XIF..."}, XifChoices())
    End Sub

    <Fact>
    Public Sub AddedXifIsCopiedBesideTheProgramAndOffered()
        Open(WriteRpt())
        Dim extra As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xif")
        SIMmerFixture.WriteXif(extra, {"nviA 105", "nviB 95", "nvoC 105", "nvoD 95"})
        Answer(Sub() ChooseXif("Add a XIF..."), Sub(d) ChooseFile(d, extra))
        Assert.True(IO.File.Exists(Path.Combine(fx.XifDir, "user", Path.GetFileName(extra))))
        Assert.Contains("/user/" & Path.GetFileNameWithoutExtension(extra), XifChoices())
    End Sub

    <Fact>
    Public Sub SavedSimsOpenAgainWithTheirXif()
        Open(WriteRpt())
        ChooseXif("/good")
        Dim saved As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".SIMmer")
        Answer(Sub() main.SaveSIMsToolStripMenuItem.PerformClick(), Sub(d) ChooseFile(d, saved))
        ' With the grid cleared, the rows after reopening can only come from the saved file.
        main.dgv_SIM.Rows.Clear()
        Open(saved)
        Assert.Equal({"SIM:009C", "", "", "", ""}, Cells("SIMName"))
        Assert.Equal("/good", Cells("XIFName")(0))
        Assert.Equal({"", "AIN1", "AIN2", "DV1", "AV1"}, Cells("PointType"))
        Assert.Equal({"", "ROOM TEMP", "", "", "PID05:IN1"}, Cells("Reference"))
    End Sub

    <Fact>
    Public Sub ExportWritesOneFolderPerSimWithItsOutputs()
        Open(WriteRpt())
        Dim xml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Answer(Sub() main.ExportSNVTsToolStripMenuItem.PerformClick(), Sub(d) ChooseFile(d, xml))
        Dim doc = XDocument.Load(xml)
        Assert.Equal("Special", doc.Root.Attribute("ExportMode").Value)
        Dim sim = doc.Descendants("OI").Single(Function(e) CStr(e.Attribute("NAME")) = "SIM:009C")
        ' Each child becomes NAME|TYPE, plus |DESCR= when present, and then "||" is collapsed. For
        ' example, the first input has no NAME or TYPE, so it gives "||DESCR=ROOM TEMP", which
        ' becomes "|DESCR=ROOM TEMP".
        Assert.Equal({"|DESCR=ROOM TEMP", "|", "Dpt:DV1|nw8000.Dpt", "Apt:AV1|nw8000.Apt|DESCR=PID05:IN1"},
                     sim.Elements("OI").Select(Function(e) CStr(e.Attribute("NAME")) & "|" & CStr(e.Attribute("TYPE")) &
                                                          If(e.Attribute("DESCR") Is Nothing, "", "|DESCR=" & e.Attribute("DESCR").Value)).
                                        Select(Function(s) s.Replace("||", "|")))
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgram()
        Dim about = Member(Of ToolStripMenuItem)(main, "mnuHelpAbout")
        Assert.Equal("About SIMmer", Answer(Sub() about.PerformClick()).Single().Text)
    End Sub

End Class
