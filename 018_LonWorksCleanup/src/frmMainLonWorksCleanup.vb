' Cross-checks the LonWorks I/O points in an InTouch DBDump export against a network report. The
' DBDump's IOAccess section supplies the accesses whose application ends in VELNORELDde. The user
' picks some of them, and the report's subsystem, function-block and network-variable rows are
' matched to those picks by topic. The report read fills m_ExistingLonWorksItems and
' m_AllLonWorksDeviceNames, and ProcessPointType then uses them to give each IOReal, IOInt, IODisc
' and IOMsg row of a selected access a status in the Points list and a message stored in its
' DBDump section. Saving writes the DBDump plus an _ERRORS.csv holding only rows with a message.
' Option Compare Text makes string =, <>, Like, InStr and Select Case in this file
' case-insensitive.
Option Compare Text

Public Class frmMainLonWorksCleanup
    ''' <summary>
    ''' Starts as a subkey path relative to HKEY_LOCAL_MACHINE and is rewritten once in Me_Load into
    ''' the full key name that the My.Computer.Registry GetValue and SetValue calls need.
    ''' </summary>
    Private RegistryEntry As String = "Software\ExampleVendor\Control Suite\LonWorksCleanup"
    ''' <summary>
    ''' The parsed DBDump. Each of its I/O sections also carries one message per data line, keyed by
    ''' the line number as a string. ProcessPointType sets these messages and WriteErrors reads
    ''' them.
    ''' </summary>
    Private m_DBDump As DBDump
    Private m_RptFileName As String
    Private m_DBDumpCSV As String
    Private m_CheckedCSV As String
    ''' <summary>
    ''' Every VELNORELDde access from the DBDump, keyed by tag name. A duplicate name makes Add
    ''' throw, which aborts ReadDBDump through its Catch.
    ''' </summary>
    Private m_AccessesFromDBDump As Collection
    ''' <summary>
    ''' The same accesses keyed by topic. Adding an access here makes a repeated topic throw in the
    ''' same way as a repeated name.
    ''' </summary>
    Private m_InTouchAccessesByTopic As Collection
    ''' <summary>
    ''' The accesses selected when the report was last read. Rows of any other access get an empty
    ''' message and are left out of the errors file.
    ''' </summary>
    Private m_SelectedAccessNames As Collection
    ''' <summary>
    ''' The selected accesses keyed by topic. Subsystem rows look them up as the subsystem path plus
    ''' ".LMNV" or ".DevNV".
    ''' </summary>
    Private m_SelectedAccessesByTopic As Collection
    ''' <summary>
    ''' LonPoint objects from the report. An LMNV point's key is access, device, block and item
    ''' joined by tabs; a DevNV point's key is access, device and item. ProcessPointType rebuilds
    ''' these same keys from item names.
    ''' </summary>
    Private m_ExistingLonWorksItems As Collection
    ''' <summary>
    ''' Device names seen on network variables of matched subsystems. A point whose item name starts
    ''' with any other device is reported as an invalid device.
    ''' </summary>
    Private m_AllLonWorksDeviceNames As Collection
    ''' <summary>
    ''' Sort state for each list view, indexed by the list view's Tag, so each Tag must be an
    ''' integer from 0 to 5.
    ''' </summary>
    Private m_SortOrder(5) As SortOrder
    Private m_SortColumn(5) As Integer
    ''' <summary>
    ''' An access with an unrecognised topic that the user accepts keeps the default value 0, which
    ''' matches neither member, so ProcessPointType gives its points no status.
    ''' </summary>
    Private Enum LonType
        LMNV = 1
        DevNV = 2
    End Enum
#Region "Form load and browse"
    Private Sub Me_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The subkey is created before it is read because GetValue returns Nothing rather than the
        ' "" default when the key itself is missing.
        My.Computer.Registry.LocalMachine.CreateSubKey(RegistryEntry).Close()
        RegistryEntry = "HKEY_LOCAL_MACHINE\" & RegistryEntry
        m_DBDumpCSV = My.Computer.Registry.GetValue(RegistryEntry, "DBDumpName", "")
        m_RptFileName = My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", "")
        m_CheckedCSV = My.Computer.Registry.GetValue(RegistryEntry, "CheckedCSVName", "")
        ' Points lvw at the list of the tab that is initially selected, because the shared menu
        ' and sort handlers act on lvw.
        tab_TabIndexChanged(tab, e)
        ' Showing the form first puts it on screen behind the file dialog that opens next.
        Me.Show()
        cmdBrowse_Click(cmdBrowse, e)
    End Sub

    Private Sub cmdBrowse_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        With ofd
            .Title = "Select the DBDump file from the InTouch application"
            .FileName = m_DBDumpCSV
            .Filter = "CSV|*.CSV|All Files|*.*"
            ' Len(.FileName) converts to True when the length is nonzero. A cancel or an empty
            ' name leaves the previously loaded list untouched.
            If .ShowDialog() <> DialogResult.Cancel AndAlso Len(.FileName) Then
                m_DBDumpCSV = .FileName
                txtDBDumpFile.Text = m_DBDumpCSV
                My.Computer.Registry.SetValue(RegistryEntry, "DBDumpName", m_DBDumpCSV)
            Else
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End With
        lblBlab.Text = "Reading DBDump"
        Me.Update()
        ReadDBDump()
        ' ReadDBDump has just cleared the access list, so this refresh disables the report button
        ' until the user makes a selection.
        lvwAccesses_SelectedIndexChanged(lvwAccesses, e)
    End Sub
