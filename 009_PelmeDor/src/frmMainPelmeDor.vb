' Cross-references controller tags from a DBDump CSV with the windows listed in a print-output
' text file. Browsing for the CSV reads four IO sections and files each tag whose ItemName matches
' E:###.TORRIDOR_##.* under a controller named N###G##, and also in an index keyed by tag name.
' The print file can only be chosen after that, because its parser looks words up in that index to
' attach tags to each window. Clicking a controller or a window lists its tags on the second tab
' page, and column clicks sort any of the four lists. Option Compare Text makes Like and InStrRev
' case-insensitive.
Option Compare Text

Public Class frmMainPelmeDor
    Dim RegistryEntry As String = "Software\ExampleVendor\Control Suite\PelmeDor"
    Dim m_DBDumpCSV As String
    Dim m_PrintFile As String

    Private Class ITWindow
        Friend Name As String
        Friend NW8Tags As New Collection
        Friend Sub New(WindowName As String)
            Name = WindowName
        End Sub
    End Class

    Private Class TORRIDOR
        Friend Name As String
        Friend NW8Tags As New Collection
        Friend Sub New(WindowName As String)
            Name = WindowName
        End Sub
    End Class

    Private Class NW8Tag
        Friend TagName As String
        Friend ItemName As String
        Friend Type As String
    End Class

    Private Sub Me_Load(s As Object, e As EventArgs) Handles Me.Load
        ' Open the key
        My.Computer.Registry.CurrentUser.CreateSubKey(RegistryEntry).Close()
        ' From here on the path carries the hive name, because My.Computer.Registry.GetValue and
        ' SetValue need a full key path.
        RegistryEntry = "HKEY_CURRENT_USER\" & RegistryEntry

        ' Retrieve last filenames
        m_DBDumpCSV = My.Computer.Registry.GetValue(RegistryEntry, "DBDumpName", "")
        m_PrintFile = My.Computer.Registry.GetValue(RegistryEntry, "PrintFile", "")
        txtDBDumpFile.Text = m_DBDumpCSV
        Show()
    End Sub

    Private m_DBDump As New DBDump
    Private Sub cmdBrowseForDBDump_Click(s As Object, e As EventArgs) Handles cmdBrowseForDBDump.Click
        With ofd
            .Title = "Select the DBDump file from the InTouch application"
            ' The dialog starts on the last file's name without its extension, in that file's
            ' folder.
            .FileName = ExtractFileNameFromPath(m_DBDumpCSV, False)
            .InitialDirectory = ExtractPathFromFullFileName(m_DBDumpCSV)
            .Filter = "CSV|*.CSV|All Files|*.*"
            ' A cancelled dialog leaves the stored path, the CSV data and the lists unchanged.
            If .ShowDialog = DialogResult.Cancel OrElse Len(.FileName) = 0 Then Me.Cursor = Cursors.Default : Exit Sub
            m_DBDumpCSV = .FileName
            txtDBDumpFile.Text = m_DBDumpCSV
            My.Computer.Registry.SetValue(RegistryEntry, "DBDumpName", m_DBDumpCSV)
        End With
        Update()
        m_DBDump.ReadCSV(m_DBDumpCSV)

        Me.Cursor = Cursors.WaitCursor

        Try
            ' Retrieve controllers
            m_GCMs = New Collection
            m_AllTagNames = New Collection
            lblGCMs.Text = ""
            ' FindTORRIDORTagsByType returns True whether or not the section exists, so all four
            ' section types are scanned in this order.
            If Not FindTORRIDORTagsByType("IODisc") Then Exit Sub
            If Not FindTORRIDORTagsByType("IOReal") Then Exit Sub
            If Not FindTORRIDORTagsByType("IOInt") Then Exit Sub
            If Not FindTORRIDORTagsByType("IOMsg") Then Exit Sub
            lvwGCMs.Items.Clear()
            lvwGCMs.ListViewItemSorter = Nothing
            ' With no matching controllers the sub exits here, and the print-file controls stay
            ' disabled.
            If m_GCMs.Count <= 0 Then Exit Sub
            Dim nt As Integer = 0, cwTags As Integer
            Dim cwController As TORRIDOR
            For Each vb As Object In m_GCMs
                cwController = DirectCast(vb, TORRIDOR)
                cwTags = cwController.NW8Tags.Count
                ' The second column holds that controller's tag count, and nt adds up the same
                ' counts for the summary label.
                lvwGCMs.Items.Add(cwController.Name).SubItems.Add(cwTags)
                nt += cwTags
            Next
            lblGCMs.Text = m_GCMs.Count & " GCMs, " & nt & " Tags"
            lvwGCMs.Enabled = True
            Me.Cursor = Cursors.Default
        Catch eX As Exception
        End Try

        ' Enable use of the second file
        lblApplicationPrintFile.Enabled = True
        txtApplicationPrintFile.Enabled = True
        cmdBrowseForApplicationPrintFile.Enabled = True
        txtApplicationPrintFile.Text = m_PrintFile
    End Sub

    Private m_AllTagNames As Collection
    Private m_GCMs As Collection
    ''' <summary>
    ''' A missing section (Nothing) adds no tags. Each matching line becomes one NW8Tag that is
    ''' stored twice: under its controller and in m_AllTagNames keyed by tag name. Lines whose
    ''' ItemName fails the GetTORRIDORName pattern are skipped.
    ''' </summary>
    Private Function FindTORRIDORTagsByType(SectionName As String) As Boolean
        Dim Section As DBDumpSection = m_DBDump(SectionName)
        If Not Section Is Nothing Then
            Dim L As Integer, ItemName As String, TagName As String
            ' Section lines are read from 1 up to LineCount.
            For L = 1 To Section.LineCount
                Dim Line As String = Section(L)
                TagName = Section.GetDataItem(Line, "Tagname")
                ItemName = Section.GetDataItem(Line, "ItemName")
                Dim NW8Tag As New NW8Tag
                With NW8Tag
                    Dim TORRIDORName = GetTORRIDORName(ItemName)
                    If TORRIDORName.Length > 0 Then
                        .TagName = TagName
                        ' Keeps everything after a fixed 20-character prefix, so
                        ' "E:001.TORRIDOR_02.LCM_03.AI5" becomes "AI5". GetTORRIDORName checks only the part
                        ' up to TORRIDOR_##, not the LCM digits.
                        .ItemName = UCase(Mid(ItemName, "E:###.TORRIDOR_##.LCM_##.".Length + 1))
                        .Type = SectionName
                        ' The first tag seen for a controller creates its TORRIDOR entry, keyed by
                        ' the derived name, and later tags join that same entry.
                        If Not m_GCMs.Contains(TORRIDORName) Then
                            m_GCMs.Add(New TORRIDOR(TORRIDORName), TORRIDORName)
                        End If
                        Dim TORRIDOR As TORRIDOR = DirectCast(m_GCMs(TORRIDORName), TORRIDOR)
                        TORRIDOR.NW8Tags.Add(NW8Tag)
                        ' The print-file parser later matches words against these keys. VB
                        ' Collection keys ignore case.
                        m_AllTagNames.Add(NW8Tag, TagName)
                    End If
                End With
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs on mouse-up, not on a selection change. It uses the first selected item, which is also
    ''' the key into m_GCMs.
    ''' </summary>
    Private Sub lvwGCMs_SelectedIndexChanged(s As Object, e As EventArgs) Handles lvwGCMs.MouseUp
        If lvwGCMs.SelectedItems.Count < 1 Then Exit Sub
        lvwTagsByController.Items.Clear()
        lvwTagsByController.ListViewItemSorter = Nothing
        Dim TORRIDORName As String = lvwGCMs.SelectedItems(0).Text
        Dim TORRIDOR As TORRIDOR = DirectCast(m_GCMs(TORRIDORName), TORRIDOR)
        Dim lvwTag As ListViewItem
        For Each NW8Tag As NW8Tag In TORRIDOR.NW8Tags
            lvwTag = lvwTagsByController.Items.Add(NW8Tag.TagName)
            lvwTag.SubItems.Add(NW8Tag.Type)
            lvwTag.SubItems.Add(NW8Tag.ItemName)
        Next
        ' The second tab page is renamed to the controller and brought to the front.
        tabGCMS.TabPages.Item(1).Text = TORRIDORName
        tabGCMS.SelectedTab = tabGCMS.TabPages.Item(1)
    End Sub

    Private Sub lvwWindows_MouseUp(s As Object, e As EventArgs) Handles lvwWindows.MouseUp
        ' Needs exactly one selected window. The item text is the key into m_Windows.
        If lvwWindows.SelectedItems.Count <> 1 Then Exit Sub
        lvwTagsByWindow.Items.Clear()
        lvwTagsByWindow.ListViewItemSorter = Nothing
        Dim WindowName As String = lvwWindows.SelectedItems(0).Text
        Dim Window As ITWindow = DirectCast(m_Windows(WindowName), ITWindow)
        Dim lvwTag As ListViewItem
        For Each NW8Tag As NW8Tag In Window.NW8Tags
            lvwTag = lvwTagsByWindow.Items.Add(NW8Tag.TagName)
            lvwTag.SubItems.Add(NW8Tag.Type)
            lvwTag.SubItems.Add(NW8Tag.ItemName)
        Next
        tabWindows.TabPages.Item(1).Text = WindowName
        tabWindows.SelectedTab = tabWindows.TabPages.Item(1)
    End Sub

    Private Function GetTORRIDORName(ItemName As String) As String
        ' Like is case-insensitive under Option Compare Text. "E:012.TORRIDOR_03.LCM_1" gives
        ' "N012G03".
        If ItemName Like "E:###.TORRIDOR_##.*" Then
            ' ItemName will be in the form of 
            '   E:000.TORRIDOR_00.LCM_0

            ' Return what will be displayed in the VPN Address column in the Controller Status window
            ' TORRIDOR_## will be translated into G## and the LCM will be eliminated

            Return "N" & Mid(ItemName, 3, 3) & "G" & Mid(ItemName, "E:###.TORRIDOR_".Length + 1, 2)
        End If
        ' An empty result tells the caller to skip the line.
        Return ""
    End Function
    ' ===================================================================================
    ' Procedure:    lvwWindows_ColumnClick
    ' Access:       Private
    ' Description:  Default ColumnClick event handler for sortable ListViews.
    ' Parameters:   s   - Sender (the ListView control)
    '               e   - EventArgs.
    ' Returns:      None.
    ' ===================================================================================
    Private Sub lvwWindows_ColumnClick(ByVal s As Object, ByVal e As ColumnClickEventArgs) _
    Handles lvwTagsByWindow.ColumnClick, lvwGCMs.ColumnClick, lvwWindows.ColumnClick, _
    lvwTagsByController.ColumnClick

        ' Get the object that initiated this event (a ListView)
        m_lvw = s
        ' The ListView's Tag must hold an integer from 0 to 4. It picks that list's slot in
        ' m_SortOrder and m_SortColumn, so each list keeps its own sort state.
        Dim ColIndex As Integer = CInt(m_lvw.Tag)

        ' Was the clicked column the same as the last sorted column?
        Dim LastCol As Integer = m_SortColumn(ColIndex)
        Dim ThisCol As Integer = e.Column
        ' Clicking the same column again flips the direction, and a new column keeps the list's
        ' current direction. With the initial None order, a first click on column 0 gives
        ' Ascending, and a first click on another column shows DownArrow while the order stays
        ' None.
        If ThisCol = LastCol Then
            m_SortOrder(ColIndex) = CInt(IIf(m_SortOrder(ColIndex) = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending))
        End If

        ' Set Images to indicate the sorting order and reset the column's size
        m_lvw.Columns.Item(LastCol).ImageKey = "NoArrow"
        ' The old column's arrow is cleared before the new one is set, so when both are the same
        ' column, the arrow ends up showing.
        m_lvw.Columns.Item(ThisCol).ImageKey = CStr(IIf(m_SortOrder(ColIndex) = SortOrder.Ascending, "UpArrow", "DownArrow"))

        ' Save the changes in the form object
        LastCol = ThisCol

        m_SortColumn(ColIndex) = ThisCol

        ' Assigning a new sorter makes the ListView re-sort right away.
        m_lvw.ListViewItemSorter = New ListViewItemComparer(m_SortColumn(ColIndex), m_SortOrder(ColIndex))
    End Sub     ' End: lvwWindows_ColumnClick
    ''' <summary>
    ''' Five slots, indexed by ListView Tag. Defaults are SortOrder.None (0) and column 0.
    ''' </summary>
    Private m_SortOrder(4) As SortOrder, m_SortColumn(4) As Integer, m_lvw As ListView

    Private m_Windows As Collection
    Private Sub cmdBrowseForApplicationPrintFile_Click(s As Object, e As EventArgs) Handles cmdBrowseForApplicationPrintFile.Click
        Dim Buffer As String
        With ofd2
            .Title = "Select the InTouch Print command output"
            .FileName = ExtractFileNameFromPath(m_PrintFile, False)
            .InitialDirectory = ExtractPathFromFullFileName(m_PrintFile)
            .Filter = "TXT|*.txt|All Files|*.*"
            If .ShowDialog = DialogResult.Cancel OrElse Len(.FileName) = 0 Then Me.Cursor = Cursors.Default : Exit Sub
            m_PrintFile = .FileName
            txtApplicationPrintFile.Text = m_PrintFile
            My.Computer.Registry.SetValue(RegistryEntry, "PrintFile", m_PrintFile)
        End With
        Me.Cursor = Cursors.WaitCursor

        Dim ct As Integer = 0
        lblWindows.Text = ""
        ' Re-anchors the label's right edge to SplitContainer1's right edge using its current
        ' width. This is repeated after the final text is set.
        lblWindows.Left = SplitContainer1.Right - lblWindows.Width

        m_Windows = New Collection
        lvwWindows.Items.Clear()
        Dim SR As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_PrintFile)
        Dim WindowName As String = ""
        While Not SR.EndOfStream
            Buffer = Trim(SR.ReadLine)
            ' A header line starts a window block. The tag lines that follow run until the first
            ' blank line or the end of the file.
            If Buffer.StartsWith("Database entries used in ") Then
                ' This is the window start, 
                WindowName = Mid(Buffer, 27)
                WindowName = Microsoft.VisualBasic.Left(WindowName, WindowName.Length - 1)
                WindowName = Trim(WindowName)

                ' Loop until either End of File or non-blank line
                Dim NW8Tags As New Collection
                Do While True
                    Buffer = Trim(SR.ReadLine)
                    ' At the end of the file ReadLine gives Nothing, which Trim turns into an empty line.
                    If Trim(Buffer).Length = 0 Then Exit Do   ' End of Section found
                    ' The line is split on single spaces. Only the first and last words are looked
                    ' up as tag names, and any words in between are ignored.
                    Dim Items() = Split(Buffer, " ")
                    If Items.Count = 0 Then
                        ' Impossible, but...
                    End If
                    Dim Item1 As String = Items(0)
                    If m_AllTagNames.Contains(Item1) Then NW8Tags.Add(m_AllTagNames(Item1), Item1)

                    If Items.Count > 1 Then
                        Dim Item2 As String = Items(Items.Count - 1)
                        If m_AllTagNames.Contains(Item2) Then NW8Tags.Add(m_AllTagNames(Item2), Item2)
                    End If
                Loop
                ' Windows with no known tags are left out of the list and the totals, but they are
                ' still stored in m_Windows.
                If NW8Tags.Count > 0 Then
                    lvwWindows.Items.Add(WindowName).SubItems.Add(NW8Tags.Count)
                    ct += NW8Tags.Count
                End If
                Dim oWin As New ITWindow(WindowName)
                oWin.NW8Tags = NW8Tags
                m_Windows.Add(oWin, WindowName)
            End If
        End While
        lblWindows.Text = lvwWindows.Items.Count & " Windows, " & ct & " Tags"
        lblWindows.Left = SplitContainer1.Right - lblWindows.Width

        Me.Cursor = Cursors.Default
    End Sub
    Friend Function ExtractPathFromFullFileName(FullFileName As String) As String
        ' "C:\a\b.csv" gives "C:\a". A name with no backslash gives "".
        Dim pos As Integer = InStrRev(FullFileName, "\")
        If pos = 0 Then Return ""
        Return Microsoft.VisualBasic.Left(FullFileName, pos - 1)
    End Function

    Private Sub lvw_KeyPress(s As Object, e As KeyPressEventArgs) Handles lvwGCMs.KeyPress
        m_lvw = s
        ' Don't allow any key for keyboard access to columns
        e.Handled = True
    End Sub

    ''' <summary>
    ''' "C:\a\b.tar.gz" gives "b.tar" when Extension is False, and "b.tar.gz" when it is True. Only
    ''' the text after the last backslash is kept, and then only the text before the last dot.
    ''' </summary>
    Friend Function ExtractFileNameFromPath(FullPath As String, Optional Extension As Boolean = False) As String
        Dim pos As Integer
        ExtractFileNameFromPath = FullPath
        pos = InStrRev(ExtractFileNameFromPath, "\")
        If pos > 0 Then ExtractFileNameFromPath = _
            Microsoft.VisualBasic.Right(ExtractFileNameFromPath, Len(ExtractFileNameFromPath) - pos)
        If Not Extension Then
            ' Strip off file extension
            pos = InStrRev(ExtractFileNameFromPath, ".")
            If pos > 0 Then ExtractFileNameFromPath = Microsoft.VisualBasic.Left(ExtractFileNameFromPath, pos - 1)
        End If
    End Function

    ''' <summary>
    ''' Both patterns need a colon, so ary(0) and ary(1) exist. Each side is reduced to its first
    ''' run of digits, then padded with zeros to three and two digits. Any other input gives "".
    ''' </summary>
    Private Function CheckTORRIDOR(OrigPanelID As String) As String
        ' "NET01:TORRIDOR02" and "N1:G2" both give "N001G02". The second pattern allows only one digit
        ' after G.
        If OrigPanelID Like "NET##:TORRIDOR##" Or OrigPanelID Like "N#*:G#" Then
            ' OK
            Dim ary() As String = Split(OrigPanelID, ":")
            Dim NET As String = Format(FirstInteger(ary(0)), "000")
            Dim TORRIDOR As String = Format(FirstInteger(ary(1)), "00")
            Return "N" & NET & "G" & TORRIDOR
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Drops characters until the first one that IsNumeric accepts, then lets Val read the leading
    ''' number: "TORRIDOR02" gives 2. A string with no digits ends up as "", and Val returns 0 for
    ''' it.
    ''' </summary>
    Public Function FirstInteger(str As String) As Long
        Do While str.Length > 0
            If IsNumeric(Microsoft.VisualBasic.Left(str, 1)) Then Exit Do ' Exit on first digit in the string
            str = Mid(str, 2)                       ' Strip off the first character
        Loop
        Return Val(str)
    End Function
End Class
