Imports System.IO
Imports System.Xml.Linq
Imports Xunit
Imports RNETExtractor

Public Class RNETExtractorTests
    ''' <summary>
    ''' Holds the settings RPTFileName lives in. WithRegistry snapshots that value before each test
    ''' and restores it afterwards.
    ''' </summary>
    Private Const RegKey As String = "HKEY_LOCAL_MACHINE\Software\ExampleVendor\Control Suite\RNETExtract"

    ''' <summary>
    ''' Builds one report block, with every line ending in CRLF: a "Block data for" header, a
    ''' file-05 line, a name line, then the given field lines. For example, Block("POLL:P9", a, b)
    ''' gives five lines.
    ''' </summary>
    Private Shared Function Block(name As String, ParamArray lines As String()) As String
        Return "Block data for " & name & vbCrLf & "TORRIDOR File 05" & vbCrLf & name & " text" & vbCrLf & String.Join(vbCrLf, lines) & vbCrLf
    End Function

    ' TORRIDOR05.rpt and west.rpt read their points from TORRIDOR07.rpt beside them.
    Private Shared Function Folder() As String
        ' Each call makes a new folder, named by a 32-digit GUID, so no test reads another test's
        ' reports.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "rpt028_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "TORRIDOR07.rpt"), String.Join(vbCrLf,
            "Block data for SNET", "TORRIDOR File 07", "SNET:S1 panel", "AIN12 ROOM TEMP   ZONE_TEMP", "DIN5 PUMP   OFF"))
        ' Holds two blocks. The first is an analog point on address 7, slot 12, LCM 2. The second
        ' is a digital point on address 10, which has no report in the folder.
        File.WriteAllText(Path.Combine(dir, "TORRIDOR05.rpt"),
            Block("RNET:TEMP", "DATYP DATA TYPE ANALOG VALUE", "GCNUM TORRIDOR/HOST ADDRESS 7", "AVNUM ANALOG SLOT NUMBER 12", "LCMNUM LCM NUMBER 2") &
            Block("POLL:P9", "GCNUM TORRIDOR/HOST ADDRESS 10", "DVNUM DIGITAL SLOT NUMBER 1"))
        File.WriteAllText(Path.Combine(dir, "west.rpt"),
            Block("RLCM:PUMP", "GCNUM TORRIDOR/HOST ADDRESS 7", "DVNUM DIGITAL SLOT NUMBER 5", "LCMNUM LCM NUMBER 4"))
        Return dir
    End Function

    ''' <summary>
    ''' Flattens each list row into its cell texts joined by "|". Trailing spaces are trimmed
    ''' because the cells come padded; the copy test shows eleven spaces after RnetAv:TEMP.
    ''' </summary>
    Private Shared Function Rows(lvw As ListView) As String()
        Return lvw.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text.TrimEnd()))).ToArray()
    End Function

    ' The form as the start shows it, with both reports chosen through File > Browse.
    Private Shared Function Browsed(dir As String) As frmRNETExtractor
        Dim f As New frmRNETExtractor
        f.Show()
        ' Passes both reports to the open dialog as one string of quoted names separated by a
        ' space, which is the multi-select form.
        Answer(Sub() Member(Of ToolStripMenuItem)(f, "BrowseToolStripMenuItem").PerformClick(),
               Sub(d) ChooseFile(d, """" & Path.Combine(dir, "TORRIDOR05.rpt") & """ """ & Path.Combine(dir, "west.rpt") & """"))
        Return f
    End Function

    Private Shared Sub WithRegistry(body As Action)
        ' True when the key is absent before the test, so the cleanup can remove everything the
        ' program created under it.
        Dim fresh As Boolean = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ExampleVendor\Control Suite\RNETExtract") Is Nothing
        ' Registry.GetValue gives Nothing when the value is absent. That is how the second cleanup
        ' case is told apart from the third.
        Dim saved As Object = Microsoft.Win32.Registry.GetValue(RegKey, "RPTFileName", Nothing)
        Try
            body()
        Finally
            ' There are three restore cases: delete the key the test created, delete only the
            ' value added to a key that already existed, or write the old value back.
            If fresh Then
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\ExampleVendor\Control Suite\RNETExtract", False)
            ElseIf saved Is Nothing Then
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ExampleVendor\Control Suite\RNETExtract", True).DeleteValue("RPTFileName", False)
            Else
                Microsoft.Win32.Registry.SetValue(RegKey, "RPTFileName", saved)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub BrowseListsTheBlocksOfEveryChosenFile()
        WithRegistry(
            Sub()
                Dim dir As String = Folder()
                Dim f = Browsed(dir)
                ' Address 7, analog slot 12, resolves to ZONE_TEMP from the AIN12 line of
                ' TORRIDOR07.rpt. Digital slot 5 resolves to the DIN5 line, which reads OFF, and
                ' shows as a fixed value. Address 10 reports its missing file instead.
                Dim lvw = Member(Of ListView)(f, "lvw")
                ' sorted by From TORRIDOR # as numbers: 7, 7, 10
                Assert.Equal({"05|RnetAv:TEMP|7|2|AV12|AV12:ZONE_TEMP",
                              "west|RLCM:PUMP|7|4|DV5|DV5:FIXEDVALUE (off)",
                              "05|POLL:P9|10||DV1|ERROR: TORRIDOR10.rpt file does not exist"}, Rows(lvw))
                ' Only the first chosen report's path is stored, even though two were read.
                Assert.Equal(Path.Combine(dir, "TORRIDOR05.rpt"), Microsoft.Win32.Registry.GetValue(RegKey, "RPTFileName", ""))
                Assert.True(Member(Of ToolStripMenuItem)(f, "mnuExport").Enabled)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub CopyExportAndColumnSort()
        WithRegistry(
            Sub()
                Dim dir As String = Folder()
                Dim f = Browsed(dir)
                Dim lvw = Member(Of ListView)(f, "lvw")

                Member(Of ToolStripMenuItem)(f, "mnuFileCopy").PerformClick()
                ' In the copied text, the first column's header sits on a line of its own. Data
                ' lines start at Block Name, and every cell is followed by a tab.
                Dim copied As String() = Split(Clipboard.GetText(), vbCrLf)
                Assert.Equal("To TORRIDOR #", copied(0))
                Assert.Equal("Block Name" & vbTab & "From TORRIDOR #" & vbTab & "LCM #" & vbTab & "Type" & vbTab & "PointName" & vbTab, copied(1))
                Assert.Equal("RnetAv:TEMP" & Space(11) & vbTab & "7" & vbTab & "2" & vbTab & "AV12" & vbTab & "AV12:ZONE_TEMP" & vbTab, copied(2))
                Assert.Equal(6, copied.Length)

                ' the export goes beside the last report read
                Member(Of ToolStripMenuItem)(f, "mnuExport").PerformClick()
                ' The export holds one row element per list row, in list order, and each cell is
                ' labelled by its column header.
                Dim rows = XDocument.Load(Path.Combine(dir, "west.rpt.xml")).Root.Elements("row").ToArray()
                Assert.Equal(3, rows.Length)
                ' Maps each cell's column attribute to its trimmed text, so values can be checked
                ' by header name.
                Dim first = rows(0).Elements("cell").ToDictionary(Function(c) c.Attribute("column").Value, Function(c) c.Value.TrimEnd())
                Assert.Equal("05", first("To TORRIDOR #"))
                Assert.Equal("RnetAv:TEMP", first("Block Name"))
                Assert.Equal("AV12:ZONE_TEMP", first("PointName"))

                ' Block Name sorts as text; no order chosen yet, so the first click is descending
                Invoke(f, "lvw_ColumnClick", lvw, New ColumnClickEventArgs(1))
                Assert.Equal({"RnetAv:TEMP", "RLCM:PUMP", "POLL:P9"}, lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text.TrimEnd()).ToArray())
                ' A second click on the same column reverses the order to ascending and marks the
                ' header with the up arrow.
                Invoke(f, "lvw_ColumnClick", lvw, New ColumnClickEventArgs(1))
                Assert.Equal("POLL:P9", lvw.Items(0).SubItems(1).Text.TrimEnd())
                Assert.Equal("UpArrow", lvw.Columns(1).ImageKey)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndExitCloses()
        WithRegistry(
            Sub()
                Dim f As New frmRNETExtractor
                f.Show()
                Dim title As String = Nothing
                Answer(Sub() Member(Of ToolStripMenuItem)(f, "mnuHelpAbout").PerformClick(),
                       Sub(a)
                           ' The title is read before the dialog closes, so the modal call can
                           ' return.
                           title = a.Text
                           a.Close()
                       End Sub)
                Assert.Equal("About RNETExtractor", title)
                Member(Of ToolStripMenuItem)(f, "mnuFileExit").PerformClick()
                ' Exit closes the form, and closing a modeless form that has been shown disposes
                ' it.
                Assert.True(f.IsDisposed)
            End Sub)
    End Sub
End Class
