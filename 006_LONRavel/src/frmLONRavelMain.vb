' Loads a LonMaker export XML file into a tree of subsystems, router and device groups, routers,
' devices, functional blocks and network variables, then fills a list view with details when a
' tree label is clicked. ReadLonMakerExportFile builds the tree, giving each TreeNode a kind
' marker such as "<DEVICE>" in its Name and, except for binding nodes, its XmlNode in its Tag.
' VerifyBindings then adds inbound binding nodes, so it must run after the build. The click
' handlers read those markers and Tags, and ListViewItemComparer reads the sort state in
' g_SortColumn and g_SortOrder that lvw_ColumnClick sets. Option Compare Text makes every =, <>
' and Select Case on strings here case-insensitive, so names match regardless of case.
Option Compare Text

Imports System.Xml

Public Class frmLONRavelMain
    ''' <summary>
    ''' Relative to the current user hive until Me_Load runs. Me_Load prefixes it once with
    ''' "HKEY_CURRENT_USER\", and the browse handler's GetValue and SetValue need that full form, so
    ''' the form must load before a file is browsed.
    ''' </summary>
    Private m_RegistryEntry As String = "Software\Contoso\StruxureSuite\LONRavel"        ' used in registry calls.
    ''' <summary>
    ''' Path chosen in the browse dialog; ReadLonMakerExportFile opens this path, so it must be set
    ''' first.
    ''' </summary>
    Private m_XMLFileName As String
    ''' <summary>
    ''' Read by lvw_ColumnClick. The router and device views set it True; the variable view sets it
    ''' False, because there each variable row is followed by its binding rows and a sort would
    ''' separate them.
    ''' </summary>
    Private m_AllowColumnSorting As Boolean

    ' The XMLDocument.
    Private m_XMLDocument As XmlDocument

    ''' <summary>
    ''' Nothing until a load adds the root. VerifyBindings, FindTreeNode and lvw_MouseDown all walk
    ''' its Nodes, whose children are the subsystem nodes.
    ''' </summary>
    Private m_RootTreeNode As TreeNode


    '----------------------------------------------------------------------------------
    Private Sub Me_Load(ByVal s As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' --------------------------------------------
        ' Prepares the form for this session.
        ' --------------------------------------------

        If System.Diagnostics.Debugger.IsAttached Then
            ' Tooltips show only the kind marker stored in each node's ToolTipText, such as
            ' "<ROUTER>", which is of use only while debugging.
            Me.tvw.ShowNodeToolTips = True
        End If

        ' Create the "settings" registration in Registry if it does not exist
        My.Computer.Registry.CurrentUser.CreateSubKey(m_RegistryEntry).Close()

        ' Place us in the Current User path
        m_RegistryEntry = "HKEY_CURRENT_USER\" & m_RegistryEntry


        ' The list and its labels stay hidden until a tree label click fills them.
        lvw.Visible = False
        lblListView.Visible = False

        lblHeaderHeader.Visible = False


        ' With Sorting at None the list keeps insertion order; lvw_ColumnClick changes it.
        lvw.Sorting = SortOrder.None
        ' The comparer returns 0 while g_SortOrder is None, so assigning it here causes no
        ' reordering.
        lvw.ListViewItemSorter = New ListViewItemComparer()
    End Sub

    '----------------------------------------------------------------------------------

    Private Sub cmdBrowseLonMakerExportFile_Click(ByVal s As System.Object, ByVal e As System.EventArgs) _
        Handles cmdBrowseLonMakerExportFile.Click
        ' -------------------------------------------------
        ' get a LonMaker Export file to process.
        ' -------------------------------------------------
        Dim sFile As String

        ' The dialog starts from the last file used, which is kept in the registry between
        ' sessions.
        With ofd
            ' GetValue returns Nothing when the key is missing and the default "" when only the
            ' value is missing; both cases fall back to a placeholder name in the startup folder.
            sFile = CStr(My.Computer.Registry.GetValue(m_RegistryEntry, "LonWorksXMLFile", ""))
            If sFile Is Nothing OrElse Len(sFile) = 0 Then
                sFile = Application.StartupPath & "\UNKNOWN.XML"
            End If
            ' Title, start file and filter are all set before the dialog is shown.
            .Title = "Select the LonMaker Export File to process"
            .FileName = sFile
            .Filter = "XML|*.xml|All Files|*.*"

            ' Cancel, or an empty name, leaves the current tree and list untouched.
            If .ShowDialog = Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' The path is stored and shown before reading, so a file that later fails to parse is
            ' still remembered for the next browse.
            m_XMLFileName = .FileName
            Me.txtLonMakerExportFile.Text = m_XMLFileName
            Me.txtLonMakerExportFile.Refresh()
            My.Computer.Registry.SetValue(m_RegistryEntry, "LonWorksXMLFile", m_XMLFileName)

        End With

        ' Rebuilds everything from the newly chosen file.
        ReadLonMakerExportFile()

    End Sub


    '----------------------------------------------------------------------------------
    Private Sub ReadLonMakerExportFile()
        ' -------------------------------------------------
        ' Loads the TreeView.
        ' -------------------------------------------------

        Dim TreeNode As TreeNode

        ' The wait cursor stays until the end of this method, even after an error, because the
        ' Catch blocks fall through to the cleanup below.
        Me.Cursor = Cursors.WaitCursor

        ' Clearing the root first means that if an error occurs before the new root is added,
        ' m_RootTreeNode stays Nothing and VerifyBindings is skipped; an error after that point
        ' keeps the partial tree.
        tvw.Nodes.Clear()
        m_RootTreeNode = Nothing

        Dim XMLReader As XmlTextReader = Nothing

        Try
            ' Refresh repaints the status label at once, since the load runs on the UI thread
            ' without yielding.
            lblNotes.Text = "Reading XML file"
            lblNotes.Refresh()

            ' Opened from the path chosen in the browse handler.
            XMLReader = New XmlTextReader(m_XMLFileName)
            ' Ignore spaces and blank lines
            XMLReader.WhitespaceHandling = WhitespaceHandling.None
            ' Resolve no external entities
            XMLReader.XmlResolver = Nothing

            ' Create the document.
            m_XMLDocument = New XmlDocument
            ' With no resolver on either the reader or the document, DTDs and external references
            ' are not fetched.
            m_XMLDocument.XmlResolver = Nothing
            ' A malformed file throws XmlException here, which is reported by the second Catch
            ' below.
            m_XMLDocument.Load(XMLReader)

            lblNotes.Text = "Building tree structure"
            lblNotes.Refresh()

            ' The document element stands for the whole network; its element name becomes the root
            ' label.
            Dim RootNode As Xml.XmlNode = m_XMLDocument.DocumentElement
            Dim RootNodeName As String = RootNode.Name


            ' Every node follows one pattern: Text is the label, Name is the kind marker used by
            ' tvw_NodeMouseClick, and Tag is the XmlNode read by the click handlers and
            ' VerifyBindings.
            m_RootTreeNode = tvw.Nodes.Add(RootNodeName)
            m_RootTreeNode.Name = "<ROOT>"
            m_RootTreeNode.ToolTipText = "<ROOT>"
            m_RootTreeNode.Tag = RootNode

            ' These are reused for each subsystem and each group within the loop.
            Dim ChildTreeNode As TreeNode
            Dim SubChildTreeNode As TreeNode
            Dim SubChildNode As Xml.XmlNode

            ' Display the subsystems.
            For Each SubSystem As XmlNode In RootNode.SelectSingleNode("Subsystems").SelectNodes("Subsystem")
                ' Values are taken with InnerXml, so escaped characters stay escaped in names and
                ' labels; a name written as "A&amp;B" shows as "A&amp;B". Every name comparison
                ' uses InnerXml on both sides, so matching stays consistent.
                Dim SubsystemName As String = SubSystem.SelectSingleNode("Name").InnerXml

                ' For example, Name "Floor1" and SubsystemId "3" give the label "Subsystem Floor1,
                ' ID = 3".
                ChildTreeNode = New TreeNode("Subsystem " & SubsystemName & ", ID = " & SubSystem.SelectSingleNode("SubsystemId").InnerXml)
                ' The second assignment wins, so Name holds the marker; the subsystem's own name
                ' is always read back from the Tag's Name element.
                ChildTreeNode.Name = SubsystemName
                ChildTreeNode.Name = "<SUBSYSTEM>"
                ChildTreeNode.ToolTipText = "<SUBSYSTEM>"
                ChildTreeNode.Tag = SubSystem

                ' Subsystems are added in document order, so FindTreeNode meets them in that order
                ' and returns the first match.
                m_RootTreeNode.Nodes.Add(ChildTreeNode)

                ' The Routers group is optional; a subsystem without one gets no Routers node.
                SubChildNode = SubSystem.SelectSingleNode("Routers")
                If Not SubChildNode Is Nothing Then
                    SubChildTreeNode = New TreeNode("Routers")
                    ChildTreeNode.Nodes.Add(SubChildTreeNode)

                    SubChildTreeNode.Name = "<ROUTERS>"
                    SubChildTreeNode.ToolTipText = "<ROUTERS>"
                    ' The Tag is the Routers element, which Routers_Click lists in full.
                    SubChildTreeNode.Tag = SubChildNode

                    ' Each Router needs Name and both NearRouterSide/Channel and
                    ' FarRouterSide/Channel here; a missing element raises an exception and ends
                    ' the load with a message box.
                    For Each Router As XmlNode In SubSystem.SelectSingleNode("Routers").SelectNodes("Router")
                        Dim RouterName As String = Router.SelectSingleNode("Name").InnerXml

                        ' For example, "Router R1, Near Side Ch1, Far Side Ch2".
                        TreeNode = New TreeNode("Router " & RouterName & ", Near Side " & Router.SelectSingleNode("NearRouterSide").SelectSingleNode("Channel").InnerXml & _
                                                              ", Far Side " & Router.SelectSingleNode("FarRouterSide").SelectSingleNode("Channel").InnerXml)
                        SubChildTreeNode.Nodes.Add(TreeNode)

                        TreeNode.Name = "<ROUTER>"
                        TreeNode.ToolTipText = "<ROUTER>"
                        TreeNode.Tag = Router

                    Next Router


                End If

                ' The AppDevices group is optional too; VerifyBindings and FindTreeNode look only
                ' under nodes marked "<DEVICES>".
                SubChildNode = SubSystem.SelectSingleNode("AppDevices")
                If Not SubChildNode Is Nothing Then
                    SubChildTreeNode = New TreeNode("Devices")
                    ChildTreeNode.Nodes.Add(SubChildTreeNode)

                    SubChildTreeNode.Name = "<DEVICES>"
                    SubChildTreeNode.ToolTipText = "<DEVICES>"
                    ' The Tag is the AppDevices element; Subsystem_Click climbs from it to the
                    ' subsystem, and lvw_MouseDown matches it by reference against lvw.Tag.
                    SubChildTreeNode.Tag = SubChildNode

                    ' Inside each device, Name and FunctionalBlocks are required; each block needs
                    ' Name and NetworkVariables, and each variable needs Name, ProgrammaticName
                    ' and Index.
                    For Each AppDevice As XmlNode In SubSystem.SelectSingleNode("AppDevices").SelectNodes("AppDevice")
                        Dim NeuronId As String = "<none>"
                        If Not AppDevice.SelectSingleNode("NeuronId") Is Nothing Then
                            NeuronId = AppDevice.SelectSingleNode("NeuronId").InnerXml
                        End If
                        Dim AppDeviceName As String = AppDevice.SelectSingleNode("Name").InnerXml
                        ' The label "Device " plus the name is rebuilt by lvw_MouseDown to find
                        ' this node again.
                        Dim AppDeviceTreeNode As TreeNode = New TreeNode("Device " & AppDeviceName)
                        AppDeviceTreeNode.Tag = AppDevice
                        AppDeviceTreeNode.Name = "<DEVICE>"
                        AppDeviceTreeNode.ToolTipText = "<DEVICE>"

                        SubChildTreeNode.Nodes.Add(AppDeviceTreeNode)

                        For Each FunctionalBlock As Xml.XmlNode In AppDevice.SelectSingleNode("FunctionalBlocks").SelectNodes("FunctionalBlock")
                            Dim ProgrammaticName As String = "<none>"
                            If Not FunctionalBlock.SelectSingleNode("ProgrammaticName") Is Nothing Then
                                ProgrammaticName = FunctionalBlock.SelectSingleNode("ProgrammaticName").InnerXml
                            End If
                            Dim FunctionalBlockName As String = FunctionalBlock.SelectSingleNode("Name").InnerXml
                            Dim FunctionalBlockTreeNode As TreeNode = New TreeNode("Block " & FunctionalBlock.SelectSingleNode("Name").InnerXml & ", ProgrammaticName = " & ProgrammaticName)
                            FunctionalBlockTreeNode.Tag = FunctionalBlock
                            FunctionalBlockTreeNode.Name = "<BLOCK>"
                            FunctionalBlockTreeNode.ToolTipText = "<BLOCK>"

                            ' Blocks become direct children of the device, so tvw_NodeMouseClick
                            ' can count them to decide whether to open a single block.
                            AppDeviceTreeNode.Nodes.Add(FunctionalBlockTreeNode)

                            Dim VariableName As String
                            Dim VariableProgrammaticName As String
                            For Each NetworkVariable As XmlNode In FunctionalBlock.SelectSingleNode("NetworkVariables").SelectNodes("NetworkVariable")

                                VariableName = NetworkVariable.SelectSingleNode("Name").InnerXml
                                VariableProgrammaticName = NetworkVariable.SelectSingleNode("ProgrammaticName").InnerXml

                                ' create the Variable Node.
                                Dim NVNode As TreeNode
                                ' Under Option Compare Text the test ignores case; Name "nvoTemp"
                                ' with ProgrammaticName "NVOTEMP" and Index 4 gives "Variable
                                ' nvoTemp, Index = 4", and any other pair also shows the
                                ' programmatic name.
                                If VariableProgrammaticName = VariableName Then
                                    NVNode = New TreeNode("Variable " & VariableName & ", Index = " & NetworkVariable.SelectSingleNode("Index").InnerXml)
                                Else
                                    NVNode = New TreeNode("Variable " & VariableName & ", ProgrammaticName = " & VariableProgrammaticName & ", Index = " & NetworkVariable.SelectSingleNode("Index").InnerXml)
                                End If
                                ' The Tag lets FunctionalBlock_Click, VerifyBindings and
                                ' FindTreeNode read the variable's XML.
                                NVNode.Tag = NetworkVariable
                                NVNode.Name = "<VARIABLE>"
                                NVNode.ToolTipText = "<VARIABLE>"
                                FunctionalBlockTreeNode.Nodes.Add(NVNode)

                                ' A Targets element marks an output variable; each Target under it
                                ' becomes one "<OUTBOUND>" child.
                                Dim TargetsNode As Xml.XmlNode = NetworkVariable.SelectSingleNode("Targets")
                                If Not TargetsNode Is Nothing Then

                                    Dim variableName2 As String = NetworkVariable.SelectSingleNode("Name").InnerXml
                                    Dim sSVBFB As String = SubsystemName & "." & AppDeviceName & "." & FunctionalBlockName & "." & variableName2
                                    Dim TargetNodes As XmlNodeList
                                    TargetNodes = TargetsNode.SelectNodes("Target")

                                    For Each TargetNode As XmlNode In TargetNodes

                                        Dim TargetString As String
                                        Dim TargetSubsystemName As String = TargetNode.SelectSingleNode("SubsystemName").InnerXml
                                        ' A leading "$" marks a global subsystem and is removed,
                                        ' so "$Global" becomes "Global" and matches the plain
                                        ' subsystem name that FindTreeNode compares.
                                        If Microsoft.VisualBasic.Left(TargetSubsystemName, 1) = "$" Then   ' if the subsystem is global, remove the $
                                            TargetSubsystemName = Mid$(TargetSubsystemName, 2)
                                        End If

                                        ' Builds the dotted path subsystem.device.block.variable.
                                        ' Readers split it on "." and expect exactly four parts,
                                        ' so a name containing a dot yields more parts and that
                                        ' binding cannot be navigated.
                                        TargetString = TargetSubsystemName & "." & TargetNode.SelectSingleNode("DeviceName").InnerXml & _
                                                       "." & TargetNode.SelectSingleNode("FunctionalBlockName").InnerXml & _
                                                       "." & TargetNode.SelectSingleNode("TargetName").InnerXml

                                        ' Outbound nodes have no Tag; FunctionalBlock_Click counts
                                        ' them by Name, and tvw_NodeMouseClick exits on them.
                                        Dim TargetsTNode As New TreeNode("Targeting: " & TargetString)
                                        TargetsTNode.Name = "<OUTBOUND>"
                                        TargetsTNode.ToolTipText = "<OUTBOUND>"
                                        ' Outbound children are added during the build, before
                                        ' VerifyBindings adds inbound ones, so they always come
                                        ' first; FunctionalBlock_Click indexes inbound nodes by
                                        ' relying on that order.
                                        NVNode.Nodes.Add(TargetsTNode)

                                    Next TargetNode


                                End If

                            Next NetworkVariable ' Network Variables

                        Next FunctionalBlock

                    Next AppDevice ' AppDevice

                End If

            Next SubSystem ' SubSystem

            ' The root always opens; when there is exactly one subsystem it opens too, so its
            ' groups show at once.
            m_RootTreeNode.Expand()
            If m_RootTreeNode.Nodes.Count = 1 Then
                For Each ChildTreeNode In m_RootTreeNode.Nodes
                    ChildTreeNode.Expand()
                Next ChildTreeNode
            End If


            ' Scrolls the new tree to its top.
            m_RootTreeNode.EnsureVisible()

        Catch ex As IO.IOException
            ' The specific handlers come before the general one; each only shows a message box,
            ' and execution continues to the cleanup below.
            MsgBox("IO error in ReadLonMakerExportFile - " & ex.Message)
        Catch ex As System.Xml.XmlException
            MsgBox("XMLError in ReadLonMakerExportFile - " & ex.Message)
        Catch ex As Exception
            MsgBox("Error in ReadLonMakerExportFile - " + ex.Message)
        End Try


        ' Closing the reader releases the file handle.
        XMLReader.Close()

        lblNotes.Text = "Reviewing bindings"
        lblNotes.Refresh()

        ' Inbound bindings are added only when a root exists, meaning the load got at least as far
        ' as the document element.
        If m_RootTreeNode IsNot Nothing Then
            VerifyBindings()
        End If

        ' Any list from the previous file is hidden, because its rows refer to the old tree.
        lvw.Visible = False
        lblListView.Visible = False
        lblHeaderHeader.Visible = False

        ' The cursor and status label are restored after every load attempt.
        Me.Cursor = Cursors.Default
        lblNotes.Text = ""
        lblNotes.Refresh()

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub tvw_NodeMouseClick(ByVal s As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) _
            Handles tvw.NodeMouseClick
        ' -------------------------------------------------------------
        ' updates the ListView when the node's label is clicked.
        ' -------------------------------------------------------------
        Dim HitTestInfo As TreeViewHitTestInfo = Me.tvw.HitTest(e.Location)
        ' Clicks on the expand glyph, indent or image are ignored; only a label click changes the
        ' list.
        If HitTestInfo.Location <> TreeViewHitTestLocations.Label Then
            Exit Sub
        End If

        ' The marker in Name chooses the view below.
        Dim Node As Windows.Forms.TreeNode = e.Node
        Dim SMNodeName As String = Node.Name

        ' Binding nodes have no Tag, so DirectCast yields Nothing and the click is ignored.
        Dim RoutersNode As Xml.XmlNode = DirectCast(Node.Tag, Xml.XmlNode)
        If RoutersNode Is Nothing Then
            Exit Sub
        End If

        Dim RoutersNodeName As String = RoutersNode.Name

        ' Mono: a list hidden and shown again leaves its rows over its header; EndUpdate lays it out anew.
        lvw.BeginUpdate()
        ' Under Option Compare Text, Select Case compares the markers ignoring case.
        Select Case SMNodeName


            ' The root and subsystem nodes have no list view.
            Case "<ROOT>"
            Case "<SUBSTSTEM>"
            ' The Routers group's Tag is the Routers element, which Routers_Click lists.
            Case "<ROUTERS>"
                Me.Routers_Click(RoutersNode)
            ' A single router opens the whole router list through its parent Routers element.
            Case "<ROUTER>"
                Me.Routers_Click(RoutersNode.ParentNode)
            ' The Tag is the AppDevices element; Subsystem_Click climbs from it to the subsystem.
            Case "<DEVICES>"
                Me.Subsystem_Click(RoutersNode)
            ' A device with exactly one block shows that block's variables directly; with more
            ' blocks, or none, the list is left as it was.
            Case "<DEVICE>"
                If Node.Nodes.Count = 1 Then
                    Me.FunctionalBlock_Click(Node.Nodes(0))
                End If
            ' The block tree node itself is passed, because FunctionalBlock_Click reads its
            ' children, including inbound nodes.
            Case "<BLOCK>"
                Me.FunctionalBlock_Click(Node)
            Case "<VARIABLE>"
                ' handled in Me.FunctionalBlock
            Case "<INBOUND>"
                ' handled in Me.FunctionalBlock
            Case "<OUTBOUND>"
                ' handled in Me.FunctionalBlock
        End Select
        ' Pairs with BeginUpdate above so the list redraws once after the handler has rebuilt it.
        lvw.EndUpdate()     ' Mono: see BeginUpdate above

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub Routers_Click(ByRef RoutersNode As Xml.XmlNode)
        ' ---------------------------------------
        ' Routers_Click Click handler for the Routers TreeNode.
        ' ---------------------------------------

        Dim FarSideName As String
        Dim NearSideName As String
        Dim ThisNode As Xml.XmlNode


        ' From Routers, three ParentNode steps reach the document element (Routers to Subsystem to
        ' Subsystems to root), whose Name element is the network name; the extra " " gives labels
        ' such as "Network  Site, Subsystem  Floor1".
        lblListView.Text = "Network " & " " & RoutersNode.ParentNode.ParentNode.ParentNode.SelectSingleNode("Name").InnerXml & ", Subsystem " & " " & RoutersNode.ParentNode.SelectSingleNode("Name").InnerXml

        ' Hidden while the columns and rows are rebuilt.
        lvw.Visible = False
        lblListView.Visible = False
        lblHeaderHeader.Visible = False

        lvw.Items.Clear()

        ' Resetting the sort state shows rows in document order, and the first column click then
        ' sorts ascending.
        lvw.Sorting = SortOrder.None
        g_SortColumn = 0
        g_SortOrder = SortOrder.None

        lvw.Columns.Clear()

        ' The column key "CH_String" tells ListViewItemComparer to compare as text; columns may
        ' share a key.
        lvw.Columns.Add("CH_String", "Router Name", 220, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Near Side", 180, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Far Side", 180, HorizontalAlignment.Left, "")

        Dim ListItem As ListViewItem
        For Each ThisNode In RoutersNode
            ListItem = lvw.Items.Add(ThisNode.SelectSingleNode("Name").InnerXml)
            NearSideName = "<none>"
            If Not ThisNode.SelectSingleNode("NearRouterSide").SelectSingleNode("Channel") Is Nothing Then
                NearSideName = ThisNode.SelectSingleNode("NearRouterSide").SelectSingleNode("Channel").InnerXml
            End If
            ListItem.SubItems.Add(NearSideName)

            FarSideName = "<none>"
            If Not ThisNode.SelectSingleNode("FarRouterSide").SelectSingleNode("Channel") Is Nothing Then
                FarSideName = ThisNode.SelectSingleNode("FarRouterSide").SelectSingleNode("Channel").InnerXml
            End If
            ListItem.SubItems.Add(FarSideName)

        Next ThisNode

        ' Column sorting is enabled for this view; a fresh comparer is attached while Sorting
        ' stays None, so no sort happens until a header is clicked.
        m_AllowColumnSorting = True
        lvw.Sorting = SortOrder.None
        lvw.ListViewItemSorter = New ListViewItemComparer()
        lvw.Visible = True
        lblListView.Visible = True

        ' The header label names the current view.
        lblHeaderHeader.Text = "Routers:"

        lblHeaderHeader.Visible = True

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub Subsystem_Click(ByRef SubsystemNode As Xml.XmlNode)
        ' ---------------------------------------
        ' Subsystem_Click Click handler for the Devices TreeNode (AppDevices in the XML).
        ' ---------------------------------------


        Dim DevicesNode As Xml.XmlNode
        Dim NetworkName As String
        Dim oNodeNetwork As Xml.XmlNode
        Dim SubsystemName As String

        ' The parameter is the AppDevices element, so three ParentNode steps (to Subsystem,
        ' Subsystems, root) reach the network.
        oNodeNetwork = SubsystemNode.ParentNode.ParentNode.ParentNode
        NetworkName = oNodeNetwork.SelectSingleNode("Name").InnerXml
        ' One step up is the Subsystem element.
        SubsystemName = SubsystemNode.ParentNode.SelectSingleNode("Name").InnerXml
        lvw.Visible = False
        lblListView.Visible = False
        lblHeaderHeader.Visible = False

        lvw.Columns.Clear()

        lvw.Columns.Add("CH_String", "Device", 220, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Channel", 105, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_Integer", "Node ID", 60, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Subnet", 105, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Neuron ID", 120, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Template", 220, HorizontalAlignment.Left, "")

        ' Selected again from the subsystem, which yields the same AppDevices node whose Tag is on
        ' the Devices tree node.
        DevicesNode = SubsystemNode.ParentNode.SelectSingleNode("AppDevices")
        ' lvw.Tag remembers which device group is shown; lvw_MouseDown compares it by reference
        ' with the Devices tree nodes' Tags to stay within this subsystem.
        lvw.Tag = DevicesNode

        ' The rows are cleared and the sort state reset, as in the router view.
        lvw.Items.Clear()

        lvw.Sorting = SortOrder.None
        g_SortColumn = 0
        g_SortOrder = SortOrder.None

        Dim ThisNode As Xml.XmlNode
        Dim Channel As String
        Dim ListItem As ListViewItem
        For Each ThisNode In DevicesNode.SelectNodes("AppDevice")
            ListItem = lvw.Items.Add(ThisNode.SelectSingleNode("Name").InnerXml)

            Channel = "<none>"
            If Not ThisNode.SelectSingleNode("Channel") Is Nothing Then
                Channel = ThisNode.SelectSingleNode("Channel").InnerXml
            End If
            ListItem.SubItems.Add(Channel)

            Dim NodeId As String = "<none>"
            Dim SubnetName As String = "<none>"
            Dim SubnetNode As Xml.XmlNode
            ' Node ID and subnet name both sit under an optional Subnet element; either one may be
            ' missing on its own.
            SubnetNode = ThisNode.SelectSingleNode("Subnet")
            If Not SubnetNode Is Nothing Then
                If Not (SubnetNode.SelectSingleNode("NodeId") Is Nothing) Then
                    NodeId = SubnetNode.SelectSingleNode("NodeId").InnerXml
                End If
                If Not (SubnetNode.SelectSingleNode("Name") Is Nothing) Then
                    SubnetName = SubnetNode.SelectSingleNode("Name").InnerXml
                End If
            End If
            ListItem.SubItems.Add(NodeId)
            ListItem.SubItems.Add(SubnetName)

            Dim NeuronID As String = "<none>"
            If Not ThisNode.SelectSingleNode("NeuronId") Is Nothing Then
                NeuronID = ThisNode.SelectSingleNode("NeuronId").InnerXml
            End If
            ListItem.SubItems.Add(NeuronID)
            Dim Template As String = "<none>"
            If Not ThisNode.SelectSingleNode("Template") Is Nothing Then
                Template = ThisNode.SelectSingleNode("Template").InnerXml
            End If
            ListItem.SubItems.Add(Template)

        Next ThisNode

        ' Device rows can be sorted by column.
        m_AllowColumnSorting = True
        lvw.Sorting = SortOrder.None
        lvw.ListViewItemSorter = New ListViewItemComparer()
        lvw.Visible = True

        ' Same network and subsystem label format as the router view.
        lblListView.Text = "Network " & " " & SubsystemNode.ParentNode.ParentNode.ParentNode.SelectSingleNode("Name").InnerXml & ", Subsystem " & " " & SubsystemNode.ParentNode.SelectSingleNode("Name").InnerXml
        lblListView.Visible = True

        lblHeaderHeader.Text = "Devices:"
        lblHeaderHeader.Visible = True

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub FunctionalBlock_Click(ByVal FunctionalBlockTreeNode As TreeNode)
        ' ---------------------------------------
        ' Click handler for the Device XML (FunctionalBlock).
        ' ---------------------------------------

        Dim BlockNode As Xml.XmlNode = CType(FunctionalBlockTreeNode.Tag, Xml.XmlNode)
        ' The block's Tag is its FunctionalBlock element.
        Dim BlockName As String = BlockNode.SelectSingleNode("Name").InnerXml

        ' From the block, up to FunctionalBlocks and then to AppDevice.
        Dim DeviceNode As Xml.XmlNode = BlockNode.ParentNode.ParentNode
        Dim DeviceName As String = DeviceNode.SelectSingleNode("Name").InnerXml

        Dim SubsystemName As String
        Dim SubsystemNode As Xml.XmlNode
        Dim TargetsNodes As Xml.XmlNodeList
        Dim HasTargets As Boolean
        Dim HasSources As Boolean

        ' From the device, up to AppDevices and then to Subsystem.
        SubsystemNode = DeviceNode.ParentNode.ParentNode
        SubsystemName = SubsystemNode.SelectSingleNode("Name").InnerXml

        Dim VariablesNode As Xml.XmlNode

        lvw.Visible = False
        lblListView.Visible = False
        lblHeaderHeader.Visible = False

        ' Tell the user what we are showing
        lblListView.Text = "Subsystem " & SubsystemName & ", Device " _
                                    & DeviceName & ", Block " & BlockName

        ' Five columns: three for the variable itself and two for its outbound and inbound
        ' bindings.
        lvw.Columns.Clear()

        lvw.Columns.Add("CH_String", "Network Variable", 220, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_String", "Programmatic ID", 220, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_Integer", "Index", 80, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_Integer", "NVOs", 56, HorizontalAlignment.Left, "")
        lvw.Columns.Add("CH_Integer", "NVIs", 56, HorizontalAlignment.Left, "")

        VariablesNode = BlockNode.SelectSingleNode("NetworkVariables")            ' Xml.XmlNode

        TargetsNodes = VariablesNode.SelectNodes("NetworkVariable")     ' the NVs in the Block

        Dim VariableName As String
        Dim ListItem As ListViewItem
        Dim NVNodesCollection As TreeNodeCollection

        ' clear the existing item list
        lvw.Items.Clear()

        ' The sort state is reset although sorting stays disabled for this view.
        lvw.Sorting = SortOrder.None
        g_SortColumn = 0
        g_SortOrder = SortOrder.None
        HasTargets = False
        HasSources = False

        ' Enumerates the tree children rather than the XML, so this view also sees the inbound
        ' nodes that VerifyBindings added.
        For Each VariableNode As TreeNode In FunctionalBlockTreeNode.Nodes

            ' List item showing the details of the variable itself.

            Dim NetworkVariableNode As Xml.XmlNode = DirectCast(VariableNode.Tag, Xml.XmlNode)
            ' Each variable first gets one row with name, programmatic name and index.
            VariableName = NetworkVariableNode.SelectSingleNode("Name").InnerXml

            ListItem = lvw.Items.Add(VariableName)

            ' create the beginning columns of the new row
            ListItem.SubItems.Add(NetworkVariableNode.SelectSingleNode("ProgrammaticName").InnerXml)

            ' Moved index here as this is visually easier on the eye.
            ListItem.SubItems.Add(NetworkVariableNode.SelectSingleNode("Index").InnerXml)

            ' Then show any targeting as appropriate
            NVNodesCollection = VariableNode.Nodes

            ' Unbound variables get just that row with three cells; bound ones also get counts and
            ' one extra row per binding line.
            If (NVNodesCollection IsNot Nothing) AndAlso (NVNodesCollection.Count > 0) Then

                ' Children are counted by their markers.
                Dim NumNVOs As Integer = 0
                Dim NumNVIs As Integer = 0
                For Each NTNode As TreeNode In NVNodesCollection
                    If NTNode.Name = "<OUTBOUND>" Then
                        NumNVOs += 1
                    ElseIf NTNode.Name = "<INBOUND>" Then
                        NumNVIs += 1
                    End If
                Next NTNode

                ' The number of extra rows is the larger count. With 2 outbound and 3 inbound,
                ' rows 0 and 1 hold both kinds and row 2 holds only an inbound source.
                Dim NumNVs As Integer = Math.Max(NumNVOs, NumNVIs)
                If NumNVs > 0 Then
                    ' Count cells read like "2 NVOs"; an empty cell keeps the columns aligned.
                    ' HasSources and HasTargets only widen the last two columns afterwards.
                    If NumNVOs > 0 Then
                        HasSources = True
                        ListItem.SubItems.Add(NumNVOs & " NVOs")   ' NVo count
                    Else
                        ListItem.SubItems.Add("")  ' NVo count
                    End If
                    If NumNVIs > 0 Then
                        ListItem.SubItems.Add(NumNVIs & " NVIs")   ' NVI count
                        HasTargets = True
                    Else
                        ListItem.SubItems.Add("")  ' NVI count
                    End If


                    ' The targets are read from the XML here to build the outbound cell text.
                    Dim TargetsNode As Xml.XmlNode = NetworkVariableNode.SelectSingleNode("Targets")        ' NetworkVariable  --> Targets

                    Dim TargetNodes As XmlNodeList = Nothing
                    If Not TargetsNode Is Nothing Then
                        TargetNodes = TargetsNode.SelectNodes("Target")
                        ' NumNVOs is reset to the Target count, which equals the outbound child
                        ' count because the build made one child per Target.
                        NumNVOs = TargetNodes.Count
                    End If

                    NVNodesCollection = VariableNode.Nodes

                    ' One extra row per binding line, from 0 to the larger count minus 1.
                    For i As Integer = 0 To NumNVs - 1

                        ' create the beginning columns for the variables
                        ListItem = lvw.Items.Add("")
                        ListItem.SubItems.Add("")
                        ListItem.SubItems.Add("")

                        ' Rebuilt the same way as the outbound node text, stripping a leading "$".
                        If i < NumNVOs Then    ' always do NVOs first
                            ' create the beginning columns for the target
                            Dim TargetName As String
                            Dim TargetXMLNode As Xml.XmlNode = TargetNodes(i)
                            Dim TargetSubsystemName As String = TargetXMLNode.SelectSingleNode("SubsystemName").InnerXml
                            If Microsoft.VisualBasic.Left(TargetSubsystemName, 1) = "$" Then   ' if the subsystem is global, remove the $
                                TargetSubsystemName = Mid$(TargetSubsystemName, 2)
                            End If
                            TargetName = TargetSubsystemName & "." & TargetXMLNode.SelectSingleNode("DeviceName").InnerXml & _
                                         "." & TargetXMLNode.SelectSingleNode("FunctionalBlockName").InnerXml & _
                                         "." & TargetXMLNode.SelectSingleNode("TargetName").InnerXml

                            ' The "NVO" subitem name marks the cell that lvw_MouseDown navigates
                            ' from.
                            Dim NVOSubItem As ListViewItem.ListViewSubItem = ListItem.SubItems.Add(TargetName)
                            NVOSubItem.Name = "NVO"
                        Else
                            ListItem.SubItems.Add("")
                        End If

                        If i < NumNVIs Then ' always do NVIs next
                            ' Inbound nodes follow all outbound ones, so inbound i is child
                            ' NumNVOs + i. Mid$ from position 14 (13 characters of "Targeted by: "
                            ' plus 1) turns "Targeted by: A.B.C.D" into "A.B.C.D".
                            Dim TargetedBy As String = Mid$(NVNodesCollection(NumNVOs + i).Text, "Targeted by: ".Length + 1)

                            Dim NVISubItem As ListViewItem.ListViewSubItem = ListItem.SubItems.Add(TargetedBy)
                            ' The "NVI" name marks the cell for lvw_MouseDown, like "NVO" above.
                            NVISubItem.Name = "NVI"
                        Else
                            ListItem.SubItems.Add("")
                        End If

                    Next i

                End If
            End If

        Next VariableNode

        ' Columns 3 and 4 widen only when some variable has that kind of binding.
        If HasSources Then
            lvw.Columns(3).Width = 280
        End If
        If HasTargets Then
            lvw.Columns(4).Width = 280
        End If
        ' The list is empty only when the block has no variables, since each variable adds a row.
        If lvw.Items.Count = 0 Then
            lvw.Items.Add("No Bound SNVTs on this Block")
        End If

        ' Sorting stays off so each variable's binding rows stay under it.
        m_AllowColumnSorting = False

        lvw.Visible = True
        lblHeaderHeader.Text = "Variables:"
        lblHeaderHeader.Visible = True
        lblListView.Visible = True

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub VerifyBindings()
        ' ------------------------------------------
        ' Adds the incoming bindings to each targeted variable.
        '
        ' For every target of an NVO, an inbound node naming the NVO
        ' is added under the targeted variable in the tree.
        ' ------------------------------------------

        Me.Cursor = Cursors.WaitCursor

        Dim SubsystemName As String
        Dim DeviceName As String
        Dim FunctionalBlockName As String
        Dim RootTreeNode As TreeNode
        Dim DevicesTreeNode As TreeNode
        Dim DeviceTreeNode As TreeNode
        Dim FunctionalBlockTreeNode As TreeNode
        Dim VariableTreeNode As TreeNode
        Dim VariableName As String
        Dim VariableXMLNode As Xml.XmlNode
        Dim TargetFullName As String
        Dim TargetsNode As Xml.XmlNode


        ' --------------------------------------------------------
        ' Walk the tree looking for Targets and link them back to their sources.
        ' --------------------------------------------------------
        For Each RootTreeNode In Me.m_RootTreeNode.Nodes

            ' Each child of the root is a subsystem node whose Tag is its Subsystem element.
            SubsystemName = CType(RootTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml

            ' The Routers group is skipped; only "<DEVICES>" holds devices.
            For Each DevicesTreeNode In RootTreeNode.Nodes
                If DevicesTreeNode.Name <> "<DEVICES>" Then
                    Continue For
                End If

                For Each DeviceTreeNode In DevicesTreeNode.Nodes

                    ' The device, block and variable names below are read from the Tags, not from
                    ' the labels.
                    DeviceName = CType(DeviceTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml

                    For Each FunctionalBlockTreeNode In DeviceTreeNode.Nodes

                        FunctionalBlockName = CType(FunctionalBlockTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml

                        For Each VariableTreeNode In FunctionalBlockTreeNode.Nodes
                            VariableXMLNode = CType(VariableTreeNode.Tag, XmlNode)

                            VariableName = VariableXMLNode.SelectSingleNode("Name").InnerXml
                            ' The source path written into every inbound node this variable
                            ' produces, such as "Floor1.Dev1.Ctl1.nvoTemp".
                            TargetFullName = SubsystemName & "." & DeviceName & "." & FunctionalBlockName & "." & VariableName
                            ' Only output variables carry Targets.
                            TargetsNode = VariableXMLNode.SelectSingleNode("Targets")

                            If Not TargetsNode Is Nothing Then
                                ' If the Targets exists, then this is an NVO.  Check it.
                                For Each QueriedNode As XmlNode In TargetsNode.SelectNodes("Target")

                                    ' A leading "$" is stripped so global subsystems match by
                                    ' plain name, as in the build.
                                    Dim QueriedSubsystemName As String = QueriedNode.SelectSingleNode("SubsystemName").InnerXml
                                    If Microsoft.VisualBasic.Left(QueriedSubsystemName, 1) = "$" Then   ' if the subsystem is global, remove the $
                                        QueriedSubsystemName = Mid$(QueriedSubsystemName, 2)
                                    End If

                                    ' FindTreeNode searches the whole tree and returns Nothing
                                    ' when no variable matches.
                                    Dim QueriedNodeTreeNode As TreeNode = FindTreeNode(QueriedSubsystemName, QueriedNode.SelectSingleNode("DeviceName").InnerXml, _
                                                                                           QueriedNode.SelectSingleNode("FunctionalBlockName").InnerXml, QueriedNode.SelectSingleNode("TargetName").InnerXml)

                                    ' Adding to the target variable's own Nodes doesn't change any
                                    ' collection being enumerated here. Each call adds new nodes,
                                    ' so running this twice on one tree would add each inbound
                                    ' node twice.
                                    Dim NewNode As New TreeNode("Targeted by: " & TargetFullName)
                                    NewNode.Name = "<INBOUND>"
                                    NewNode.ToolTipText = "<INBOUND>"
                                    ' A target that isn't in this tree gets no inbound node, and
                                    ' the binding is dropped without a message.
                                    If Not QueriedNodeTreeNode Is Nothing Then
                                        QueriedNodeTreeNode.Nodes.Add(NewNode)
                                    End If

                                Next QueriedNode
                            End If

                        Next VariableTreeNode

                    Next FunctionalBlockTreeNode

                Next DeviceTreeNode
            Next DevicesTreeNode
        Next RootTreeNode
        ' The cursor is reset here, and ReadLonMakerExportFile resets it again when it finishes.
        Me.Cursor = Cursors.Default

    End Sub

    '-------------------------------------------------------------------------------------------------------------
    Private Function FindTreeNode(ByVal SubsystemName As String, ByVal DeviceName As String, ByVal BlockName As String, ByVal VariableName As String) As Windows.Forms.TreeNode
        ' -------------------------------------------------------------------
        ' Walks the tree to find a match.
        '
        ' Returns nothing if the variable is not found, eg variable is only visible outside the subsystem.
        ' -------------------------------------------------------------------

        For Each RootTreeNode As TreeNode In Me.m_RootTreeNode.Nodes
            ' Each level compares the Tag's Name element; under Option Compare Text the match
            ' ignores case.
            If CType(RootTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml = SubsystemName Then
                For Each NetworkNode As TreeNode In RootTreeNode.Nodes

                    ' Only the device group is searched; router nodes hold no variables.
                    If NetworkNode.Name = "<DEVICES>" Then
                        For Each DeviceTreeNode As TreeNode In NetworkNode.Nodes

                            ' The walk narrows level by level and returns the first variable
                            ' matching all four names in document order.
                            If CType(DeviceTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml = DeviceName Then

                                For Each FunctionalBlockTreeNode As TreeNode In DeviceTreeNode.Nodes

                                    ' Nodes with no Tag are not reached at these levels, because
                                    ' only variable nodes have tagless children.
                                    If Not (FunctionalBlockTreeNode Is Nothing) Then
                                        If CType(FunctionalBlockTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml = BlockName Then

                                            For Each NetworkVariableTreeNode As TreeNode In FunctionalBlockTreeNode.Nodes

                                                If Not (NetworkVariableTreeNode Is Nothing) Then
                                                    ' The variable name is matched within the matched
                                                    ' block only.
                                                    If CType(NetworkVariableTreeNode.Tag, XmlNode).SelectSingleNode("Name").InnerXml = VariableName Then
                                                        Return NetworkVariableTreeNode
                                                    End If

                                                End If
                                            Next NetworkVariableTreeNode

                                        End If
                                    End If
                                Next FunctionalBlockTreeNode
                            End If
                        Next DeviceTreeNode
                    End If
                Next NetworkNode
            End If
        Next RootTreeNode
        ' Nothing when any of the four levels has no match.
        Return Nothing

    End Function

    '-------------------------------------------------------------------------------------------------------------
    Private Function ValidateBindName(ByVal BindName As Object) As String
        ' -------------------------------------------
        ' Verifies that the bind name is correct against the XML Document.
        '
        ' -------------------------------------------

        Dim BDFullName As String() = Split(CStr(BindName), ".", , CompareMethod.Text)
        ' must have 4 tags.
        If UBound(BDFullName) <> 3 Then
            ' The name must split into exactly four dotted parts; "A.B.C" gives UBound 2 and
            ' fails.
            Return "Invalid Binding Name"
        End If

        ' The parts are in the order subsystem, device, block, variable, as in the dotted paths
        ' built elsewhere.
        Dim SubsystemName As String = BDFullName(0)
        Dim DeviceName As String = BDFullName(1)
        Dim BlockName As String = BDFullName(2)
        Dim VariableName As String = BDFullName(3)

        ' The search runs over the XML document, not the tree.
        Dim RootXMLNode As XmlNode = m_XMLDocument.DocumentElement               ' Root node

        ' The search keeps to the first subsystem, device and block whose name matches. A miss
        ' inside one returns the message for the next level down without trying later siblings
        ' with the same name; "Floor1.Dev1.Ctl1.nvX" with no nvX returns "Invalid Variable Name,
        ' nvX".
        For Each SubsystemXMLNode As XmlNode In RootXMLNode.SelectSingleNode("Subsystems").SelectNodes("Subsystem")
            If SubsystemXMLNode.SelectSingleNode("Name").InnerXml <> SubsystemName Then
                Continue For
            End If

            ' AppDevices, FunctionalBlocks and NetworkVariables are expected at each level; a
            ' missing group raises an exception.
            For Each DeviceXMLNode As XmlNode In SubsystemXMLNode.SelectSingleNode("AppDevices").SelectNodes("AppDevice")
                If DeviceXMLNode.SelectSingleNode("Name").InnerXml <> DeviceName Then
                    Continue For
                End If

                Dim FunctionalBlockXMLNode As XmlNode
                ' The loop variable is declared outside the loop, so the same block-matching loop
                ' can be read in the same form as the others.
                For Each FunctionalBlockXMLNode In DeviceXMLNode.SelectSingleNode("FunctionalBlocks").SelectNodes("FunctionalBlock")
                    If FunctionalBlockXMLNode.SelectSingleNode("Name").InnerXml <> BlockName Then
                        Continue For
                    End If

                    Dim NetworkVariableXMLNode As XmlNode
                    ' Success returns an empty string; every failure returns a message naming the
                    ' first part that did not match.
                    For Each NetworkVariableXMLNode In FunctionalBlockXMLNode.SelectSingleNode("NetworkVariables").SelectNodes("NetworkVariable")
                        If NetworkVariableXMLNode.SelectSingleNode("Name").InnerXml <> VariableName Then
                            Continue For
                        End If

                        ' found it
                        Return ""

                    Next NetworkVariableXMLNode

                    ' variable not found.
                    Return "Invalid Variable Name, " & VariableName
                Next FunctionalBlockXMLNode

                ' functional block not found
                Return "Invalid Block Name, " & BlockName
            Next DeviceXMLNode

            ' device not found
            Return "Invalid Device Name, " & DeviceName
        Next SubsystemXMLNode

        ' Reached when no subsystem has the given name.
        Return "Invalid Subsystem Name, " & SubsystemName

    End Function

    '----------------------------------------------------------------------------------
    Private Sub lvw_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
                Handles lvw.ColumnClick
        ' ------------------------------------------
        '   For using the Column sorting of the ListView.
        ' ------------------------------------------

        ' if we are not allowed to sort
        If Not m_AllowColumnSorting Then
            ' The variable view disables sorting, so header clicks there do nothing.
            Exit Sub
        End If

        ' The control comes from the sender.
        Dim ctl As ListView = CType(s, ListView)

        ' Clicking the sorted column again flips the direction. Clicking another column keeps the
        ' direction, except that None becomes Ascending; for example, ascending on column 0, then
        ' column 2, gives ascending on column 2, and a second click on it gives descending.
        If e.Column = g_SortColumn Then
            g_SortOrder = CType(IIf(g_SortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending), SortOrder)
        Else
            If g_SortOrder = SortOrder.None Then
                g_SortOrder = SortOrder.Ascending
            End If
        End If

        ' The previous column's header image is set to the blank key before the sort column
        ' changes.
        ctl.Columns(g_SortColumn).ImageKey = "Blank_1x10_Fuchsia.bmp"
        ' The sort column is updated before sorting so the comparer reads the new column.
        g_SortColumn = e.Column

        ' Sort calls ListViewItemComparer, which reads g_SortColumn and g_SortOrder, so both must
        ' be set before this point.
        ctl.Sorting = g_SortOrder
        ctl.Sort()

        ' The arrow shows the new direction on the sorted column.
        ctl.Columns(g_SortColumn).ImageKey = CStr(IIf((g_SortOrder = SortOrder.Ascending), "UPArrow", "DownArrow"))

    End Sub


    '----------------------------------------------------------------------------------
    Private Function SIfPlural(ByVal N As Integer, Optional ByVal S As String = "s") As String
        ' --------------------------------------------------
        ' Returns the plural suffix unless N is 1.
        ' --------------------------------------------------

        Dim C As String
        ' N = 1 gives ""; any other N, including 0 and negatives, gives S, for example 2 gives
        ' "s".
        C = CStr(IIf(N = 1, "", S))
        Return C

    End Function

    '----------------------------------------------------------------------------------
    Private Sub lvw_MouseDown(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseDown
        ' ---------------------------------------------------------------
        ' Moves to a location in the Tree view.
        ' A right click offers the Copy All menu instead.
        ' ---------------------------------------------------------------

        Dim HitInfo As ListViewHitTestInfo

        ' A right click swaps in a new one-item context menu each time, and no navigation happens.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.lvw.ContextMenu = New ContextMenu( _
                                    New MenuItem() {New System.Windows.Forms.MenuItem("Copy All", New EventHandler(AddressOf Me.mnuItemCopyAll_Click))})
            Exit Sub
        End If

        ' The hit test runs at the click position.
        HitInfo = lvw.HitTest(e.X, e.Y)

        ' if we are showing the devices, then we will limit the range to be only the device.
        If lvw.Columns(0).Text = "Device" Then
            ' A click that misses every row does nothing.
            If HitInfo Is Nothing Then
                Exit Sub
            End If

            If HitInfo.Item Is Nothing Then
                Exit Sub
            End If

            ' Rebuilds the label the build gave the device, such as "Device Dev1".
            Dim SearchString As String = "Device " & HitInfo.Item.Text

            For Each SubsystemNode As TreeNode In Me.m_RootTreeNode.Nodes
                For Each SubsystemChildNode As TreeNode In SubsystemNode.Nodes
                    ' The reference test against lvw.Tag limits the search to the subsystem whose
                    ' devices are listed, so a device of the same name elsewhere is not chosen.
                    If SubsystemChildNode.Name = "<DEVICES>" AndAlso SubsystemChildNode.Tag Is lvw.Tag Then
                        For Each DeviceNode As TreeNode In SubsystemChildNode.Nodes
                            ' Matches the whole node text within the subsystem being shown, and
                            ' the first such device is selected.
                            If DeviceNode.Text = SearchString Then
                                ' The matching device is scrolled into view and selected in the
                                ' tree.
                                DeviceNode.EnsureVisible()
                                Me.tvw.SelectedNode = DeviceNode
                                Exit Sub
                            End If

                        Next DeviceNode
                    End If
                Next SubsystemChildNode
            Next SubsystemNode


            ' The device view handles no other clicks.
            Exit Sub
        End If

        ' Beyond the device view, only the variable view navigates; the router view does nothing.
        If lvw.Columns(0).Text <> "Network Variable" Then
            Exit Sub
        End If

        ' Only subitems named "NVO" or "NVI" by FunctionalBlock_Click navigate; the variable's own
        ' row cells do nothing.
        ' Mono: HitTest reports Label only over column 0's text, never over an NVO cell, so Location is not tested.
        If HitInfo IsNot Nothing AndAlso HitInfo.SubItem IsNot Nothing AndAlso HitInfo.SubItem.Name = "NVO" Then

            ' The cell text is a four-part path built by FunctionalBlock_Click.
            Dim BindName As String = HitInfo.SubItem.Text

            ' Split yields one part per dot-separated segment, so a name containing "." gives more
            ' than four parts.
            Dim ElementNames As String() = Split(BindName, ".", , CompareMethod.Text)

            ' must have 4 tags.
            If UBound(ElementNames) <> 3 Then
                ' Such a path is ignored.
                Exit Sub
            End If

            Dim RootTreeNode As TreeNode
            ' The parts are passed in subsystem, device, block, variable order.
            RootTreeNode = FindTreeNode(ElementNames(0), ElementNames(1), ElementNames(2), ElementNames(3))
            ' When the path is not in this tree, the selection stays unchanged.
            If RootTreeNode IsNot Nothing Then ' must be something somewhere
                RootTreeNode.EnsureVisible()
                Me.tvw.SelectedNode = RootTreeNode
            End If

        ' Mono: HitTest reports Label only over column 0's text, never over an NVI cell, so Location is not tested.
        ElseIf HitInfo IsNot Nothing AndAlso HitInfo.SubItem IsNot Nothing AndAlso HitInfo.SubItem.Name = "NVI" Then

            ' The text is the source path, taken from the inbound node that VerifyBindings
            ' created.
            Dim BindName As String = HitInfo.SubItem.Text

            Dim ElementNames As String() = Split(BindName, ".", , CompareMethod.Text)

            ' must have 4 tags.
            If UBound(ElementNames) <> 3 Then
                ' Same four-part requirement as for the outbound cell.
                Exit Sub
            End If

            Dim RootTreeNode As TreeNode
            ' Looks up the source variable the same way as for an outbound target.
            RootTreeNode = FindTreeNode(ElementNames(0), ElementNames(1), ElementNames(2), ElementNames(3))
            ' As above, an unmatched path leaves the selection where it was.
            If RootTreeNode IsNot Nothing Then ' must be something somewhere
                RootTreeNode.EnsureVisible()
                Me.tvw.SelectedNode = RootTreeNode
            End If

        End If
    End Sub

    '----------------------------------------------------------------------------------
    ' Used to copy the entire ListView to a copy-paste format.
    Private Sub mnuItemCopyAll_Click(ByVal s As Object, ByVal e As System.EventArgs)

        ' Collects the whole list, header rows excluded.
        Dim StringBuilder As New System.Text.StringBuilder

        ' For every item...
        For ItemIndex As Integer = 0 To lvw.Items.Count - 1
            ' Each row becomes one line, cells in column order.
            Dim ItemX As ListViewItem = lvw.Items(ItemIndex)

            ' For every subitem (column)...
            For ColumnIndex As Integer = 0 To ItemX.SubItems.Count - 1

                ' Concatenate the subitem into the string, followed by a tab.
                StringBuilder.Append(ItemX.SubItems(ColumnIndex).Text & Chr(9))
            Next ColumnIndex

            ' Each cell is followed by a tab, so each line ends with one; a row "R1", "Ch1", "Ch2"
            ' gives "R1<tab>Ch1<tab>Ch2<tab>" and then CR LF.
            StringBuilder.Append(Chr(13) & Chr(10))
        Next ItemIndex

        ' The clipboard gets plain text that pastes into spreadsheet cells.
        My.Computer.Clipboard.SetText(StringBuilder.ToString())

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub lvw_KeyPress(ByVal s As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvw.KeyPress
        ' This is done to "kill" arrow movement
        e.Handled = True
    End Sub

    ''' <summary>
    ''' One instance is attached per list build. It reads the default instance's lvw through
    ''' My.Forms, so sorting relies on this form being shown as that instance.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        '----------------------------------------------------------------------------------
        Friend Function Compare(xObj As Object, yObj As Object) As Integer Implements IComparer.Compare
            ' Any exception in the comparison falls to the empty Catch, and the function ends with
            ' no Return, giving 0, so that pair counts as equal.
            Try
                Dim X As ListViewItem = CType(xObj, ListViewItem)
                Dim Y As ListViewItem = CType(yObj, ListViewItem)

                ' While the order is None every pair compares equal, leaving insertion order.
                If g_SortOrder = SortOrder.None Then
                    Return 0
                End If

                ' The column key set when the columns were added, "CH_Integer" or "CH_String",
                ' chooses numeric or text comparison.
                Select Case My.Forms.frmLONRavelMain.lvw.Columns(g_SortColumn).Name
                    Case "CH_Integer"
                        Dim ValueX As Integer
                        Dim ValueY As Integer

                        If g_SortColumn = 0 Then
                            ValueX = CInt(Val(X.Text))
                            ValueY = CInt(Val(Y.Text))
                        Else
                            ValueX = CInt(Val(X.SubItems(g_SortColumn).Text))
                            ValueY = CInt(Val(Y.SubItems(g_SortColumn).Text))
                        End If

                        ' Descending swaps the operands instead of negating the result.
                        If g_SortOrder = SortOrder.Ascending Then
                            Return ValueX.CompareTo(ValueY)
                        Else
                            Return ValueY.CompareTo(ValueX)
                        End If


                    ' Text columns use String.CompareTo, which is culture-sensitive and not
                    ' governed by Option Compare Text.
                    Case Else
                        Dim ValueX As String
                        Dim ValueY As String

                        If g_SortColumn = 0 Then
                            ValueX = X.Text
                            ValueY = Y.Text
                        Else
                            ValueX = X.SubItems(g_SortColumn).Text
                            ValueY = Y.SubItems(g_SortColumn).Text
                        End If
                        ' Descending swaps the operands, as in the numeric case.
                        If g_SortOrder = SortOrder.Ascending Then
                            Return ValueX.CompareTo(ValueY)
                        Else
                            Return ValueY.CompareTo(ValueX)
                        End If
                End Select

            Catch ex As Exception

            End Try
        End Function

    End Class

End Class
