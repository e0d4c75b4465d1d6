Imports System.IO
Imports Xunit

Public Class RPTBlocksTests

    ''' <summary>
    ''' Flattens each list item into its sub-item texts joined by "|", so a row for type RNET with
    ''' counts 2 and 1 reads "RNET|2|1". A row with fewer sub-items gives a shorter string, which
    ''' the re-browse check below relies on.
    ''' </summary>
    Private Shared Function Rows(lvw As ListView) As String()
        Return lvw.Items.Cast(Of ListViewItem)().Select(
            Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub BrowsedReportsGiveACountPerBlockTypeAndFileThatCopiesAndSorts()
        ' The folder name is fixed, and CreateDirectory does nothing if it already exists, so each
        ' run overwrites the same two report files.
        Dim folder = Path.Combine(Path.GetTempPath(), "rptblocks-test")
        Directory.CreateDirectory(folder)
        Dim a = Path.Combine(folder, "TORRIDOR01.rpt"), b = Path.Combine(folder, "TORRIDOR02.rpt")
        ' Traced against the expected counts: blocks X and Y count RNET twice for file 01, so
        ' "TORRIDOR  File 01" with two spaces and "rnet: PUMP2" in lower case still match. Block Z
        ' adds POLL. Block W is left out, because its second line is "Other line", and so SIM
        ' stays at 0 for this file.
        File.WriteAllLines(a, {"Block data for X", "TORRIDOR File 01", "RNET:PUMP1", "Block data for Y", "TORRIDOR  File 01",
                               "rnet: PUMP2", "Block data for Z", "TORRIDOR File 01", "POLL:ABC", "Block data for W", "Other line", "SIM:NOT"})
        ' The tab-led "TORRIDOR File 02" line still counts, giving SIM 1 and RNET 1. The bare
        ' "Block data for" at the end adds nothing.
        File.WriteAllLines(b, {"Block data for X", vbTab & "TORRIDOR File 02", "SIM:AA", "Block data for Y", "TORRIDOR File 02", "RNET:B", "Block data for"})
        Dim w = RPTBlocks.My.MyProject.Forms.frmRPTBlocks
        w.Show()
        Try
            ' Both paths are quoted and separated by a space, so the dialog's file-name box
            ' receives them as one multi-file answer.
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, """" & a & """ """ & b & """"))
            Dim lvw = Member(Of ListView)(w, "lvw")
            Assert.Equal({"Block Type", "TORRIDOR01", "TORRIDOR02"}, lvw.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text).ToArray())
            ' Rows come in descending order of the first file's count (2, 1, 0). The expected
            ' column headers are the file names without ".rpt".
            Assert.Equal({"RNET|2|1", "POLL|1|0", "SIM|0|1"}, Rows(lvw))

            ' The clipboard text has a trailing tab after every cell, including the last, and a
            ' CRLF after every line, header line included.
            Member(Of Button)(w, "cmdCopy").PerformClick()
            Assert.Equal("Block Type" & vbTab & "TORRIDOR01" & vbTab & "TORRIDOR02" & vbTab & vbCrLf &
                         "RNET" & vbTab & "2" & vbTab & "1" & vbTab & vbCrLf &
                         "POLL" & vbTab & "1" & vbTab & "0" & vbTab & vbCrLf &
                         "SIM" & vbTab & "0" & vbTab & "1" & vbTab & vbCrLf, Clipboard.GetText())

            ' The handler is private, so it is looked up by reflection and invoked with the same
            ' arguments a header click would pass.
            Dim columnClick = GetType(RPTBlocks.frmRPTBlocks).GetMethod("lvw_ColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The count columns sort as numbers, first descending, then ascending; the type column as text.
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(1)})
            ' The first click on a count column sorts descending, which leaves the order already
            ' shown (2, 1, 0) unchanged.
            Assert.Equal({"RNET|2|1", "POLL|1|0", "SIM|0|1"}, Rows(lvw))
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(1)})
            ' A second click on the same column reverses the order to ascending: 0, 1, 2.
            Assert.Equal({"SIM|0|1", "POLL|1|0", "RNET|2|1"}, Rows(lvw))
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(0)})
            ' The type column compares text, so the rows go POLL, RNET, SIM.
            Assert.Equal({"POLL|1|0", "RNET|2|1", "SIM|0|1"}, Rows(lvw))

            ' Browsing again while a file column is sorted: each row keeps its own count, and the sort starts anew.
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(2)})
            ' Only file a is chosen, so the list is rebuilt with one count column, while the last
            ' sort was on column 2, which no longer exists.
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, a))
            ' SIM drops out because file a has no counted SIM. The rows return in the default
            ' order RNET 2, POLL 1, not in the order of the earlier sort.
            Assert.Equal({"RNET|2", "POLL|1"}, Rows(lvw))
            columnClick.Invoke(w, {lvw, New ColumnClickEventArgs(0)})
            ' The first click on the type column after the rebuild sorts ascending, as it did at
            ' the start, so no sort direction carried over from before.
            Assert.Equal({"POLL|1", "RNET|2"}, Rows(lvw))
        Finally
            ' Closing in Finally keeps a failed assertion from leaving the form open.
            w.Close()
        End Try
    End Sub
End Class
