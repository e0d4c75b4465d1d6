' Checks how the main form reads a CSV object report. The report is picked by clicking Browse and
' answering the file dialog. It fills a list with one row per channel and a Total row, copies the
' list as tab-separated text, sorts it by clicking a column, and replaces its rows when a second
' report is read.
Imports System.IO
Imports Xunit

Public Class GaldaBexTests

    ''' <summary>
    ''' Joins each item's subitem texts with "|", so the Total row, which has no path, reads
    ''' "Total|3".
    ''' </summary>
    Private Shared Function Rows(lvw As ListView) As String()
        Return lvw.Items.Cast(Of ListViewItem)().Select(
            Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub ReportGivesDevicesPerChannelWithTotalThatCopiesAndSorts()
        Dim report = Path.Combine(Path.GetTempPath(), "galdabex-report.csv")
        ' Ch1 counts only Dev1: the router is not a device, and Dev4 comes after the "E" line.
        ' Ch10 counts Dev2 and Dev3, so the Total is 1 + 2 = 3.
        File.WriteAllLines(report, {
            "Header line", "H,Name,(ObjectType),(ObjectPath)",
            "O,Ch1,Channel,Net.Ch1", "O,Ch10,Channel,Net.Ch10",
            "O,Dev1,AppDevice,Net.Ch1.AppDevice-1", "O,Dev2,AppDevice,Net.Ch10.AppDevice-3",
            "O,Dev3,AppDevice,Net.Ch10.AppDevice-4", "O,R1,Router,Net.Ch1.Router-1",
            "E,end", "O,Dev4,AppDevice,Net.Ch1.AppDevice-9"})
        Dim w = GaldaBex.My.MyProject.Forms.frmMainMelnoNo
        w.Show()
        Try
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, report))
            Dim lvw = Member(Of ListView)(w, "lvw")
            Assert.Equal({"Ch1|1|Net.Ch1", "Ch10|2|Net.Ch10", "Total|3"}, Rows(lvw))

            ' A right button press at (5, 5) is passed straight to the handler; item 0 of the menu
            ' it sets up copies the list.
            GetType(GaldaBex.frmMainMelnoNo).GetMethod("lvw_MouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(w, {lvw, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
            lvw.ContextMenu.MenuItems(0).PerformClick()
            ' Swapping in fixed names for the header texts keeps the check independent of their
            ' wording.
            Assert.Equal("Channel" & vbTab & "Devices" & vbTab & vbCrLf & "Ch1" & vbTab & "1" & vbTab & vbCrLf &
                         "Ch10" & vbTab & "2" & vbTab & vbCrLf & "Total" & vbTab & "3" & vbTab & vbCrLf,
                         Clipboard.GetText().Replace(lvw.Columns(0).Text, "Channel").Replace(lvw.Columns(1).Text, "Devices"))

            ' Devices sort as numbers, descending first.
            Dim columnClick = GetType(GaldaBex.frmMainMelnoNo).GetMethod("lvw_ColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(1)})
            Assert.Equal({"Total|3", "Ch10|2|Net.Ch10", "Ch1|1|Net.Ch1"}, Rows(lvw))
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(1)})
            Assert.Equal({"Ch1|1|Net.Ch1", "Ch10|2|Net.Ch10", "Total|3"}, Rows(lvw))

            ' A second report replaces the list; a header right after a block starts a block of its own.
            File.WriteAllLines(report, {"H,Name,(ObjectType),(ObjectPath)", "O,Ch1,Channel,Net.Ch1",
                                        "H,Name,(ObjectType),(ObjectPath)", "O,Dev1,AppDevice,Net.Ch1.AppDevice-1"})
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, report))
            Assert.Equal({"Ch1|1|Net.Ch1", "Total|1"}, Rows(lvw))
        Finally
            ' In Finally, so a failed assertion doesn't leave the form open for later tests.
            w.Close()
        End Try
    End Sub
End Class
