Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports WPTDBU

''' <summary>
''' Tests run against a backup tree built in a temporary folder. The saved folder setting is swapped
''' in and restored around each test.
''' </summary>
Public Class BackupListingTests
    ''' <summary>
    ''' The program keeps its folder and CSV path under this current-user key.
    ''' </summary>
    Private Const RegPath As String = "Software\Northwind\StruxureSuite\WPTdBu"

    ''' <summary>
    ''' Writes a unitbackup XML file whose fileid is the file name, for project Proj, with the given
    ''' extra attributes and property elements.
    ''' </summary>
    Private Shared Sub Dbu(dir As String, name As String, attributes As String, ParamArray properties As String())
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, name), "<unitbackup fileid=""" & name & """ project=""Proj"" " & attributes & ">" &
                          String.Join("", properties) & "</unitbackup>")
    End Sub

    Private Shared Function Prop(id As Integer, name As String, value As String) As String
        Return "<property propertyid=""" & id & """ name=""" & name & """>" & value & "</property>"
    End Function

    ' <root>/Backups/Proj with two "Network ..." folders and one other; <root>/Backups/Empty has none.
    Private Shared Function Backups() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "wpt005_" & Guid.NewGuid().ToString("N"), "Backups")
        Dim proj As String = Path.Combine(root, "Proj")
        Dim dev1 As String = Path.Combine(proj, "Network 1 (IP)", "VAV", "Dev1")
        ' An older backup beside the newer one. Only the newest file is expected in the tree.
        Dbu(dev1, "20230101-0900.dbu", "unittype=""VAV"" ipnet=""1"" device=""Old""")
        ' Property 0 must be left out of the listing. 1009 comes before 1008 here: the tree keeps
        ' file order, while the CSV columns come out ordered by id.
        Dbu(dev1, "20240101-1200.dbu", "unittype=""VAV"" ipnet=""1"" device=""Dev1Name""",
            Prop(0, "Skipped", "x"), Prop(100, "IP_Address", "c0 a8 01 0a 00 00"),
            Prop(940, "IBS_Propriety_Object_Identifier", "33554437"), Prop(941, "IBS_Propriety_Object_Name", "Dev1Name"),
            Prop(1009, "IBS_Flow_Balance_Timestamp_Time", "0e 1e 2d 00"), Prop(1008, "IBS_Flow_Balance_Timestamp_Date", "7b 05 0c 02"))
        ' A file that is not a backup name marks Dev1 as invalid even though it has backups.
        File.WriteAllText(Path.Combine(dev1, "notes.txt"), "")
        ' A device folder with no backup at all.
        Directory.CreateDirectory(Path.Combine(proj, "Network 1 (IP)", "VAV", "Dev2"))
        ' A VAV backup under a UNT folder, with an object name different from the device, so both
        ' mismatch markers can be checked.
        Dbu(Path.Combine(proj, "Network 2 (MSTP)", "UNT", "Dev3"), "20240202-0800.dbu", "unittype=""VAV"" mstpnet=""2"" device=""Dev3""",
            Prop(941, "IBS_Propriety_Object_Name", "Other"))
        ' A folder not named "Network ..." is not counted as a network, so Proj reports 2.
        Directory.CreateDirectory(Path.Combine(proj, "Archive"))
        ' A sibling project whose only folder is not a network, used to trigger the "no networks"
        ' error.
        Directory.CreateDirectory(Path.Combine(root, "Empty", "Archive"))
        Return proj
    End Function

    ' Runs body with the program's registry key holding the given folder, and puts the key back after.
    Private Shared Sub WithSavedFolder(folder As String, body As Action(Of RegistryKey))
        ' fresh says whether the key is new. Every existing value is copied first so the Finally
        ' can restore the key exactly.
        Dim fresh As Boolean = Registry.CurrentUser.OpenSubKey(RegPath) Is Nothing
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegPath)
        Dim saved = key.GetValueNames().ToDictionary(Function(n) n, Function(n) key.GetValue(n))
        Try
            ' Set before body runs, so the form reads this folder when it loads.
            key.SetValue("NetworksDirectoryName", folder)
            body(key)
        Finally
            If fresh Then
                Registry.CurrentUser.DeleteSubKeyTree(RegPath, False)
            Else
                ' Values the test added, such as CSVFileName, are removed before the saved ones
                ' are written back.
                For Each n In key.GetValueNames() : key.DeleteValue(n) : Next
                For Each kv In saved : key.SetValue(kv.Key, kv.Value) : Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The folder check runs in the LostFocus handler, so it is called directly after the text
    ''' changes.
    ''' </summary>
    Private Shared Sub Retype(f As frmMainWhoop_De_Boo, folder As String)
        Member(Of TextBox)(f, "txtFolderName").Text = folder
        Invoke(f, "txtFolderName_LostFocus", f, EventArgs.Empty)
    End Sub

    Private Shared Sub RightClick(f As frmMainWhoop_De_Boo, node As TreeNode, item As Integer)
        Dim tvw = Member(Of TreeView)(f, "tvw")
        ' The click point lies inside the node's bounds, 2 px from its left edge and halfway down.
        Invoke(f, "tvw_NodeMouseClick", tvw, New TreeNodeMouseClickEventArgs(node, MouseButtons.Right, 1, node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height \ 2))
        ' Clicks the menu item at the given index on the context menu the click leaves on the
        ' tree.
        tvw.ContextMenu.MenuItems(item).PerformClick()
    End Sub

    <Fact>
    Public Sub FolderIsValidatedAndSaved()
        Dim proj As String = Backups()
        WithSavedFolder(proj,
            Sub(key)
                Dim f As New frmMainWhoop_De_Boo
                f.Show()
                Dim txt = Member(Of TextBox)(f, "txtFolderName")
                Dim ep = Member(Of ErrorProvider)(f, "EP")
                Dim tt = Member(Of ToolTip)(f, "TT")
                Dim read = Member(Of Button)(f, "cmdReadBackups")
                Dim save = Member(Of Button)(f, "cmdSaveParameters")
                ' The folder comes from the registry value set by WithSavedFolder.
                Assert.Equal(proj, txt.Text)
                ' Counts only the two "Network ..." folders under Proj.
                Assert.Equal(" Contains 2 Network files", tt.GetToolTip(txt))
                Assert.True(read.Enabled)
                ' Save stays disabled while the folder matches the saved one.
                Assert.False(save.Enabled)

                Retype(f, Path.Combine(proj, "missing"))
                Assert.Equal("That directory does not exist now", ep.GetError(txt))
                Assert.False(read.Enabled)
                Retype(f, Path.Combine(proj, "..", "Empty"))
                Assert.Equal("No ""Network ..."" directories found here.", ep.GetError(txt))
                Assert.False(read.Enabled)

                Dim other As String = Path.Combine(proj, "Network 2 (MSTP)", "UNT")
                ' Creating a network folder inside UNT makes that folder valid with one network.
                ' The tooltip then uses the singular "file".
                Directory.CreateDirectory(Path.Combine(other, "Network 9 (IP)"))
                Retype(f, other)
                Assert.Equal("", ep.GetError(txt))
                Assert.Equal(" Contains 1 Network file", tt.GetToolTip(txt))
                ' The folder differs from the saved one, so saving is offered.
                Assert.True(save.Enabled)
                save.PerformClick()
                Assert.Equal(other, key.GetValue("NetworksDirectoryName"))
                ' After saving, the folder equals the saved value again and Save is disabled.
                Assert.False(save.Enabled)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadBuildsTheTreeAndExportWritesTheCsv()
        Dim proj As String = Backups()
        ' Proj/../.. is the temporary wpt005 folder, so the CSV lands outside the Backups tree.
        Dim csv As String = Path.Combine(proj, "..", "..", "out.csv")
        WithSavedFolder(proj,
            Sub(key)
                Dim f As New frmMainWhoop_De_Boo
                f.Show()
                Member(Of Button)(f, "cmdReadBackups").PerformClick()
                Dim root = Member(Of TreeView)(f, "tvw").Nodes(0)
                Dim project = root.Nodes.Cast(Of TreeNode).Single()
                Assert.Equal("Proj", project.Text)
                ' The network folder's "(IP)" or "(MSTP)" suffix is dropped from the text. The
                ' Archive folder is still listed.
                Assert.Equal({"Archive", "Network 1", "Network 2"}, project.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(s) s).ToArray())
                Dim net1 = project.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Network 1")
                Assert.Equal("IP", net1.ToolTipText)
                Dim vav = net1.Nodes(0)
                Dim dev1 = vav.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Dev1")
                Dim dev2 = vav.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Dev2")
                Assert.Equal(Color.Red, dev2.ForeColor)
                Assert.Equal("No .dbu file found", dev2.ToolTipText)
                Assert.Equal(Color.Red, dev1.ForeColor)                     ' notes.txt is not a backup name
                Assert.Equal("Invalid filename = ""notes.txt""", dev1.ToolTipText)
                Dim file1 = dev1.Nodes.Cast(Of TreeNode).Single()
                Assert.Equal("20240101-1200.dbu", file1.Text)              ' the newest of the two
                Assert.Equal("", file1.ToolTipText)
                Dim name1 = file1.Nodes.Cast(Of TreeNode).Single()
                Assert.Equal("Dev1Name", name1.Text)
                ' Each id is right-aligned to five characters, e.g. "  100" and " 1009". Property
                ' 0 is absent.
                Assert.Equal({"  100 IP_Address = 192.168.1.10", "  940 IBS_Propriety_Object_Identifier = 5",
                              "  941 IBS_Propriety_Object_Name = Dev1Name", " 1009 IBS_Flow_Balance_Timestamp_Time = 14:30:45",
                              " 1008 IBS_Flow_Balance_Timestamp_Date = 05/12/23"}, name1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())

                ' Network 2, then UNT, then Dev3, then its single backup file.
                Dim file3 = project.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Network 2").Nodes(0).Nodes(0).Nodes(0)
                Assert.Equal(Color.Red, file3.ForeColor)
                Assert.Equal("Invalid Device Type = VAV", file3.ToolTipText)
                Dim name3 = file3.Nodes(0).Nodes(0)
                Assert.Equal(Color.Red, name3.ForeColor)
                Assert.Equal("Device names do not match", name3.ToolTipText)

                RightClick(f, root, 0)                                     ' Expand all entries
                Assert.True(name3.IsExpanded)
                Assert.True(project.IsVisible)
                ' Right-clicking the project and choosing the first item exports the CSV to the
                ' path given in the file dialog.
                Answer(Sub() RightClick(f, project, 0), Sub(d) ChooseFile(d, csv))
                ' The export path is saved to the registry.
                Assert.Equal(csv, key.GetValue("CSVFileName"))
                Dim lines = File.ReadAllLines(csv)
                ' Six fixed columns, then one column per property id in ascending order, so 1008
                ' comes before 1009.
                Assert.Equal("Project, Network, Device Type, Device ID, FileName, DeviceName, " &
                             "  100 IP_Address,   940 IBS_Propriety_Object_Identifier,   941 IBS_Propriety_Object_Name, " &
                             " 1008 IBS_Flow_Balance_Timestamp_Date,  1009 IBS_Flow_Balance_Timestamp_Time", lines(0))
                Assert.Contains("Proj, Network 1, VAV, Dev1, 20240101-1200.dbu, Dev1Name, 192.168.1.10, 5, Dev1Name, 05/12/23, 14:30:45", lines)
                ' Properties missing from Dev3's backup leave empty fields.
                Assert.Contains("Proj, Network 2, UNT, Dev3, 20240202-0800.dbu, Dev3, , , Other, , ", lines)
                ' A header plus one row per device that has a backup. Dev2 has none.
                Assert.Equal(3, lines.Length)

                RightClick(f, root, 1)                                     ' Collapse all entries
                Assert.False(root.IsExpanded)
                f.Close()
            End Sub)
    End Sub
End Class
