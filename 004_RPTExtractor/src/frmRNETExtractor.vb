Option Compare Text
Option Explicit On
Imports System.IO
Imports System.Text
Partial Public Class frmRNETExtractor
    Dim RegistryEntry As String = "Software\ExampleVendor\Control Suite\RPTReport"
    ' For sorting columns
    Private m_SortOrder As SortOrder = SortOrder.None
    Private m_SortColumn As Integer = 0

    Private m_RPTFileName As String     ' Path and file name of the RPT file
    ' *************************************************************************
    ' ** GCMs: Collecton object, containing:
    ' **     GCMname (unique key), 
    ' **     value: Collecton object containing:
    ' **            point name (unique key)
    ' *************************************************************************
    Dim m_GCMs As Collection

    ' *************************************************************************
    ' ** Mange the form's loading
    ' *************************************************************************
    Private Sub Me_Load(ByVal s As Object, ByVal e As EventArgs) Handles Me.Load
        ' This makes sure the key exists. GetValue and SetValue below need the full name including
        ' the hive.
        My.Computer.Registry.LocalMachine.CreateSubKey(RegistryEntry).Close()
        RegistryEntry = "HKEY_LOCAL_MACHINE\" & RegistryEntry
        ' *********************************************************************
        ' ** Get full path and name of the .rpt file to work with
        ' *********************************************************************
        If Len(Command()) > 0 Then
            m_RPTFileName = Trim(Command())
            ' A quoted argument such as "C:\x\a.rpt" is stripped of its surrounding quotes.
            If m_RPTFileName Like """*""" Then
                m_RPTFileName = Mid(m_RPTFileName, 2, m_RPTFileName.Length - 2)
            End If
        Else
            ' With no argument, the last file chosen is used. A missing value gives an empty path,
            ' which fails the existence check.
            m_RPTFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""))
        End If

        If My.Computer.FileSystem.FileExists(m_RPTFileName) Then
            txtRPTFileName.Text = m_RPTFileName
            ReadRPTFile()
        Else
            ' With no usable file, the browse dialog opens at once.
            cmdBrowse_Click(cmdBrowse, e)
        End If

    End Sub
