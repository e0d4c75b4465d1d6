Imports System.IO
Imports Xunit
Imports RPTExtractor

''' <summary>
''' Each test builds report files in its own temporary folder and drives the extractor form's
''' private members through the Ui helpers.
''' </summary>
Public Class RNETExtractorTests
    ''' <summary>
    ''' Full hive path form, as Registry.GetValue and SetValue take it.
    ''' </summary>
    Private Const RegKey As String = "HKEY_LOCAL_MACHINE\Software\ExampleVendor\Control Suite\RPTReport"

    ' A folder holding the report and its TORRIDOR01.rpt companion.
    Private Shared Function Folder(report As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "rpt004_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "TORRIDOR01.rpt"), String.Join(vbCrLf,
            "Block data for SNET", "TORRIDOR File 01", "SNET:S1 panel",
            "AIN12 ROOM TEMP   ZONE_TEMP", "DIN5 PUMP STATUS   PUMP_RUN", "AIN3 SPARE   NOT ACTIVE",
            "DIN6 FIXED   ON", "AIN4 FIXED   0.0",
            "Block data for other", "TORRIDOR File 01", "ANET:A1 x", "AIN99 SKIPPED   NOPE"))
        ' The report is always main.rpt, so the form title and first column header read "main".
        Dim rpt As String = Path.Combine(dir, "main.rpt")
        File.WriteAllText(rpt, report)
        Return rpt
    End Function

    Private Shared Function Block(name As String, ParamArray lines As String()) As String
        ' Each block is a "Block data for" line, the file marker line, "<name> text", then its
        ' property lines, all CRLF-separated.
        Return "Block data for " & name & vbCrLf & "TORRIDOR File 01" & vbCrLf & name & " text" & vbCrLf & String.Join(vbCrLf, lines) & vbCrLf
    End Function

    ''' <summary>
    ''' A digital RNET block on host 1 with slot 5, LCM 2, node 3 and output FAN1. It is listed as
    ''' RnetDv:PUMP1, and DIN5 in the companion names its point PUMP_RUN.
    ''' </summary>
    Private Shared ReadOnly Pump As String = Block("RNET:PUMP1", "DATYP DATA TYPE DIGITAL VALUE", "GCNUM TORRIDOR/HOST ADDRESS 1",
                                                   "DVNUM DIGITAL SLOT NUMBER 5", "LCMNUM LCM NUMBER 2", "NOADD NODE ADDRESS 3", "NAME OUTPUT NAME FAN1")

    Private Shared Function Cells(lvw As ListView, row As Integer) As String()
        ' Returns every column's text, including column 0, which the tests expect to be a single
        ' space.
        Return lvw.Items(row).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    Private Shared Function Read(rpt As String) As frmRNETExtractor
        Dim f As New frmRNETExtractor
        Dim h As IntPtr = Member(Of ListView)(f, "lvw").Handle    ' the ListView sorts only once its window exists
        ' Sets the report path directly and calls the reader, skipping the file dialog that
        ' showing the form would open.
        SetField(f, "m_RPTFileName", rpt)
        Invoke(f, "ReadRPTFile")
        Return f
    End Function

    <Fact>
    Public Sub StartWithoutUsableFileBrowsesAndListsTheBlocks()
        Dim rpt As String = Folder(Pump & Block("RLCM:VALVE2", "DATYP DATA TYPE ANALOG VALUE", "GCNUM TORRIDOR/HOST ADDRESS 1",
                                                "AVNUM ANALOG SLOT NUMBER 12", "LCMNUM LCM NUMBER 3"))
        ' Records whether the key existed and what value it held, so the Finally can put the
        ' registry back as it was.
        Dim fresh As Boolean = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ExampleVendor\Control Suite\RPTReport") Is Nothing
        Dim saved As Object = Microsoft.Win32.Registry.GetValue(RegKey, "RPTFileName", Nothing)
        Dim f As New frmRNETExtractor
        Try
            ' Showing the form without a usable saved file opens a file dialog, which is answered
            ' with the test report.
            Answer(Sub() f.Show(), Sub(d) ChooseFile(d, rpt))
            Dim lvw = Member(Of ListView)(f, "lvw")
            Assert.Equal("main", f.Text)
            Assert.Equal("main", lvw.Columns(0).Text)
            ' The chosen report path is saved to the registry.
            Assert.Equal(rpt, Microsoft.Win32.Registry.GetValue(RegKey, "RPTFileName", ""))
            Assert.Equal(2, lvw.Items.Count)
            ' sorted by block name: RLCM before RnetDv
            Assert.Equal({" ", "RLCM:VALVE2" & Space(9), "1", "3", "AV", "12", "", "", "", "AV12:ZONE_TEMP"}, Cells(lvw, 0))
            ' Slot 5 of a digital block fills the DV column and leaves AV empty. The point name is
            ' "DV" + slot + ":" + the companion name.
            Assert.Equal({" ", "RnetDv:PUMP1" & Space(10), "1", "2", "DV", "", "5", "3", "FAN1", "DV5:PUMP_RUN"}, Cells(lvw, 1))
            ' Every column is visible because some block has a value in each.
            Assert.True(lvw.Columns.Cast(Of ColumnHeader).All(Function(c) c.Width > 0))
        Finally
            f.Close()
            If fresh Then
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\ExampleVendor\Control Suite\RPTReport", False)
            ElseIf saved Is Nothing Then
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ExampleVendor\Control Suite\RPTReport", True).DeleteValue("RPTFileName", False)
            Else
                Microsoft.Win32.Registry.SetValue(RegKey, "RPTFileName", saved)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub PointNamesSpecialValuesAndErrors()
        ' One block per case. NOFILE uses host address 2, whose companion file is absent. NOSLOT
        ' has no slot line. BADGC has an unknown label on its GCNUM and NOADD lines. The SNET
        ' block must not be listed.
        Dim rpt As String = Folder(
            Block("RNET:SPARE", "AVNUM ANALOG SLOT NUMBER 3", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("RNET:FIXED", "DVNUM DIGITAL SLOT NUMBER 6", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("RNET:ZERO", "AVNUM ANALOG SLOT NUMBER 4", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("RNET:NOPT", "AVNUM ANALOG SLOT NUMBER 99", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("RNET:NOFILE", "AVNUM ANALOG SLOT NUMBER 1", "GCNUM TORRIDOR/HOST ADDRESS 2") &
            Block("POLL:NOSLOT", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("POLL:BADGC", "AVNUM ANALOG SLOT NUMBER 1", "GCNUM OTHER LABEL 1", "NOADD ODD 4") &
            Block("SNET:IGNORED", "AVNUM ANALOG SLOT NUMBER 1"))
        Dim lvw = Member(Of ListView)(Read(rpt), "lvw")
        ' Keyed by trimmed block name; the value is the point-name column.
        Dim byName = lvw.Items.Cast(Of ListViewItem).ToDictionary(Function(i) Trim(i.SubItems(1).Text), Function(i) i.SubItems(9).Text)
        ' Seven of the eight blocks, because the SNET block is skipped.
        Assert.Equal(7, byName.Count)
        Assert.Equal("AV3:APT:NULL:AV", byName("RnetAv:SPARE"))
        Assert.Equal("DV6:FIXEDVALUE (on)", byName("RnetDv:FIXED"))
        Assert.Equal("AV4:FIXEDVALUE (0.0)", byName("RnetAv:ZERO"))
        Assert.Equal("ERROR: No AV99 in TORRIDOR01", byName("RnetAv:NOPT"))
        Assert.Equal("ERROR: TORRIDOR02.rpt file does not exist", byName("RnetAv:NOFILE"))
        Assert.Equal("NO AV or DV # ", byName("POLL:NOSLOT"))
        Assert.Equal("Invalid TORRIDOR #", byName("POLL:BADGC"))
        Dim bad = lvw.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text.StartsWith("POLL:BADGC"))
        ' An unrecognised line is shown as "??? " followed by its text after the keyword.
        Assert.Equal("??? OTHER LABEL 1", bad.SubItems(2).Text)
        Assert.Equal("??? ODD 4", bad.SubItems(7).Text)
        ' no block has a type, an LCM or an output name: those columns are hidden
        Assert.Equal({3, 4, 8}, Enumerable.Range(1, 9).Where(Function(c) lvw.Columns(c).Width = 0).ToArray())
    End Sub

    <Fact>
    Public Sub ColumnClickSortsNumbersAsNumbersAndTogglesTheOrder()
        ' Slots 12, 3 and 4 under names B, A and C, so name order and numeric order differ.
        Dim rpt As String = Folder(
            Block("RNET:B", "AVNUM ANALOG SLOT NUMBER 12", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("RNET:A", "AVNUM ANALOG SLOT NUMBER 3", "GCNUM TORRIDOR/HOST ADDRESS 1") &
            Block("RNET:C", "AVNUM ANALOG SLOT NUMBER 4", "GCNUM TORRIDOR/HOST ADDRESS 1"))
        Dim f = Read(rpt)
        Dim lvw = Member(Of ListView)(f, "lvw")
        Dim column = Function() lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(5).Text).ToArray()
        Assert.Equal({"3", "12", "4"}, column())                   ' by block name
        ' no order chosen yet: the first click on a new column sorts descending
        Invoke(f, "lvw_ColumnClick", lvw, New ColumnClickEventArgs(5))
        ' Numeric descending order gives 12, 4, 3. A text sort would have given 4, 3, 12.
        Assert.Equal({"12", "4", "3"}, column())
        Assert.Equal("DownArrow", lvw.Columns(5).ImageKey)
        ' A second click on the same column reverses the order and switches the arrow image.
        Invoke(f, "lvw_ColumnClick", lvw, New ColumnClickEventArgs(5))
        Assert.Equal({"3", "4", "12"}, column())
        Assert.Equal("UpArrow", lvw.Columns(5).ImageKey)
    End Sub

    <Fact>
    Public Sub CopyPutsTheVisibleColumnsOnTheClipboard()
        Dim f = Read(Folder(Pump))
        Dim lvw = Member(Of ListView)(f, "lvw")
        ' Character 3 is the one Ctrl+C produces in a key press.
        Dim e As New KeyPressEventArgs(ChrW(3))
        Invoke(f, "lvw_KeyPress", lvw, e)
        Assert.True(e.Handled)
        ' The title line comes first, then the headers, then the rows. Only visible columns are
        ' copied, so column 0 and the empty AV # column are left out. Every cell, the last one
        ' included, is followed by a tab.
        Dim expected As String = "main" & vbCrLf &
            "Block Name" & vbTab & "TORRIDOR #" & vbTab & "LCM #" & vbTab & "Type" & vbTab & "DV #" & vbTab & "Node Address" & vbTab & "OutputName" & vbTab & "PointName" & vbTab & vbCrLf &
            "RnetDv:PUMP1" & Space(10) & vbTab & "1" & vbTab & "2" & vbTab & "DV" & vbTab & "5" & vbTab & "3" & vbTab & "FAN1" & vbTab & "DV5:PUMP_RUN" & vbTab & vbCrLf
        Assert.Equal(expected, Clipboard.GetText())
        ' the right-click menu copies the same way
        Clipboard.SetText("x")
        ' A right mouse-down on the list must leave a context menu whose first item copies.
        Invoke(f, "lvw_MouseDown", lvw, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        lvw.ContextMenu.MenuItems(0).PerformClick()
        Assert.Equal(expected, Clipboard.GetText())
    End Sub
End Class