#End Region

#Region "Read the DBDump file"
    ''' <summary>
    ''' An InTouch access that uses the VELNORELDde application. ObjectPath is filled in when the report
    ''' shows its subsystem.
    ''' </summary>
    Private Class Access
        Friend Name As String
        Friend Topic As String
        Friend InTouchType As LonType
        Friend Path As String
        Friend ObjectPath As String
    End Class

    ''' <summary>
    ''' Returns False when the file cannot be read, when IOAccess is missing (after OK; Cancel ends
    ''' the program) or when an exception is raised. In the exception case the list is also emptied
    ''' and disabled. Rows with topics ending in .Dev are skipped. For example, the topic
    ''' "Bldg.AHU1.LMNV" yields Path "Bldg.AHU1" by dropping 5 characters, and ".DevNV" drops 6.
    ''' </summary>
    Private Function ReadDBDump() As Boolean
        Me.Cursor = Cursors.WaitCursor
        Try
            m_DBDump = New DBDump
            If Not m_DBDump.ReadCSV(m_DBDumpCSV) Then
                Me.Cursor = Cursors.Default
                Exit Function
            End If
            Me.Cursor = Cursors.Default
            m_AccessesFromDBDump = New Collection
            m_InTouchAccessesByTopic = New Collection
            Dim IOAccess As DBDumpSection = m_DBDump.Section("IOAccess")
            If IOAccess Is Nothing Then
                If MsgBox("Unable to find the IOAccess section in the DBDump file.", MsgBoxStyle.OkCancel, "LonWorksCleanup - Error") = MsgBoxResult.Cancel Then End
                Exit Function
            End If
            lvwAccesses.Items.Clear()
            ' Section lines are numbered from 1, and each field is fetched by its column name from
            ' the raw line.
            For i As Integer = 1 To IOAccess.LineCount
                Dim DataLine As String = IOAccess.DataLine(i)
                Dim App As String = IOAccess.GetDataItem(DataLine, "Application")
                If App Like "*\VELNORELDde" Then
                    Dim acc As New Access
                    With acc
                        .Name = IOAccess.GetDataItem(DataLine, "Tagname")
                        .Topic = IOAccess.GetDataItem(DataLine, "Topic")
                        If .Topic Like "*.LMNV" Then
                            .InTouchType = LonType.LMNV
                            .Path = Strings.Left(.Topic, .Topic.Length - 5)
                        ElseIf .Topic Like "*.DevNV" Then
                            .InTouchType = LonType.DevNV
                            .Path = Strings.Left(.Topic, .Topic.Length - 6)
                        ElseIf .Topic Like "*.Dev" Then
                            ' Continue For works inside the With block, so a .Dev access is never
                            ' added to the collections or the list.
                            Continue For
                        Else
                            ' Cancel stops the program. OK still records the access, with no type
                            ' and no Path.
                            If MsgBox("Invalid Access found." & vbCrLf & _
                                    "Application = " & App & vbCrLf & _
                                    "Topic = " & .Topic, MsgBoxStyle.OkCancel, "LonWorksCleanup - Error") = MsgBoxResult.Cancel Then End
                        End If
                        ' Adding by name and then by topic makes a duplicate of either throw. The
                        ' Catch then empties the whole list, not just this row.
                        m_AccessesFromDBDump.Add(acc, .Name)
                        m_InTouchAccessesByTopic.Add(acc, .Topic)
                        Dim lvi As ListViewItem = lvwAccesses.Items.Add(.Name)
                        lvi.SubItems.Add(App)
                        lvi.SubItems.Add(.Topic)
                    End With
                End If
            Next
            lvwAccesses.Enabled = lvwAccesses.Items.Count > 0
            Return True
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            lvwAccesses.Items.Clear()
            lvwAccesses.Enabled = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LonWorksCleanup - Error")
            Return False
        End Try
    End Function
#End Region

#Region "List view sorting, keypress and mousedown"
    ''' <summary>
    ''' Clicking the current sort column again flips its order, while clicking a new column keeps
    ''' the list's current order. Assigning ListViewItemSorter makes the ListView re-sort at once.
    ''' The state is looked up through lvw, the list on the selected tab, not through the sender.
    ''' </summary>
    Private Sub lvw_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwPoints.ColumnClick, _
            lvwAccesses.ColumnClick, lvwSubsystems.ColumnClick, lvwFunctionBlocks.ColumnClick, lvwDevices.ColumnClick
        Dim tagn As Integer = CInt(lvw.Tag)
        If e.Column = m_SortColumn(tagn) Then
            m_SortOrder(tagn) = CInt(IIf(m_SortOrder(tagn) = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending))
        End If
        ' The arrow is removed from the previous sort column before it is set on the new one, so
        ' only one header shows an arrow.
        lvw.Columns(m_SortColumn(tagn)).ImageKey = ""
        m_SortColumn(tagn) = e.Column
        lvw.Columns(e.Column).ImageKey = CType(IIf(m_SortOrder(tagn) = SortOrder.Ascending, "UpArrow", "DownArrow"), String)
        lvw.ListViewItemSorter = New ListViewItemComparer(m_SortColumn(tagn), m_SortOrder(tagn))
    End Sub

    Private Sub lvw_MouseDown(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles lvwPoints.MouseDown, lvwAccesses.MouseDown, lvwSubsystems.MouseDown, _
            lvwFunctionBlocks.MouseDown, lvwDevices.MouseDown
        ' The context menu is rebuilt on every right-button press, so Copy is enabled only if
        ' items are selected at that moment.
        If e.Button = MouseButtons.Right Then
            Dim mnuCopyTGML As New MenuItem("Copy", AddressOf mnuItemCopyTGML_Click)
            mnuCopyTGML.Enabled = (lvw.SelectedItems.Count > 0)
            lvw.ContextMenu = New ContextMenu(New MenuItem() {mnuCopyTGML, New MenuItem("-"), _
                New MenuItem("SelectAll", AddressOf mnuItemSelectAll_Click)})
        End If
    End Sub

    Private Sub mnuItemSelectAll_Click(ByVal s As Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To lvw.Items.Count - 1
            lvw.Items(i).Selected = True
        Next
    End Sub

    ''' <summary>
    ''' Copies the selected rows of the current list as tab-separated, fixed-width text.
    ''' Strings.Left(text &amp; Space(n), n) pads or truncates to exactly n characters; for example,
    ''' "Pump1" becomes "Pump1" followed by 30 spaces at width 35. Column order differs from the
    ''' list's own order.
    ''' </summary>
    Private Sub mnuItemCopyTGML_Click(ByVal s As Object, ByVal e As System.EventArgs)
        Dim Name As String = lvw.Name
        If Name = "lvwAccesses" Then
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To lvwAccesses.SelectedItems.Count - 1
                Dim Lvi As ListViewItem = lvwAccesses.SelectedItems(i)
                Dim ColName As String = Strings.Left(Lvi.Text & Space(35), 35)
                Dim ColTopic As String = Strings.Left(Lvi.SubItems(2).Text & Space(20), 20)
                Dim ColApp As String = Lvi.SubItems(1).Text
                sb.Append(ColName & vbTab & ColTopic & vbTab & ColApp & vbCrLf)
            Next
            My.Computer.Clipboard.SetText(sb.ToString)
        ElseIf Name = "lvwPoints" Then
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To lvwPoints.SelectedItems.Count - 1
                Dim Lvi As ListViewItem = lvwPoints.SelectedItems(i)
                Dim ColTagName As String = Strings.Left(Lvi.Text & Space(35), 35)
                Dim ColAccess As String = Strings.Left(Lvi.SubItems(2).Text & Space(12), 12)
                Dim ColIOName As String = Strings.Left(Lvi.SubItems(1).Text & Space(50), 50)
                Dim ColIOType As String = Lvi.SubItems(3).Text
                sb.Append(ColTagName & vbTab & ColAccess & vbTab & ColIOName & vbTab & ColIOType & vbCrLf)
            Next
            My.Computer.Clipboard.SetText(sb.ToString)
        ElseIf Name = "lvwSubsystems" Then
            Dim sb As New System.Text.StringBuilder
            Dim hdrName As String = Strings.Left("Name" & Space(17), 17)
            ' Strings.Right over padded text right-aligns the value, so "123" at width 7 becomes
            ' four spaces then "123".
            Dim hdrLine As String = Strings.Right(Space(7) & "Line", 7)
            Dim hdrAccesses As String = Strings.Left("Accesses" & Space(24), 24)
            Dim hdrPath As String = "ObjectPath"
            sb.Append(hdrName & vbTab & hdrLine & vbTab & hdrAccesses & vbTab & hdrPath & vbCrLf & vbCrLf)
            For i As Integer = 0 To lvwSubsystems.SelectedItems.Count - 1
                Dim Lvi As ListViewItem = lvwSubsystems.SelectedItems(i)
                Dim ColName As String = Strings.Left(Lvi.Text & Space(17), 17)
                Dim ColLine As String = Strings.Right(Space(7) & Lvi.SubItems(3).Text, 7)
                Dim ColAccesses As String = Strings.Left(Lvi.SubItems(4).Text & Space(24), 24)
                ' SubItems(2) holds the report's (ObjectPath) value, while SubItems(1) holds its
                ' Path value, which is not copied.
                Dim ColObjectPath As String = Lvi.SubItems(2).Text
                sb.Append(ColName & vbTab & ColLine & vbTab & ColAccesses & vbTab & ColObjectPath & vbCrLf)
            Next
            My.Computer.Clipboard.SetText(sb.ToString)
        ElseIf Name = "lvwFunctionBlocks" Then
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To lvwFunctionBlocks.SelectedItems.Count - 1
                Dim Lvi As ListViewItem = lvwFunctionBlocks.SelectedItems(i)
                Dim ColName As String = Strings.Left(Lvi.Text & Space(35), 35)
                Dim ColAccess As String = Strings.Left(Lvi.SubItems(1).Text & Space(32), 32)
                Dim ColLine As String = Lvi.SubItems(2).Text
                sb.Append(ColName & vbTab & ColAccess & vbTab & ColLine & vbCrLf)
            Next
            My.Computer.Clipboard.SetText(sb.ToString)
        ElseIf Name = "lvwDevices" Then
            Dim sb As New System.Text.StringBuilder
            Dim hdrNeuronID As String = "Device Name"
            sb.Append(hdrNeuronID & vbCrLf & vbCrLf)
            For i As Integer = 0 To lvwDevices.SelectedItems.Count - 1
                Dim Lvi As ListViewItem = lvwDevices.SelectedItems(i)
                Dim ColName As String = Strings.Left(Lvi.Text & Space(17), 17)
                sb.Append(ColName & vbCrLf)
            Next
            My.Computer.Clipboard.SetText(sb.ToString)
        End If
    End Sub

    Private Sub lvw_KeyPress(ByVal s As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvwPoints.KeyPress, _
            lvwAccesses.KeyPress, lvwSubsystems.KeyPress, lvwFunctionBlocks.KeyPress, lvwDevices.KeyPress
        ' Marking every typed character as handled stops the list views from reacting to character
        ' keys.
        e.Handled = True
    End Sub
#End Region

#Region "RPT File Class and Read Functions"
    ''' <summary>
    ''' One network variable from the report. LMOName is set only for LMNV points, and
    ''' ProcessPointType compares ObjectPath as a prefix against the access's bound ObjectPath.
    ''' </summary>
    Private Class LonPoint
        Friend Name As String
        Friend Type As LonType
        Friend ObjectPath As String
        Friend LMOName As String
    End Class

    ''' <summary>
    ''' Parses the report as a stream of rows whose first field gives the kind: H, C or O. The O
    ''' rows are stateful: a subsystem row binds the selected accesses and sets Skip, and the
    ''' function-block and network-variable rows after it are attributed to that subsystem until the
    ''' next one. This means the report must list each subsystem before its contents. Controls are
    ''' disabled during the read and re-enabled at the end.
    ''' </summary>
    Private Sub cmdReadVELNORELReport_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdReadVELNORELReport.Click
        Dim SaveWasEnabled As Boolean = cmdSaveDBDump.Enabled
        lvwAccesses.Enabled = False
        cmdReadVELNORELReport.Enabled = False
        cmdSaveDBDump.Enabled = False
        Dim ofd As OpenFileDialog = Me.ofd
        ofd.FileName = m_RptFileName
        ofd.Filter = "CSV|*.CSV|All Files|*.*"
        If ofd.ShowDialog() <> DialogResult.Cancel AndAlso Len(ofd.FileName) Then
            m_RptFileName = ofd.FileName
            My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RptFileName)
        Else
            ' Yes ends the program. No restores the three controls to their earlier state.
            If MsgBox("No file was selected.  Are you giving up?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                End
            Else
                lvwAccesses.Enabled = lvwAccesses.Items.Count > 0
                cmdReadVELNORELReport.Enabled = True
                cmdSaveDBDump.Enabled = SaveWasEnabled
                Exit Sub
            End If
        End If
        Me.Update()

        m_SelectedAccessNames = New Collection
        m_SelectedAccessesByTopic = New Collection
        For Each Lvi As ListViewItem In lvwAccesses.SelectedItems
            Dim acc As Access = CType(m_AccessesFromDBDump.Item(Lvi.Text), Access)
            ' Clearing the binding lets the Debug.Assert checks below confirm that each access is
            ' bound to at most one subsystem per read, and stops a binding from an earlier read
            ' from carrying over.
            acc.ObjectPath = Nothing
            m_SelectedAccessNames.Add(acc, acc.Name)
            m_SelectedAccessesByTopic.Add(acc, acc.Topic)
        Next

        lvwSubsystems.Items.Clear()
        lvwFunctionBlocks.Items.Clear()
        lvwDevices.Items.Clear()
        lvwPoints.Items.Clear()
        Me.Cursor = Cursors.WaitCursor
        Dim rtr As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_RptFileName)
        Try
        Dim lNameIx As Integer = -1
        Dim lDevIx As Integer = -1
        Dim lpathIx As Integer = -1
        Dim lclassIx As Integer = -1
        Dim lLonPath As Integer = -1
        m_ExistingLonWorksItems = New Collection
        m_AllLonWorksDeviceNames = New Collection
        Dim Access As Access = Nothing
        Dim LMNVAccess As Access = Nothing
        Dim InTouchFuncObjects As New Collection
        Dim InTouchPath As String = "<NONE>"
        Dim LonFBPath As String = "<NONE>"
        Dim LonFuncObject As String = "<NONE>"
        lblBlab.Text = "Reading VELNOREL Report"
        Dim Skip As Boolean = False
        Dim Line As Integer = 0
        Do Until rtr.EndOfStream
            ' The line is split on every comma, with no quote handling, so a field containing a
            ' comma shifts the indexes after it.
            Dim lin As String = SuperTrim(rtr.ReadLine)
            Line += 1
            If lin.Length > 0 Then
                Dim items() As String = Split(lin, ",")
                Select Case items(0)
                    Case "H"
                        ' The indexes are reset before each header so that a column missing from
                        ' this header stays -1 instead of keeping an earlier header's position.
                        lNameIx = -1
                        lDevIx = -1
                        lpathIx = -1
                        lclassIx = -1
                        lLonPath = -1
                        For i As Integer = 0 To items.Length - 1
                            If items(i) = "Name" Then
                                lNameIx = i
                            ElseIf items(i) = "AppDeviceName" Then
                                lDevIx = i
                            ElseIf items(i) = "(ObjectPath)" Then
                                lpathIx = i
                            ElseIf items(i) = "ClassID" Then
                                lclassIx = i
                            ElseIf items(i) = "Path" Then
                                lLonPath = i
                            End If
                        Next
                        If lclassIx < 0 Then
                            Debug.Assert(False)
                        End If
                    Case "C"
                        Dim CommentText As String = Mid(lin, 3)
                        If CommentText Like """*""" Then
                            CommentText = Mid(CommentText, 2, CommentText.Length - 2)
                        End If
                    Case "O"
                        ' ObjPath comes from the "(ObjectPath)" column. ObjectPath further down
                        ' comes from the "Path" column and is what matches InTouch topics.
                        Dim ObjPath As String = items(lpathIx)
                        ' Template, channel, principal and connection objects are ignored before
                        ' their class is checked.
                        If ObjPath Like "*.DeviceTemplate*" OrElse _
                                ObjPath Like "*.Channel-*" OrElse _
                                ObjPath Like "*.PrincipalNV" OrElse _
                                ObjPath Like "*.Connections.*" Then
                            Continue Do
                        End If
                        Dim classID As String = items(lclassIx)
                        Select Case classID
                            Case "lcaClassIdSubsystem"
                                Dim ObjectPath As String = items(lLonPath)
                                Dim SubsystemName As String = items(lNameIx)
                                Debug.Assert(Microsoft.VisualBasic.Right(ObjectPath, SubsystemName.Length + 1) = "." & SubsystemName)
                                ' A repeated Path either ends the program (Cancel) or is passed
                                ' over (OK). In the OK case the previous subsystem's accesses and
                                ' Skip stay in effect.
                                If InTouchFuncObjects.Contains(ObjectPath) Then
                                    If MsgBox("Duplicate Access Path found: " & ObjectPath, MsgBoxStyle.OkCancel, _
                                            "LonWorksCleanup - Error") = MsgBoxResult.Cancel Then End
                                Else
                                    InTouchPath = ObjectPath
                                    LonFuncObject = ObjPath
                                    InTouchFuncObjects.Add(ObjPath, ObjectPath)
                                    Dim las As String = ""
                                    ' For example, the Path "Bldg.AHU1" binds selected accesses
                                    ' with topics "Bldg.AHU1.LMNV" and "Bldg.AHU1.DevNV". Each
                                    ' bound access receives this subsystem's ObjPath.
                                    If m_SelectedAccessesByTopic.Contains(ObjectPath & ".LMNV") Then
                                        LMNVAccess = m_SelectedAccessesByTopic.Item(ObjectPath & ".LMNV")
                                        Debug.Assert(LMNVAccess.ObjectPath Is Nothing)
                                        LMNVAccess.ObjectPath = ObjPath
                                        las = LMNVAccess.Name
                                    Else
                                        LMNVAccess = Nothing
                                    End If
                                    If m_SelectedAccessesByTopic.Contains(ObjectPath & ".DevNV") Then
                                        Access = m_SelectedAccessesByTopic.Item(ObjectPath & ".DevNV")
                                        Debug.Assert(Access.ObjectPath Is Nothing)
                                        Access.ObjectPath = ObjPath
                                        If las.Length > 0 Then las &= ", "
                                        las &= Access.Name
                                    Else
                                        Access = Nothing
                                    End If
                                    ' When neither access matches, Skip drops every block and
                                    ' variable row until the next subsystem. The subsystem itself
                                    ' is still listed.
                                    Skip = (LMNVAccess Is Nothing And Access Is Nothing)
                                    Dim lvwi As ListViewItem = lvwSubsystems.Items.Add(SubsystemName)
                                    lvwi.SubItems.Add(ObjectPath)
                                    lvwi.SubItems.Add(ObjPath)
                                    lvwi.SubItems.Add(Line)
                                    lvwi.SubItems.Add(las)
                                End If
                            Case "lcaClassIdLonMarkObject"
                                Dim LMOName As String = items(lNameIx)
                                If Skip Then Continue Do
                                Debug.Assert(ObjPath Like "*.Interface.LonMarkObject-*")
                                Debug.Assert(Strings.Left(ObjPath, LonFuncObject.Length + 1) = LonFuncObject & ".")
                                ' LonFBPath holds the current block name, which later variable
                                ' rows put into their keys.
                                LonFBPath = LMOName

                                Dim lvwi As ListViewItem = lvwFunctionBlocks.Items.Add(LMOName)
                                If LMNVAccess IsNot Nothing Then lvwi.SubItems.Add(LMNVAccess.Name) Else lvwi.SubItems.Add("")
                                lvwi.SubItems.Add(Line)

                            Case "lcaClassIdNetworkVariable"
                                If Skip Then Continue Do
                                Dim DeviceName As String = items(lDevIx)
                                ' Device names are collected only inside matched subsystems, and
                                ' each one is added to the list once.
                                If Not m_AllLonWorksDeviceNames.Contains(DeviceName) Then
                                    m_AllLonWorksDeviceNames.Add(DeviceName, DeviceName)
                                    lvwDevices.Items.Add(DeviceName)
                                End If
                                Dim ItemName As String = items(lNameIx)
                                Dim Key As String
                                ' A variable under a LonMarkObject belongs to the LMNV access, and
                                ' any other variable belongs to the DevNV access. If the matching
                                ' access is absent, the row is dropped.
                                If ObjPath Like "*.LonMarkObject-*" Then
                                    If LMNVAccess Is Nothing Then Continue Do
                                    Key = LMNVAccess.Name & vbTab & DeviceName & vbTab & LonFBPath & vbTab & ItemName
                                Else
                                    If Access Is Nothing Then Continue Do
                                    Key = Access.Name & vbTab & DeviceName & vbTab & ItemName
                                End If
                                If Not m_ExistingLonWorksItems.Contains(Key) Then
                                    If ObjPath Like "*.LonMarkObject-*" Then
                                        Dim lp As New LonPoint
                                        With lp
                                            .Name = Key
                                            .Type = LonType.LMNV
                                            .LMOName = LonFBPath
                                            Debug.Assert(Strings.Left(ObjPath, LonFuncObject.Length + 1) = LonFuncObject & ".")
                                            Debug.Assert(Strings.Left(LMNVAccess.Topic, InTouchPath.Length) = InTouchPath)
                                            .ObjectPath = ObjPath
                                        End With
                                        m_ExistingLonWorksItems.Add(lp, Key)
                                    Else
                                        Dim lp As New LonPoint
                                        With lp
                                            .Name = Key
                                            .Type = LonType.DevNV
                                            Debug.Assert(Strings.Left(ObjPath, LonFuncObject.Length + 1) = LonFuncObject & ".")
                                            .ObjectPath = ObjPath
                                        End With
                                        m_ExistingLonWorksItems.Add(lp, Key)
                                    End If
                                Else
                                    ' A repeated LMNV key takes the latest row's object path and
                                    ' block name. The rebuilt key is identical, so the point stays
                                    ' under the same key. A repeated DevNV key keeps its first
                                    ' row.
                                    If ObjPath Like "*.LonMarkObject-*" Then
                                        Dim lp As LonPoint = CType(m_ExistingLonWorksItems.Item(Key), LonPoint)
                                        lp.Type = LonType.LMNV
                                        lp.ObjectPath = ObjPath
                                        lp.LMOName = LonFBPath
                                        m_ExistingLonWorksItems.Remove(Key)
                                        Key = LMNVAccess.Name & vbTab & DeviceName & vbTab & LonFBPath & vbTab & ItemName
                                        m_ExistingLonWorksItems.Add(lp, Key)
                                    End If
                                End If
                            ' Debug.Assert has no effect in release builds, so an unknown class or
                            ' row kind is silently skipped there.
                            Case Else
                                Debug.Assert(False)
                        End Select
                    Case Else
                        Debug.Assert(False)
                End Select
            End If
        Loop

        lblBlab.Text = ""
        Finally
            ' The reader is closed even if parsing throws.
            rtr.Close()
        End Try
        ' Switching tabs also raises SelectedIndexChanged, which retargets lvw.
        tab.SelectTab(1)

        ' Sections are checked in the same order WriteErrorsCSV writes them. lvwPoints was
        ' cleared above, so each read lists only its own rows.
        ProcessPointType("IOReal")
        ProcessPointType("IOInt")
        ProcessPointType("IODisc")
        ProcessPointType("IOMsg")

        Me.Cursor = Cursors.Default
        cmdReadVELNORELReport.Enabled = True
        cmdSaveDBDump.Enabled = True
        lvwAccesses.Enabled = lvwAccesses.Items.Count > 0
    End Sub

