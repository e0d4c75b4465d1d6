Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports LONRavel

''' <summary>
''' Each test writes a network export file, loads it through the form's browse button, and checks
''' the tree and the list built from it.
''' </summary>
Public Class LONRavelTests
    ''' <summary>
    ''' The program keeps the export file path under this current-user key.
    ''' </summary>
    Private Const RegPath As String = "Software\Contoso\StruxureSuite\LONRavel"

    ''' <summary>
    ''' Each target is "Subsystem.Device.Block.Variable", split on dots into the four Target
    ''' elements.
    ''' </summary>
    Private Shared Function Variable(name As String, index As Integer, ParamArray targets As String()) As String
        Dim t As String = ""
        For Each p As String() In targets.Select(Function(x) Split(x, "."))
            t &= "<Target><SubsystemName>" & p(0) & "</SubsystemName><DeviceName>" & p(1) & "</DeviceName><FunctionalBlockName>" & p(2) &
                 "</FunctionalBlockName><TargetName>" & p(3) & "</TargetName></Target>"
        Next
        ' A variable with no targets gets no Targets element at all.
        If t <> "" Then t = "<Targets>" & t & "</Targets>"
        Return "<NetworkVariable><Name>" & name & "</Name><ProgrammaticName>" & name & "</ProgrammaticName><Index>" & index & "</Index>" & t & "</NetworkVariable>"
    End Function

    ''' <summary>
    ''' Every device gets channel ChA, subnet Sn1, a neuron id "N-&lt;name&gt;", a template
    ''' "T-&lt;name&gt;" and a single functional block.
    ''' </summary>
    Private Shared Function Device(name As String, nodeId As Integer, block As String, ParamArray variables As String()) As String
        Return "<AppDevice><Name>" & name & "</Name><NeuronId>N-" & name & "</NeuronId><Channel>ChA</Channel><Subnet><NodeId>" & nodeId &
               "</NodeId><Name>Sn1</Name></Subnet><Template>T-" & name & "</Template><FunctionalBlocks><FunctionalBlock><Name>" & block &
               "</Name><ProgrammaticName>pg" & block & "</ProgrammaticName><NetworkVariables>" & String.Join("", variables) &
               "</NetworkVariables></FunctionalBlock></FunctionalBlocks></AppDevice>"
    End Function

    ' DevA.FB1.nvoTemp is bound to DevB.FB2.nviTemp (the global "$" form) and to a variable the file lacks, as is DevB.FB2.nviTemp.
    ' DevB has no Template.
    Private Shared Function ExportFile() As String
        Dim xml As String = Path.Combine(Path.GetTempPath(), "lon006_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(xml,
            "<Network><Name>Net1</Name><Subsystems><Subsystem><Name>Sub1</Name><SubsystemId>1</SubsystemId><Routers>" &
            "<Router><Name>R2</Name><NearRouterSide><Channel>ChB</Channel></NearRouterSide><FarRouterSide><Channel>ChC</Channel></FarRouterSide></Router>" &
            "<Router><Name>R1</Name><NearRouterSide><Channel>ChA</Channel></NearRouterSide><FarRouterSide><Channel>ChB</Channel></FarRouterSide></Router>" &
            "</Routers><AppDevices>" &
            Device("DevA", 12, "FB1", Variable("nvoTemp", 3, "$Sub1.DevB.FB2.nviTemp", "Sub1.DevX.FB9.nviGone"), Variable("nviSet", 4)) &
            Device("DevB", 3, "FB2", Variable("nviTemp", 1, "Sub1.DevX.FB9.nviGone")).Replace("<Template>T-DevB</Template>", "") &
            "</AppDevices></Subsystem></Subsystems></Network>")
        Return xml
    End Function

    Private Shared Function Texts(nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    Private Shared Function Rows(lvw As ListView) As String()
        ' Each row becomes its cells joined with "|".
        Return lvw.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    ' Whether the screen shows the list's header strip (its face, not the rows' white) after a switch of table.
    Private Shared Function HeaderShows(f As frmLONRavelMain) As Boolean
        ' Pumps messages for about 200 ms so the list has repainted before the screen is sampled.
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Using b As New Bitmap(1, 1)
            Using g = Graphics.FromImage(b)
                ' Samples one pixel 20 px left of the client's right edge, halfway between the
                ' client top and the first row's top. That is inside the header strip when it is
                ' shown.
                g.CopyFromScreen(f.lvw.PointToScreen(New Point(f.lvw.ClientSize.Width - 20, f.lvw.Items(0).Bounds.Y \ 2)), Point.Empty, b.Size)
            End Using
            ' Any colour other than the list's background counts as the header being drawn.
            Return b.GetPixel(0, 0).ToArgb() <> f.lvw.BackColor.ToArgb()
        End Using
    End Function

    Private Shared Sub ClickNode(f As frmLONRavelMain, node As TreeNode)
        Invoke(f, "tvw_NodeMouseClick", Member(Of TreeView)(f, "tvw"),
               New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height \ 2))
    End Sub

    Private Shared Sub ClickCell(f As frmLONRavelMain, cell As ListViewItem.ListViewSubItem, Optional button As MouseButtons = MouseButtons.Left)
        ' Mouse-down 3 px inside the cell's left edge, at its vertical middle.
        Invoke(f, "lvw_MouseDown", f.lvw, New MouseEventArgs(button, 1, cell.Bounds.X + 3, cell.Bounds.Y + cell.Bounds.Height \ 2, 0))
    End Sub

    ' The program's main form (its comparer reads the default instance), loaded through Browse.
    Private Shared Sub Loaded(body As Action(Of frmLONRavelMain, TreeNode))
        ' Records the key and its value so the Finally restores them after the browse overwrites
        ' the path.
        Dim fresh As Boolean = Registry.CurrentUser.OpenSubKey(RegPath) Is Nothing
        Dim saved As Object = Registry.GetValue("HKEY_CURRENT_USER\" & RegPath, "LonWorksXMLFile", Nothing)
        Dim f = Global.LONRavel.My.MyProject.Forms.frmLONRavelMain
        Try
            f.Show()
            Dim xml As String = ExportFile()
            ' The browse button's file dialog is answered with the generated export.
            Answer(Sub() Member(Of Button)(f, "cmdBrowseLonMakerExportFile").PerformClick(), Sub(d) ChooseFile(d, xml))
            ' Browsing saves the chosen file path to the registry.
            Assert.Equal(xml, Registry.GetValue("HKEY_CURRENT_USER\" & RegPath, "LonWorksXMLFile", ""))
            Dim tvw = Member(Of TreeView)(f, "tvw")
            ' The body gets the form and the tree's first node.
            body(f, tvw.Nodes(0))
        Finally
            f.Close()
            If fresh Then
                Registry.CurrentUser.DeleteSubKeyTree(RegPath, False)
            ElseIf saved Is Nothing Then
                Registry.CurrentUser.OpenSubKey(RegPath, True).DeleteValue("LonWorksXMLFile", False)
            Else
                Registry.SetValue("HKEY_CURRENT_USER\" & RegPath, "LonWorksXMLFile", saved)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub BrowseBuildsTheTreeWithItsBindings()
        Loaded(Sub(f, root)
                   Assert.Equal("Network", root.Text)
                   Dim subsystem = root.Nodes(0)
                   Assert.Equal("Subsystem Sub1, ID = 1", subsystem.Text)
                   Assert.Equal({"Routers", "Devices"}, Texts(subsystem.Nodes))
                   Assert.Equal({"Router R2, Near Side ChB, Far Side ChC", "Router R1, Near Side ChA, Far Side ChB"}, Texts(subsystem.Nodes(0).Nodes))
                   Dim devA = subsystem.Nodes(1).Nodes(0)
                   Assert.Equal("Device DevA", devA.Text)
                   Assert.Equal("Block FB1, ProgrammaticName = pgFB1", devA.Nodes(0).Text)
                   Dim nvo = devA.Nodes(0).Nodes(0)
                   Assert.Equal("Variable nvoTemp, Index = 3", nvo.Text)
                   ' The "$Sub1" global form is shown without the "$". Targets keep their file
                   ' order.
                   Assert.Equal({"Targeting: Sub1.DevB.FB2.nviTemp", "Targeting: Sub1.DevX.FB9.nviGone"}, Texts(nvo.Nodes))
                   ' nviSet has no targets, so its node has no children.
                   Assert.Empty(devA.Nodes(0).Nodes(1).Nodes)
                   Dim nvi = subsystem.Nodes(1).Nodes(1).Nodes(0).Nodes(0)
                   ' Besides its own target, the bound input lists the output that targets it.
                   Assert.Equal({"Targeting: Sub1.DevX.FB9.nviGone", "Targeted by: Sub1.DevA.FB1.nvoTemp"}, Texts(nvi.Nodes))
               End Sub)
    End Sub

    <Fact>
    Public Sub RoutersAndBlockTablesAndTheJumpToATarget()
        Loaded(Sub(f, root)
                   Dim subsystem = root.Nodes(0)
                   ClickNode(f, subsystem.Nodes(0))
                   ' Rows appear in file order before any sort.
                   Assert.Equal({"R2|ChB|ChC", "R1|ChA|ChB"}, Rows(f.lvw))
                   Assert.True(HeaderShows(f))
                   Assert.Equal("Network  Net1, Subsystem  Sub1", Member(Of Label)(f, "lblListView").Text)
                   ' sorted by the header: router names as text
                   Invoke(f, "lvw_ColumnClick", f.lvw, New ColumnClickEventArgs(0))
                   Assert.Equal({"R1|ChA|ChB", "R2|ChB|ChC"}, Rows(f.lvw))

                   ' a device with one block shows that block's variables
                   Dim devB = subsystem.Nodes(1).Nodes(1)
                   ' The devices node is expanded before DevA is clicked.
                   subsystem.Nodes(1).Expand()
                   ClickNode(f, subsystem.Nodes(1).Nodes(0))
                   Assert.Equal("Network Variable", f.lvw.Columns(0).Text)
                   ' A variable row carries its target count. Each target then takes a row of its
                   ' own, with the target in column 3.
                   Assert.Equal({"nvoTemp|nvoTemp|3|2 NVOs|", "|||Sub1.DevB.FB2.nviTemp|", "|||Sub1.DevX.FB9.nviGone|", "nviSet|nviSet|4"}, Rows(f.lvw))
                   Assert.True(HeaderShows(f))
                   ' Clicking a target cell selects that variable's node in the tree.
                   ClickCell(f, f.lvw.Items(1).SubItems(3))
                   Assert.Same(devB.Nodes(0).Nodes(0), Member(Of TreeView)(f, "tvw").SelectedNode)

                   ' the target's block lists where its own output goes and where its input comes from
                   ClickNode(f, devB)
                   ' Column 4 lists the outputs that target this input, and the count above counts
                   ' them.
                   Assert.Equal({"nviTemp|nviTemp|1|1 NVOs|1 NVIs", "|||Sub1.DevX.FB9.nviGone|Sub1.DevA.FB1.nvoTemp"}, Rows(f.lvw))
                   ' Clicking the "targeted by" cell jumps back to DevA's output.
                   ClickCell(f, f.lvw.Items(1).SubItems(4))
                   Assert.Same(subsystem.Nodes(1).Nodes(0).Nodes(0).Nodes(0), Member(Of TreeView)(f, "tvw").SelectedNode)
               End Sub)
    End Sub

    <Fact>
    Public Sub DevicesTableSortsCopiesAndJumpsToTheDevice()
        Loaded(Sub(f, root)
                   Dim devices = root.Nodes(0).Nodes(1)
                   ClickNode(f, devices)
                   Assert.Equal("Device", f.lvw.Columns(0).Text)
                   Assert.Equal({"DevA|ChA|12|Sn1|N-DevA|T-DevA", "DevB|ChA|3|Sn1|N-DevB|<none>"}, Rows(f.lvw))
                   Assert.True(HeaderShows(f))
                   Invoke(f, "lvw_ColumnClick", f.lvw, New ColumnClickEventArgs(2))          ' Node ID, as numbers
                   Assert.Equal({"DevB", "DevA"}, f.lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                   ' A second click on the same column reverses the order.
                   Invoke(f, "lvw_ColumnClick", f.lvw, New ColumnClickEventArgs(2))
                   Assert.Equal({"DevA", "DevB"}, f.lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())

                   ' Row 1 is DevB after the second sort, and clicking it selects DevB's node.
                   ClickCell(f, f.lvw.Items(1).SubItems(0))
                   Assert.Same(devices.Nodes(1), Member(Of TreeView)(f, "tvw").SelectedNode)

                   ClickCell(f, f.lvw.Items(0).SubItems(0), MouseButtons.Right)
                   ' The first menu item copies every row with a tab after each cell and CRLF
                   ' after each row. Unlike the extractor's copy, no title or header line is
                   ' added.
                   f.lvw.ContextMenu.MenuItems(0).PerformClick()
                   Assert.Equal("DevA" & vbTab & "ChA" & vbTab & "12" & vbTab & "Sn1" & vbTab & "N-DevA" & vbTab & "T-DevA" & vbTab & vbCrLf &
                                "DevB" & vbTab & "ChA" & vbTab & "3" & vbTab & "Sn1" & vbTab & "N-DevB" & vbTab & "<none>" & vbTab & vbCrLf, Clipboard.GetText())
               End Sub)
    End Sub
End Class
