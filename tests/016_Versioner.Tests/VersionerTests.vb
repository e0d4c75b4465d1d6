Imports System.IO
Imports Microsoft.Win32
Imports Xunit

Public Class VersionerTests
    ''' <summary>
    ''' The form remembers the chosen file under this current-user key; each test removes the value
    ''' afterwards.
    ''' </summary>
    Const Key = "Software\ExampleCo\Control Suite\Versioner"

    ''' <summary>
    ''' Flattens each list item to its sub-item texts joined with "|", so whole rows can be compared
    ''' as strings.
    ''' </summary>
    Private Shared Function Rows(lvw As ListView) As String()
        Return lvw.Items.Cast(Of ListViewItem)().Select(
            Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub BrowsedTgmlListsComponentsWithCountNameAndVersionAndIsRemembered()
        Dim tgml = Path.Combine(Path.GetTempPath(), "versioner-test.tgml")
        ' Three components, two of which share the ComponentName "Pump", to check grouping and
        ' counting.
        File.WriteAllText(tgml,
            "<Tgml>" &
            "<Component Name=""Pump 1""><Metadata Name=""ComponentName"" Value=""Pump""/><Metadata Name=""Version"" Value=""1.2""/></Component>" &
            "<Component Name=""Fan 1""><Metadata Name=""ComponentName"" Value=""Fan""/><Metadata Name=""Version"" Value=""3.0""/></Component>" &
            "<Component Name=""Pump 2""><Metadata Name=""ComponentName"" Value=""Pump""/><Metadata Name=""Version"" Value=""1.3""/></Component>" &
            "</Tgml>")
        Dim w = Versioner.My.MyProject.Forms.frmVersioner
        w.Show()
        Try
            ' Clicks Browse and answers the open-file dialog with the test file.
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, tgml))
            ' Rows are grouped by component name in order of first appearance. Only the first row
            ' of a group shows the name and count, here "Pump|2"; the next row leaves both empty.
            Assert.Equal({"Pump|2|Pump 1|1.2", "||Pump 2|1.3", "Fan|1|Fan 1|3.0"},
                         Rows(Member(Of ListView)(w, "lvw")))
            Assert.Equal(tgml, Registry.CurrentUser.OpenSubKey(Key).GetValue("TGMLFileName"))

            ' Cancel, then No: the list stays as it is.
            Dim question As String = Nothing
            ' The file dialog is cancelled, then the "giving up?" question is answered No, so the
            ' list must stay unchanged.
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(),
                   Sub(d) Click(d, "Cancel"),
                   Sub(box)
                       question = MessageText(box)
                       Click(box, "No")
                   End Sub)
            Assert.Equal("No file was selected.  Are you giving up?", question)
            Assert.Equal(3, Member(Of ListView)(w, "lvw").Items.Count)
        Finally
            w.Close()
            ' DeleteValue with False does not throw when the value is absent.
            Registry.CurrentUser.OpenSubKey(Key, True).DeleteValue("TGMLFileName", False)
        End Try
    End Sub

    <Fact>
    Public Sub ReadErrorIsReported()
        Dim bad = Path.Combine(Path.GetTempPath(), "versioner-bad.tgml")
        ' Unterminated XML makes the read fail and report an error box.
        File.WriteAllText(bad, "<Tgml><Component>")
        Dim w = Versioner.My.MyProject.Forms.frmVersioner
        w.Show()
        Try
            Dim message As String = Nothing
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(),
                   Sub(d) ChooseFile(d, bad),
                   Sub(box)
                       message = MessageText(box)
                       Click(box, "OK")
                   End Sub)
            Assert.StartsWith("Error in TGMLRead", message)
        Finally
            w.Close()
            Registry.CurrentUser.OpenSubKey(Key, True).DeleteValue("TGMLFileName", False)
        End Try
    End Sub
End Class