#End Region

#Region "Check Points"
    ''' <summary>
    ''' Fills the Points list for one DBDump section and sets each line's message. Every line starts
    ''' with an empty message so results from an earlier read do not remain. Checks run in order,
    ''' and the first failure is the status: item name, device, point key, then block and
    ''' containment. For example, the DevNV item "AHU1.nvoTemp x" gives device "AHU1" and point
    ''' "nvoTemp", because text from the first space on is dropped.
    ''' </summary>
    Private Sub ProcessPointType(ByVal SectionName As String)
        Dim sec As DBDumpSection = m_DBDump.Section(SectionName)
        For i As Integer = 1 To sec.LineCount
            Dim DataLine As String = sec.DataLine(i)
            Dim AccessName As String = sec.GetDataItem(DataLine, "AccessName")
            If Not m_SelectedAccessNames.Contains(AccessName) Then
                sec(CStr(i)) = ""
                Continue For
            End If
            Dim TagName As String = sec.GetDataItem(DataLine, "Tagname")
            Dim IOServerItemName As String = sec.GetDataItem(DataLine, "ItemName")
            Dim lvwi As ListViewItem = lvwPoints.Items.Add(TagName)
            lvwi.SubItems.Add(IOServerItemName)
            lvwi.SubItems.Add(AccessName)
            lvwi.SubItems.Add(SectionName)
            sec(CStr(i)) = ""
            Dim Parts() As String = Split(IOServerItemName, ".")
            ' An item name needs at least a device and a point separated by a dot.
            If Parts.Length < 2 Then
                lvwi.SubItems.Add("Invalid LonWorks item name")
                sec(CStr(i)) = "Invalid LonWorks item name"
                Continue For
            End If
            Dim DeviceName As String = Parts(0)
            If Not m_AllLonWorksDeviceNames.Contains(DeviceName) Then
                lvwi.SubItems.Add("Invalid device name")
                sec(CStr(i)) = "Invalid device name"
                Continue For
            End If
            Dim acc As Access = CType(m_SelectedAccessNames.Item(AccessName), Access)
            Dim AccessType As LonType = acc.InTouchType
            If AccessType = LonType.DevNV Then
                ' Only the second part is used for a DevNV access, so any further dot-separated
                ' parts are ignored.
                Dim PointName As String = Parts(1)
                Dim index As Integer = InStr(PointName, " ")
                If index > 0 Then PointName = Strings.Left(PointName, index - 1)
                Dim Key As String = AccessName & vbTab & DeviceName & vbTab & PointName
                If Not m_ExistingLonWorksItems.Contains(Key) Then
                    lvwi.SubItems.Add("Point name does not exist")
                    sec(CStr(i)) = "Point name does not exist"
                Else
                    Dim lp As LonPoint = CType(m_ExistingLonWorksItems(Key), LonPoint)
                    Debug.Assert(lp.Type = LonType.DevNV)
                    ' A DevNV key normally holds a point with no block name, so a block name here
                    ' means the point sits inside a function block.
                    If lp.LMOName IsNot Nothing Then
                        lvwi.SubItems.Add("Function block with DevNV access")
                        sec(CStr(i)) = "Function block with DevNV access"
                    ElseIf Strings.Left(lp.ObjectPath, acc.ObjectPath.Length) <> acc.ObjectPath Then
                        lvwi.SubItems.Add("Point is not in this Access")
                        sec(CStr(i)) = "Point is not in this Access"
                    Else
                        ' A single space fills the status cell. The message stays empty, so the
                        ' row is not written to the errors file.
                        lvwi.SubItems.Add(" ")
                    End If
                End If
            ElseIf AccessType = LonType.LMNV Then
                ' An LMNV item must be device.block.point. For example, "AHU1.AHU1.nvoTemp"
                ' passes, while "AHU1.nvoTemp" fails this check.
                If Parts.Length <= 2 Then
                    lvwi.SubItems.Add("No function block with LMNV access")
                    sec(CStr(i)) = "No function block with LMNV access"
                    Continue For
                End If
                Dim LMOName As String = Parts(1)
                Dim PointName As String = Parts(2)
                Dim index As Integer = InStr(PointName, " ")
                If index > 0 Then PointName = Strings.Left(PointName, index - 1)
                Dim Key As String = AccessName & vbTab & DeviceName & vbTab & LMOName & vbTab & PointName
                If Not m_ExistingLonWorksItems.Contains(Key) Then
                    lvwi.SubItems.Add("Point name does not exist")
                    sec(CStr(i)) = "Point name does not exist"
                Else
                    Dim lp As LonPoint = CType(m_ExistingLonWorksItems.Item(Key), LonPoint)
                    Debug.Assert(lp.Type = LonType.LMNV)
                    Dim LMO As String = lp.LMOName
                    If LMO Is Nothing OrElse LMO <> LMOName Then
                        lvwi.SubItems.Add("Function block does not exist")
                        sec(CStr(i)) = "Function block does not exist"
                    ElseIf Strings.Left(lp.ObjectPath, acc.ObjectPath.Length) <> acc.ObjectPath Then
                        lvwi.SubItems.Add("Point is not in this Access")
                        sec(CStr(i)) = "Point is not in this Access"
                    Else
                        ' The block part must equal the device part. For example,
                        ' "AHU1.Fan.nvoSpeed" is valid but still flagged.
                        If LMOName <> DeviceName Then
                            lvwi.SubItems.Add("Non-standard naming conventions!")
                            sec(CStr(i)) = "Non-standard naming conventions!"
                        Else
                            lvwi.SubItems.Add(" ")
                        End If
                    End If
                End If
            End If
        Next
        cmdSaveDBDump.Enabled = True
    End Sub

    ''' <summary>
    ''' Repeats Trim, which removes spaces, and then strips one tab from each end, until the length
    ''' stops changing. For example, " \t a \t" becomes " a " after the first pass and "a" after the
    ''' second. A third pass changes nothing and ends the loop.
    ''' </summary>
    Private Function SuperTrim(ByVal Str As String) As String
        Dim Len As Integer
        Do
            Len = Str.Length
            Str = Trim(Str)
            If Strings.Left(Str, 1) = vbTab Then Str = Mid(Str, 2)
            If Strings.Right(Str, 1) = vbTab Then Str = Strings.Left(Str, Str.Length - 1)
        Loop While Len <> Str.Length
        Return Str
    End Function
