Option Compare Text
Option Explicit On

Imports System.IO

Public Class frmRPTBlocks

    ''' <summary>
    ''' This path is relative to HKEY_LOCAL_MACHINE. Me_Load adds the hive prefix because
    ''' Registry.GetValue and SetValue need a full key path.
    ''' </summary>
    Private RegistryEntry As String = "Software\Contoso\Control Suite\RPTBlocks"


    ''' <summary>
    ''' Count holds the tally for the file being read and is reset after each file.
    ''' </summary>
    Private Class Block
        Public Type As String
        Public Count As Integer
    End Class

    ' Holds the full filename of the RPT file to examine.
    Private m_RPTFileName As String

    ' Holds the selected filename(s) that the user selects using the Browse button.
    Private m_RPTFileNames() As String

    ' Holds a list of the different blocks that have been found.
    Private m_BlockTypes As New Collection

    Private m_SortOrder As SortOrder = SortOrder.None
    Private m_SortColumn As Integer = 0

    Private Sub Me_Load(ByVal s As Object, ByVal e As EventArgs) Handles MyBase.Load


        ' Verify that the specified registry key exists.  It will be created 
        ' if necessary.  After a CreateSubKey, if a key already exists it 
        ' will exist when the call returns; if a key did not previously exist,
        ' it's created.
        My.Computer.Registry.LocalMachine.CreateSubKey(RegistryEntry).Close()

        ' Now read required value from the registry key.
        RegistryEntry = "HKEY_LOCAL_MACHINE\" & RegistryEntry

        If Len(Command) > 0 Then
            ' A file name has been specified on the command line.
            m_RPTFileName = Trim(Command)
            ' Matches only when the whole argument starts and ends with a double quote; both
            ' quotes are removed.
            If m_RPTFileName Like """*""" Then
                ' Strip the beginning and trailing double quote from the filename.
                m_RPTFileName = Mid(m_RPTFileName, 2, m_RPTFileName.Length - 2)
            End If

        Else
            ' Get the RPT file name from the registry.
            m_RPTFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""))
        End If

        ' Verify that the value in the registry makes sense (the Rpt file exists).
        If My.Computer.FileSystem.FileExists(m_RPTFileName) Then
            ' Me_Load does not read the file, so the table stays empty until Browse is used.
            txtRPTFileName.Text = m_RPTFileName
        End If

    End Sub

    Private Sub cmdBrowse_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdBrowse.Click

        ' Tell the OpenFileDialog where to start.
        With ofdRPTFile
            .FileName = txtRPTFileName.Text
            .Multiselect = True

            If .ShowDialog() = DialogResult.OK Then
                ' The first selected file is the one shown and remembered in the registry.
                m_RPTFileNames = .FileNames
                If m_RPTFileNames.Length < 1 Then
                    Return
                End If
                m_RPTFileName = .FileNames(0)
                txtRPTFileName.Text = m_RPTFileName

                ' Save the setting in the Registry.
                My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RPTFileName)

                ReadRPTFile()
            End If

        End With

    End Sub

    Private Function ReadRPTFile() As Boolean
        ' Called to read the contents of one or more RPT files.

        ' Make sure we start with a "clean slate".
        m_BlockTypes.Clear()

        ' This is the number of block types that already have a row in the list view.
        Dim MaxBlockCount As Integer = 0

        ' Rows must stay in collection order while they are added, and the columns are rebuilt.
        lvw.ListViewItemSorter = Nothing
        m_SortColumn = 0
        m_SortOrder = SortOrder.None

        lvw.Items.Clear()
        ' Clearing the columns also removes the designer's columns. The table is rebuilt with one
        ' column per file.
        lvw.Columns.Clear()

        ' Add the column to list the block types.
        lvw.Columns.Add(New ColumnHeader)
        lvw.Columns(0).Text = "Block Type"
        lvw.Columns(0).Width = 120
        lvw.Columns(0).Tag = 1

        ' Loop thru each file.  Find the different block types.  Count the number of GCMs for each block type.
        For FileIndex As Integer = 0 To m_RPTFileNames.Length - 1
            Dim FileName As String = ExtractFileNameFromPath(m_RPTFileNames(FileIndex))
            Me.Text = FileName

            ' Add first column for this file.
            lvw.Columns.Add(New ColumnHeader)
            lvw.Columns(lvw.Columns.Count - 1).Text = FileName
            lvw.Columns(lvw.Columns.Count - 1).Width = 60

            Dim reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_RPTFileNames(FileIndex))

            While Not reader.EndOfStream
                Dim str As String = SuperTrim(reader.ReadLine)

                ' A block is counted only when this line, a "TORRIDOR File " line and a "Type:" line
                ' follow each other. Option Compare Text makes these prefix checks
                ' case-insensitive.
                If Strings.Left(str, 15) = "Block data for " Then
                    If reader.EndOfStream Then Exit While
                    str = SuperTrim(reader.ReadLine)

                    If Strings.Left(str, 14) = "TORRIDOR File " Then
                        If reader.EndOfStream Then Exit While
                        str = SuperTrim(reader.ReadLine)

                        Dim Pos = InStr(str, ":")
                        If Pos > 0 Then
                            ' The type is the text before the first colon, upper-cased, and it
                            ' also serves as the collection key.
                            Dim BlockType As String = UCase$(Strings.Left(str, Pos - 1))
                            If m_BlockTypes.Contains(BlockType) Then
                                Dim MyBlock As Block = CType(m_BlockTypes(BlockType), Block)
                                MyBlock.Count += 1
                            Else
                                Dim myNewBlock As New Block
                                myNewBlock.Type = BlockType
                                myNewBlock.Count = 1
                                m_BlockTypes.Add(myNewBlock, BlockType)
                            End If
                        End If
                    End If
                End If
            End While

            reader.Close()

            ' The collection is 1-based and Add appends, so indexes above MaxBlockCount are
            ' exactly the types first seen in this file. List view rows therefore stay in
            ' collection order.
            For BlockTypeIndex As Integer = MaxBlockCount + 1 To m_BlockTypes.Count
                ' Add this newly found block type to the listview.
                Dim itm As ListViewItem = lvw.Items.Add(m_BlockTypes(BlockTypeIndex).Type)
            Next

            ' How many block types have been found?
            MaxBlockCount = m_BlockTypes.Count

            ' Set the count in the listview to zero.
            For BlockTypeIndex As Integer = 0 To m_BlockTypes.Count - 1
                Dim itm As ListViewItem = lvw.Items(BlockTypeIndex)
                ' Pads earlier file columns with "0" for a type first seen now, so this file's
                ' count lands in column FileIndex + 1. For example, a type first found in the
                ' third file has one subitem; two zeros are added, then its count.
                For SubItemIndex As Integer = itm.SubItems.Count To FileIndex
                    ' Add enough subitems.  Remember that the "block type" is the first item.
                    itm.SubItems.Add("0")
                Next
                ' The collection index is 1-based and the row index is 0-based.
                itm.SubItems.Add(m_BlockTypes(BlockTypeIndex + 1).Count)
                ' Resetting lets the next file count from zero while the type keeps its row and
                ' its collection position.
                m_BlockTypes.Item(BlockTypeIndex + 1).Count = 0
            Next

            Me.Show()

        Next

    End Function

    ''' <summary>
    ''' Keeps the text after the last path separator and, unless Extension is True, drops everything
    ''' from the last dot. For example, "C:\r\a.b.rpt" gives "a.b" on Windows.
    ''' </summary>
    Friend Function ExtractFileNameFromPath(ByVal FullPath As String, Optional ByVal Extension As Boolean = False) As String
        Dim FoundAt As Integer = InStrRev(FullPath, IO.Path.DirectorySeparatorChar)
        If FoundAt > 0 Then FullPath = Strings.Right(FullPath, Len(FullPath) - FoundAt)
        If Not Extension Then
            FoundAt = InStrRev(FullPath, ".")
            If FoundAt > 0 Then FullPath = Strings.Left(FullPath, FoundAt - 1)
        End If

        Return FullPath

    End Function

    ''' <summary>
    ''' Turns tabs into spaces, trims, then collapses runs of spaces until the length stops
    ''' changing. For example, "a    b" becomes "a  b", then "a b". Nothing or empty input gives "".
    ''' </summary>
    Private Function SuperTrim(ByVal str As String) As String
        If str Is Nothing OrElse str.Length < 1 Then
            Return ""
        End If

        ' Make sure that no tabs are present.
        str = Trim(Replace$(str, vbTab, " "))

        Dim PrevLen As Integer

        Do
            PrevLen = str.Length
            str = Replace(str, "  ", " ")
            If str Is Nothing Then Return ""
        Loop While PrevLen <> str.Length

        Return str

    End Function

    ''' <summary>
    ''' At least one value must be passed; an empty list fails at LongsIn(0).
    ''' </summary>
    Friend Function iMax(ByVal ParamArray LongsIn() As Integer) As Integer

        Dim UB As Integer = UBound(LongsIn)
        iMax = LongsIn(0)

        For Index As Integer = 1 To UB
            If LongsIn(Index) > iMax Then iMax = LongsIn(Index)
        Next

    End Function

    ''' <summary>
    ''' Returns the folder without its trailing backslash, or "" when there is none. For example,
    ''' "C:\r\a.rpt" gives "C:\r".
    ''' </summary>
    Friend Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String
        Dim FoundAt As Integer = InStrRev(FullFileName, "\")
        If FoundAt = 0 Then Return ""
        Return Strings.Left(FullFileName, FoundAt - 1)

    End Function

    Private Sub lvw_ColumnClick(ByVal s As Object, ByVal e As ColumnClickEventArgs) Handles lvw.ColumnClick

        ' Clicking the sorted column flips the direction; another column keeps the current
        ' direction.
        If e.Column = m_SortColumn Then
            ' Reverse the current sort direction for this column.
            m_SortOrder = CType(IIf(m_SortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending), SortOrder)
        End If

        ' Set the sort column to the new sort column.
        lvw.Columns(m_SortColumn).ImageKey = ""  'Remove the old image.	
        m_SortColumn = e.Column

        ' Draw the new sort arrow.
        lvw.Columns(e.Column).ImageKey = CStr(IIf(m_SortOrder = SortOrder.Ascending, "UpArrow", "DownArrow"))

        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object.
        lvw.ListViewItemSorter = New ListViewItemComparer(m_SortColumn, m_SortOrder)

    End Sub

    Private Sub cmdCopy_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdCopy.Click

        Me.Cursor = Cursors.WaitCursor

        Dim buf As New System.Text.StringBuilder

        ' Copy the column headers.
        For ColIndex As Integer = 0 To lvw.Columns.Count - 1
            ' Zero-width columns are left out. Every copied cell, including the last, is followed
            ' by a tab.
            If lvw.Columns(ColIndex).Width > 0 Then
                buf.Append(lvw.Columns(ColIndex).Text & vbTab)
            End If
        Next

        buf.Append(vbCrLf)

        For ItemIndex As Integer = 0 To lvw.Items.Count - 1
            With lvw.Items(ItemIndex).SubItems
                For SubItemIndex As Integer = 0 To .Count - 1
                    If lvw.Columns(SubItemIndex).Width > 0 Then
                        buf.Append(lvw.Items(ItemIndex).SubItems(SubItemIndex).Text & vbTab)
                    End If
                Next
            End With
            buf.Append(vbCrLf)
        Next

        My.Computer.Clipboard.SetText(buf.ToString)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdExit_Click(s As Object, e As EventArgs) Handles cmdExit.Click
        End
    End Sub
End Class
