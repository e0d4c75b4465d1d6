' Loads the point list from an application's tag database files and shows the points of one chosen
' panel in a list view. From that list it writes two XML object-set files whose objects refer to
' each other, checks the points against a report file, and rewrites item and access names in a CSV
' database dump using a CSV mapping table. Control flows from Me_Load or cmdBrowse_Click into
' ReadTagnames, which fills m_AllNW8Tags and the panel combo. Picking a panel fills the list view
' and m_ThisGCMsNW8Tags and enables the action buttons, which then read the list rows. The
' last-used directory, panel and file names persist in the current user's registry key.
Option Compare Text

Imports System.Xml
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class frmMainLanleRen

  ''' <summary>
  ''' ANSI entry point for reading one key from an INI file; it fills the caller's buffer and
  ''' returns the number of characters copied.
  ''' </summary>
  Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
                                                  ByVal lpKeyName As String, _
                                                  ByVal lpDefault As String, _
                                                  ByVal lpReturnedString As String, _
                                                  ByVal nSize As Integer, _
                                                  ByVal lpFileName As String) As Integer

  ''' <summary>
  ''' Relative key under HKEY_CURRENT_USER until Me_Load creates it and prefixes the hive name,
  ''' after which every GetValue and SetValue call uses the full form.
  ''' </summary>
  Dim RegistryEntry As String = "Software\Examplesoft\Control Suite\LanleRen"
  Dim m_ApplDir As String
  Dim m_NW8PointsFileName As String
  Dim m_BACnetPointsFileName As String
  Dim m_PanelName As String
  Dim m_RPTFileName As String
  Dim m_TagTableName As String
  Dim m_DBDumpCSV As String
  Dim m_AlteredCSV As String
  ''' <summary>
  ''' Every accepted tag from the database, keyed by its full item string, so two records with the
  ''' same item string give one entry and the first one read is kept.
  ''' </summary>
  Dim m_AllNW8Tags As Collection
  ''' <summary>
  ''' Tags of the panel in cboGCMs, keyed by TagName and added in the same order as the list view
  ''' rows, so collection index i + 1 matches row i.
  ''' </summary>
  Dim m_ThisGCMsNW8Tags As Collection

  ''' <summary>
  ''' Rows per "Group n" folder in both XML exports; both exports use this value, so their group
  ''' numbers agree for the same list.
  ''' </summary>
  Const c_GroupSize As Integer = 250
  Const c_Select_One_Message As String = "   Select an Item Name"

  ''' <summary>
  ''' Current list view sort state; clicking the column in m_SortColumn again flips m_SortOrder.
  ''' </summary>
  Private m_SortOrder As SortOrder = SortOrder.None
  Private m_SortColumn As Integer = 0

  ''' <summary>
  ''' One controller point from the tag database. TORRIDOR is the 22-character panel name from
  ''' GetTORRIDORName, and ItemName is the text after it.
  ''' </summary>
  Private Structure NW8Tag
    ''' <summary>
    ''' Tag name from the index file; also the key in m_ThisGCMsNW8Tags and the text of the list
    ''' view row.
    ''' </summary>
    Dim TagName As String
    Dim ItemName As String
    ''' <summary>
    ''' One of the labels "IO Discrete", "IO Real" or "IO Message"; the exports match these exact
    ''' strings in the row's third column.
    ''' </summary>
    Dim Type As String
    Dim TORRIDOR As String
  End Structure

  ''' <summary>
  ''' One row of the mapping CSV read in cmdConvertNW8Points_Click; Type is "Analog" or "Binary" and
  ''' becomes part of the new item name, such as "AnalogValue".
  ''' </summary>
  Private Structure BACnetTag
    Dim NetDev As String
    Dim InstanceNumber As String
    Dim Type As String
  End Structure

  ''' <summary>
  ''' Codes compared with the 16-bit value at offset 84 of each tag record; ReadTagnames handles
  ''' only the discrete, real and message groups.
  ''' </summary>
  Private Enum TagType
    SystemDiscrete = 201
    IODiscrete = 202
    SystemInteger = 203
    IOInteger = 204
    SystemReal = 205
    IOReal=206
    SystemMessage = 207
    IOMessage = 208
    MemoryDiscrete = 209
    MemoryInteger = 211
    MemoryReal = 213
    MemoryMessage = 215
    SystemAlarmGroup = 217
    GroupVar = 218
    HistTrend = 222
    TagID = 223
    IndirectDiscrete = 224
    IndirectAnalog = 225
    IndirectMessage = 226
  End Enum

  ''' <summary>
  ''' Loads saved settings and then finds the application directory: first the saved one, then the
  ''' one from the INI file, and if neither holds both database files, the browse dialog.
  ''' </summary>
  Private Sub Me_Load(s As Object, e As EventArgs) Handles MyBase.Load

    ' Creating the key first makes GetValue return the "" default for missing values;
    ' Registry.GetValue returns Nothing when the key itself does not exist.
    My.Computer.Registry.CurrentUser.CreateSubKey(RegistryEntry).Close()
    ' This has to run after CreateSubKey, which takes a path relative to CurrentUser, while
    ' GetValue and SetValue need the hive name in the path.
    RegistryEntry = "HKEY_CURRENT_USER\" & RegistryEntry
    m_NW8PointsFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "NW8FileName", ""))
    m_BACnetPointsFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "BACnetFileName", ""))
    m_RPTFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""))
    m_TagTableName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "TagTableName", ""))
    m_DBDumpCSV = CStr(My.Computer.Registry.GetValue(RegistryEntry, "DBDumpName", ""))
    m_AlteredCSV = CStr(My.Computer.Registry.GetValue(RegistryEntry, "AlteredCSVName", ""))


    m_PanelName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "PanelName", ""))
    m_ApplDir = CStr(My.Computer.Registry.GetValue(RegistryEntry, "ApplicationDirectory", ""))
    ' Both tagnames.ndx and tagname.x have to be present, because ReadTagnames copies and reads
    ' the two files together.
    If My.Computer.FileSystem.FileExists(m_ApplDir & "\tagnames.ndx") AndAlso My.Computer.FileSystem.FileExists(m_ApplDir & "\tagname.x") Then
      txtApplDir.Text = m_ApplDir
      ReadTagnames()
    Else
      ' FindAppDir returns "" on any failure, and the file checks then fail, so the browse dialog
      ' opens.
      m_ApplDir = FindAppDir()
      If My.Computer.FileSystem.FileExists(m_ApplDir & "\tagnames.ndx") AndAlso My.Computer.FileSystem.FileExists(m_ApplDir & "\tagname.x") Then
        txtApplDir.Text = m_ApplDir
        ReadTagnames()
      Else
        ' Calls the click handler directly so the same dialog, registry save and reload run as for
        ' a button click.
        cmdBrowse_Click(cmdBrowse, e)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Works out where win.ini is from the OS name, then reads ApplicationDirectory from its InTouch
  ''' section; it returns the directory only if it exists, and "" otherwise.
  ''' </summary>
  Private Function FindAppDir() As String

    Try
      Dim winOSName As String = OperatingSystem.OSName()
      Dim winINIFile As String

      ' Finds location of WinIni file based on OS version
      ' winOSName                       13;Windows Server 2003
      ' winOSName                       14;Windows Server 2008
      ' winOSName                       15;Windows Server 2008 R2
      ' winOSName                       17;Windows XP-Prof x64 Ed
      '                                 18;Windows XP-Prof x86 Ed

      If winOSName = "Windows Server 2003" Then
        winINIFile = Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) & "\Windows\win.ini"
      ElseIf winOSName = "Windows Server 2008" Or winOSName = "Windows Server 2008 R2" Then
        winINIFile = Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) & "\AppData\Local\Wonderware\win.ini"
      Else
        winINIFile = Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.System)) & "\win.ini"
      End If

      ' Choosing Cancel in either message box ends the whole application through End; OK returns
      ' "" and lets Me_Load fall back to browsing.
      If My.Computer.FileSystem.FileExists(winINIFile) = False Then
        If MsgBox("Unable to find WinIni file: " & vbCrLf & vbCrLf & winINIFile, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, "TagTester - Error") = MsgBoxResult.Cancel Then End
        Return ""
      End If

      ' With no such key, ReadINIString gives the empty default, DirectoryExists fails and the
      ' second message box appears.
      Dim AppDir As String = ReadINIString(winINIFile, "InTouch", "ApplicationDirectory")
      If My.Computer.FileSystem.DirectoryExists(AppDir) Then
        Return AppDir
      Else
        If MsgBox("Unable to find current application directory: " & vbCrLf & vbCrLf & AppDir, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, "TagTester - Error") = MsgBoxResult.Cancel Then End
        Return ""
      End If

    Catch ex As Exception
      ' Any exception, such as one from the path or OS-name lookups, is treated as "not found".
      Return ""
    End Try


  End Function

  ''' <summary>
  ''' Reads one INI value through GetPrivateProfileString into a 256-character buffer and cuts it at
  ''' the first null character; values longer than the buffer come back cut short.
  ''' </summary>
  Friend Function ReadINIString(Filename As String, SectionName As String, KeyName As String, Optional DefStr As String = "") As String
    Dim RetStr As String

    ' The API writes into this pre-sized buffer, so it must be filled with characters before the
    ' call, and its length is passed as nSize.
    RetStr = Space(256)
    GetPrivateProfileString(SectionName, KeyName, DefStr, RetStr, Len(RetStr), Filename)
    ' The buffer still holds trailing spaces and a null after the value, so the value is cut at
    ' the null.
    ReadINIString = ExtractStringFromString(RetStr)

  End Function

  ''' <summary>
  ''' Returns the text before the first null character, or the whole string if it has none; for
  ''' example "abc" &amp; Chr(0) &amp; "  " gives "abc".
  ''' </summary>
  Friend Function ExtractStringFromString(lpName As String) As String
    Dim InStrResult As Integer ' Traps location of different chr(0).
    'Find first instance of null in string
    InStrResult = InStr(lpName, Chr(0))
    'Extract empty strings
    If InStrResult = 0 Then
      ExtractStringFromString = lpName
    Else
      InStrResult = InStrResult - 1
      ExtractStringFromString = Microsoft.VisualBasic.Left(lpName, InStrResult)
    End If
  End Function


  ''' <summary>
  ''' Lets the user pick the application directory, saves it to the registry and reloads the tags;
  ''' Cancel changes nothing.
  ''' </summary>
  Private Sub cmdBrowse_Click(s As Object, e As EventArgs) Handles cmdBrowse.Click

    With fbdTagnames
      ' Starts the dialog at the current directory only the first time, while the dialog has no
      ' path of its own yet.
      If .SelectedPath.Length = 0 Then .SelectedPath = m_ApplDir

      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        m_ApplDir = .SelectedPath
        txtApplDir.Text = m_ApplDir
        My.Computer.Registry.SetValue(RegistryEntry, "ApplicationDirectory", m_ApplDir)
        ' Runs after the registry save, so the new directory is kept even if reading the files
        ' fails.
        ReadTagnames()
      End If
    End With

  End Sub

  ''' <summary>
  ''' Decodes the two database files in step: tagnames.ndx holds fixed 33-byte records, and record n
  ''' pairs with the 512-byte block n + 1 of tagname.x. It returns True on success, and False on any
  ''' exception, such as a read past the end of either file; then the tags collected so far stay in
  ''' m_AllNW8Tags and the combo is left as it was.
  ''' </summary>
  Private Function ReadTagnames() As Boolean

    Try
      ' Make copies of the basedata files because InTouch keeps the files locked.
      Dim BaseDataFile As String = m_ApplDir & "\Tagnames_ndx.copy"
      Dim StringsFile As String = m_ApplDir & "\Tagname_x.copy"
      Dim BaseData(0) As Byte
      Dim Strings(0) As Byte
      With My.Computer.FileSystem
        ' CopyFile does not overwrite an existing file, so the old copy is deleted first.
        If .FileExists(BaseDataFile) Then .DeleteFile(BaseDataFile)
        .CopyFile(m_ApplDir & "\tagnames.ndx", BaseDataFile)

        If .FileExists(StringsFile) Then .DeleteFile(StringsFile)
        .CopyFile(m_ApplDir & "\tagname.x", StringsFile)

        ' Read them into memory
        BaseData = .ReadAllBytes(BaseDataFile)

        Strings = .ReadAllBytes(StringsFile)

      End With

      Dim NumTagnames As Int32
      ' Rebuilt on each load, so tags from a previously chosen directory do not remain.
      m_AllNW8Tags = New Collection

      ' The loop runs only while a whole 33-byte record fits; for a 66-byte file UBound is 65, so
      ' records start at 0 and 33 and the loop stops at 66.
      Dim idx_BaseData As Integer = 0
      Dim idx_Strings As Integer = 0
      Dim idxEOL As Integer
      Dim TagName As String
      Dim ItemName As String
      Dim offset As Integer
      lvw.Items.Clear()

      ' This is in the base data entry
      ' The array index of the item name and the place where 206
      ' is placed in the tag name, work out to be the same!

      Do While idx_BaseData <= UBound(BaseData) + 1 - 33

        'Find first instance of null in string
        For idxEOL = idx_BaseData To idx_BaseData + 32

          ' If the 33 bytes hold no null, the For loop finishes with idxEOL = idx_BaseData + 33,
          ' so the full 33 bytes become the tag name.
          If 0 = BaseData(idxEOL) Then
            Exit For
          End If

        Next

        ' idx is the index of last position in current string in BaseData
        TagName = Trim(System.Text.Encoding.ASCII.GetString(BaseData, idx_BaseData, idxEOL - idx_BaseData))

        ' offset is the corresponding index in Strings
        offset = (idx_Strings + 1) * 512
        ' The item name is read from the record's block, offset = (idx_Strings + 1) * 512, which
        ' skips block 0; the third record (idx_Strings = 2) starts at 1536. It is read with the
        ' same length as the tag name.
        ItemName = Trim(System.Text.Encoding.ASCII.GetString(Strings, offset, idxEOL - idx_BaseData))

        ' A match confirms that the block belongs to this index record; empty or mismatched
        ' records are skipped but still advance both indexes.
        If Len(TagName) > 0 AndAlso TagName = ItemName Then
          Dim Type As String = ""
          ' Only records with 2 in this field are decoded further.
          Dim iOffset As Int32 = GetShort(Strings, offset + 86)
          If iOffset = 2 Then
            ' The block code picks where the item string sits in the block: offset 144 for
            ' discrete, 204 for real and 244 for message types, each read as up to 80 bytes.
            Dim Block As TagType = GetShort(Strings, offset + 84)
            Select Case Block
              Case TagType.IODiscrete, TagType.SystemDiscrete, TagType.MemoryDiscrete
                ' Offsets here are at least 512 + 144, so GetString's master-block check never
                ' empties the result.
                Type = GetString(Strings, offset + 144, 80)
                Dim nw8 As New NW8Tag
                nw8.TORRIDOR = GetTORRIDORName(Type)
                If nw8.TORRIDOR.Length > 0 Then
                  ' Collection.Add raises an error for a key that is already present, so a
                  ' repeated item string is skipped here instead.
                  If Not m_AllNW8Tags.Contains(Type) Then
                    nw8.TagName = ItemName
                    ' Start position 26 skips "E:", the 22-character panel name and one separator.
                    ' For "E:012.TORRIDOR_03.LCM_04.AHU1" the item name is "AHU1".
                    nw8.ItemName = Mid(Type, 2 + nw8.TORRIDOR.Length + 1 + 1)
                    nw8.Type = "IO Discrete"
                    ' The item string is the key, which keeps the tags unique by controller
                    ' address rather than by tag name.
                    m_AllNW8Tags.Add(nw8, Type)
                  End If
                End If

              Case TagType.IOReal, TagType.SystemReal, TagType.MemoryReal
                ' Same steps as the discrete case, with the item string at offset 204 and the
                ' label "IO Real".
                Type = GetString(Strings, offset + 204, 80)
                Dim nw8 As New NW8Tag
                nw8.TORRIDOR = GetTORRIDORName(Type)
                If nw8.TORRIDOR.Length > 0 Then
                  If Not m_AllNW8Tags.Contains(Type) Then
                    nw8.TagName = ItemName
                    nw8.ItemName = Mid(Type, 2 + nw8.TORRIDOR.Length + 1 + 1)
                    nw8.Type = "IO Real"
                    m_AllNW8Tags.Add(nw8, Type)
                  End If
                End If

              Case TagType.IOMessage, TagType.SystemMessage, TagType.MemoryMessage
                ' Message tags are listed but are left out of both XML exports, which handle only
                ' real and discrete rows.
                Type = GetString(Strings, offset + 244, 80)
                Dim nw8 As New NW8Tag
                nw8.TORRIDOR = GetTORRIDORName(Type)
                If nw8.TORRIDOR.Length > 0 Then
                  If Not m_AllNW8Tags.Contains(Type) Then
                    nw8.TagName = ItemName
                    nw8.ItemName = Mid(Type, 2 + nw8.TORRIDOR.Length + 1 + 1)
                    nw8.Type = "IO Message"
                    m_AllNW8Tags.Add(nw8, Type)
                  End If
                End If

            End Select
          End If

        End If

        ' Both indexes advance together for every record, accepted or not, which keeps index
        ' record and block paired.
        idx_BaseData += 33
        idx_Strings += 1

      Loop

      ' Fills the combo with each distinct panel name once, in the order first seen in
      ' m_AllNW8Tags.
      cboGCMs.Items.Clear()
      NumTagnames = m_AllNW8Tags.Count

      If m_AllNW8Tags.Count <= 0 Then
        cboGCMs.Enabled = False
      Else

        Dim tag As NW8Tag
        For Each tag In m_AllNW8Tags
          If Not cboGCMs.Items.Contains(tag.TORRIDOR) Then
            cboGCMs.Items.Add(tag.TORRIDOR)
          End If
        Next

        ' Picking an entry raises SelectedValueChanged, which fills the list for that panel; the
        ' saved panel is preferred and the first entry is the fallback.
        If cboGCMs.Items.Contains(m_PanelName) Then
          cboGCMs.Text = m_PanelName
        Else
          cboGCMs.SelectedIndex = 0
        End If

        cboGCMs.Enabled = True

      End If

      ' A True result means only that no exception occurred; the combo may still be disabled when
      ' no tag matched.
      Return True

    Catch ex As Exception
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Rebuilds the list view and m_ThisGCMsNW8Tags for the chosen panel and saves the panel name.
  ''' Two tags of one panel with the same TagName would make the keyed Add raise an error.
  ''' </summary>
  Private Sub cboGCMs_SelectedValueChanged(s As Object, e As EventArgs) Handles cboGCMs.SelectedValueChanged

    lvw.Items.Clear()
    ' Width 0 hides the missing-point flag column until cmdCheckRPTFile_Click finds something to
    ' flag.
    lvw.Columns(3).Width = 0
    m_ThisGCMsNW8Tags = New Collection
    For Each tag As NW8Tag In m_AllNW8Tags
      If tag.TORRIDOR = cboGCMs.Text Then
        m_ThisGCMsNW8Tags.Add(tag, tag.TagName)
        Dim lvi As ListViewItem = lvw.Items.Add(tag.TagName)
        lvi.SubItems.Add(tag.ItemName)
        lvi.SubItems.Add(tag.Type)
        ' Placeholder fourth column, so the report check can set SubItems(3).Text on every row.
        lvi.SubItems.Add(" ")
      End If
    Next
    ' Saved on every change, so the next Me_Load and ReadTagnames reselect this panel.
    My.Computer.Registry.SetValue(RegistryEntry, "PanelName", cboGCMs.Text)
    If lvw.Items.Count = 1 Then
      lblTagCount.Text = " One Network 8000 point was found."
    Else
      lblTagCount.Text = CStr(lvw.Items.Count) & " Network 8000 points were found."
    End If
    ' The action buttons stay disabled until a panel has been chosen, because they all read the
    ' list rows.
    cmdNW8Points.Enabled = True
    cmdBACnetPoints.Enabled = True
    cmdCheckRPTFile.Enabled = True
    cmdRemoveMissingPoints.Visible = False
    cmdConvertNW8Points.Enabled = True
  End Sub

  Private Function GetTORRIDORName(ItemName As String) As String

    ' # matches one digit, and under Option Compare Text the match ignores case. Mid from position
    ' 3 for 22 characters is exactly the ###.TORRIDOR_##.LCM_## part, so "E:012.TORRIDOR_03.LCM_04.AHU1"
    ' gives "012.TORRIDOR_03.LCM_04". Any other string returns empty, and ReadTagnames then skips the
    ' tag.
    If ItemName Like "E:###.TORRIDOR_##.LCM_##*" Then
      Return Mid(ItemName, 3, 22)
    End If
    Return ""

  End Function

  ''' <summary>
  ''' Reads the two bytes at Offset and Offset + 1 of QF and combines them into an Int16 for the
  ''' caller's comparisons.
  ''' </summary>
  Private Function GetShort(ByVal QF() As Byte, ByVal Offset As Integer) As Int16

    Dim ThisInt As Integer = QF(Offset + 1)
    Dim OtherInt As Int32 = QF(Offset + 0) >> 0

    Return CShort(ThisInt Or OtherInt)
  End Function

  ''' <summary>
  ''' Reads MaxLength ASCII bytes at Offset, cuts them at the first null and trims spaces.
  ''' </summary>
  Private Function GetString(File As Byte(), Offset As Integer, MaxLength As Integer, Optional Anywhere As Boolean = False) As String

    ' If the point is in the master block it has a rather arbitrary value in its header,
    ' so there is no use looking in the master block (blocks 2-12) unless told
    ' to look anywhere in the file (which is needed for indirects).
    If Not Anywhere And Offset < 512 Then Return ""

    Dim Result As String = System.Text.Encoding.ASCII.GetString(File, Offset, MaxLength)
    'Find first instance of null in string
    Dim InStrResult As Integer = InStr(Result, Chr(0))
    'Extract empty strings
    If InStrResult > 0 Then
      InStrResult = InStrResult - 1
      Result = Microsoft.VisualBasic.Left(Result, InStrResult)
    End If

    ' Trimming means that padding stored with a name does not affect later key lookups or pattern
    ' tests.
    Return Trim(Result)
  End Function

  ''' <summary>
  ''' Writes the first XML object set: one object per real or discrete row, grouped 250 to a "Group
  ''' n" folder, each holding a reference to the matching "BAV_" or "BDV_" object written by
  ''' cmdBACnetPoints_Click.
  ''' </summary>
  Private Sub cmdNW8Points_Click(s As Object, e As EventArgs) Handles cmdNW8Points.Click

    With sfd
      .FileName = m_NW8PointsFileName
      .Filter = "xml|*.xml|All Files|*.*"
      ' Len(.FileName) is converted to Boolean, so an empty name counts as no choice.
      If .ShowDialog <> Windows.Forms.DialogResult.Cancel AndAlso Len(.FileName) Then

        m_NW8PointsFileName = .FileName

        ' A read-only target is refused before the writer is created, so the file stays untouched.
        If My.Computer.FileSystem.FileExists(m_NW8PointsFileName) AndAlso (GetAttr(m_NW8PointsFileName) And vbReadOnly) Then
          MsgBox(m_NW8PointsFileName & vbCrLf & "is a write protected file.  You cannot save to it.", MsgBoxStyle.Exclamation, "Error - ReadOnly file")
          Exit Sub
        End If

        ' Saved before writing, so the chosen name is kept even if the write then fails.
        My.Computer.Registry.SetValue(RegistryEntry, "NW8FileName", m_NW8PointsFileName)
        Dim writer As XmlTextWriter = New XmlTextWriter(m_NW8PointsFileName, New Text.UTF8Encoding())
        With writer
          ' generate formatted xml code
          .Formatting = Xml.Formatting.Indented
          .Indentation = 3

          ' Creation of XMLDoc and making XMLRoot
          .WriteStartDocument()

          .WriteStartElement("ObjectSet")
          .WriteAttributeString("Version", "1.3")
          .WriteAttributeString("Note", "TypesFirst")
          .WriteStartElement("ExportedObjects")
          .WriteStartElement("OI")
          .WriteAttributeString("NAME", "NW8 BACnet Interface")
          .WriteAttributeString("TYPE", "system.base.Folder")

          Dim CurrentGroup As Integer = 0

          ' Every row counts toward the grouping, including message rows that write nothing, so a
          ' group can hold fewer than 250 objects.
          For i As Integer = 0 To lvw.Items.Count - 1

            ' Opens a new group at rows 0, 250, 500 and so on, and closes the previous one first;
            ' 600 rows give groups 1 to 3, the last with 100 rows.
            If i Mod c_GroupSize = 0 Then
              If CurrentGroup > 0 Then .WriteEndElement()
              CurrentGroup += 1
              .WriteStartElement("OI")
              .WriteAttributeString("NAME", "Group " & CurrentGroup)
              .WriteAttributeString("TYPE", "system.base.Folder")
            End If

            Dim lvi As ListViewItem = lvw.Items(i)

             ' Real rows become "Apt:" objects that point at "BAV_" plus the same tag name in the
             ' same group number of the other export.
             If lvi.SubItems(2).Text = "IO Real" Then
               .WriteStartElement("OI")
               .WriteAttributeString("NAME", "Apt:" & lvi.Text)
                .WriteAttributeString("TYPE", "nw8000.Apt")

                .WriteStartElement("PI")
                .WriteAttributeString("Name", "AVRef")
                .WriteStartElement("Reference")
               .WriteAttributeString("Object", "~/BACnet Interface/Application/NW8 BACnet Interface/Group " & CStr(CurrentGroup) & "/BAV_" & lvi.Text)
               .WriteAttributeString("Property", "Value")
               .WriteEndElement() ' Reference
             .WriteEndElement() '  PI
               .WriteEndElement() ' OI

             ElseIf lvi.SubItems(2).Text = "IO Discrete" Then

               ' Discrete rows become "Dpt:" objects that point at "BDV_" plus the tag name.
               .WriteStartElement("OI")
               .WriteAttributeString("NAME", "Dpt:" & lvi.Text)
                .WriteAttributeString("TYPE", "nw8000.Dpt")
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "BVRef")
                .WriteStartElement("Reference")
               .WriteAttributeString("Object", "~/BACnet Interface/Application/NW8 BACnet Interface/Group " & CStr(CurrentGroup) & "/BDV_" & lvi.Text)
               .WriteAttributeString("Property", "Value")
               .WriteEndElement() ' Reference
             .WriteEndElement() '  PI
               .WriteEndElement() ' OI
             End If
           Next

          ' Closes the last group folder opened inside the loop.
          .WriteEndElement() ' OI (group)
          .WriteEndElement() ' OI (folder)
          .WriteEndElement() ' ExportedObjects
          .WriteEndElement() ' ObjectSet

          .WriteEndDocument()
          .Flush()
          .Close()
        End With
      End If
    End With
  End Sub

  ''' <summary>
  ''' Writes the second XML object set, in which each real or discrete row becomes a value object
  ''' whose hidden connector reads from the matching "Apt:" or "Dpt:" object. The loop and group
  ''' size match cmdNW8Points_Click, so the "Group n" paths line up when both files come from the
  ''' same list.
  ''' </summary>
  Private Sub cmdBACnetPoints_Click(s As Object, e As EventArgs) Handles cmdBACnetPoints.Click

    With sfdBACnetPoints
      .FileName = m_BACnetPointsFileName
      .Filter = "xml|*.xml|All Files|*.*"
      If .ShowDialog <> Windows.Forms.DialogResult.Cancel AndAlso Len(.FileName) Then

        m_BACnetPointsFileName = .FileName

        If My.Computer.FileSystem.FileExists(m_BACnetPointsFileName) AndAlso (GetAttr(m_BACnetPointsFileName) And vbReadOnly) Then
          MsgBox(m_BACnetPointsFileName & vbCrLf & "is a write protected file.  You cannot save to it.", MsgBoxStyle.Exclamation, "Error - ReadOnly file")
          Exit Sub
        End If

        My.Computer.Registry.SetValue(RegistryEntry, "BACnetFileName", m_BACnetPointsFileName)

        ' Collects a tab-separated line per real row (group, tag name, type, item name), which
        ' goes to the clipboard once the XML is written.
        Dim Clip As New StringBuilder

        Dim writer As XmlTextWriter = New XmlTextWriter(m_BACnetPointsFileName, New Text.UTF8Encoding())
        With writer
          ' generate formatted xml code
          .Formatting = Xml.Formatting.Indented
          .Indentation = 2

          ' Creation of XMLDoc and making XMLRoot
          .WriteStartDocument()

          .WriteStartElement("ObjectSet")
          .WriteAttributeString("Version", "1.3")
          .WriteAttributeString("Note", "TypesFirst")
          .WriteStartElement("ExportedObjects")
          .WriteStartElement("OI")
          .WriteAttributeString("NAME", "NW8 BACnet Interface")
          .WriteAttributeString("TYPE", "system.base.Folder")

          Dim CurrentGroup As Integer = 0
          For i As Integer = 0 To lvw.Items.Count - 1

            ' Same grouping rule as the other export; this is what keeps the cross-references
            ' between the two files valid.
            If i Mod c_GroupSize = 0 Then
              If CurrentGroup > 0 Then .WriteEndElement()
              CurrentGroup += 1
              .WriteStartElement("OI")
              .WriteAttributeString("NAME", "Group " & CurrentGroup)
              .WriteAttributeString("TYPE", "system.base.Folder")
           End If

            Dim lvi As ListViewItem = lvw.Items(i)
            ' Only real rows are added to the clipboard text; discrete rows go to the XML alone.
            If lvi.SubItems(2).Text = "IO Real" Then

                Dim DestNW8 As String = lvi.Text
                Dim Type As String = lvi.SubItems(2).Text
                Dim DestBACnet As String = lvi.SubItems(1).Text

                ' For row 251 of a real tag "T1" with item name "X", this adds "2", "T1", "IO
                ' Real" and "X", separated by tabs.
                Clip.Append(CStr(CurrentGroup) & vbTab & DestNW8 & vbTab & Type & vbTab & DestBACnet & vbCrLf)

                ' An analog value object with a hidden double connector whose source is the row's
                ' "Apt:" object and whose destination is Priority9.
                .WriteStartElement("OI")
                .WriteAttributeString("NAME", "BAV_" & lvi.Text)
                .WriteAttributeString("TYPE", "bacnet.point.analog.Value")
                .WriteStartElement("VC")
                .WriteAttributeString("TYPE", "transfer.VariableConnectorDouble")
                .WriteAttributeString("binddir", "~/System/Variable Connectors")
                .WriteAttributeString("flags", "hidden")
                .WriteAttributeString("hidden", "1")
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "PathCategory")
                .WriteAttributeString("Value", "2")
                .WriteEndElement() 'PI
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "Source")
                .WriteAttributeString("Unit", "0x10001")
                .WriteStartElement("Reference")
                ' The group number here must equal the one used for the "Apt:" object in the other
                ' export, or the reference points nowhere.
                .WriteAttributeString("Object", "~/NETWORK 8000 Interface/Application/NW8 BACnet Interface/Group " & CStr(CurrentGroup) & "/Apt:" & lvi.Text)
                .WriteAttributeString("PathType", "System")
                .WriteAttributeString("Property", "AV")
                .WriteEndElement() 'Reference
                .WriteEndElement() 'PI
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "Destination")
                .WriteAttributeString("Unit", "0x10001")
                .WriteStartElement("Reference")
                .WriteAttributeString("PathType", "System")
                .WriteAttributeString("Property", "Priority9")
                .WriteEndElement() 'Reference
                .WriteEndElement() 'PI
                .WriteEndElement() 'VC
                .WriteEndElement() 'OI

              ElseIf lvi.SubItems(2).Text = "IO Discrete" Then
                ' A digital value object; its initial property values are written before the
                ' connector, which uses a Boolean connector type.
                .WriteStartElement("OI")
                .WriteAttributeString("NAME", "BDV_" & lvi.Text)
                .WriteAttributeString("TYPE", "bacnet.point.digital.Value")

                .WriteStartElement("PI")
                .WriteAttributeString("Name", "RelinquishDefault")
                .WriteAttributeString("Type", "bacnet.pt.BACnetBinaryPV")
                .WriteAttributeString("Value", "0")
                .WriteEndElement()

                ' Writes Priority1 through Priority16, each marked with RefNull = 1.
                For Priority As Integer = 1 To 16
                  .WriteStartElement("PI")
                  .WriteAttributeString("Name", "Priority" & Priority)
                  .WriteAttributeString("RefNull", "1")
                  .WriteAttributeString("Type", "bacnet.pt.BACnetBinaryPV")
                  .WriteEndElement()
                Next

                .WriteStartElement("PI")
                .WriteAttributeString("Name", "AlarmValue")
                .WriteAttributeString("Type", "bacnet.pt.BACnetBinaryPV")
                .WriteAttributeString("Value", "0")
                .WriteEndElement()

                .WriteStartElement("VC")
                .WriteAttributeString("TYPE", "transfer.VariableConnectorBool")
                .WriteAttributeString("binddir", "~/System/Variable Connectors")
                .WriteAttributeString("flags", "hidden")
                .WriteAttributeString("hidden", "1")
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "PathCategory")
                .WriteAttributeString("Value", "2")
                .WriteEndElement() 'PI
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "Source")
                .WriteAttributeString("Unit", "0x10001")
                .WriteStartElement("Reference")
                ' Points at the "Dpt:" object of the same tag and group in the other export.
                .WriteAttributeString("Object", "~/NETWORK 8000 Interface/Application/NW8 BACnet Interface/Group " & CStr(CurrentGroup) & "/Dpt:" & lvi.Text)
                .WriteAttributeString("PathType", "System")
                .WriteAttributeString("Property", "DV")
                .WriteEndElement() 'Reference
                .WriteEndElement() 'PI
                .WriteStartElement("PI")
                .WriteAttributeString("Name", "Destination")
                .WriteAttributeString("Unit", "0x10001")
                .WriteStartElement("Reference")
                .WriteAttributeString("PathType", "System")
                .WriteAttributeString("Property", "Priority9")
                .WriteEndElement() 'Reference
                .WriteEndElement() 'PI
                .WriteEndElement() 'VC
                .WriteEndElement() 'OI
              End If
            Next

            .WriteEndElement()
            .WriteEndElement()
            .WriteEndDocument()

            ' Puts the collected real-row summary on the clipboard before the file is flushed and
            ' closed.
            My.Computer.Clipboard.SetText(Clip.ToString)

            .Flush()
            .Close()
          End With

        End If
    End With
  End Sub

  ''' <summary>
  ''' Keeps the panel combo centered horizontally when the form is resized.
  ''' </summary>
  Private Sub Me_Resize(s As Object, e As EventArgs) Handles Me.Resize
    cboGCMs.Left = (Width - cboGCMs.Width) \ 2
  End Sub

  ''' <summary>
  ''' Clicking the current sort column flips the order; clicking another column keeps the order and
  ''' moves the arrow. Assigning a new comparer makes the list sort again.
  ''' </summary>
  Private Sub lvw_ColumnClick(s As Object, e As ColumnClickEventArgs) Handles lvw.ColumnClick

    If e.Column = m_SortColumn Then

      ' Reverse the current sort order this time.
      m_SortOrder = IIf(m_SortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)

    End If

    ' Remove the sort direction arrow from the current column.
    lvw.Columns(m_SortColumn).ImageKey = ""

    ' Set the current sort column.  
    m_SortColumn = e.Column

    ' Add the sort direction arrow to the new sort column.
    lvw.Columns(e.Column).ImageKey = IIf(m_SortOrder = SortOrder.Ascending, "UpArrow", "DownArrow")

    ' Sort the list items in the order specified by the sorting column and
    'sort order settings.
    lvw.ListViewItemSorter = New ListViewItemComparer(m_SortColumn, m_SortOrder)

  End Sub

  ''' <summary>
  ''' Builds a fresh context menu on each right-click, so Copy is enabled only when rows are
  ''' selected.
  ''' </summary>
  Private Sub lvw_MouseDown(s As Object, e As MouseEventArgs) Handles lvw.MouseDown
    If e.Button = Windows.Forms.MouseButtons.Right Then
      Dim miTrace As New MenuItem("Copy", AddressOf mnuItemCopyTGML_Click)
      miTrace.Enabled = lvw.SelectedItems.Count > 0
      lvw.ContextMenu = New ContextMenu( _
        {miTrace, New MenuItem("-"), _
         New MenuItem("SelectAll", AddressOf mnuItemSelectAll_Click)})
    End If
  End Sub

  ''' <summary>
  ''' Selects every row, so Copy can take the whole list.
  ''' </summary>
  Private Sub mnuItemSelectAll_Click(s As Object, e As EventArgs)

    For i As Integer = 0 To lvw.Items.Count - 1
      lvw.Items(i).Selected = True
    Next

  End Sub

  ''' <summary>
  ''' Copies the selected rows as text lines: tag name padded to 35 characters, type padded to 12,
  ''' then the item name, separated by tabs.
  ''' </summary>
  Private Sub mnuItemCopyTGML_Click(s As Object, e As EventArgs)

    Dim Clip As New StringBuilder
    For i As Integer = 0 To lvw.SelectedItems.Count - 1
      Dim lvi As ListViewItem = lvw.SelectedItems(i)
      ' Left after padding both fills and cuts: "AHU1" becomes "AHU1" plus 31 spaces, and a
      ' 40-character name keeps its first 35 characters.
      Dim NW8 As String = Microsoft.VisualBasic.Left(lvi.Text & Space(35), 35)
      Dim Type As String = Microsoft.VisualBasic.Left(lvi.SubItems(2).Text & Space(12), 12)
      Dim DestBACnet As String = lvi.SubItems(1).Text
      Clip.Append(NW8 & vbTab & Type & vbTab & DestBACnet & vbCrLf)
      lvi = Nothing
    Next
    My.Computer.Clipboard.SetText(Clip.ToString)
  End Sub

  ''' <summary>
  ''' Stops key presses from doing anything in the list.
  ''' </summary>
  Private Sub lvw_KeyPress(ByVal s As Object, ByVal e As KeyPressEventArgs) Handles lvw.KeyPress

    e.Handled = True 'Suppress key-press from going to on-screen "Selected item". 

  End Sub

  ''' <summary>
  ''' Flags the list rows whose item-name prefix (the text before ";") does not appear as a block
  ''' name in a chosen report file, then shows the flag column and the remove button. With no file
  ''' and a Yes answer, every row is flagged.
  ''' </summary>
  Private Sub cmdCheckRPTFile_Click(s As Object, e As EventArgs) Handles cmdCheckRPTFile.Click

    With ofd
      .FileName = m_RPTFileName
      .Filter = "RPT|*.RPT|All Files|*.*"

      ' Nothing stands for the "no report" case below; answering No leaves the list as it was.
      If .ShowDialog = System.Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then
        If MsgBox("No file was selected.  Flag all points on this TORRIDOR for elimination?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
          m_RPTFileName = Nothing
        Else
          Exit Sub
        End If
      Else
        m_RPTFileName = .FileName
        My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RPTFileName)
      End If
    End With

    ' Both sides are compared in upper case, because Collection(Of String).Contains compares
    ' strings exactly despite Option Compare Text.
    If m_RPTFileName IsNot Nothing Then

      Dim Reader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_RPTFileName)
      Dim RPTPoints As New System.Collections.ObjectModel.Collection(Of String)
      While Not Reader.EndOfStream
        Dim Line As String = SuperTrim(Reader.ReadLine)
        ' The block name is the first word of the line after a "TORRIDOR File " heading. If that line
        ' has no space, nothing is added.
        If Microsoft.VisualBasic.Left(Line, 14) = "TORRIDOR File " Then
          ' The block name comes from the line after the heading, so the heading line itself adds
          ' nothing.
          Line = SuperTrim(Reader.ReadLine)
          Dim InStrResult As Object = InStr(Line, " ")
          If InStrResult > 0 Then
            Dim BlockName As String = Microsoft.VisualBasic.Left(Line, InStrResult - 1)
            ' Converted maps the report's characters to the form used in the item names before the
            ' lookup.
            BlockName = UCase(BlockName)
            RPTPoints.Add(UCase(Converted(BlockName)))
          End If
        End If
      End While
      Reader.Close()

      Dim NumMissing As Integer = 0
      ' Rows are only ever marked, never cleared here, so flags from an earlier check stay until
      ' the rows are removed or the panel changes.
      For Each lvi As ListViewItem In lvw.Items
        Dim TestName As String = ""
        Dim InStrResult As Integer = InStr(lvi.SubItems(1).Text, ";")
        ' A row with no ";" keeps TestName empty, and since block names here are never empty, the
        ' row is flagged.
        If InStrResult > 0 Then TestName = UCase(Microsoft.VisualBasic.Left(lvi.SubItems(1).Text, InStrResult - 1))
        If Not RPTPoints.Contains(TestName) Then
          NumMissing += 1
          lvi.SubItems(3).Text = "*"
        End If
      Next

      ' The tooltip gives the number of flagged rows, and the hidden column is widened to show the
      ' flags.
      If NumMissing > 0 Then
        lvw.Columns(3).Width = 20
        cmdRemoveMissingPoints.Visible = True
        TT.SetToolTip(cmdRemoveMissingPoints, CStr(NumMissing) & " NW8 points were not found in the .rpt file")
      Else
        lvw.Columns(3).Width = 0
        cmdRemoveMissingPoints.Visible = False
      End If

    Else

      ' Without a report file every row of this panel is flagged.
      For Each lvi As ListViewItem In lvw.Items
        lvi.SubItems(3).Text = "*"
      Next
      lvw.Columns(3).Width = 20
      cmdRemoveMissingPoints.Visible = True
      TT.SetToolTip(cmdRemoveMissingPoints, "No .rpt file was found for this TORRIDOR")
    End If

  End Sub

  ''' <summary>
  ''' Removes flagged rows from both the list view and m_ThisGCMsNW8Tags and updates the count
  ''' label.
  ''' </summary>
  Private Sub cmdRemoveMissingPoints_Click(s As Object, e As EventArgs) Handles cmdRemoveMissingPoints.Click

    ' Going from the end means a removal does not shift the rows still to be visited.
    For i As Integer = lvw.Items.Count - 1 To 0 Step -1
      Dim lvi As ListViewItem = lvw.Items(i)
      If lvi.SubItems(3).Text = "*" Then
        Dim TestName As String = lvw.Items(i).Text
        ' Collection is 1-based, so row i is item i + 1; this holds only while rows are in the
        ' order the tags were added, which the Debug.Assert checks.
        Dim tag As NW8Tag = m_ThisGCMsNW8Tags(i + 1)
        Debug.Assert(TestName = tag.TagName)
        m_ThisGCMsNW8Tags.Remove(i + 1)
        lvw.Items.RemoveAt(i)
      End If
    Next

    If lvw.Items.Count = 1 Then
      lblTagCount.Text = " One Network 8000 point was found."
    ElseIf lvw.Items.Count > 1 Then
      lblTagCount.Text = CStr(lvw.Items.Count) & " Network 8000 points were found."
    Else
      lblTagCount.Text = " No Network 8000 points were found."
    End If

    lvw.Columns(3).Width = 0
    cmdRemoveMissingPoints.Visible = False
  End Sub

  ''' <summary>
  ''' Maps report block-name characters to item-name characters one symbol at a time.
  ''' </summary>
  Private Function Converted(BlockName As String) As String
    ' Order matters: "_" is replaced before "-" becomes "_", and "." before ":" becomes ".", so
    ' new characters are not replaced again; "A-B_C" gives "A_BuC".
    Converted = Replace(BlockName, "_", "u")
    Converted = Replace(Converted, ".", "'")
    Converted = Replace(Converted, ":", ".")
    Converted = Replace(Converted, "-", "_")
    Converted = Replace(Converted, "/", "!")
    Converted = Replace(Converted, "%", "@")
    Converted = Replace(Converted, "#", "h")
    Converted = Replace(Converted, ",", "c")
    Converted = Replace(Converted, "+", "p")
    Converted = Replace(Converted, "=", "e")
    Converted = Replace(Converted, "<", "l")
    Converted = Replace(Converted, ">", "g")

  End Function

  ''' <summary>
  ''' Removes spaces and tabs from both ends, repeating until the length stops changing; " " &amp;
  ''' vbTab &amp; " x " &amp; vbTab gives "x". Trim alone removes only spaces.
  ''' </summary>
  Private Function SuperTrim(Str As String) As String
    Dim PrevLength As Integer
    Do
      PrevLength = Str.Length
      Str = Trim(Str)
      If Microsoft.VisualBasic.Left(Str, 1) = vbTab Then Str = Mid(Str, 2)
      If Microsoft.VisualBasic.Right(Str, 1) = vbTab Then Str = Microsoft.VisualBasic.Left(Str, Str.Length - 1)
    Loop Until PrevLength = Str.Length
    Return Str
  End Function


  ''' <summary>
  ''' Reads the mapping CSV into BacnetTags keyed by tag name, loads a database dump CSV, asks for
  ''' an output file, and rewrites ItemName and AccessName for matching IODisc and IOReal records.
  ''' Cancel on any dialog stops before anything is written.
  ''' </summary>
  Private Sub cmdConvertNW8Points_Click(s As Object, e As EventArgs) Handles cmdConvertNW8Points.Click

    '    Read in the .csv file made from the Smart Structure
    With ofd
      .Title = "Select the csv file with the Smart Structure tags"
      .FileName = m_TagTableName
      .Filter = "CSV|*.CSV|All Files|*.*"

      If .ShowDialog = System.Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then
        Exit Sub
      Else
        m_TagTableName = .FileName
        My.Computer.Registry.SetValue(RegistryEntry, "TagTableName", m_TagTableName)
      End If
    End With

    Me.Cursor = Cursors.WaitCursor

    ' Rows look like NET1,BAV_AHU1,"<analog-value, 12>": splitting on commas gives exactly four
    ' parts, the third being the quoted type and the fourth the instance number with its closing
    ' characters.
    Dim Reader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(m_TagTableName)
    Dim BacnetTags As New Collection
    While Not Reader.EndOfStream

      Dim Line As String = SuperTrim(Reader.ReadLine)
      ' Lines without four parts are skipped; the assert expects them only before the first
      ' mapping row, as a header would be.
      Dim Parts() As String = Split(Line, ",")
      If Parts.Length <> 4 Then
        Debug.Assert(BacnetTags.Count = 0)
        Continue While
      End If

      Dim IsAnalog As Boolean
      Dim ItemName = Parts(1)
      ' Under Option Compare Text this prefix test ignores case; any other prefix skips the row.
      If Microsoft.VisualBasic.Left(ItemName, 4) = "BAV_" Then
        IsAnalog = True
      ElseIf Microsoft.VisualBasic.Left(ItemName, 4) = "BDV_" Then
        IsAnalog = False
      Else
        Debug.Assert(False)
        Continue While
      End If

      ' Dropping the four-character prefix leaves the plain tag name, "AHU1" in the example, which
      ' must match the dump's Tagname.
      ItemName = Mid(ItemName, 5)

      If IsAnalog Then
        Debug.Assert(Parts(2) = """<analog-value")
      Else
        Debug.Assert(Parts(2) = """<binary-value")
      End If

      ' The last part must end in >", which is removed to leave the instance number, " 12" then
      ' "12" after SuperTrim.
      If Microsoft.VisualBasic.Right(Parts(3), 2) <> ">""" Then
        Debug.Assert(False)
        Continue While
      End If

      Dim InstanceNumber As String = SuperTrim(Microsoft.VisualBasic.Left(Parts(3), Parts(3).Length - 2))

      Dim bac As New BACnetTag
      bac.NetDev = Parts(0)
      bac.Type = IIf(IsAnalog, "Analog", "Binary")
      Debug.Assert(IsNumeric(InstanceNumber))
      bac.InstanceNumber = InstanceNumber
      ' A second row with the same tag name makes the keyed Add raise an error; Collection keys
      ' also ignore case.
      BacnetTags.Add(bac, ItemName)

    End While
    Reader.Close()

    '    Read in the master copy .csv file.
    '    NOTE: This is just to start with as then you have all the columns
    '    You can also rename the columns for readability
    With ofd
      .Title = "Select the DBDump file from the InTouch application"
      .FileName = m_DBDumpCSV
      .Filter = "CSV|*.CSV|All Files|*.*"

      If .ShowDialog = System.Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then
        Me.Cursor = Cursors.Default
        Exit Sub
      Else
        m_DBDumpCSV = .FileName
        My.Computer.Registry.SetValue(RegistryEntry, "DBDumpName", m_DBDumpCSV)
      End If
    End With

    Me.Cursor = Cursors.WaitCursor

    ' If the dump cannot be read, the cursor is reset and nothing is written.
    Dim DBDump As New DBDump
    If Not DBDump.ReadCSV(m_DBDumpCSV) Then
      Me.Cursor = Cursors.Default
      Exit Sub
    End If

    Me.Cursor = Cursors.Default
    ' Asks again for an output file while the chosen one is read-only; a writable or new file ends
    ' the loop.
    Do
      With sfd
        .Title = "Save the modified DBDump file"
        .FileName = m_AlteredCSV
        .Filter = "csv|*.csv|All Files|*.*"
        If .ShowDialog = Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then Exit Sub

        m_AlteredCSV = .FileName
      End With

      If My.Computer.FileSystem.FileExists(m_AlteredCSV) AndAlso (GetAttr(m_AlteredCSV) And vbReadOnly) Then
        If MsgBox(m_AlteredCSV & vbCrLf & "is a write protected file.  You cannot save to it.", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.OkCancel, "Error - ReadOnly file") = MsgBoxResult.Cancel Then Exit Sub
      Else
        Exit Do
      End If
    Loop
    My.Computer.Registry.SetValue(RegistryEntry, "AlteredCSVName", m_AlteredCSV)

    Dim Panel As String = "E:" & m_PanelName

    Me.Cursor = Cursors.WaitCursor

    ' A missing section gives Nothing and is skipped, so a dump without discrete records still
    ' gets written.
    Dim IODiscSection As DBDumpSection = DBDump.Section("IODisc")
    If IODiscSection IsNot Nothing Then
      With IODiscSection
        '    Loop through the master line by line
        For i As Integer = 1 To .LineCount
          ' Lines are numbered from 1; each edited record is stored back into the section so
          ' WriteCSV writes the new values.
          Dim ThisRecord As String = .DataLine(i)
          Dim ThisTagName As String = .GetDataItem(ThisRecord, "Tagname")
          Debug.Assert(Not (ThisTagName = "LAN_AHU_CV_FLOWSP_20"))

          ' Rows whose tag name has no mapping row keep their original ItemName and AccessName.
          If BacnetTags.Contains(ThisTagName) Then
            ' modify line to assign all the values computed earlier
            '      Set ItemName based on the corresponding Bacnet tag
            '      Change the access name to "TOPSERVER"
            '    Save line
            Dim BactoNW8 As BACnetTag = BacnetTags(ThisTagName)
            Dim NewItemName As String
            NewItemName = .GetDataItem(ThisRecord, "ItemName")
            Debug.Assert(BactoNW8.Type = "Binary")
            ' Built as NetDev.NetDev.TypeValue.Instance.PresentValue; NET1 with Binary and 12
            ' gives "NET1.NET1.BinaryValue.12.PresentValue".
            NewItemName = BactoNW8.NetDev & "." & BactoNW8.NetDev & "." & BactoNW8.Type & "Value." & BactoNW8.InstanceNumber & ".PresentValue"
            .SetDataItem(ThisRecord, "ItemName", NewItemName)
            ' Every mapped record also gets this fixed access name.
            .SetDataItem(ThisRecord, "AccessName", "TOPSERVER")
            '      ' Write changed string to master line array
            .DataLine(i) = ThisRecord
          End If
        Next
      End With
    End If

    ' Same rewrite for real records, expecting mapping rows of type "Analog", for example
    ' "NET1.NET1.AnalogValue.12.PresentValue".
    Dim IORealSection As DBDumpSection = DBDump.Section("IOReal")
    If IORealSection IsNot Nothing Then
      With IORealSection
        '    Loop through the master line by line
        For i As Integer = 1 To .LineCount
          Dim ThisRecord As String = .DataLine(i)
          Dim ThisTagName As String = .GetDataItem(ThisRecord, "Tagname")
          If BacnetTags.Contains(ThisTagName) Then
            ' modify line to assign all the values computed earlier
            '      Set ItemName based on the corresponding Bacnet tag
            '      Change the access name to "TOPSERVER"
            '    Save line
            Dim BactoNW8 As BACnetTag = BacnetTags(ThisTagName)
            Dim NewItemName As String = .GetDataItem(ThisRecord, "ItemName")
            Debug.Assert(BactoNW8.Type = "Analog")
            NewItemName = BactoNW8.NetDev & "." & BactoNW8.NetDev & "." & BactoNW8.Type & "Value." & BactoNW8.InstanceNumber & ".PresentValue"
            .SetDataItem(ThisRecord, "ItemName", NewItemName)
            .SetDataItem(ThisRecord, "AccessName", "TOPSERVER")
            '      ' Write changed string to master line array
            .DataLine(i) = ThisRecord
          End If
        Next
      End With
    End If

    '    Save the entire new .csv to the file selected earlier
    DBDump.WriteCSV(m_AlteredCSV, False)

    ' The altered CSV has already been written by this point, with both sections' changes.
    Me.Cursor = Cursors.Default

    Dim IOMsgSection As DBDumpSection = DBDump.Section("IOMsg")
    If IOMsgSection IsNot Nothing Then
      With IOMsgSection
        For Idx As Integer = 1 To .LineCount
          Dim ThisRecord As String = .DataLine(Idx)
          Dim ThisTagName As String = .GetDataItem(ThisRecord, "Tagname")
          If BacnetTags.Contains(ThisTagName) Then
            Dim BactoNW8 As BACnetTag = BacnetTags(ThisTagName)
          End If
        Next
      End With
    End If


  End Sub


End Class