#Region " Browse for the .rpt file to use "
    ' *************************************************************************
    ' ** Browse for the .rpt file
    ' *************************************************************************
    Private Sub cmdBrowse_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        With ofdRPTFile
            .FileName = txtRPTFileName.Text
            If .ShowDialog() = DialogResult.OK Then
                ' *************************************************************
                ' ** Read the newly selected .rpt file
                ' *************************************************************
                m_RPTFileName = .FileName
                txtRPTFileName.Text = m_RPTFileName
                ' This saves the chosen file for the next start without an argument.
                My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RPTFileName)
                ReadRPTFile()
            End If
        End With
    End Sub
    ' *************************************************************************
    ' ** This routine will ectract the file name from a path string.  The
    ' ** file name can include or exclude the extension, depending on whether
    ' ** or not the extension is desired to be kept.
    ' *************************************************************************
    Friend Function ExtractFileNameFromPath(ByVal FullPath As String, _
                                            Optional ByVal Extension As Boolean = False) As String
        Dim i As Integer    ' Used whereever

        ' *********************************************************************
        ' ** Extract the file name form the path
        ' *********************************************************************
        i = InStrRev(FullPath, IO.Path.DirectorySeparatorChar)
        If i > 0 Then
            ' "C:\x\b.rpt" becomes "b.rpt". Without a path separator the text is kept as it is.
            FullPath = Strings.Right(FullPath, Len(FullPath) - i)
        End If
        ' *********************************************************************
        ' ** Extract the file name without the extension
        ' *********************************************************************
        If Not Extension Then
            i = InStrRev(FullPath, ".")
            ' "b.rpt" becomes "b". The folder part is already gone, so a dot in a folder name is
            ' never used.
            If i > 0 Then FullPath = Strings.Left(FullPath, i - 1)
        End If
        ' *********************************************************************
        ' ** Return value
        ' *********************************************************************
        Return FullPath
    End Function
    ' *************************************************************************
    ' ** Read and process the selected .RPT file
    ' *************************************************************************
    Private Function ReadRPTFile() As Boolean
        ' *********************************************************************
        ' ** Clear the module-level GCMs collection
        ' *********************************************************************
        m_GCMs = New Collection
        ' *********************************************************************
        ' ** Loop through the file to record all the points in the file
        ' *********************************************************************
        Dim RptFile As StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_RPTFileName)
        Dim iAnalogValue As Integer = 0                         ' If non-zero: This is an AV# row to use in output
        Dim iDigitalValue As Integer = 0                        ' If non-zero: This is an DV# row to use in output
        Dim strLCM As String = ""                               ' LCM # that belongs to the data for Block
        Dim strOutputName As String = Space(21)                 ' Name of the OUTPUT data for current TORRIDOR: Block
        Dim i As Integer                                        ' General purpose integer 

        Dim strRptLine As String                                ' Particular line from the .rpt file
        Dim strBlockName As String = Space(21)                  ' Name of the current block
        Dim strDataType As String = "  "                        ' "DV":Digital value, "AV":Analog Value, else unknown and ignored
        Dim strGCNum As String = "      "                       ' TORRIDOR Number # 01 - 50, or else it is undefined and to be ignored
        Dim lvwPoint As ListViewItem                            ' One row in the listview (POINTs section report)
        Dim strNodeAddress As String = Space(21)                ' Name of the node address data for current TORRIDOR: Block
        Dim strError As String = ""                             ' Note any errors in patsing that we really want to report
        Dim bEndOfFile As Boolean = False
        ' *********************************************************************
        ' ** Clear the listview display
        ' *********************************************************************
        Text = ExtractFileNameFromPath(m_RPTFileName)
        lvw.Items.Clear()
        ' The form caption and the first column header both show the report name without its
        ' extension.
        lvw.Columns(0).Text = Text
        ' *********************************************************************
        ' ** Read the file and record all the information
        ' *********************************************************************
        Do Until bEndOfFile
            ' bEndOfFile lets the sentinel line be used only once, so the loop ends right after
            ' the last block is flushed.
            If RptFile.EndOfStream Then
                ' ************************************************************
                ' ** Force the last line of the report to reach the
                ' ** blank test below so that the last row of data gets 
                ' ** processed!!!
                ' ************************************************************
                strRptLine = "Block data for nothing, really."
                bEndOfFile = True
            Else
                strRptLine = RptFile.ReadLine()
            End If
            strRptLine = Trim(Replace(strRptLine, vbTab, " "))
            ' A block's row is written only when the next "Block data for" line arrives, because
            ' its fields are gathered from the lines in between. Option Compare Text makes these
            ' tests case-insensitive.
            If Strings.Left(strRptLine, 15) = "Block data for " Then
                ' ********************************************************
                ' ** If a particular torridor was completed, we can now note
                ' ** its information
                ' ********************************************************
                ' *********************************************************************
                ' ** Output the latest point
                ' *********************************************************************
                If Strings.Left(strBlockName, 4) = "RNET" OrElse Strings.Left(strBlockName, 4) = "RLCM" OrElse Strings.Left(strBlockName, 4) = "POLL" Then
                    strError = "*** ERROR *** "
                    Dim strAVDV As String = ""
                    ' When both numbers are set, the DV number wins over the AV number.
                    If iDigitalValue > 0 Then
                        strAVDV = "DV" & iDigitalValue
                    ElseIf iAnalogValue > 0 Then
                        strAVDV = "AV" & iAnalogValue
                    End If
                    If strAVDV = "" Then
                        strError = "NO AV or DV # "
                    ElseIf IsNumeric(strGCNum) AndAlso Int(strGCNum) > 0 Then
                        strError = GetPoint("TORRIDOR" & Format(Int(strGCNum), "00"), strAVDV)
                    Else
                        strError = "Invalid TORRIDOR #"
                    End If
                    ' The colon is kept: "RNET:PUMP1" becomes "RnetAv:PUMP1", still followed by
                    ' the padding spaces.
                    If Strings.Left(strBlockName, 5) = "RNET:" Then
                        If Strings.Left(strAVDV, 2) = "AV" Then
                            strBlockName = "RnetAv" & Mid(strBlockName, 5)
                        ElseIf Strings.Left(strAVDV, 2) = "DV" Then
                            strBlockName = "RnetDv" & Mid(strBlockName, 5)
                        End If
                    End If


                    ' The first cell is a placeholder. The sub-items after it follow the column
                    ' order from Block Name to PointName. The last one gets the looked-up source
                    ' or the error text.
                    lvwPoint = lvw.Items.Add(" ")
                    With lvwPoint.SubItems
                        .Add(strBlockName)
                        .Add(strGCNum)
                        .Add(strLCM)
                        .Add(strDataType)
                        ' Format(0, "#") gives an empty string, so an unused slot number shows
                        ' blank and lets the blank-column check hide that column.
                        .Add(Format(iAnalogValue, "#"))
                        .Add(Format(iDigitalValue, "#"))
                        .Add(Format(strNodeAddress, ""))
                        .Add(Format(strOutputName, ""))
                        .Add(Format(strError, ""))

                    End With
                    End If
                ' *********************************************************
                ' **  Reset the SNET level tests and clear out the row
                ' **  by providing the first value
                ' *********************************************************
                strBlockName = ""
                strDataType = ""
                strGCNum = ""
                iDigitalValue = 0
                iAnalogValue = 0
                strLCM = ""
                strNodeAddress = ""
                strOutputName = ""

                ' After the sentinel the stream is already at its end, so ReadLine returns Nothing
                ' and Trim turns it into an empty string; no new block name is set. Otherwise the
                ' block name is expected two lines below "Block data for", right after a "TORRIDOR File
                ' " line.
                strRptLine = Trim(RptFile.ReadLine)
                If Strings.Left(strRptLine, 14) = "TORRIDOR File " Then
                    strRptLine = Trim(RptFile.ReadLine)
                    i = InStr(strRptLine, " ")
                    If i > 0 Then
                        strBlockName = UCase(Strings.Left(strRptLine, i - 1))
                        ' Shorter names are padded to 20 characters with spaces, and longer names
                        ' are kept whole.
                        If strBlockName.Length < 20 Then
                            strBlockName = Strings.Left(strBlockName & Space(20), 20)
                        End If
                    End If
                End If

            ElseIf Strings.Left(strRptLine, 6) = "DATYP " Then
                ' A DATYP line whose label or value is not one of the two known forms leaves the
                ' type blank.
                strRptLine = LTrim(Mid(strRptLine, 7))
                If Strings.Left(strRptLine, 10) = "DATA TYPE " Then
                    strDataType = LTrim(Mid(strRptLine, 11))
                    If strDataType = "DIGITAL VALUE" Then
                        strDataType = "DV"
                    ElseIf strDataType = "ANALOG VALUE" Then
                        strDataType = "AV"
                    Else
                        strDataType = ""
                    End If
                Else
                    strDataType = ""
                End If
            ElseIf Strings.Left(strRptLine, 6) = "GCNUM " Then
                strRptLine = LTrim(Mid(strRptLine, 7))
                ' The "??? " prefix shows a line whose label differs from the expected one, so it
                ' stands out in the grid.
                If Strings.Left(strRptLine, 22) = "TORRIDOR/HOST ADDRESS " Then
                    strGCNum = LTrim(Mid(strRptLine, 23))
                Else
                    strGCNum = "??? " & strRptLine
                End If
            ElseIf Strings.Left(strRptLine, 6) = "DVNUM " Then
                strRptLine = LTrim(Mid(strRptLine, 7))
                If Strings.Left(strRptLine, 20) = "DIGITAL SLOT NUMBER " Then
                    iDigitalValue = CInt(LTrim(Mid(strRptLine, 21)))
                End If
            ElseIf Strings.Left(strRptLine, 6) = "AVNUM " Then
                strRptLine = LTrim(Mid(strRptLine, 7))
                If Strings.Left(strRptLine, 19) = "ANALOG SLOT NUMBER " Then
                    iAnalogValue = CInt(LTrim(Mid(strRptLine, 20)))
                End If
            ElseIf Strings.Left(strRptLine, 7) = "LCMNUM " Then
                strRptLine = LTrim(Mid(strRptLine, 8))
                If Strings.Left(strRptLine, 11) = "LCM NUMBER " Then
                    strLCM = LTrim(Mid(strRptLine, 12))
                End If
            ElseIf Strings.Left(strRptLine, 6) = "NOADD " Then
                strRptLine = LTrim(Mid(strRptLine, 7))
                If Strings.Left(strRptLine, 13) = "NODE ADDRESS " Then
                    strNodeAddress = LTrim(Mid(strRptLine, 14))
                Else
                    strNodeAddress = "??? " & strRptLine
                End If
            ElseIf Strings.Left(strRptLine, 5) = "NAME " Then
                strRptLine = LTrim(Mid(strRptLine, 6))
                If Strings.Left(strRptLine, 12) = "OUTPUT NAME " Then
                    strOutputName = LTrim(Mid(strRptLine, 13))
                Else
                    strOutputName = "??? " & strRptLine
                End If

            End If
        Loop
        RptFile.Close()

        ' *********************************************************************
        ' ** Check for blank columns
        ' *********************************************************************
        For i = 1 To lvw.Columns.Count - 1
            Dim bIsColumnBlank As Boolean = True

            For Each lvwRow As ListViewItem In lvw.Items
                If lvwRow.SubItems(i).Text.Length > 0 Then
                    bIsColumnBlank = False
                    Exit For
                End If
            Next
            If bIsColumnBlank Then
                lvw.Columns(i).Width = 0
            End If
        Next
        ' *********************************************************************
        ' ** Where we end: Let the sort order be established (and save time!)
        ' *********************************************************************
        SortColumnClick(lvw, 0, 1, SortOrder.Ascending)
    End Function
    ' *************************************************************************
    ' ** Return the point's value from the collection
    ' *************************************************************************
    Private Function GetPoint(ByVal TORRIDORName As String, ByVal POINT As String) As String
        Dim PointsCol As Collection         ' Collection for the current TORRIDOR's points
        ' *********************************************************************
        ' ** If the TORRIDOR does not exist in the collection yet, load it
        ' *********************************************************************
        If Not m_GCMs.Contains(TORRIDORName) Then
            If Not ReadForSNETs(TORRIDORName) Then
                Return "ERROR: " & TORRIDORName & ".rpt file does not exist"
            End If
        End If
        ' *********************************************************************
        ' ** Now, try to return thepoint 
        ' *********************************************************************
        PointsCol = CType(m_GCMs(TORRIDORName), Collection)
        ' Keys look like "AV12" or "DV3"; the stored value repeats the key followed by ":" and the
        ' source.
        If Not PointsCol.Contains(POINT) Then
            Return "ERROR: No " & POINT & " in " & TORRIDORName
        End If
        Return CStr(PointsCol(POINT))
    End Function
    ' *************************************************************************
    ' ** Read the designated TORRIDOR's .rpt file
    ' *************************************************************************
    Private Function ReadForSNETs(ByVal TORRIDORName As String) As Boolean
        ' *********************************************************************
        ' ** Set variables to be used through this procedure
        ' *********************************************************************
        Dim strBlockName As String = "Block Name"
        Dim strTORRIDOR As String                                    ' TORRIDOR read in from the proper .rpt file for the RNET
        Dim bActualValue As Boolean = False
        Dim PointsCol As Collection         ' Collection for the current TORRIDOR's points
        ' *********************************************************************
        ' ** Set up the path and name of the .rpt file to read
        ' *********************************************************************
        Dim strRptPath As String = ExtractPathFromFullFileName(m_RPTFileName) & "/" & TORRIDORName & ".rpt"
        ' *********************************************************************
        ' ** Make sure the .rpt file is there!
        ' *********************************************************************
        If Not My.Computer.FileSystem.FileExists(strRptPath) Then
            Return False
        End If
        ' *********************************************************************
        ' ** Open the proper .rpt file to read the actual input points for 
        ' ** the TORRIDOR
        ' *********************************************************************
        Dim RptFile As StreamReader = My.Computer.FileSystem.OpenTextFileReader(strRptPath)
        ' *********************************************************************
        ' ** Begin a new collection for the new TORRIDOR
        ' *********************************************************************
        PointsCol = New Collection
        ' *********************************************************************
        ' ** Read the TORRIDOR .rpt file and record the AIN (AV) and DIN (DV)
        ' ** points of its SNET blocks
        ' *********************************************************************
        Do Until RptFile.EndOfStream
            strTORRIDOR = RptFile.ReadLine
            strTORRIDOR = Trim(Replace(strTORRIDOR, vbTab, " "))
            If Strings.Left(strTORRIDOR, 15) = "Block data for " Then
                ' Each new block clears the flag, so AIN and DIN lines are recorded only inside
                ' blocks whose name starts with "SNET:".
                bActualValue = False
                strTORRIDOR = Trim(RptFile.ReadLine)
                ' *************************************************************
                ' ** If the block is an SNET block, we'll read its rows
                ' *************************************************************
                If Strings.Left(strTORRIDOR, 14) = "TORRIDOR File " Then
                    strTORRIDOR = Trim(RptFile.ReadLine)
                    If Strings.Left(strTORRIDOR, 5) = "SNET:" Then bActualValue = True
                End If

            ElseIf bActualValue Then

                If Strings.Left(strTORRIDOR, 3) = "AIN" Then
                    Dim i As Integer = InStr(strTORRIDOR, " ")
                    ' The address is the text between the three-letter prefix and the first space:
                    ' "AIN12 ... XYZ" gives "12".
                    Dim strAnInnodeAddress As String = Mid(strTORRIDOR, 4, i - 4)
                    Dim strFirstTable As String

                    ' "NOT ACTIVE" and the fixed ON, OFF and 0.0 endings map to set labels. Any
                    ' other line uses its last word as the source.
                    If Strings.Right(strTORRIDOR, 10) = "NOT ACTIVE" Then
                        strFirstTable = "APT:NULL:AV"
                    ElseIf Strings.Right(strTORRIDOR, 3) = " ON" Then
                        strFirstTable = "FIXEDVALUE (on)"
                    ElseIf Strings.Right(strTORRIDOR, 4) = " OFF" Then
                        strFirstTable = "FIXEDVALUE (off)"
                    ElseIf Strings.Right(strTORRIDOR, 4) = " 0.0" Then
                        strFirstTable = "FIXEDVALUE (0.0)"
                    Else
                        strFirstTable = Mid(strTORRIDOR, InStrRev(strTORRIDOR, " ") + 1)
                    End If
                    ' Collection keys must be unique, and Add throws if an address repeats in the
                    ' same file.
                    PointsCol.Add("AV" & strAnInnodeAddress & ":" & strFirstTable, "AV" & strAnInnodeAddress)
                ElseIf Strings.Left(strTORRIDOR, 3) = "DIN" Then
                    Dim i As Integer = InStr(strTORRIDOR, " ")
                    Dim strDiInnodeAddress As String = Mid(strTORRIDOR, 4, i - 4)
                    Dim strFirstTable As String

                    If Strings.Right(strTORRIDOR, 10) = "NOT ACTIVE" Then
                        strFirstTable = "DPT:NULL:DV"
                    ElseIf Strings.Right(strTORRIDOR, 3) = " ON" Then
                        strFirstTable = "FIXEDVALUE (on)"
                    ElseIf Strings.Right(strTORRIDOR, 4) = " OFF" Then
                        strFirstTable = "FIXEDVALUE (off)"
                    ElseIf Strings.Right(strTORRIDOR, 4) = " 0.0" Then
                        strFirstTable = "FIXEDVALUE (0.0)"
                    Else
                        strFirstTable = Mid(strTORRIDOR, InStrRev(strTORRIDOR, " ") + 1)
                    End If
                    PointsCol.Add("DV" & strDiInnodeAddress & ":" & strFirstTable, "DV" & strDiInnodeAddress)
                End If
            End If
        Loop
        RptFile.Close()
        ' The points are cached under the TORRIDOR name, so each TORRIDOR file is read at most once per
        ' report load.
        m_GCMs.Add(PointsCol, TORRIDORName)
        Return True
    End Function
