Option Compare Text

Public Class frmMainWhoop_De_Boo

    '** frmMainWhoop_De_Boo is the main GUI form for the Program.
    '** It includes all of the event handlers for the main GUI

    Private m_CurrentUserRegKey As Microsoft.Win32.RegistryKey
    Private m_ProjectDirectoryPath As String        ' Current top-level Network Directory
    Private m_SavedProjectDirectoryName As String   '   and the one in the Registry
    Private m_DirectoryReady As Boolean = False     ' Flag the Network Name has been validated
    Private m_DirectoryNew As Boolean = False       ' Flag we are reading from a new Directory
    Private m_CSVFileName As String                 ' Current File to Export to.
    Private m_ProjectName As String               ' Project Name = Folder Name (above Backups) 
    Private m_RootTreeNode As TreeNode
    Private m_ClickedProjectNode As TreeNode
    Private m_PropertyHeaders As Collection

    Private m_AlternativePropertyNames As New Collection
#Region " Form Set Up and Initialization"

    Private Sub Me_Shown(s As Object, e As EventArgs) Handles MyBase.Shown
        ' This is called when we first display the Form
        ' The saved value (or '') appears in the control.
        ' This opens (or creates) the Registry
        Const RegPath As String = "Software\Northwind\StruxureSuite\WPTdBu"
        ' CreateSubKey can throw. OpenSubKey with only a path opens the key read-only, so the
        ' later SetValue calls for the folder and CSV name would then throw.
        Try
            ' Try creating a Registry entry
            m_CurrentUserRegKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegPath)
        Catch ex As Exception
            ' Should only happen if WPTdBu is run on non-Administrator account
            m_CurrentUserRegKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegPath)
        End Try

        ' Get the last value used and set the Control to Value
        If m_CurrentUserRegKey Is Nothing Then
            ' We shouldn't get here. Hopefully not possible, but still t best to
            '   tread carefully
            MessageBox.Show(Text:="Failed reading Registry entries." & vbNewLine &
                                  "Insufficient authorization to initialize." & vbNewLine &
                                  "Run WPTdBu as an Administrator.",
                            caption:="WPTdBu - Error",
                            buttons:=MessageBoxButtons.OK,
                            icon:=MessageBoxIcon.Stop)
            ' Application.Exit does not end this handler, so Exit Sub is needed to avoid using the
            ' Nothing key below.
            Application.Exit()
            Exit Sub
        End If

        m_SavedProjectDirectoryName = ""    ' In Case we fail to get anything from Registry !!!
        ' GetValue returns the "" default when the value is absent.
        m_SavedProjectDirectoryName = m_CurrentUserRegKey.GetValue("NetworksDirectoryName", "")
        m_ProjectDirectoryPath = m_SavedProjectDirectoryName
        If m_ProjectDirectoryPath Is Nothing OrElse Len(m_ProjectDirectoryPath) = 0 Then
            m_ProjectDirectoryPath = "C:\ProgramData\WorkPlace Tech\Backups\ProjectName"
        End If
        txtFolderName.Text = m_ProjectDirectoryPath
        ValidateProjectDirectory()

        m_CSVFileName = m_CurrentUserRegKey.GetValue("CSVFileName", "")

        tvw.Nodes.Clear()
        m_RootTreeNode = tvw.Nodes.Add("WPT Backups")
        m_RootTreeNode.Name = "<ROOT>"

    End Sub

#End Region

#Region " FolderName and Browse Controls"

    Private Sub cmdBrowse_Click(s As Object, e As EventArgs) Handles cmdBrowse.Click
        fbd.SelectedPath = m_ProjectDirectoryPath
        If fbd.ShowDialog = DialogResult.Cancel Then Exit Sub
        If Len(fbd.SelectedPath) = 0 Then Exit Sub
        txtFolderName.Text = fbd.SelectedPath
        ValidateProjectDirectory()
    End Sub

    ''' <summary>
    ''' Runs on every loss of focus, so editing the box re-checks the folder and switches Read on or
    ''' off.
    ''' </summary>
    Private Sub txtFolderName_LostFocus(s As Object, e As EventArgs) Handles txtFolderName.LostFocus
        ValidateProjectDirectory()
    End Sub

#End Region

