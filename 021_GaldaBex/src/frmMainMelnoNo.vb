''' <summary>
''' Reads a comma-separated report chosen by the user and lists each Channel row with a count of the
''' AppDevice rows whose object path falls under that channel's path, then appends a Total row. The
''' user can also sort by a column and copy the visible columns to the clipboard. The last chosen
''' file is remembered in the current user's registry: it is read at load and saved after each
''' selection. Me_Load must run before cmdBrowse_Click, because it turns RegistryEntry into the full
''' key name that GetValue and SetValue need.
''' </summary>
Public Class frmMainMelnoNo
    ''' <summary>
    ''' Holds a subkey under HKEY_CURRENT_USER until Me_Load prefixes the hive name to it.
    ''' </summary>
    Private RegistryEntry As String = "Software\ExampleCo\Control Suite\MelnoNo"
    Private m_RptFileName As String
    ''' <summary>
    ''' Starts as SortOrder.None with column 0 as the sort column, so a first click on column 0
    ''' sorts Ascending, while a first click on any other column keeps None until that column is
    ''' clicked again.
    ''' </summary>
    Private m_SortOrder As System.Windows.Forms.SortOrder = 0
    Private m_SortColumn As Integer = 0


    Private Sub Me_Load(ByVal s As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Creating the key first means GetValue finds it and returns the "" default, rather than
        ' Nothing, when no file has been saved yet.
        My.Computer.Registry.CurrentUser.CreateSubKey(RegistryEntry).Close()
        RegistryEntry = "HKEY_CURRENT_USER\" & RegistryEntry

        m_RptFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""))

        Me.Show()
    End Sub  'Me_Load

    Private Sub cmdBrowse_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Dim i As Object
        Dim sr As System.IO.StreamReader
        Dim CollisionDevices As Integer
        Dim s1 As String

        With ofd
            .FileName = m_RptFileName
            .Filter = "CSV|*.CSV|All Files|*.*"
            ' On Cancel or an empty name, answering Yes ends the application and answering No
            ' leaves without reading anything.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then
                If MsgBox("No file was selected.  Are you giving up?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then End
                Exit Sub
            Else
                m_RptFileName = .FileName
                My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RptFileName)
            End If

            Me.Update()
        End With

        sr = My.Computer.FileSystem.OpenTextFileReader(m_RptFileName)
        Dim lvi As ListViewItem

        cmdBrowse.Text = "Reading VELNOREL Report"
        cmdBrowse.Enabled = False
        lvw.Items.Clear()

        ' These are field indices taken from the latest "H" header row, and they stay -1 until a
        ' header has been seen.
        Dim lvwName As Integer = -1
        Dim lvwObjectType As Integer = -1
        Dim lvwObjectPath As Integer = -1
        ' Holds a line that the inner loop read but found was not an "O" row, so the outer loop
        ' handles it next instead of dropping it.
        Dim sPending As String = Nothing

        Try
        Do While sPending IsNot Nothing OrElse Not sr.EndOfStream
            Dim sLine As String = If(sPending, Trim(sr.ReadLine()))
            sPending = Nothing

            If sLine.Length Then
                Dim sa As String() = Split(sLine, ",")
                ' An "H" row names its columns, and the "O" rows that follow are read by those
                ' positions; any other row outside a header block is skipped.
                If sa(0) = "H" Then
                    Dim j As Integer
                    lvwName = -1
                    lvwObjectType = -1
                    lvwObjectPath = -1
                    For j = 0 To sa.Length - 1
                        If sa(j) = "(ObjectType)" Then
                            lvwObjectType = j
                        ElseIf sa(j) = "Name" Then
                            lvwName = j
                        ElseIf sa(j) = "(ObjectPath)" Then
                            lvwObjectPath = j
                        End If
                    Next
                    With lvw
                        Do While Not sr.EndOfStream
                            sLine = Trim(sr.ReadLine())
                            sa = Split(sLine, ",")
                            If sa(0) <> "O" Then
                                sPending = sLine
                                Exit Do
                            End If
                            If sa(lvwObjectType) = "Channel" Then
                                ' Each Channel becomes a row holding its name, a count starting at
                                ' "0" and its object path in subitem 2.
                                lvi = .Items.Add(sa(lvwName))
                                lvi.SubItems.Add("0")
                                lvi.SubItems.Add(sa(lvwObjectPath))
                            ElseIf sa(lvwObjectType) = "AppDevice" Then
                                s1 = sa(lvwObjectPath)

                                ' An AppDevice is counted against the first channel whose path
                                ' plus ".AppDevice-" starts its own path. For example, path
                                ' "A.B.AppDevice-3" matches channel "A.B" and raises its count
                                ' from "0" to "1". A device with no matching channel is not
                                ' counted.
                                For Each lvi In .Items
                                    Dim s2 As String = lvi.SubItems(2).Text & ".AppDevice-"

                                    If Strings.Left(s1, s2.Length) = s2 Then
                                        lvi.SubItems(1).Text = CStr(CDbl(lvi.SubItems(1).Text) + 1)

                                        Exit For
                                    End If
                                Next
                            End If
                        Loop
                    End With
                End If
            End If
        Loop
        Finally
            ' Runs even if a row throws, so the file is closed and the button is re-enabled.
            sr.Close()
            cmdBrowse.Text = "Browse for VELNOREL Report"
            cmdBrowse.Enabled = True
        End Try

        ' Sums the count column by late-bound conversion of its text; the Total row is added only
        ' after the sum, so it is not counted in itself.
        CollisionDevices = 0
        For Each i In lvw.Items
            CollisionDevices += i.SubItems(1).Text
        Next

        lvw.Items.Add("Total").SubItems.Add(CStr(CollisionDevices))
    End Sub  'cmdBrowse_Click

    ' Handle the user clicking on a column header.
    'Sorted Manually instead of using sorting mechanism provided by control
    Private Sub lvw_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvw.ColumnClick
        Me.SortColumnClick(CType(s, ListView), m_SortColumn, e.Column, m_SortOrder)
    End Sub  'lvw_ColumnClick

    ''' <summary>
    ''' The ByRef parameters write the new column and order back to the form's fields. Assigning
    ''' ListViewItemSorter makes the ListView re-sort its items with the new comparer.
    ''' </summary>
    Private Sub SortColumnClick(ByRef lvw As ListView, ByRef OldSortColumn As Integer, ByVal NewSortColumn As Integer, ByRef OldSortOrder As SortOrder)
        'If Sorted on same column then reverse order.  Otherwise use old order. (default of 0 = none)
        If NewSortColumn = OldSortColumn Then OldSortOrder = IIf(OldSortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
        'Save value for next time
        OldSortColumn = NewSortColumn
        '  Sort the items.
        lvw.ListViewItemSorter = New ListViewItemComparer(OldSortColumn, OldSortOrder)
    End Sub  'SortColumnClick

    Private Sub lvw_MouseDown(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right AndAlso lvw.Items.Count > 0 Then
            ' The copy menu is attached only after a right-click on a list that has rows.
            Dim mi As New MenuItem("Copy Results to Clipboard", New EventHandler(AddressOf mnuItemCopyRPT_Click))
            lvw.ContextMenu = New ContextMenu(New MenuItem() {mi})
        End If
    End Sub  'lvw_MouseDown

    Private Sub mnuItemCopyRPT_Click(ByVal s As Object, ByVal e As EventArgs)
        Dim i As Integer

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim sb As New System.Text.StringBuilder
        'Copy Column Headers of items that are visible
        '   Columns 0 thru Count-1
        '   Subitems 0 thru Count-1
        For i = 0 To lvw.Columns.Count - 1
            ' A column of zero width counts as hidden and is skipped. Every copied cell is
            ' followed by a tab, so each line ends with one.
            If lvw.Columns(i).Width > 0 Then sb.Append(lvw.Columns(i).Text + vbTab)
        Next i
        sb.Append(ControlChars.CrLf)

        'Copy Items from 0 thru Count-1.  
        'Copy subitems that are visible from 0 thru subitem count-1
        'Don't need to test in column loop, but can't be sure new columns were not added to the items.
        For i = 0 To lvw.Items.Count - 1
            With lvw.Items(i).SubItems
                For j As Integer = 0 To .Count - 1
                    ' Widths are checked by subitem index, so the Total row, which has two
                    ' subitems, contributes at most its first two cells.
                    If lvw.Columns(j).Width > 0 Then sb.Append(lvw.Items(i).SubItems(j).Text + vbTab)
                Next j
                sb.Append(ControlChars.CrLf)
            End With
        Next i

        My.Computer.Clipboard.SetText(sb.ToString())

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub 'mnuItemCopyRPT_Click
End Class