#End Region
    Friend Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String
        Dim LastSlash As Integer = InStrRev(FullFileName, IO.Path.DirectorySeparatorChar)
        ' "C:\x\a.rpt" gives "C:\x". Without a path separator the result is an empty string.
        If LastSlash = 0 Then Return ""
        Return Strings.Left(FullFileName, LastSlash - 1)
    End Function
    Private Sub lvw_ColumnClick(ByVal s As Object, ByVal e As ColumnClickEventArgs) Handles lvw.ColumnClick
        ' The sort fields are passed ByRef, so SortColumnClick stores the new column and order in
        ' them.
        SortColumnClick(CType(s, ListView), m_SortColumn, e.Column, m_SortOrder)
    End Sub
    ' *************************************************************************
    ' ** Sort the listview by the selected column
    ' *************************************************************************
    Private Sub SortColumnClick(ByRef lvw As ListView, _
                                ByRef OldSortColumn As Integer, _
                                ByVal NewSortColumn As Integer, _
                                ByRef OldSortOrder As SortOrder)


        If NewSortColumn = OldSortColumn Then
            ' The order flips only when the same column is clicked again. A new column keeps the
            ' current order.
            OldSortOrder = CInt(IIf(OldSortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending))
        End If
        ' This clears the arrow from the previous column before the sort column changes.
        lvw.Columns(OldSortColumn).ImageKey = ""
        OldSortColumn = NewSortColumn
        lvw.Columns(NewSortColumn).ImageKey = CStr(IIf((OldSortOrder = SortOrder.Ascending), "UpArrow", "DownArrow"))
        ' Setting a new sorter makes the ListView sort its items at once.
        lvw.ListViewItemSorter = New ListViewItemComparer(OldSortColumn, OldSortOrder)
    End Sub