#Region " Control Folder Validation"

    Private Function ValidateProjectDirectory() As Boolean
        '   Called from:
        '       Form Initialize
        '       Browse
        '       FolderName Loses Focus
        '   Checks Filename exists, and contains sub-directories "Network ..."

        ' First clear any Error / ToolTip from Control
        EP.SetError(txtFolderName, Nothing)
        ' Read stays disabled unless every check below passes, because each failure returns before
        ' it is re-enabled.
        cmdReadBackups.Enabled = False
        TT.SetToolTip(txtFolderName, "")


        ' Check for expected format - just warning before going on to check for Directory,
        '   with a second warning if not found
        If Not txtFolderName.Text.Contains("\Backups\") Then TT.SetToolTip(txtFolderName, "Expected file name to contain '\Backups\'")

        ' Make sure this is a directory (or at least exists !)
        If Not My.Computer.FileSystem.DirectoryExists(txtFolderName.Text) Then
            ' Warning Message (Replace ToolTip)
            EP.SetError(txtFolderName, "That directory does not exist now")
            Return False
        End If

        ' See if this Directory contains necessary "Network ..." entry
        Dim NetworkDirectoryCount As Integer ' Count of Network Directories found
        NetworkDirectoryCount = CountNetworkDirectories()
        If NetworkDirectoryCount = 0 Then
            EP.SetError(txtFolderName, "No ""Network ..."" directories found here.")
            Return False
        End If

        ' Update the ToolTip with the Network Count - enough for the Blue Ball to appear.
        TT.SetToolTip(txtFolderName, " Contains " & NetworkDirectoryCount & " Network file" &
                                     IIf(NetworkDirectoryCount = 1, "", "s"))
        m_ProjectDirectoryPath = txtFolderName.Text
        ' The last path segment is the project name: "C:\A\Backups\Proj" gives "Proj". The same call
        ' takes the last path segment throughout this form.
        m_ProjectName = IO.Path.GetFileName(m_ProjectDirectoryPath)

        ' Save is offered only when the folder differs from the one stored in the registry. Under
        ' Option Compare Text the comparison ignores case.
        cmdSaveParameters.Enabled = (m_ProjectDirectoryPath <> m_SavedProjectDirectoryName)
        cmdReadBackups.Enabled = True

        Return True
    End Function

    Private Function CountNetworkDirectories() As Integer
        ' Called only from ValidateProjectDirectory() above,
        ' Counts the "Network ..." Directories in the txtFolderName.Text Directory

        Dim NetworkDirectoryCount As Integer = 0    ' Count includes 'Network (Controller) IP'
        Dim DirPath, DirName As String

        ' Reads txtFolderName.Text, not m_ProjectDirectoryPath, because that field is updated only
        ' after validation succeeds.
        For Each DirPath In My.Computer.FileSystem.GetDirectories(txtFolderName.Text)
            DirName = IO.Path.GetFileName(DirPath)
            If DirName.StartsWith("Network ", StringComparison.CurrentCultureIgnoreCase) Then
                NetworkDirectoryCount = NetworkDirectoryCount + 1
            End If
        Next
        Return NetworkDirectoryCount
    End Function

    Private Sub cmdSaveParameters_Click(s As Object, e As EventArgs) Handles cmdSaveParameters.Click
        m_CurrentUserRegKey.SetValue("NetworksDirectoryName", m_ProjectDirectoryPath)
        m_SavedProjectDirectoryName = m_ProjectDirectoryPath
        cmdSaveParameters.Enabled = False
    End Sub

#End Region

#Region " Control and Analyze the Backup Files"

    Private Sub cmdReadBackups_Click(s As Object, e As EventArgs) Handles cmdReadBackups.Click
        '** MAJOR CODE HERE.

        Me.Cursor = Cursors.WaitCursor      ' Read may take a while. Show some progress

        ' Add Project Node to Root Note
        Dim ProjectNode As TreeNode = m_RootTreeNode.Nodes.Add(m_ProjectName)
        ' The names "<ROOT>" and "<PROJECT>" are what tvw_NodeMouseClick switches on to choose a
        ' context menu.
        ProjectNode.Name = "<PROJECT>"

        ' Read the "Backups" (Project) level directory ..
        Dim NetworkDirPath, NetworkDirName, NetworkName, NetworkType As String
        Dim NetworkNode, DeviceTypeDirNode, DeviceFileNode As TreeNode
        Dim DeviceTypeDirPath, DeviceTypeDirName As String
        Dim FileDir, FileDirName, FileName As String
        Dim FileNameExt, FileNameOnly As String
        Dim LatestFile As String
        Dim LastFileDate As DateTime
        Dim FileDirNode As TreeNode

        ' Headers restart on every read, but each read adds another project node under the root.
        ' Exporting an earlier project node therefore uses the headers of the latest read.
        m_PropertyHeaders = New Collection   ' Restart collection of Property Headers 

        ' Every subdirectory becomes a network node here, whereas validation counted only those
        ' starting with "Network ".
        For Each NetworkDirPath In My.Computer.FileSystem.GetDirectories(m_ProjectDirectoryPath)
            NetworkDirName = IO.Path.GetFileName(NetworkDirPath)


            ' Add "Network ..." Nodes to Backup Project Node
            If NetworkDirName Like "* (IP)" Then
                ' Strips the 5 characters of " (IP)". The MSTP branch strips the 7 of " (MSTP)".
                NetworkName = Strings.Left(NetworkDirName, NetworkDirName.Length - 5)
                NetworkType = "IP"
            ElseIf NetworkDirName Like "* (MSTP)" Then
                NetworkName = Strings.Left(NetworkDirName, NetworkDirName.Length - 7)
                NetworkType = "MSTP"
            Else
                NetworkName = NetworkDirName
                NetworkType = "Unknown"
            End If

            NetworkNode = ProjectNode.Nodes.Add(NetworkName)
            NetworkNode.ToolTipText = NetworkType
            NetworkNode.Name = "<NETWORK>"

            ' Add Device Level nodes to each Network Node
            For Each DeviceTypeDirPath In My.Computer.FileSystem.GetDirectories(NetworkDirPath)
                DeviceTypeDirName = IO.Path.GetFileName(DeviceTypeDirPath)

                DeviceTypeDirNode = NetworkNode.Nodes.Add(DeviceTypeDirName)

                ' Add File Level Nodes to each Device Array Node
                For Each FileDir In My.Computer.FileSystem.GetDirectories(DeviceTypeDirPath)
                    FileDirName = IO.Path.GetFileName(FileDir)

                    FileDirNode = DeviceTypeDirNode.Nodes.Add(FileDirName)

                    ' File stuff here, with FileDirNode as target 
                    LatestFile = ""
                    ' Nothing for a DateTime is DateTime.MinValue, so the first file with a valid
                    ' timestamp always wins its comparison.
                    LastFileDate = Nothing

                    For Each FileNameExt In My.Computer.FileSystem.GetFiles(FileDir)     ' Should only be one.
                        FileNameOnly = IO.Path.GetFileName(FileNameExt)
                        ' Check file matches Regex yyyymmdd-hhMM - ddd - nnn...nnn.dbu
                        If Not FileNameOnly Like "########-####*.dbu" Then
                            AddToolTipText(FileDirNode, "Invalid filename = """ & FileNameOnly & """", Color.Red)
                        Else
                            ' Filename format is correct (at least by Regex rules)
                            ' Get the Most recent file 
                            Try
                                '   4 digit Year     2dit Month    2 Digit Day
                                Dim FileYear As Integer = CInt(Strings.Left(FileNameOnly, 4))
                                Dim FileMonth As Integer = CInt(Mid$(FileNameOnly, 5, 2))
                                Dim FileDay As Integer = CInt(Mid$(FileNameOnly, 7, 2))
                                '   2 digit Hour    '2 Digit Minute
                                Dim FileHour As Integer = CInt(Mid$(FileNameOnly, 10, 2))
                                Dim FileMins As Integer = CInt(Mid$(FileNameOnly, 12, 2))
                                Dim FileSeconds As Integer = 0     ' Assume
                                ' An out-of-range part, such as month 13, makes this constructor
                                ' throw and marks the folder blue. If no other file parses, the
                                ' check below then turns it red.
                                Dim LocalFileDate As New DateTime(FileYear, FileMonth, FileDay, FileHour, FileMins, FileSeconds)
                                ' Strictly greater, so among files with the same timestamp the
                                ' first one returned by GetFiles is kept.
                                If LocalFileDate > LastFileDate Then
                                    LastFileDate = LocalFileDate
                                    LatestFile = FileNameExt
                                End If
                            Catch ex As Exception
                                ' Invalid subDate format
                                FileDirNode.ForeColor = Color.Blue
                                FileDirNode.ToolTipText = "Invalid filename = """ & FileNameOnly & """"
                            End Try
                        End If

                    Next
                    ' If we can't find any .dbu file, there's a problem ?? Mark it as an Error
                    If LatestFile = "" Then
                        FileDirNode.ForeColor = Color.Red
                        FileDirNode.ToolTipText = "No .dbu file found"
                        Continue For
                    End If

                    ' Add a Node for the Latest .dbu File
                    FileName = IO.Path.GetFileName(LatestFile)
                    DeviceFileNode = FileDirNode.Nodes.Add(FileName)

                    ' Read the Latest ".dbu" File as a Flat XML file

                    Dim xLatestFile As New System.Xml.XmlDocument 'Create an XML document object
                    Dim xtrDbuFileReader As System.Xml.XmlTextReader = Nothing
                    Try
                        'Open the XML file in an XML text reader
                        xtrDbuFileReader = New System.Xml.XmlTextReader(LatestFile)
                        'Set the white space handling so it parse correctly
                        xtrDbuFileReader.WhitespaceHandling = System.Xml.WhitespaceHandling.None
                        ' No external resources referenced from the file are fetched while it
                        ' loads.
                        xtrDbuFileReader.XmlResolver = Nothing

                        ' Build an XML Doc object from the Stream
                        xLatestFile = New System.Xml.XmlDocument
                        xLatestFile.Load(xtrDbuFileReader)

                        'Get the root node of the XML structure
                        Dim xmlrootNode As System.Xml.XmlNode = xLatestFile.DocumentElement
                        Dim XMLTopLevelName As String = xmlrootNode.Name
                        If Not XMLTopLevelName = "unitbackup" Then
                            AddToolTipText(DeviceFileNode, "Cannot find " & XMLTopLevelName, Color.Red)
                            ' Continue For moves on to the next device folder and skips the rest
                            ' of this file.
                            Continue For
                        End If

                        ' Check the fileid 
                        Dim xvalueFileid As String = xmlrootNode.Attributes("fileid").Value()
                        ' fileid must equal the file name, extension included, as shown on
                        ' DeviceFileNode.
                        If Not xvalueFileid = FileName Then
                            AddToolTipText(DeviceFileNode, "Invalid FileID = " & xvalueFileid, Color.Red)
                        End If

                        ' Check the Project name
                        Dim xvalueProject As String = xmlrootNode.Attributes("project").Value()
                        If Not xvalueProject = m_ProjectName Then
                            AddToolTipText(DeviceFileNode, "Invalid Project Name = " & xvalueProject, Color.Red)
                            ' The export treats every child of the file node as a device-name row,
                            ' so this extra node is also written to the CSV, as a row with blank
                            ' property columns.
                            DeviceFileNode.Nodes.Add("Invalid Project Name = " & xvalueProject).ForeColor = Color.Red
                        End If

                        ' Check the Device Type matches the Array It's in
                        Dim xvalueUnitType As String = xmlrootNode.Attributes("unittype").Value()
                        If Not xvalueUnitType = DeviceTypeDirName Then
                            AddToolTipText(DeviceFileNode, "Invalid Device Type = " & xvalueUnitType, Color.Red)
                        End If

                        ' Check the Network Name and Type
                        Dim xvalueNetName As String
                        ' Rebuilds the folder name the attributes imply and compares it with the
                        ' real one; ipnet 9 gives "Network 9 (IP)". An Unknown type is compared
                        ' against the fixed text.
                        If NetworkType = "IP" Then
                            xvalueNetName = "Network " & xmlrootNode.Attributes("ipnet").Value & " (IP)"
                        ElseIf NetworkType = "MSTP" Then
                            xvalueNetName = "Network " & xmlrootNode.Attributes("mstpnet").Value & " (MSTP)"
                        Else
                            xvalueNetName = "Unknown Network Type"
                        End If
                        If Not NetworkDirName = xvalueNetName Then
                            AddToolTipText(DeviceFileNode, "Invalid Network = " & xvalueNetName, Color.Red)
                        End If

                        ' Define the Device Name Node - for the Properties
                        Dim DeviceNameNode As TreeNode
                        DeviceNameNode = DeviceFileNode.Nodes.Add(xmlrootNode.Attributes("device").Value())

                        Dim xpropertyIndex As System.Xml.XmlNode
                        'Set the node position to the "properties" node and run through each property building the table as you go
                        For Each xpropertyIndex In xmlrootNode.SelectNodes("//property")
                            'Get the property type id
                            Dim xPropertyIDIndex As String = xpropertyIndex.Attributes("propertyid").Value
                            ' Skip properties with an ID of 0
                            If xPropertyIDIndex <> 0 Then
                                'Get the property name 
                                Dim xPropertyNameIndex As String = xpropertyIndex.Attributes("name").Value
                                Dim IndexText As String = Trim(xpropertyIndex.InnerText)
                                ' Added a Tree Node for the Properties
                                Dim PropertyVal As String = DisplayIPAddress(IndexText)
                                ' Right-aligns the ID in 5 characters, so "940" becomes "  940".
                                ' The Trim(PropTxt) tests below rely on the form "ID name" with
                                ' one space between.
                                Dim PropTxt As String = Strings.Right("    " & xPropertyIDIndex, 5) & " " & xPropertyNameIndex
                                If Trim(PropTxt) = "940 IBS_Propriety_Object_Identifier" Then
                                    Try
                                        ' For this property only, the numeric text is reduced by
                                        ' 33554432, so "33554437" shows as 5. If the text is not
                                        ' numeric, CDbl throws and the value from DisplayIPAddress
                                        ' is kept.
                                        PropertyVal = CDbl(IndexText) - 33554432
                                    Catch ex As Exception
                                    End Try
                                End If
                                If Trim(PropTxt) = "1009 IBS_Flow_Balance_Timestamp_Time" Then
                                    PropertyVal = DisplayTimeofDay(IndexText)
                                End If
                                If Trim(PropTxt) = "1008 IBS_Flow_Balance_Timestamp_Date" Then
                                    PropertyVal = DisplayDate(IndexText)
                                End If

                                Dim PropertyNode As TreeNode = DeviceNameNode.Nodes.Add(PropTxt & " = " & PropertyVal)
                                ' Collection.Add throws on a key already present, hence the
                                ' Contains test. Key and value are both the header text, so
                                ' SortPropertyHeaders can rebuild the Collection the same way.
                                If Not m_PropertyHeaders.Contains(PropTxt) Then m_PropertyHeaders.Add(PropTxt, PropTxt)
                                ' Check Device names match

                                If Trim(PropTxt) = "941 IBS_Propriety_Object_Name" AndAlso
                                    Not PropertyVal = DeviceNameNode.Text Then
                                    PropertyNode.ForeColor = Color.Red
                                    PropertyNode.ToolTipText = "Device names do not match"
                                End If
                                ' Tag holds {header, displayed value}. The export reads Tag(0) as
                                ' the Collection key and Tag(1) as the value, so this order must
                                ' be kept.
                                PropertyNode.Tag = {PropTxt, PropertyVal}

                            End If
                        Next

                    Catch ex As Exception
                        ' Nodes already added for this file stay in the tree. A file that fails
                        ' part way therefore still exports the properties read before the failure.
                        AddToolTipText(DeviceFileNode, ex.Message & vbCrLf & LatestFile & vbCrLf & ".dbu File will be ignored", Color.Red)
                    Finally
                        If xtrDbuFileReader IsNot Nothing Then xtrDbuFileReader.Close()
                    End Try

                Next
            Next

        Next

        ' Make sure the PropertyHeaders collection is Sorted.
        SortPropertyHeaders()


        Me.Cursor = Cursors.Default

    End Sub

    Private Function DisplayTimeofDay(InHex As String) As String
        ' Takes a string as hhmmss00, and returns hh:mm:ss

        If InHex Like "[0-1][0-9a-f] [0-3][0-9a-f] [0-3][0-9a-f] 00" Then
            ' Each byte is two hex digits followed by a space, and the last byte must be 00. "0e
            ' 1e 2d 00" gives 14:30:45.
            Return Format$(TwoNibbles(InHex(0), InHex(1)), "00") & ":" &
                   Format$(TwoNibbles(InHex(3), InHex(4)), "00") & ":" &
                   Format$(TwoNibbles(InHex(6), InHex(7)), "00")
        Else
            Return InHex
        End If

    End Function

    Private Function DisplayDate(InHex As String) As String
        ' Takes a string as yymmdd and returns dd/mm/yy (mm from 1-12)

        If InHex Like "[5-9a-f][0-9a-f] 0[0-9a-c] [0-1][0-9a-f] 0[0-9a-f]" Then
            ' The output is second byte / third byte / first byte minus 100, and the fourth byte
            ' is not shown. A first byte of 7b is 123 and prints as 23.
            Return Format$(TwoNibbles(InHex(3), InHex(4)), "00") & "/" &
                   Format$(TwoNibbles(InHex(6), InHex(7)), "00") & "/" &
                   Format$(TwoNibbles(InHex(0), InHex(1)) - 100, "00")
        Else
            Return InHex
        End If
    End Function

    Private Function DisplayIPAddress(InHex As String) As String
        ' Takes a string as a Network MAC code (of the format xx xx xx xx xx xx)
        If InHex.Length <> 17 Then Return InHex ' If not the expected Format
        ' Only the first four bytes are shown, in decimal: "c0 a8 01 0a 00 00" gives 192.168.1.10.
        If InHex Like "[0-9a-f][0-9a-f] [0-9a-f][0-9a-f] [0-9a-f][0-9a-f] [0-9a-f][0-9a-f] 00 00" Then
            Return Format$(TwoNibbles(InHex(0), InHex(1)), "##0") & "." &
                   Format$(TwoNibbles(InHex(3), InHex(4)), "##0") & "." &
                   Format$(TwoNibbles(InHex(6), InHex(7)), "##0") & "." &
                   Format$(TwoNibbles(InHex(9), InHex(10)), "##0")

        Else
            Return InHex
        End If

    End Function


    ''' <summary>
    ''' Turns two hex digit characters into 0-255, so "2"c and "d"c give 2*16 + 13 = 45. Only
    ''' lowercase a-f are mapped; any other character goes through Val, which gives 0 for a
    ''' non-digit.
    ''' </summary>
    Private Function TwoNibbles(N1 As Char, N2 As Char) As Integer
        ' For the first Nibble, multiply integers by 16, and remember f = 15
        Dim rtnValue As Integer = 0
        Select Case N1
            Case "a"c : rtnValue = 160
            Case "b"c : rtnValue = 176
            Case "c"c : rtnValue = 192
            Case "d"c : rtnValue = 208
            Case "e"c : rtnValue = 224
            Case "f"c : rtnValue = 240
            Case Else : rtnValue = Val(N1) * 16
        End Select
        Select Case N2
            Case "a"c : rtnValue = rtnValue + 10
            Case "b"c : rtnValue = rtnValue + 11
            Case "c"c : rtnValue = rtnValue + 12
            Case "d"c : rtnValue = rtnValue + 13
            Case "e"c : rtnValue = rtnValue + 14
            Case "f"c : rtnValue = rtnValue + 15
            Case Else : rtnValue = rtnValue + Val(N2)
        End Select
        Return rtnValue
    End Function

    Private Sub AddToolTipText(ByRef Node As TreeNode, NewToolTip As String, TooltipColor As Color)
        ' Adds the NewToolTip to the end of the existing one (if any)
        ' Is used to add to the tooltip of a Node, rather than overwrite it.
        If Node.ToolTipText.Length = 0 Then
            Node.ToolTipText = NewToolTip
        Else
            Node.ToolTipText = Node.ToolTipText & NewToolTip
        End If

        ' Set the Node text forecolor, indicating an error of some type
        Node.ForeColor = TooltipColor
    End Sub

#End Region

#Region " Sort the Property Headers Alphabetically"

    Private Sub SortPropertyHeaders()
        ' This involves transfering the Collection to an Array, Sorting the
        '   Array and writing it back to the Collection, i.e. :-
        '       Transfer PropertyHeaders to a 1D Array
        '           This is already 1 based - which is what I want.
        '       Sort the Array
        '       Clear PropertyHeaders Collection
        '       Write the Array to the Collection.

        ' Standard Binary Tree Heap Sort.
        Dim PropertyHeaderSize As Integer   ' The number of Headers in the Heap

        '' Fill a 1 Based Array with the Property Header Sets - from the Collection
        Dim PropertyArray(0 To m_PropertyHeaders.Count) As String

        Dim PropertyHeaderIndex As Integer = 1 ' Initialized to First entry in PropertyArray()
        Dim PropertyArrayString As String
        For Each PropertyArrayString In m_PropertyHeaders
            PropertyArray(PropertyHeaderIndex) = PropertyArrayString
            PropertyHeaderIndex = PropertyHeaderIndex + 1
        Next

        ' If there's 0 or 1 Headers, there's no point Sorting them ...
        PropertyHeaderSize = m_PropertyHeaders.Count    ' Initialize Size to Number of Entries
        If PropertyHeaderSize <= 1 Then Exit Sub        ' No need to Sort if only 1 or less entries

        ' Now Set Up the Binary Tree Structure
        Dim SourceIndex, TargetIndex As Integer ' Index SourceIndex is a child of TargetIndex
        Dim CandidateValue As String ' used for the values in the Swap Algorithm

        ' Set to the Middle of the Tree. One Based Array means True Middle
        For PropertyHeaderIndex = (PropertyHeaderSize \ 2) To 1 Step -1
            ' Set SourceIndex for top of Array Segment
            SourceIndex = PropertyHeaderIndex
BinaryTreeLoop:
            ' Set Target Index as Left-hand Child of SourceIndex
            TargetIndex = 2 * SourceIndex
            ' Exit Loop if Target Index > Number of Entries
            If TargetIndex > PropertyHeaderSize Then GoTo EndBinaryTreeLoop
            ' Always choose the higher of the two child Nodes (if both exist).
            If TargetIndex < PropertyHeaderSize Then
                ' String > uses Option Compare Text here, so the sort ignores case.
                If PropertyArray(TargetIndex + 1) > PropertyArray(TargetIndex) Then
                    TargetIndex = TargetIndex + 1
                End If
            End If
            ' Exit Loop when SourceIndex is not smaller than TargetIndex
            If PropertyArray(SourceIndex) >= PropertyArray(TargetIndex) Then GoTo EndBinaryTreeLoop
            ' Else exch SourceIndex with TargetIndex
            CandidateValue = PropertyArray(TargetIndex)
            PropertyArray(TargetIndex) = PropertyArray(SourceIndex)
            ' Make Source index the current top of the Tree
            PropertyArray(SourceIndex) = CandidateValue
            SourceIndex = TargetIndex
            GoTo BinaryTreeLoop
EndBinaryTreeLoop:
        Next

        ' Loop with a 2-N step
        For PropertyHeaderIndex = PropertyHeaderSize To 2 Step -1
            ' Exch first and last
            CandidateValue = PropertyArray(1)
            PropertyArray(1) = PropertyArray(PropertyHeaderIndex)
            PropertyArray(PropertyHeaderIndex) = CandidateValue
            ' Loop the breakout

            SourceIndex = 1
AnotherBinaryTreeLoop:
            ' Set Target Index as the Left-hand Child of SourceIndex
            TargetIndex = 2 * SourceIndex
            ' Exit All Loop if target Index is greater than Remaining
            If TargetIndex > PropertyHeaderIndex - 1 Then GoTo EndAnotherBinaryTreeLoop
            ' Always choose the higher of the target child nodes
            If (TargetIndex < PropertyHeaderIndex - 1) AndAlso
                (PropertyArray(TargetIndex + 1) > PropertyArray(TargetIndex)) Then
                TargetIndex = TargetIndex + 1
            End If
            ' Exit Inner Loop when source larger than target
            If PropertyArray(SourceIndex) >= PropertyArray(TargetIndex) Then GoTo EndAnotherBinaryTreeLoop

            ' Else exch the 2 entries to each other
            CandidateValue = PropertyArray(TargetIndex)
            PropertyArray(TargetIndex) = PropertyArray(SourceIndex)
            ' and Reset Source Index; Index to Upper Most Level
            PropertyArray(SourceIndex) = CandidateValue
            SourceIndex = TargetIndex
            GoTo AnotherBinaryTreeLoop
EndAnotherBinaryTreeLoop:
        Next

        ' Return the sorted Array to the Collection
        m_PropertyHeaders.Clear()
        For PropertyHeaderIndex = 1 To PropertyHeaderSize
            m_PropertyHeaders.Add(PropertyArray(PropertyHeaderIndex), PropertyArray(PropertyHeaderIndex))
        Next

    End Sub

#End Region

    Private Sub tvw_NodeMouseClick(ByVal s As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvw.NodeMouseClick
        ' Add a Right Click and it's event handlers to Export to CSV file.
        If tvw.HitTest(e.Location).Location <> TreeViewHitTestLocations.Label Then Exit Sub
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim ThisNode As TreeNode = e.Node
        ' Cleared first so that a right-click on any other kind of node shows no menu.
        tvw.ContextMenu = Nothing
        Select Case ThisNode.Name
            Case "<ROOT>"
                If e.Button = MouseButtons.Right Then
                    tvw.ContextMenu = New ContextMenu(
                        {New MenuItem("Expand all entries", AddressOf mnuExpandRoot_Click),
                         New MenuItem("Collapse all entries", AddressOf mnuCollapseRoot_Click)})
                End If
            Case "<PROJECT>"
                '  Add a Context Menu to what was the Root Node, and add a "Save As CSV"
                m_ClickedProjectNode = ThisNode                         ' Remember the Selected Project Node
                tvw.ContextMenu = New ContextMenu(
                    {New MenuItem("Export " & ThisNode.Text, AddressOf mnuExportProject_Click)})
        End Select

    End Sub

    Private Sub mnuExportProject_Click()
        ' Handler for the Export (m_ClickedProjectNode) to a CSV file (of Property Name and Property Value)
        Dim sfd As SaveFileDialog = Me.sfdCSV
        sfd.Title = "Save CSV File As..."
        If Len(m_CSVFileName) > 0 Then sfd.InitialDirectory = System.IO.Path.GetDirectoryName(m_CSVFileName)
        If sfd.ShowDialog = DialogResult.OK Then
            m_CSVFileName = sfd.FileName

            Dim CSVFile As System.IO.StreamWriter
            While True
                Try
                    CSVFile = New System.IO.StreamWriter(m_CSVFileName)
                    Exit While
                Catch ex As Exception
                    ' OkCancel Or YesNo is 1 Or 4 = 5, which is RetryCancel, and Critical Or
                    ' Question is 16 Or 32 = 48, which is Exclamation. The user sees Retry and
                    ' Cancel: Retry loops to open the file again, and Cancel leaves without
                    ' writing.
                    If MsgBox("Error attempting to write to " & vbCrLf &
                              m_CSVFileName & vbCrLf & vbCrLf &
                              ex.Message,
                              MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question,
                              "Error Writing CSV file") = MsgBoxResult.Cancel Then Exit Sub
                End Try
            End While

            Me.Cursor = Cursors.WaitCursor
            ' OK, we'll export whatever is loaded
            '  Data will be formatted as the following.
            '     The Fixed Section will be:-
            '                       ProjectName, NetworkName, DeviceType, Device_ID, FileName, DeviceName
            '
            '     followed by the value of each Property Header (blank where the file lacks it).
            Dim ProjectName As String, FixedParametersCSVOld As String
            Dim NetworkName As String, FixedParametersCSV As String
            Dim DeviceType As String
            Dim DeviceID As String
            Dim NodeChild As TreeNode
            Dim FileName As String
            Dim DeviceName As String
            Dim DeviceTypeNode, DeviceIDNode, FileNameNode, DeviceNameNode As TreeNode
            Dim childNode As TreeNode

            ProjectName = m_ClickedProjectNode.Text     ' eg "Structure Demo"
            FixedParametersCSVOld = "Project, Network, Device Type, Device ID, FileName, DeviceName"
            Dim PropertyColumnHeaderString As String
            For Each PropertyColumnHeaderString In m_PropertyHeaders
                FixedParametersCSVOld = FixedParametersCSVOld & ", " & PropertyColumnHeaderString
            Next
            ' Header and rows are joined with ", " and no quoting. Both take their column order
            ' from m_PropertyHeaders.
            CSVFile.WriteLine(FixedParametersCSVOld)

            ' The levels are project > network > device type > device folder (DeviceIDNode) > file
            ' > device name > properties. One row is written per device-name node.
            For Each NodeChild In m_ClickedProjectNode.Nodes
                NetworkName = NodeChild.Text                ' eg "Network 9"
                ' Construct the "Network Name" field - the 2nd Field in the CSV file
                '   - Network Name
                For Each DeviceTypeNode In NodeChild.Nodes
                    DeviceType = DeviceTypeNode.Text            ' eg "Terminal Unit"
                    For Each DeviceIDNode In DeviceTypeNode.Nodes
                        DeviceID = DeviceIDNode.Text
                        ' Construct the File Name Nodes
                        For Each FileNameNode In DeviceIDNode.Nodes
                            FileName = FileNameNode.Text
                            For Each DeviceNameNode In FileNameNode.Nodes
                                DeviceName = DeviceNameNode.Text

                                ' Build the First Part of the CSV File
                                '       Project, Network, Device Type, DeviceID, FileName, DeviceName
                                FixedParametersCSV = ProjectName & ", " & NetworkName & ", " & DeviceType & ", " & DeviceID & ", " & FileName & ", " & DeviceName

                                ' Now need to add stuff unique to each file.

                                ' Need to read all the Properties from .Tag
                                Dim dbuPropertyValues As New Collection
                                For Each childNode In DeviceNameNode.Nodes

                                    ' Keyed by header text so the lookup below can find each
                                    ' value. A key must be unique within one device node.
                                    dbuPropertyValues.Add(childNode.Tag(1), childNode.Tag(0))

                                Next

                                ' Step through the Collection of PropertyHeaders (list of
                                '   all the properties we're interested in). Check if the
                                '   File has that property (it may not ..) and build the
                                '   coma-delimited string that makes up the CSV file.

                                Dim PropertyHeaderString As String
                                For Each PropertyHeaderString In m_PropertyHeaders
                                    If dbuPropertyValues.Contains(PropertyHeaderString) Then
                                        FixedParametersCSV = FixedParametersCSV & ", " &
                                                            dbuPropertyValues(PropertyHeaderString)
                                    Else
                                        FixedParametersCSV = FixedParametersCSV & ", "
                                    End If
                                Next

                                ' Write the CSV file for this, and the next, device
                                CSVFile.WriteLine(FixedParametersCSV)
                            Next
                        Next
                    Next
                Next
            Next
            CSVFile.Close()
            ' Saved only after the file has been written.
            m_CurrentUserRegKey.SetValue("CSVFileName", m_CSVFileName)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuExpandRoot_Click()
        m_RootTreeNode.ExpandAll()
    End Sub

    Private Sub mnuCollapseRoot_Click()
        m_RootTreeNode.Collapse()
    End Sub


    Private Sub cmdExit_Click(s As Object, e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub


End Class
