Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports Xunit

Public Class LanleRenTests
    Implements IDisposable

    ''' <summary>
    ''' Panel names as they appear after "E:" in the tag item strings.
    ''' </summary>
    Private Const Panel3 As String = "012.TORRIDOR_03.LCM_04"
    Private Const Panel5 As String = "012.TORRIDOR_05.LCM_01"
    Private Const KeyPath As String = "Software\Examplesoft\Control Suite\LanleRen"
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "lanleren-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Holds the settings key's values from before the test; Dispose writes them back.
    ''' </summary>
    Private ReadOnly savedValues As New Dictionary(Of String, Object)

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' Mono's file dialog opens in its last folder, else on the desktop, and says so in a message box when that is missing.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        ' Snapshots the key and then deletes it, so each test starts with no stored folder, panel
        ' or file names.
        Using key = Registry.CurrentUser.OpenSubKey(KeyPath)
            If key IsNot Nothing Then
                For Each name In key.GetValueNames()
                    savedValues(name) = key.GetValue(name)
                Next
            End If
        End Using
        Registry.CurrentUser.DeleteSubKeyTree(KeyPath, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes whatever the test stored. The key is recreated only when it held values before
        ' the test.
        Registry.CurrentUser.DeleteSubKeyTree(KeyPath, False)
        If savedValues.Count > 0 Then
            Using key = Registry.CurrentUser.CreateSubKey(KeyPath)
                For Each pair In savedValues
                    key.SetValue(pair.Key, pair.Value)
                Next
            End Using
        End If
        Directory.Delete(folder, True)
    End Sub

    ' An InTouch tag database: tagnames.ndx holds a 33-byte name record per tag, tagname.x a 512-byte block per tag
    ' after a master block (name, kind at +84, 2 at +86, the item string at +144 / +204 / +244 by kind).
    Private Sub WriteTagDatabase(ParamArray tags() As (Name As String, Kind As Short, Item As String))
        ' One 33-byte name record per tag, at offset 33*n. Unused bytes stay zero.
        Dim names(33 * tags.Length - 1) As Byte
        ' Tag n goes into block n+1, after the master block. For example, the second tag starts at
        ' byte 1024.
        Dim blocks(512 * (tags.Length + 1) - 1) As Byte
        For n = 0 To tags.Length - 1
            Dim t = tags(n)
            Encoding.ASCII.GetBytes(t.Name).CopyTo(names, 33 * n)
            Dim block = 512 * (n + 1)
            Encoding.ASCII.GetBytes(t.Name).CopyTo(blocks, block)
            ' CByte accepts only kinds up to 255; the kinds used here, 202, 206 and 208, fit.
            blocks(block + 84) = CByte(t.Kind)
            blocks(block + 86) = 2
            ' Kind 202 puts the item at +144, kind 206 at +204, and any other kind at +244. For
            ' the second tag, of kind 206, that is byte 1228. Names and items must fit, or CopyTo
            ' throws.
            Dim itemAt = If(t.Kind = 202, 144, If(t.Kind = 206, 204, 244))
            Encoding.ASCII.GetBytes(t.Item).CopyTo(blocks, block + itemAt)
        Next
        File.WriteAllBytes(Path.Combine(folder, "tagnames.ndx"), names)
        File.WriteAllBytes(Path.Combine(folder, "tagname.x"), blocks)
    End Sub

    Private Sub WriteSmallDatabase()
        ' Four tags on Panel3, one on Panel5, and one whose item has no "E:" panel prefix. The
        ' expected rows list kinds 202, 206 and 208 as IO Discrete, IO Real and IO Message.
        WriteTagDatabase(("AHU1_ST", 202, "E:" & Panel3 & ".AHU1;ST"),
                         ("AHU1_SAT", 206, "E:" & Panel3 & ".AHU1;SAT"),
                         ("VAVu3_FLOW", 206, "E:" & Panel3 & ".VAVu3;FLOW"),
                         ("AHU1_MSG", 208, "E:" & Panel3 & ".AHU1;MSG"),
                         ("BLR_T", 206, "E:" & Panel5 & ".BLR;T"),
                         ("LOCAL", 206, "LOCALVAR"))
    End Sub

    ' The program's start: the stored folder holds the tag database.
    Private Function StartWithStoredFolder() As LanleRen.frmMainLanleRen
        ' The folder is stored before the form shows, so its start code finds the database there.
        Registry.CurrentUser.CreateSubKey(KeyPath).SetValue("ApplicationDirectory", folder)
        Dim w = LanleRen.My.MyProject.Forms.frmMainLanleRen
        Answer(Sub() w.Show(), Sub(d) Click(d, "Cancel"))   ' a folder dialog would mean the folder was not taken
        Return w
    End Function

    ''' <summary>
    ''' Joins the raw cell texts with "|". The last cell is " " for a point in good standing and "*"
    ''' for a flagged one.
    ''' </summary>
    Private Shared Function Rows(w As Form) As String()
        Return Member(Of ListView)(w, "lvw").Items.Cast(Of ListViewItem)().Select(
            Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub LoadListsTheNetwork8000PointsPerPanel()
        WriteSmallDatabase()
        Dim w = StartWithStoredFolder()
        Try
            Dim combo = Member(Of ComboBox)(w, "cboGCMs")
            ' Only the two panels named in items are offered, and the first is shown on load. The
            ' LOCAL tag appears under neither.
            Assert.Equal({Panel3, Panel5}, combo.Items.Cast(Of String)().ToArray())
            Assert.Equal({"AHU1_ST|AHU1;ST|IO Discrete| ", "AHU1_SAT|AHU1;SAT|IO Real| ", "VAVu3_FLOW|VAVu3;FLOW|IO Real| ", "AHU1_MSG|AHU1;MSG|IO Message| "}, Rows(w))
            Assert.Equal("4 Network 8000 points were found.", Member(Of Label)(w, "lblTagCount").Text)
            ' Changing the panel reloads the list and stores the chosen panel in the registry.
            combo.SelectedIndex = 1
            Assert.Equal({"BLR_T|BLR;T|IO Real| "}, Rows(w))
            ' A single point gets the singular wording, which starts with a space.
            Assert.Equal(" One Network 8000 point was found.", Member(Of Label)(w, "lblTagCount").Text)
            Assert.Equal(Panel5, Registry.CurrentUser.OpenSubKey(KeyPath).GetValue("PanelName"))
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutAStoredFolderTheFolderDialogChoosesIt()
        WriteSmallDatabase()
        Dim w = LanleRen.My.MyProject.Forms.frmMainLanleRen
        Try
            ' win.ini can't be read here, so Load offers the folder dialog: cancelled, the list stays empty.
            Dim title As String = Nothing
            Answer(Sub() w.Show(), Sub(d)
                                       title = d.Text
                                       Click(d, "Cancel")
                                   End Sub)
            Assert.Equal("Browse For Folder", title)
            Assert.Empty(Rows(w))
            ' Presetting the dialog's path means the OK answer below chooses the test folder.
            Member(Of FolderBrowserDialog)(w, "fbdTagnames").SelectedPath = folder
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) Click(d, "OK"))
            Assert.Equal(4, Rows(w).Length)
            ' A folder chosen through Browse is stored as the folder for later starts.
            Assert.Equal(folder, Registry.CurrentUser.OpenSubKey(KeyPath).GetValue("ApplicationDirectory"))
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExportsGroup250PointsAFolderAndReferToEachOther()
        ' 250 analog tags, one discrete tag and one message tag, all on Panel3.
        Dim tags As New List(Of (Name As String, Kind As Short, Item As String))
        For i = 1 To 250
            tags.Add(("AV" & i, 206, "E:" & Panel3 & ".AV" & i & ";PV"))
        Next
        tags.Add(("DO1", 202, "E:" & Panel3 & ".DO1;ST"))
        tags.Add(("MSG1", 208, "E:" & Panel3 & ".MSG1;TX"))
        WriteTagDatabase(tags.ToArray())
        Dim w = StartWithStoredFolder()
        Try
            Dim nw8 = Path.Combine(folder, "nw8.xml"), bacnet = Path.Combine(folder, "bacnet.xml")
            Answer(Sub() Member(Of Button)(w, "cmdNW8Points").PerformClick(), Sub(d) ChooseFile(d, nw8))
            Dim groups = XDocument.Load(nw8).Root.Element("ExportedObjects").Element("OI").Elements("OI").ToArray()
            ' 251 points are exported: the first 250 fill Group 1, and the discrete point sits
            ' alone in Group 2. The message tag is not exported.
            Assert.Equal({"Group 1", "Group 2"}, groups.Select(Function(g) g.Attribute("NAME").Value).ToArray())
            Assert.Equal(250, groups(0).Elements("OI").Count())
            Dim dpt = groups(1).Elements("OI").Single()
            Assert.Equal("Dpt:DO1", dpt.Attribute("NAME").Value)
            Assert.Equal("nw8000.Dpt", dpt.Attribute("TYPE").Value)
            ' Each exported point refers to the BACnet object in the same group, BDV_ for digital
            ' and BAV_ for analog. Index 6 of Group 1 is AV7.
            Assert.Equal("~/BACnet Interface/Application/NW8 BACnet Interface/Group 2/BDV_DO1", dpt.Element("PI").Element("Reference").Attribute("Object").Value)
            Assert.Equal("~/BACnet Interface/Application/NW8 BACnet Interface/Group 1/BAV_AV7", groups(0).Elements("OI")(6).Element("PI").Element("Reference").Attribute("Object").Value)

            ' Seeds the clipboard, so the line count below proves the BACnet export replaced its
            ' contents.
            Clipboard.SetText("before")
            Answer(Sub() Member(Of Button)(w, "cmdBACnetPoints").PerformClick(), Sub(d) ChooseFile(d, bacnet))
            groups = XDocument.Load(bacnet).Root.Element("ExportedObjects").Element("OI").Elements("OI").ToArray()
            Dim av1 = groups(0).Elements("OI").First()
            Assert.Equal("BAV_AV1", av1.Attribute("NAME").Value)
            Assert.Equal("bacnet.point.analog.Value", av1.Attribute("TYPE").Value)
            ' The BACnet side refers back, in the same group, to the Apt: or Dpt: point of the
            ' same tag.
            Assert.Equal("~/NETWORK 8000 Interface/Application/NW8 BACnet Interface/Group 1/Apt:AV1", av1.Descendants("Reference").First().Attribute("Object").Value)
            Dim bdv = groups(1).Elements("OI").Single()
            Assert.Equal("BDV_DO1", bdv.Attribute("NAME").Value)
            Assert.Equal("~/NETWORK 8000 Interface/Application/NW8 BACnet Interface/Group 2/Dpt:DO1", bdv.Descendants("Reference").First().Attribute("Object").Value)
            Dim clip = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(250, clip.Length)
            Assert.Equal("1" & vbTab & "AV1" & vbTab & "IO Real" & vbTab & "AV1;PV", clip(0))
            ' The chosen BACnet file name is stored as the last value under the key.
            Assert.Equal("BACnetFileName", Registry.CurrentUser.OpenSubKey(KeyPath).GetValueNames().Last())
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CheckRptFlagsThePointsWhoseBlockIsMissingAndRemoveDeletesThem()
        WriteSmallDatabase()
        Dim rpt = Path.Combine(folder, "panel.rpt")
        ' The report mixes leading spaces and a tab before names and file lines, and ends with a
        ' file line that has no number.
        File.WriteAllLines(rpt, {"Block data for AHU", "  TORRIDOR File 012", "AHU1  RLCM 4", "Block data for VAV",
                                 "TORRIDOR File 012", vbTab & "VAV_3 RLCM 4", "TORRIDOR File", "MSG1 x"})
        Dim w = StartWithStoredFolder()
        Try
            Answer(Sub() Member(Of Button)(w, "cmdCheckRPTFile").PerformClick(), Sub(d) ChooseFile(d, rpt))
            ' AHU1 and VAV_3 (VAVu3 in InTouch names) are in the report, so no point is flagged.
            Assert.Equal({"AHU1_ST|AHU1;ST|IO Discrete| ", "AHU1_SAT|AHU1;SAT|IO Real| ", "VAVu3_FLOW|VAVu3;FLOW|IO Real| ", "AHU1_MSG|AHU1;MSG|IO Message| "}, Rows(w))
            Dim remove = Member(Of Button)(w, "cmdRemoveMissingPoints")
            Assert.False(remove.Visible)

            ' The rewritten report names only AHU1, so the VAVu3 point is expected to be flagged.
            File.WriteAllLines(rpt, {"TORRIDOR File 012", "AHU1 RLCM 4"})
            Answer(Sub() Member(Of Button)(w, "cmdCheckRPTFile").PerformClick(), Sub(d) ChooseFile(d, rpt))
            Assert.Equal("VAVu3_FLOW|VAVu3;FLOW|IO Real|*", Rows(w)(2))
            Assert.True(remove.Visible)
            ' Remove drops the flagged rows and updates the count label.
            remove.PerformClick()
            Assert.Equal({"AHU1_ST|AHU1;ST|IO Discrete| ", "AHU1_SAT|AHU1;SAT|IO Real| ", "AHU1_MSG|AHU1;MSG|IO Message| "}, Rows(w))
            Assert.Equal("3 Network 8000 points were found.", Member(Of Label)(w, "lblTagCount").Text)
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ConvertRewritesTheMatchedTagsOfTheDBDump()
        WriteSmallDatabase()
        Dim tagCsv = Path.Combine(folder, "tags.csv"), dump = Path.Combine(folder, "DBDump.csv"), altered = Path.Combine(folder, "altered.csv")
        ' Maps BACnet names to device and object. The lower-case BDV_ahu1_st is still expected to
        ' match AHU1_ST.
        File.WriteAllLines(tagCsv, {"NetDev,Name,Object", "Net7,BAV_AHU1_SAT,""<analog-value, 12>""", "Net7,BDV_ahu1_st,""<binary-value, 3>"""})
        ' The dump uses CR-only line ends and quoted fields, one of which contains a comma.
        File.WriteAllText(dump, String.Join(vbCr, {":mode=ask",
            ":IODisc,Group,Comment,AccessName,ItemName", "AHU1_ST,$System,""Fan status"",NW8,""E:" & Panel3 & ".AHU1;ST""", "OTHER_ST,$System,,NW8,X1",
            ":IOReal,Group,AccessName,ItemName,MaxEU", "AHU1_SAT,$System,NW8,""E:" & Panel3 & ".AHU1;SAT"",100", ""}))
        Dim w = StartWithStoredFolder()
        Try
            ' The three dialogs come in order: the tag CSV, then the dump, then the output file.
            Answer(Sub() Member(Of Button)(w, "cmdConvertNW8Points").PerformClick(),
                   Sub(d) ChooseFile(d, tagCsv), Sub(d) ChooseFile(d, dump), Sub(d) ChooseFile(d, altered))
            ' Matched rows get a new access name and an item built from the device and object. For
            ' example, binary-value 3 becomes Net7.Net7.BinaryValue.3.PresentValue. The comment
            ' loses its quotes, while unmatched rows and headers are copied unchanged.
            Assert.Equal({":mode=ask",
                          ":IODisc,Group,Comment,AccessName,ItemName", "AHU1_ST,$System,Fan status,TOPSERVER,Net7.Net7.BinaryValue.3.PresentValue", "OTHER_ST,$System,,NW8,X1",
                          ":IOReal,Group,AccessName,ItemName,MaxEU", "AHU1_SAT,$System,TOPSERVER,Net7.Net7.AnalogValue.12.PresentValue,100"},
                         File.ReadAllLines(altered))
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SelectAllAndCopyPutTheRowsOnTheClipboard()
        WriteSmallDatabase()
        Dim w = StartWithStoredFolder()
        Try
            Dim lvw = Member(Of ListView)(w, "lvw")
            ' Calls the protected OnMouseDown directly with a right click at (5,5). This is the
            ' path by which the list prepares its context menu.
            Dim rightClick = Sub() GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lvw, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
            rightClick()
            ' With nothing selected, menu item 0 (Copy) is disabled. Item 2 selects all four rows.
            Assert.False(lvw.ContextMenu.MenuItems(0).Enabled)
            lvw.ContextMenu.MenuItems(2).PerformClick()
            Assert.Equal(4, lvw.SelectedItems.Count)
            rightClick()
            lvw.ContextMenu.MenuItems(0).PerformClick()
            Dim lines = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(4, lines.Length)
            ' Each copied line pads the name to 35 and the type to 12, separates fields with tabs,
            ' and ends with the item. lines(1) is the AHU1_SAT row.
            Assert.Equal("AHU1_SAT".PadRight(35) & vbTab & "IO Real".PadRight(12) & vbTab & "AHU1;SAT", lines(1))
        Finally
            w.Close()
        End Try
    End Sub
End Class