#Region " Copy the listview to the clipboard "


    Private Sub lvw_MouseDown(ByVal s As Object, ByVal e As MouseEventArgs) Handles lvw.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is rebuilt on each right-click, and Copy is disabled when the list is
            ' empty.
            Dim mnuItem As New MenuItem("Copy", AddressOf mnuItemCopyRPT_Click)
            mnuItem.Enabled = (lvw.Items.Count > 0)
            lvw.ContextMenu = New ContextMenu(New MenuItem() {mnuItem})
        End If
    End Sub
    Private Sub mnuItemCopyRPT_Click(ByVal s As Object, ByVal e As EventArgs)
        ' ChrW(3) is the character Ctrl+C produces in KeyPress, so the menu uses the same copy
        ' path.
        lvw_KeyPress(lvw, New KeyPressEventArgs(ChrW(3)))
    End Sub

    ' *************************************************************************
    ' ** If active list view is lvwReport and control-C is hit, we will 
    ' ** copy the listview data to the text buffer of the clipboard to be 
    ' ** pasted into Excel, Word, etc.
    ' *************************************************************************
    Private Sub lvw_KeyPress(ByVal s As Object, ByVal e As KeyPressEventArgs) Handles lvw.KeyPress
        Dim l, m, n As Integer
        If e.KeyChar <> ChrW(3) Then Exit Sub
        ' *********************************************************************
        ' ** Control-C was hit and this listview has the focus...
        ' *********************************************************************
        Me.Cursor = Cursors.WaitCursor
        ' *********************************************************************
        ' ** Append the headers that are visible into the copy buffer
        ' *********************************************************************
        Dim sb As New System.Text.StringBuilder
        ' The first line holds the report name alone, then a header row of the visible columns.
        ' Every cell is followed by a tab, including the last one.
        sb.Append(lvw.Columns(0).Text & vbCrLf)
        For l = 1 To lvw.Columns.Count - 1
            If lvw.Columns(l).Width > 0 Then
                sb.Append(lvw.Columns(l).Text & vbTab)
            End If
        Next
        sb.Append(vbCrLf)

        For l = 0 To lvw.Items.Count - 1
            With lvw.Items(l).SubItems
                ' Sub-items are walked by index, which follows the designed column order, not the
                ' order shown after the user drags columns (AllowColumnReorder is on), so the
                ' copied columns keep the designed order.
                For m = 1 To .Count - 1
                    If lvw.Columns(m).Width > 0 Then
                        sb.Append(lvw.Items(l).SubItems(m).Text & vbTab)
                    End If
                Next
                sb.Append(vbCrLf)
            End With
        Next
        ' *********************************************************************
        ' ** Place the data in the text buffer of the clipboard
        ' *********************************************************************
        My.Computer.Clipboard.SetText(sb.ToString)
        ' This marks the key as handled so the ListView does not process Ctrl+C itself.
        e.Handled = True
        Me.Cursor = Cursors.Default
    End Sub
#End Region

End Class
