' Main form that reads SIM blocks from a chosen file, shows them in the dgv_SIM grid and lets the
' user pick an XIF for each block before saving or exporting. Load creates the registry key, picks
' the file path from the command line or the registry, and reads allXIFs; every later draw depends
' on that. Browsing fills allSIMs, and DrawSIMs matches each SIM against allXIFs and adds its
' rows. Combobox edits in the grid then flow through CboChanged into the matching SIM. Option
' Compare Text makes every string comparison and Like test here case-insensitive.
Option Compare Text


Public Class FrmMainSIMmer
    Public Const XIF_ADD_STRING As String = "Add a XIF..."
    Public RegistryEntry As String = "Software\Northwind\Control Suite\SIMmer"
    Public exeLocation As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Public m_RPTFileName As String
    Public m_SIMs As Collection
    Public allSIMs() As SIM
    Public allXIFs As Dictionary(Of String, HandleXIFs.XIF)

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadSNVTLookup()

        Try
            ' Creating the key needs write access to HKEY_LOCAL_MACHINE, so a run without rights
            ' gets the message and the form is closed.
            My.Computer.Registry.LocalMachine.CreateSubKey(RegistryEntry).Close()


        Catch ex As System.UnauthorizedAccessException
            MsgBox("Try launching as adminstrator")
            Me.Close()
        End Try
        ' Registry.GetValue and SetValue take the full key name, so the hive is prefixed once here
        ' for all later calls.
        RegistryEntry = "HKEY_LOCAL_MACHINE\" & RegistryEntry

        If Len(Command()) > 0 Then
            m_RPTFileName = Trim(Command())
            ' Strips one pair of surrounding quotes, e.g. a 12-character quoted argument becomes
            ' Mid(arg, 2, 10).
            If m_RPTFileName Like """*""" Then m_RPTFileName = Mid(m_RPTFileName, 2, m_RPTFileName.Length - 2)
        Else
            m_RPTFileName = CStr(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""))
        End If
        ' The box is filled only when the file exists, though m_RPTFileName keeps the path either
        ' way.
        If My.Computer.FileSystem.FileExists(m_RPTFileName) Then txtRPTFileName.Text = m_RPTFileName
        allXIFs = HandleXIFs.ReadXIFs()
    End Sub

    Private Sub SIMBrowseButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        With ofdRPTFile
            .FileName = txtRPTFileName.Text
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                SaveSIMsToolStripMenuItem.Enabled = False
                ExportSNVTsToolStripMenuItem.Enabled = False

                ' Old results are cleared first, so a failed or empty read leaves an empty grid
                ' with Save and Export still disabled.
                allSIMs = Nothing
                dgv_SIM.Rows.Clear()
                m_RPTFileName = .FileName
                txtRPTFileName.Text = m_RPTFileName
                My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RPTFileName)

                ' Thanks to Option Compare Text, ".simmer" or ".SIMMER" also selects the
                ' saved-file reader.
                If Strings.Right(m_RPTFileName, 7) = ".SIMmer" Then
                    allSIMs = LoadSIMmerFile(m_RPTFileName)
                Else
                    allSIMs = ReadRPT(m_RPTFileName)
                End If

                If IsNothing(allSIMs) Then Return
                ' A Nothing first element means the file held no SIM blocks.
                If IsNothing(allSIMs(0)) Then
                    MsgBox("There are no SIM blocks in the selected file.")
                    Return
                End If
                DrawSIMs()
                SaveSIMsToolStripMenuItem.Enabled = True
                ExportSNVTsToolStripMenuItem.Enabled = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds each SIM's rows with colours alternating between white and light gray, stopping at the
    ''' first Nothing entry. XIFLocs is recomputed before Display so the combobox offers the current
    ''' matches.
    ''' </summary>
    Private Sub DrawSIMs()
        Dim increment As Boolean
        Dim row As Drawing.Color
        For Each cSIM As SIM In allSIMs
            If cSIM Is Nothing Then Exit Sub
            cSIM.allowBlanks = CheckBox1.Checked
            If increment Then row = System.Drawing.Color.LightGray Else row = System.Drawing.Color.White
            increment = Not increment
            cSIM.XIFLocs = GoodXIFS(cSIM, allXIFs)
            cSIM.Display(dgv_SIM, row)
        Next
    End Sub

    Private Sub ExportSNVTsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportSNVTsToolStripMenuItem.Click
        ExportSNVTXML(allSIMs)
    End Sub

    Private Sub MnuHelpAbout_Click(ByVal s As Object, ByVal e As EventArgs) Handles mnuHelpAbout.Click
        FrmAbout.ShowDialog()
    End Sub

    Private Sub MnuFileExit_Click(ByVal s As Object, ByVal e As EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub CboChanged(ByVal s As Object, ByVal e As EventArgs) Handles dgv_SIM.CurrentCellDirtyStateChanged 'handles the fact that you are clicking on a combobox within the DataGridView

        If dgv_SIM.IsCurrentCellDirty() OrElse TypeOf e Is DataGridViewCellEventArgs Then  'if a cell in the grid has been changed since last commit, or (Mono) its edit has just ended
            Dim newXIF As New HandleXIFs.XIF()  'for the user defined XIF
            ' The edit is committed first so the cell value holds the new combobox choice.
            dgv_SIM.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Dim XIFSelected As String = CStr(dgv_SIM.SelectedCells(0).Value)
            Dim RowIndex As Integer = dgv_SIM.SelectedCells(0).RowIndex
            If XIFSelected = XIF_ADD_STRING Then
                ' When AddUserXIF returns Nothing, the grid and allXIFs stay unchanged.
                Dim UserXIFs = HandleXIFs.AddUserXIF(ofdXIFFiles) 'add the user defined XIF to the Combobox so saving, closing and reopening works
                If Not IsNothing(UserXIFs) Then
                    allXIFs = CType(UserXIFs, Dictionary(Of String, HandleXIFs.XIF))
                    ' The whole grid is rebuilt so every row's combobox picks up the added XIF.
                    dgv_SIM.Rows.Clear()
                    DrawSIMs()
                End If
            Else
                ' A name not found in allXIFs leaves newXIF as a new, empty XIF.
                If allXIFs.ContainsKey(XIFSelected) Then
                    newXIF = allXIFs(XIFSelected)
                End If

                ' The SIM is found by the grid row it was drawn on, and only that SIM's SNVT names
                ' are redrawn.
                For Each cSIM As SIM In allSIMs
                    If cSIM.rowNum = RowIndex Then
                        cSIM.SetSelectedXIF(newXIF)
                        cSIM.ReddrawSNVTNames(dgv_SIM)
                        Exit For
                    End If
                Next
            End If
        End If


    End Sub

    Private Sub XIFEditEnded(ByVal s As Object, ByVal e As DataGridViewCellEventArgs) Handles dgv_SIM.CellEndEdit
        ' Mono's grid raises no CurrentCellDirtyStateChanged, so there the XIF choice is taken up when
        ' the combobox edit ends (XIFName is the only column that can be edited).
        If Type.GetType("Mono.Runtime") IsNot Nothing Then CboChanged(s, e)
    End Sub

    ''' <summary>
    ''' Unlike DrawSIMs, this updates the existing rows in place rather than clearing and re-adding
    ''' them.
    ''' </summary>
    Private Sub ResetXIFs()
        If IsNothing(allSIMs) Then Exit Sub
        For Each cSIM As SIM In allSIMs
            If cSIM Is Nothing Then Exit Sub
            cSIM.allowBlanks = CheckBox1.Checked
            cSIM.XIFLocs = GoodXIFS(cSIM, allXIFs)
            cSIM.UpdateXIFs(dgv_SIM)
        Next
    End Sub

    ''' <summary>
    ''' The checkbox sets allowBlanks on each SIM, which changes which XIFs GoodXIFS accepts.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ResetXIFs()
    End Sub

    Private Sub SaveSIMsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSIMsToolStripMenuItem.Click
        Save(allSIMs)
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        ' Open reuses the browse handler, so both go through the same dialog and loading path.
        SIMBrowseButton(sender, e)
    End Sub

End Class
