' Builds a table from text reports: each "Block data for" section whose name starts with RNET,
' RLCM or POLL becomes a row. The AV or DV slot it names is looked up in a sibling TORRIDOR
' report, and the value found, or an error text, fills the last column. ReadRPTFile resets the
' m_GCMs cache before it parses. GetPoint fills that cache on demand through ReadForSNETs, which
' finds the sibling file from m_RPTFileName. The resulting rows can be sorted by column, copied to
' the clipboard as tab-separated text, or exported. Option Compare Text makes every "=" and Like
' comparison here case-insensitive.
Option Compare Text

Public Class frmRNETExtractor
    ''' <summary>
    ''' Relative to HKEY_LOCAL_MACHINE. Me_Load later prefixes the hive name, so GetValue and
    ''' SetValue receive a full key path.
    ''' </summary>
    Dim RegistryEntry As String = "Software\ExampleVendor\Control Suite\RNETExtract"
    Dim m_RPTFileName As String
    Dim STORED_XML As String = ""
    Dim m_GCMs As Collection

    Private Sub Me_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Creating the key up front means later reads and writes find it. The handle is closed
            ' at once. If access is denied, the user is told to run as administrator and the form
            ' closes.
            My.Computer.Registry.LocalMachine.CreateSubKey(RegistryEntry).Close()
        Catch ex As UnauthorizedAccessException
            MsgBox("try running as administrator!")
            Me.Close()
        End Try


        ' Registry.GetValue and SetValue take a hive-qualified name, so the relative path cannot
        ' be reused from here on.
        RegistryEntry = "HKEY_LOCAL_MACHINE\" & RegistryEntry

        'retrieve filename from command line or registry
        If Len(Command()) > 0 Then
            m_RPTFileName = Trim(Command)
            ' Strips one pair of enclosing quotes, e.g. "C:\a\x.rpt" with quotes gives C:\a\x.rpt.
            If m_RPTFileName Like """*""" Then m_RPTFileName = Mid(m_RPTFileName, 2, m_RPTFileName.Length - 2)
        Else
            m_RPTFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""))
        End If
        ' Only an existing file is shown in the box. Nothing is parsed on load; rows appear only
        ' after Browse.
        If My.Computer.FileSystem.FileExists(m_RPTFileName) Then
            txtRPTFileName.Text = m_RPTFileName
        End If


    End Sub

    Private Sub cmdBrowse_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click, BrowseToolStripMenuItem.Click
        ' The list is cleared once per Browse. Each selected file then appends its own rows.
        lvw.Items.Clear()
        With ofdRPTFile
            .FileName = txtRPTFileName.Text
            If .ShowDialog = DialogResult.OK Then
                m_RPTFileName = .FileNames(0)
                ' Only the first selected file is remembered for the next start.
                My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RPTFileName)
                Dim i As String
                ' m_RPTFileName is switched per file because ReadRPTFile and ReadForSNETs read it.
                ' After the loop it holds the last file, which Export then uses.
                For Each i In .FileNames
                    m_RPTFileName = i
                    txtRPTFileName.Text = m_RPTFileName
                    ReadRPTFile()
                Next
                ' Copy and Export stay disabled while the list is empty.
                mnuFileCopy.Enabled = lvw.Items.Count > 0


                mnuExport.Enabled = mnuFileCopy.Enabled
            End If
        End With
    End Sub


    ''' <summary>
    ''' "C:\a\TORRIDOR12.rpt" gives "TORRIDOR12", or "TORRIDOR12.rpt" when Extension is True.
    ''' </summary>
    Friend Function ExtractFileNameFromPath(ByVal FullPath As String, Optional ByVal Extension As Boolean = False) As String

        Dim iPos As Integer
        ' Only the platform separator is searched, so a name using the other slash style keeps its
        ' folder part.
        iPos = InStrRev(FullPath, IO.Path.DirectorySeparatorChar)
        If iPos > 0 Then FullPath = Strings.Right(FullPath, Len(FullPath) - iPos)
        If Not Extension Then
            ' The last dot is used, so "a.b.rpt" gives "a.b".
            iPos = InStrRev(FullPath, ".")

            If iPos > 0 Then FullPath = Strings.Left(FullPath, iPos - 1)
        End If
        Return FullPath

    End Function

    ''' <summary>
    ''' Works as a line-driven state machine. Keyword lines fill the per-block variables, and each
    ''' new block header flushes the previous block into a row before the variables are reset.
    ''' </summary>
    Private Function ReadRPTFile() As Boolean
        ' The TORRIDOR cache is rebuilt for every report read.
        m_GCMs = New Collection
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_RPTFileName)
        Me.Text = ExtractFileNameFromPath(m_RPTFileName)

        ' Blanks rather than "RNET"/"RLCM"/"POLL", so text before the first header never produces
        ' a row.
        Dim sBlock As String = Space(21)
        Dim sReject As String = "  "
        Dim sTORRIDORNo As String = "      "
        Dim iDVNo, iAVNo As Integer
        iDVNo = 0
        iAVNo = 0
        Dim sLCMNo As String = ""
        Dim sNodeAddress As String = Space(21)
        Dim sOutputName As String = Space(21)
        Dim sError As String = ""
        Dim bDone As Boolean = False
        While Not bDone
            Dim sLine As String
            If objReader.EndOfStream Then
                ' At end of stream a synthetic header is injected so the final block is flushed
                ' like any other. bDone then ends the loop.
                sLine = "Block data for nothing, really."
                bDone = True
            Else
                sLine = objReader.ReadLine
            End If
            ' Tabs become spaces and the line is trimmed, so prefix tests ignore indentation.
            sLine = Trim(Replace(sLine, vbTab, " "))
            If Strings.Left(sLine, 15) = "Block data for " Then
                'process the previous block

                If Strings.Left(sBlock, 4) = "RNET" OrElse Strings.Left(sBlock, 4) = "RLCM" OrElse Strings.Left(sBlock, 4) = "POLL" Then
                    'process this block
                    sError = "*** ERROR *** "
                    Dim sAVNum As String = ""
                    ' A DV slot takes precedence when both a DV and an AV number were seen in the
                    ' block.
                    If iDVNo > 0 Then
                        sAVNum = "DV" & CStr(iDVNo)
                    ElseIf iAVNo > 0 Then
                        sAVNum = "AV" & CStr(iAVNo)
                    End If
                    If sAVNum = "" Then
                        sError = "NO AV or DV # "
                    Else
                        ' The source TORRIDOR number becomes a two-digit file name, e.g. "7" gives
                        ' "TORRIDOR07".
                        If IsNumeric(sTORRIDORNo) AndAlso Int(sTORRIDORNo) > 0 Then
                            ' On success, the last column holds the stored point string rather
                            ' than an error, e.g. "7" with AV slot 3 looks up "AV3" in TORRIDOR07.
                            ' A value such as "7.9" is truncated to 7 by Int.
                            sError = GetPoint("TORRIDOR" & Format(Int(sTORRIDORNo), "00"), sAVNum)
                        Else
                            sError = "Invalid TORRIDOR #"
                        End If
                    End If
                    ' Only the "RNET" prefix is rewritten, and Mid keeps the colon. For example,
                    ' "RNET:12" padded with an AV slot becomes "RnetAv:12" followed by the
                    ' padding.
                    If Strings.Left(sBlock, 5) = "RNET:" Then
                        If Strings.Left(sAVNum, 2) = "AV" Then
                            sBlock = "RnetAv" & Mid(sBlock, 5)
                        ElseIf Strings.Left(sAVNum, 2) = "DV" Then
                            sBlock = "RnetDv" & Mid(sBlock, 5)
                        End If

                    End If
                    ' The first column is the report's file name with "torridor" or "TORRIDOR" removed, e.g.
                    ' "TORRIDOR12" gives "12". Other casings stay.
                    With lvw.Items.Add(Me.Text.Replace("torridor", "").Replace("TORRIDOR", ""))
                        With .SubItems
                            .Add(sBlock)
                            .Add(sTORRIDORNo)
                            .Add(sLCMNo)
                            .Add(sAVNum)
                            .Add(Format(sError, ""))
                        End With
                    End With
                End If
                'clear for next block
                sBlock = ""
                ' Every field is reset so values from one block never leak into the next.
                sReject = ""
                sTORRIDORNo = ""
                iDVNo = 0
                iAVNo = 0
                sLCMNo = ""
                sNodeAddress = ""
                sOutputName = ""
                ' Only a "TORRIDOR File " line followed by a name line sets the block name. Otherwise
                ' the block stays blank and yields no row.
                sLine = Trim(objReader.ReadLine)
                ' The header consumes the next one or two lines directly. Those lines are never
                ' checked against the keyword branches below.
                If Strings.Left(sLine, 14) = "TORRIDOR File " Then
                    sLine = Trim(objReader.ReadLine)
                    ' The block name is the text before the first space, uppercased so that
                    ' "rnet:" still matches, then padded to 20 characters. For example, "rnet:12
                    ' FAN" gives "RNET:12" plus 13 spaces. Longer names are kept whole.
                    Dim iSpace = InStr(sLine, " ")
                    If iSpace > 0 Then
                        sBlock = UCase(Strings.Left(sLine, iSpace - 1))
                        If sBlock.Length < 20 Then
                            sBlock = Strings.Left(sBlock & Space(20), 20)
                        End If
                    End If
                End If
            ElseIf Strings.Left(sLine, 6) = "DATYP " Then
                sLine = LTrim(Mid(sLine, 7))
                If Strings.Left(sLine, 10) = "DATA TYPE " Then
                    ' Only the two exact data-type phrases map to a code. Anything else leaves
                    ' sReject empty.
                    sReject = LTrim(Mid(sLine, 11))
                    If sReject = "DIGITAL VALUE" Then
                        sReject = "DV"
                    ElseIf sReject = "ANALOG VALUE" Then
                        sReject = "AV"
                    Else
                        sReject = ""
                    End If
                Else
                    sReject = ""
                End If
            ElseIf Strings.Left(sLine, 6) = "GCNUM " Then
                sLine = LTrim(Mid(sLine, 7))
                If Strings.Left(sLine, 22) = "TORRIDOR/HOST ADDRESS " Then
                    ' The text after the label is kept as-is. The IsNumeric test above decides
                    ' later whether it is a usable TORRIDOR number.
                    sTORRIDORNo = LTrim(Mid(sLine, 23))
                Else
                    ' The "???" prefix makes IsNumeric fail, so such a block reports "Invalid
                    ' TORRIDOR #".
                    sTORRIDORNo = "??? " & sLine
                End If
            ElseIf Strings.Left(sLine, 6) = "DVNUM " Then
                sLine = LTrim(Mid(sLine, 7))
                If Strings.Left(sLine, 20) = "DIGITAL SLOT NUMBER " Then
                    ' CInt throws if the text after the label is not numeric, and nothing in this
                    ' method catches it.
                    iDVNo = CInt(LTrim(Mid(sLine, 21)))
                End If
            ElseIf Strings.Left(sLine, 6) = "AVNUM " Then
                sLine = LTrim(Mid(sLine, 7))
                If Strings.Left(sLine, 19) = "ANALOG SLOT NUMBER " Then
                    iAVNo = CInt(LTrim(Mid(sLine, 20)))
                End If
            ElseIf Strings.Left(sLine, 7) = "LCMNUM " OrElse Strings.Left(sLine, 4) = "LCM " Then
                ' Both the "LCMNUM " and "LCM " forms drop the first seven characters before the
                ' "LCM NUMBER " label is checked.
                sLine = LTrim(Mid(sLine, 8))
                If Strings.Left(sLine, 11) = "LCM NUMBER " Then
                    sLCMNo = LTrim(Mid(sLine, 12))
                End If
            ElseIf Strings.Left(sLine, 6) = "NOADD " Then
                sLine = LTrim(Mid(sLine, 7))
                If Strings.Left(sLine, 13) = "NODE ADDRESS " Then
                    ' sNodeAddress and sOutputName are collected per block, but only the fields
                    ' added in the With block above reach a row.
                    sNodeAddress = LTrim(Mid(sLine, 14))
                Else
                    sNodeAddress = "??? " & sLine
                End If
            ElseIf Strings.Left(sLine, 5) = "NAME " Then
                sLine = LTrim(Mid(sLine, 6))
                If Strings.Left(sLine, 12) = "OUTPUT NAME " Then
                    sOutputName = LTrim(Mid(sLine, 13))
                Else
                    sOutputName = "??? " & sLine
                End If
            End If

        End While
        objReader.Close()
        ' The literals leave m_SortColumn and m_SortOrder untouched. Each call replaces the
        ' sorter, so the list ends sorted ascending by From TORRIDOR #.
        SortColumnClick(lvw, 0, 4)
        SortColumnClick(lvw, 4, 2)


    End Function
    ''' <summary>
    ''' Returns the cached point string for POINT, e.g. "AV3:55.2", or an error text. The cached
    ''' TORRIDOR collection is loaded on first use within the current ReadRPTFile pass.
    ''' </summary>
    Private Function GetPoint(ByVal TORRIDORName As String, ByVal POINT As String) As String
        If Not m_GCMs.Contains(TORRIDORName) Then
            ' A missing file is not cached, so every later lookup for that TORRIDOR checks the disk
            ' again.
            If Not ReadForSNETs(TORRIDORName) Then
                Return "ERROR: " & TORRIDORName & ".rpt file does not exist"
            End If
        End If

        ' VB Collection keys compare case-insensitively, so "torridor07" and "TORRIDOR07" share
        ' one entry.
        Dim objTORRIDOR As Collection = m_GCMs(TORRIDORName)
        If Not objTORRIDOR.Contains(POINT) Then Return "ERROR: No " & POINT & " in " & TORRIDORName
        Return objTORRIDOR(POINT)


    End Function

    ''' <summary>
    ''' Scans only blocks whose name line starts with "SNET:". Each AIN or DIN line is stored under
    ''' the key "AV&lt;n&gt;" or "DV&lt;n&gt;". Returns False without caching when the file is
    ''' absent.
    ''' </summary>
    Private Function ReadForSNETs(ByVal TORRIDORName As String) As Boolean
        'find the file name of the TORRIDOR
        Dim sTORRIDORFileName As String = ExtractPathFromFullFileName(m_RPTFileName) & "/" & TORRIDORName & ".rpt"
        If Not My.Computer.FileSystem.FileExists(sTORRIDORFileName) Then Return False
        Dim objReader As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(sTORRIDORFileName)
        Dim objTORRIDOR As New Collection
        Dim sBlockName As String = "Block Name"
        Dim bSNET As Boolean = False
        While Not objReader.EndOfStream
            Dim sLine As String
            sLine = objReader.ReadLine
            sLine = Trim(Replace(sLine, vbTab, " "))

            If Strings.Left(sLine, 15) = "Block data for " Then
                ' Every header ends the previous SNET block. Lines stay ignored until a header
                ' whose name starts with "SNET:" is seen.
                bSNET = False
                sLine = Trim(objReader.ReadLine)
                If Strings.Left(sLine, 14) = "TORRIDOR File " Then
                    sLine = Trim(objReader.ReadLine)
                    If Strings.Left(sLine, 5) = "SNET:" Then
                        bSNET = True
                    End If
                End If
            Else
                If bSNET = True Then
                    If Strings.Left(sLine, 3) = "AIN" Then
                        ' The slot number lies between "AIN" and the first space, e.g. "AIN3
                        ' SUPPLY TEMP 55.2" gives "3". A line without a space makes the length
                        ' negative, and Mid then throws.
                        Dim sNumber As String = Mid(sLine, 4, InStr(sLine, " ") - 4)

                        'find value and add to collection
                        Dim sValue As String
                        ' The checks run in order: inactive, on, off, then zero. Otherwise the
                        ' last word is the value, so the example line stores "AV3:55.2".
                        If Strings.Right(sLine, 10) = "NOT ACTIVE" Then
                            sValue = "APT:NULL:AV"
                        ElseIf Strings.Right(sLine, 3) = " ON" Then
                            sValue = "FIXEDVALUE (on)"
                        ElseIf Strings.Right(sLine, 4) = " OFF" Then
                            sValue = "FIXEDVALUE (off)"
                        ElseIf Strings.Right(sLine, 4) = " 0.0" Then
                            sValue = "FIXEDVALUE (0.0)"
                        Else
                            sValue = Mid(sLine, InStrRev(sLine, " ") + 1)
                        End If
                        ' Collection.Add throws on a duplicate key, so a slot listed twice in one
                        ' file stops the read.
                        objTORRIDOR.Add("AV" & sNumber & ":" & sValue, "AV" & sNumber)
                    ElseIf Strings.Left(sLine, 3) = "DIN" Then
                        Dim sNumber As String = Mid(sLine, 4, InStr(sLine, " ") - 4)


                        'find value and add to collection
                        Dim sValue As String
                        If Strings.Right(sLine, 10) = "NOT ACTIVE" Then
                            sValue = "DPT:NULL:DV"
                        ElseIf Strings.Right(sLine, 3) = " ON" Then
                            sValue = "FIXEDVALUE (on)"
                        ElseIf Strings.Right(sLine, 4) = " OFF" Then
                            sValue = "FIXEDVALUE (off)"
                        ElseIf Strings.Right(sLine, 4) = " 0.0" Then
                            sValue = "FIXEDVALUE (0.0)"
                        Else
                            sValue = Mid(sLine, InStrRev(sLine, " ") + 1)
                        End If
                        objTORRIDOR.Add("DV" & sNumber & ":" & sValue, "DV" & sNumber)
                    End If
                End If
            End If

        End While
        objReader.Close()
        ' The collection is cached only after the whole file is read, which is what lets GetPoint
        ' index m_GCMs safely.
        m_GCMs.Add(objTORRIDOR, TORRIDORName)

        Return True
    End Function

    Friend Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String
        Dim iPos As Integer = InStrRev(FullFileName, IO.Path.DirectorySeparatorChar)
        ' No path separator gives "".
        If iPos = 0 Then Return ""
        ' "C:\a\x.rpt" gives "C:\a", without a trailing separator.
        Return Strings.Left(FullFileName, iPos - 1)
    End Function


    ''' <summary>
    ''' This is the current sort state for header clicks. SortColumnClick updates both fields
    ''' through its ByRef parameters.
    ''' </summary>
    Private m_SortOrder As SortOrder = SortOrder.None
    Private m_SortColumn As Integer = 0

    Private Sub lvw_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvw.ColumnClick

        Dim o As ListView = s
        SortColumnClick(o, m_SortColumn, e.Column, m_SortOrder)
    End Sub

    Public Sub SortColumnClick(ByRef lvw As System.Windows.Forms.ListView, ByRef OldSortColumn As Integer, ByVal NewSortColumn As Integer, Optional ByRef OldSortOrder As System.Windows.Forms.SortOrder = Windows.Forms.SortOrder.Ascending)

        ' Clicking the same column flips the order. A different column keeps the current order.
        If NewSortColumn = OldSortColumn Then OldSortOrder = IIf(OldSortOrder = Windows.Forms.SortOrder.Ascending, Windows.Forms.SortOrder.Descending, Windows.Forms.SortOrder.Ascending)

        'Change Arrow in ImageList
        lvw.Columns(OldSortColumn).ImageKey = ""
        OldSortColumn = NewSortColumn
        'upArrow or downArrow
        lvw.Columns(NewSortColumn).ImageKey = IIf(OldSortOrder = Windows.Forms.SortOrder.Ascending, "UpArrow", "DownArrow")
        ' Assigning a new sorter makes the ListView re-sort its items immediately.
        lvw.ListViewItemSorter = New ListViewItemComparer(OldSortColumn, OldSortOrder)
    End Sub

    Private Sub lvw_MouseDown(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvw.MouseDown
        If Not (e.Button = Windows.Forms.MouseButtons.Right) Then Return

        ' The menu is rebuilt on every right-button press so Copy's enabled state matches the
        ' current row count.
        Dim x As New System.Windows.Forms.MenuItem("Copy", AddressOf Me.mnuItemCopyRPT_Click)

        x.Enabled = lvw.Items.Count > 0
        lvw.ContextMenu = New ContextMenu(New MenuItem() {x})
    End Sub

    Private Sub mnuFileCopy_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles mnuFileCopy.Click
        mnuItemCopyRPT_Click(s, e)
    End Sub

    Private Sub mnuItemCopyRPT_Click(ByVal s As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor
        Dim sb As New System.Text.StringBuilder()
        ' The first column's header goes alone on its own line, and its cells are never copied.
        ' Zero-width columns are left out of both the headers and the data. Every cell, including
        ' the last in a row, is followed by a tab.
        sb.Append(lvw.Columns(0).Text & vbCrLf)
        'do column headers
        For col As Integer = 1 To lvw.Columns.Count - 1
            If lvw.Columns(col).Width > 0 Then sb.Append(lvw.Columns(col).Text & vbTab)
        Next
        sb.Append(vbCrLf)
        'do data
        For row As Integer = 0 To lvw.Items.Count - 1
            With lvw.Items(row).SubItems
                For col As Integer = 1 To .Count - 1
                    If lvw.Columns(col).Width > 0 Then sb.Append(lvw.Items(row).SubItems(col).Text & vbTab)
                Next
                sb.Append(vbCrLf)
            End With
        Next
        My.Computer.Clipboard.SetText(sb.ToString)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click

        frmAbout.ShowDialog()

    End Sub

    Private Sub mnuFileExit_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub lvw_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvw.SelectedIndexChanged

    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        ' The export name is the full report name plus ".xml", e.g. "C:\a\x.rpt.xml". After a
        ' multi-file Browse, that is the last file selected.
        export2XML.exportToSIV(lvw, m_RPTFileName & ".xml")
    End Sub

End Class