#End Region

#Region "Write the DBDump and Errors files"

    Private Sub cmdSaveDBDump_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdSaveDBDump.Click
        Me.Cursor = Cursors.Default
        Do
            With sfd
                .Title = "Save the modified DBDump files"
                .FileName = m_CheckedCSV
                .Filter = "csv|*.csv|All Files|*.*"
                ' Cancel or an empty name abandons the save without writing anything.
                If .ShowDialog() <> DialogResult.Cancel AndAlso Len(.FileName) Then
                    m_CheckedCSV = .FileName
                Else
                    Exit Sub
                End If
            End With

            If My.Computer.FileSystem.FileExists(m_CheckedCSV) AndAlso _
                    (GetAttr(m_CheckedCSV) And FileAttribute.ReadOnly) Then
                ' The button flags OR to 5, which is the Retry/Cancel pair. Cancel abandons the
                ' save, and Retry reopens the save dialog.
                If MsgBox(m_CheckedCSV & vbCrLf & "is a write protected file.  You cannot save to it.", _
                        MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
                        "Error - ReadOnly file") = MsgBoxResult.Cancel Then Exit Sub
            Else
                Exit Do
            End If
        Loop
        My.Computer.Registry.SetValue(RegistryEntry, "CheckedCSVName", m_CheckedCSV)
        m_DBDump.WriteCSV(m_CheckedCSV, True)
        ' For example, "C:\out\plant.csv" gives "C:\out\plant_ERRORS.csv", because the text from
        ' the last dot onward is replaced.
        Dim ErrFiles As String = Strings.Left(m_CheckedCSV, InStrRev(m_CheckedCSV, ".") - 1) & "_ERRORS.csv"
        WriteErrorsCSV(ErrFiles)
    End Sub

    ''' <summary>
    ''' Retries opening the file until it succeeds or the user cancels, which returns False. It then
    ''' writes the sections in the same order they were checked.
    ''' </summary>
    Private Function WriteErrorsCSV(ByVal FileName As String) As Boolean
        Dim wtr As System.IO.StreamWriter
        Do
            Try
                wtr = New System.IO.StreamWriter(FileName) With {.NewLine = vbCrLf} ' Mono: WriteLine ends lines in LF
                Exit Do
            Catch ex As Exception
                ' The same flag combination as in cmdSaveDBDump_Click shows Retry and Cancel.
                ' Retry tries to open the file again.
                If MsgBox("Error attempting to write to " & vbCrLf & FileName & vbCrLf & vbCrLf & ex.Message, _
                        MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
                        "Error - DBDump output file") = MsgBoxResult.Cancel Then
                    Return False
                End If
            End Try
        Loop

        WriteErrors(wtr, "IOReal")
        WriteErrors(wtr, "IOInt")
        WriteErrors(wtr, "IODisc")
        WriteErrors(wtr, "IOMsg")

        wtr.Close()
        Return True
    End Function

    ''' <summary>
    ''' Writes the section's header with an extra leading ERROR_MESSAGE column, then only the lines
    ''' whose stored message is non-empty. The message goes first, in quotes, followed by the line's
    ''' fields with tab separators turned into commas.
    ''' </summary>
    Private Sub WriteErrors(ByRef wtr As System.IO.StreamWriter, ByVal SectionName As String)
        Dim sec As DBDumpSection = m_DBDump.Section(SectionName)
        wtr.WriteLine("""ERROR_MESSAGE""," & sec.HeaderLine)
        For i As Integer = 1 To sec.LineCount
            Dim msg As String = sec(CStr(i))
            If msg IsNot Nothing AndAlso msg.Length > 0 Then
                Dim line As String = Replace(sec.DataLine(i), vbTab, ",")
                wtr.WriteLine("""" & msg & """," & line)
            End If
        Next
    End Sub

#End Region

#Region "Change the Tab Pages"

    ''' <summary>
    ''' The report button is usable only with at least one access selected, and the label reports
    ''' the selection size.
    ''' </summary>
    Private Sub lvwAccesses_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles lvwAccesses.SelectedIndexChanged
        Select Case lvwAccesses.SelectedItems.Count
            Case 0
                cmdReadVELNORELReport.Enabled = False
                lblBlab.Text = "Select the InTouch Accesses to validate"
            Case 1
                cmdReadVELNORELReport.Enabled = True
                lblBlab.Text = "One Access selected"
            Case Else
                cmdReadVELNORELReport.Enabled = True
                If lvwAccesses.SelectedItems.Count = lvwAccesses.Items.Count Then
                    lblBlab.Text = "All Accesses selected"
                Else
                    lblBlab.Text = lvwAccesses.SelectedItems.Count & " Accesses selected"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets lvw, the list view used by the shared sort, copy and select-all handlers, by matching
    ''' the selected tab's caption. Any other caption leaves lvw as Nothing.
    ''' </summary>
    Private Sub tab_TabIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles tab.SelectedIndexChanged
        Dim TText As String = tab.SelectedTab.Text
        If TText = "Accesses" Then
            lvw = lvwAccesses
        ElseIf TText = "Points" Then
            lvw = lvwPoints
        ElseIf TText = "Subsystems" Then
            lvw = lvwSubsystems
        ElseIf TText = "Function Blocks" Then
            lvw = lvwFunctionBlocks
        ElseIf TText = "Devices" Then
            lvw = lvwDevices
        Else
            lvw = Nothing
        End If
    End Sub
#End Region

End Class
