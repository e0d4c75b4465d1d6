Option Compare Text
Imports Dart.PowerTCP.Zip

Public Class frmBackup

    ''' <summary>
    ''' Full path of the list file. At startup it is always Default.bkup in the folder read from the
    ''' registry.
    ''' </summary>
    Private m_BackupListFileName As String

    Private Const c_RegistryEntry As String = "HKEY_LOCAL_MACHINE\Software\ENE\Control Suite\Backup"

    Private m_BackupCancelled As Boolean
    ''' <summary>
    ''' Set by any archiver error; m_BackupBadlyBotched is set only by codes other than 105, and
    ''' m_BotchedFileCount counts the 105s.
    ''' </summary>
    Private m_BackupBotched As Boolean
    Private m_BackupBadlyBotched As Boolean
    Private m_BotchedFileCount As Integer
    Private m_BytesBackedUp As Long
    Private m_TotalBytes As Long
    Private m_StretchedScreen As Boolean
    Private m_FileListUpdated As Boolean
    Private m_BackupStartTime As Date
    ''' <summary>
    ''' Column sorting is refused while this is set, so the row indices the sizing thread passes
    ''' through Invoke keep pointing at the same items.
    ''' </summary>
    Private m_StillFindingSizes As Boolean = False
    Public Delegate Sub SetTotal(ByVal str As String)
    Private Delegate Sub ShowProgress(ByVal ItemName As String, ByVal BytesSoFar As Long, ByVal BytesTotal As Long)
    Private m_SortOrder As SortOrder = SortOrder.None
    Private m_SortColumn As Columns = Columns.Path
    ''' <summary>
    ''' Values are subitem indices and must match the order of SubItems.Add in AddOneItem.
    ''' </summary>
    Friend Enum Columns
        Path = 0
        DateUpdated = 1
        Size = 2
        Count = 3
    End Enum
    Public Delegate Function GetItemSize(ByVal Index As Integer) As Long
    Public Delegate Function GetItemName(ByVal Index As Integer) As String
    Public Delegate Sub SetItemSize(ByVal Index As Integer, ByVal Size As Long)
    Public Delegate Sub SetTotalSize(ByVal lblTotalText As String)

    Private Const SB_HORZ As Integer = 0
    Private mnuRemove As ContextMenu
    Private WithEvents mnuItemRemove As MenuItem

    Private Declare Function ShowScrollBar Lib "user32" (ByVal hWnd As Integer, ByVal wBar As Integer, ByVal bShow As Integer) As Integer

    Friend Function OK() As Boolean
        ' Check to see whether it is all right to close Me
        Return Not BusyBackingUp
    End Function

    Private Sub MyBase_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mnuRemove = New ContextMenu
        mnuItemRemove = New MenuItem
        mnuRemove.MenuItems.Add(mnuItemRemove)
        AddHandler mnuItemRemove.Click, AddressOf mnuItemRemove_Click

        ' Put the same ToolTips in the configure ToolStripMenuItems
        frmConfigure.mnuBackupFileOpen.ToolTipText = "Search for and open a new list of files to backup"
        ' Filled in by Me_Shown once the list file name is known.
        frmConfigure.mnuBackupFileSave.ToolTipText = ""
        frmConfigure.mnuBackupFileSaveAs.ToolTipText = "Save the current file list under a new name"
        frmConfigure.mnuFileExit.ToolTipText = "Terminate CS Backup/Restore"
        frmConfigure.mnuBackupHelpRemoveDuplicates.ToolTipText = "Remove duplicate or redundant entries " & vbNewLine & "from the list of items to be backed up"
        frmConfigure.mnuBackupHelpTotalSize.ToolTipText = "Recalculate the total size of the files listed"

        ToolTip1.SetToolTip(cmdRemoveAll, "Empty the list of files selected for backup")
        ToolTip1.SetToolTip(cmdAddFiles, "Add one or more files to the list for backup")
        ToolTip1.SetToolTip(cmdAddAFolder, "Add a folder to the list for backup")
        ToolTip1.SetToolTip(txtDestination, "Enter the name of the folder where " & vbNewLine & "the backup (.zip) file is to be saved")
        ToolTip1.SetToolTip(cmdBrowse, "Change the folder where the backup will be saved")
        ToolTip1.SetToolTip(cmdViewDestination, "View the selected Backups folder")
        ToolTip1.SetToolTip(cmdCancel, "Cancel the current backup operation")
        ToolTip1.SetToolTip(cmdBackup, "Backup the listed items")
        ToolTip1.SetToolTip(cmdExit, "Exit the Backup/Restore utility")

        BusyBackingUp = False

        With lvwBackup
            .View = View.Details
            .Clear()
            .Columns.Add("File/Folder")
            .Columns.Add("Date Modified")
            .Columns.Add("Size")
            .Columns(Columns.DateUpdated).Width = 140
            .Columns(Columns.Size).Width = 70
            ' Gives the path column the rest of the width. With a 530-pixel list that is 530 - (70
            ' + 140 + 20) = 300.
            .Columns(Columns.Path).Width = .Width - (.Columns(Columns.Size).Width + .Columns(Columns.DateUpdated).Width + 20)
            lvwBackup_SelectedIndexChanged(s, e)

            ' Set up sorting
            m_SortColumn = Columns.Path
            m_SortOrder = SortOrder.Ascending
            .ListViewItemSorter = New ListViewItemComparer(m_SortColumn, m_SortOrder)
            .Columns(Columns.Path).ImageKey = "UPArrow"
        End With

        ' Default backup folder
        txtDestination.Text = If(IO.Path.DirectorySeparatorChar = "\"c, "C:\Backup", "/Backup")
        BusyBackingUp = False

        Me_Resize(s, e)

    End Sub

    Private Sub Me_Shown(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim str As String

        ' Establish whether automatic backup is underway
        ' See if the registry key exists
        Application.DoEvents()
        str = My.Computer.Registry.GetValue(c_RegistryEntry, "FileListPath", "")

        ' Get the file listing last used
        ' NB If the key doesn't exist, use the
        ' path of the exe
        If str Is Nothing Then
            ' There is no registry key
            str = Application.StartupPath

        ElseIf Len(str) = 0 Then
            ' Some silly person has deleted the value?
            str = Application.StartupPath
        End If

        ' Set the path for file openings
        dlgOpenFileList.InitialDirectory = str
        ' Now make a full path name
        m_BackupListFileName = str & "\Default.bkup"
        frmConfigure.mnuBackupFileSave.ToolTipText = "Save the curent file list as " & m_BackupListFileName

        Me.Refresh()

        ' Manual mode loads the saved list. Auto mode ignores it and builds the list from
        ' SolbeNoSearch.ini, then removes duplicates and backs up.
        If Not frmConfigure.g_AutoBackup Then
            ReadAndShowFileList()
            ' We have just read this list, so don't offer to save
            m_FileListUpdated = False

        Else
            ' We are doing automatic backup
            str = frmConfigure.Text
            frmConfigure.Text = "Reading file list"
            mnuHelpSearch_Click(s, e)
            ' Every step clears g_AutoBackup when it fails, so each check stops the sequence at
            ' the first failure.
            If Not frmConfigure.g_AutoBackup Then Return
            Me.Refresh()
            GoToSleep(3)

            ' Then remove any duplicates
            frmConfigure.Text = "Eliminating duplicates"
            mnuHelpRemoveDuplicates_Click(s, e)
            If Not frmConfigure.g_AutoBackup Then Return
            Me.Refresh()
            GoToSleep(3)

            ' Then do the backup
            frmConfigure.Text = "Backing up"
            ' Assume standard destination
            cmdBackup_Click(s, e)
            If Not frmConfigure.g_AutoBackup Then Return
            Me.Refresh()
            GoToSleep(3)
            End
        End If

    End Sub

    Friend Sub mnuFileOpen_Click(ByVal s As Object, ByVal e As System.EventArgs)
        With dlgOpenFileList
            .FileName = ExtractFileNameFromPath(m_BackupListFileName, False)
            .CheckFileExists = True
            .Filter = "Backup files (*.bkup)|*.bkup"
            If .ShowDialog = DialogResult.Cancel Then Return
            ' Make sure that the file exists
            If Not My.Computer.FileSystem.FileExists(.FileName) Then
                MessageBox.Show("The selected file, " & vbNewLine & .FileName & vbNewLine & " does not exist.", _
                "SolbeNo - Backup File List", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            m_BackupListFileName = .FileName
            ' Add to the visible tooltips
            frmConfigure.mnuBackupFileSave.ToolTipText = "Save the curent file list as " & m_BackupListFileName
        End With

        ' Read the List from the File
        ReadAndShowFileList()

        ' Save the file name and path in the Registry
        SaveBackupListFileName()

    End Sub

    Private Sub ReadAndShowFileList()
        Dim strBackupList() As String
        Dim i As Integer
        Dim strItem As String
        Dim strBadItems As String

        On Error GoTo ReadFileError
        ' On a read failure control jumps to ReadFileError. The current list is cleared only after
        ' a successful read, so it is kept.
        strBackupList = Split(My.Computer.FileSystem.ReadAllText(m_BackupListFileName), vbNewLine)

        strBadItems = ""
        ' Find any items that do not exist any more
        lvwBackup.Items.Clear()
        lvwBackup_SelectedIndexChanged(lvwBackup, New EventArgs)
        ' The file holds one path per line. The blank entry left by a trailing newline fails
        ' AddOneItem and is kept out of the missing-items message by the length test.
        For i = 0 To UBound(strBackupList)
            strItem = Trim(strBackupList(i))
            If Not AddOneItem(strItem) Then
                If Len(strItem) > 0 Then
                    ' The item does not exist.  Make a note of it
                    strBadItems = strBadItems & strItem & vbNewLine
                End If
            End If
        Next

        ' Were any bad items found?
        If Len(strBadItems) > 0 Then
            MessageBox.Show("These items do not exist: " & vbNewLine & _
            strBadItems & _
            "and did not get added to the backup list", _
            "SolbeNo - Backup File List", _
            MessageBoxButtons.OK, MessageBoxIcon.Question)
        End If

        If lvwBackup.Items.Count > 0 Then
            ' Find the size of each item
            FindFolderSizes()
        End If

        Return
ReadFileError:
        MessageBox.Show("An error occurred reading, " & vbNewLine & m_BackupListFileName & ".  " & vbNewLine & "Please select another file.", _
        "SolbeNo - Backup File List", _
        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Private Sub Me_DragEnter(ByVal s As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub Me_DragDrop(ByVal s As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim aryFileName() As String
        Dim i As Integer

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            aryFileName = e.Data.GetData(DataFormats.FileDrop)
            ' Add all the items that were dropped to the list
            For i = 0 To aryFileName.Length - 1
                AddOneItem(aryFileName(i))
            Next
            ' Recalculate all folder sizes
            FindFolderSizes()
        End If
        m_FileListUpdated = True

    End Sub

    ''' <summary>
    ''' Returns False for an empty path or one that is neither a file nor a folder. It does not
    ''' check the current list, so repeated paths are added again and left for
    ''' mnuHelpRemoveDuplicates_Click.
    ''' </summary>
    Private Function AddOneItem(ByVal FullPath As String) As Boolean
        ' Put a File or Folder in the Backup List
        Dim strDate As String
        Dim i As Long

        If My.Computer.FileSystem.FileExists(FullPath) Then
            i = My.Computer.FileSystem.GetFileInfo(FullPath).Length
            strDate = CStr(My.Computer.FileSystem.GetFileInfo(FullPath).LastWriteTime)

        ElseIf My.Computer.FileSystem.DirectoryExists(FullPath) Then
            ' Make sure that folders end with a path separator
            If Strings.Right(FullPath, 1) <> IO.Path.DirectorySeparatorChar Then FullPath = FullPath & IO.Path.DirectorySeparatorChar
            ' -1 marks a folder, since file lengths are never negative.
            i = -1
            strDate = CStr(My.Computer.FileSystem.GetDirectoryInfo(FullPath).LastWriteTime)

        Else
            ' It is not a file or folder
            Return False

        End If

        Dim lviTemp As New ListViewItem(FullPath)
        lviTemp.SubItems.Add(Format(strDate, "General Date"))
        lviTemp.SubItems(Columns.DateUpdated).Tag = strDate

        If i = -1 Then
            ' It is a folder - set size to blank
            lviTemp.SubItems.Add("")
            ' A tag of 0 marks the row as not yet sized for ThreadedFindFolderSize. A zero-length
            ' file also has 0 and is simply measured again.
            lviTemp.SubItems(Columns.Size).Tag = 0
        Else
            lviTemp.SubItems.Add(ShowSizes(i))
            lviTemp.SubItems(Columns.Size).Tag = i
        End If

        lvwBackup_SelectedIndexChanged(lvwBackup, New EventArgs)

        SyncLock lvwBackup
            lvwBackup.Items.Add(lviTemp)
            ShowTotalSize()
        End SyncLock
        Return True

    End Function

    Private Sub Me_FormClosing(ByVal s As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Was Archiver busy when the form was closed
        Try
            ' A close during a backup cancels the backup and keeps the form open; the user has to
            ' close it again.
            If Archiver IsNot Nothing Then
                If Archiver.Busy Then
                    ' Cancel the archiving operation and the form closure
                    cmdCancel_Click(s, New EventArgs)
                    e.Cancel = True
                    Return
                End If
            End If
        Catch
        End Try

        If m_FileListUpdated And lvwBackup.Items.Count > 0 Then
            Select Case MessageBox.Show("The list in the " & m_BackupListFileName & _
            vbNewLine & "file has changed.  Do you want to save the changes?", _
            "SolbeNoUtitlity", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                Case DialogResult.Yes
                    ' Save the list
                    SaveFile()

                Case DialogResult.No
                    ' Just close down

                Case Else

            End Select
        End If

    End Sub

    Private Sub cmdAddFiles_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdAddFiles.Click
        Dim strFileToBackup As String

        lblMessage.Text = ""

        ' Bring up dialog box for Source file selection
        With dlgOpenSourceFile
            .FileName = ""
            .Filter = "All files (*.*)|*.*"
            .Multiselect = True
            .CheckFileExists = True
            If .ShowDialog <> DialogResult.Cancel Then
                If .FileNames.Length = 0 Then Return
                For Each strFileToBackup In .FileNames
                    AddOneItem(strFileToBackup)
                Next
                m_FileListUpdated = True
                cmdBackup.Enabled = (Len(txtDestination.Text) > 0)
            End If
        End With

    End Sub

    Private Sub cmdRemove_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' Remove the selected item from the list (even if multiple items are selected)
        Dim n As Integer

        lblMessage.Text = ""
        SyncLock lvwBackup
            ' Always removes the first selected item, because indices shift after each removal.
            While lvwBackup.SelectedItems.Count > 0
                n = lvwBackup.SelectedItems(0).Index
                lvwBackup.Items.RemoveAt(n)
            End While
            ShowTotalSize()
        End SyncLock
        ' Note that the list has changed
        m_FileListUpdated = True

    End Sub

    Private Sub cmdAddAFolder_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdAddAFolder.Click
        lblMessage.Text = ""
        dlgAddAFolder.ShowDialog()
        If Len(dlgAddAFolder.SelectedPath) = 0 Then Return
        AddOneItem(dlgAddAFolder.SelectedPath)
        FindFolderSizes()
        m_FileListUpdated = True
        cmdBackup.Enabled = (Len(txtDestination.Text) > 0)

    End Sub

    ''' <summary>
    ''' Sums file lengths recursively. An exception inside a folder stops counting the rest of that
    ''' folder but keeps what was summed so far. A missing folder gives 0.
    ''' </summary>
    Public Function GetFolderSize(ByVal DirPath As String) As Long
        ' Get the size of a folder.
        ' This could be done with getfiles but it would be too timeconsuming
        Dim objDirInfo As System.IO.DirectoryInfo
        Dim objFilInfo As System.IO.FileInfo
        Dim objSubDirInfo As System.IO.DirectoryInfo


        Dim DirSize As Long = 0

        objDirInfo = New System.IO.DirectoryInfo(DirPath)

        Try
            ' Loop through each file in the directory and return the size.
            For Each objFilInfo In objDirInfo.GetFiles()
                DirSize += objFilInfo.Length
            Next

            ' Call GetFolderSize recursively through each subdir.
            For Each objSubDirInfo In objDirInfo.GetDirectories()
                DirSize += GetFolderSize(objSubDirInfo.FullName)
            Next

        Catch err As Exception
            ' Could be we don't have access to some of the files
        End Try
        Return DirSize

    End Function

    ''' <summary>
    ''' Formats a byte count. 1500 gives "1.46 KB", 50000 gives "48.8 KB", 500000 gives "488 KB" and
    ''' 5000000 gives "4.77 MB". Values from 1000 up to 1023 show as KB below 1. From 1000 GB upward
    ''' the text is "Lots".
    ''' </summary>
    Public Function ShowSizes(ByVal b As Double) As String
        ' Format file or folder sizes
        Select Case b
            Case Is < 1000
                Return CStr(CInt(b)) & " bytes"

            Case Is < 10240
                Return Format((b / 1024), "0.00") & " KB"

            Case Is < 102400
                Return Format((b / 1024), "00.0") & " KB"

            Case Is < 1024000
                Return CStr(CInt(b / 1024)) & " KB"

            Case Is < 10485760
                Return Format((b / 1048576), "0.00") & " MB"

            Case Is < 104857600
                Return Format((b / 1048576), "00.0") & " MB"

            Case Is < 1048576000
                Return CStr(CInt(b / 1048576)) & " MB"

            Case Is < 10737418240
                Return Format((b / CDbl(1073741824)), "0.00") & " GB"

            Case Is < 107374182400
                Return Format((b / CDbl(1073741824)), "00.0") & " GB"

            Case Is < 1073741824000
                Return CStr(CInt(b / 1073741824)) & " GB"

            Case Else
                Return "Lots"
        End Select

    End Function

    Private Sub cmdBrowse_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        lblMessage.Text = ""
        ' Bring up dialog box for Destination folder selection
        With dlgDestinationFolder
            .SelectedPath = txtDestination.Text
            .ShowDialog()
            If Len(.SelectedPath) = 0 Then Return
            txtDestination.Text = .SelectedPath
        End With

    End Sub

    Private Sub cmdExit_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Close this form and close the configure form
        Me.Close()
        frmConfigure.Close()
    End Sub

    Private Sub cmdBackup_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdBackup.Click
        Dim strDestFolder As String
        Dim strZipName As String
        Dim strFileToBackup As String
        Dim i As Integer

        lblMessage.Text = ""
        ' Clearing g_AutoBackup makes Me_Shown stop after this step.
        If Len(txtDestination.Text) = 0 Or lvwBackup.Items.Count <= 0 Then
            ' Cancel automated backup if necessary
            frmConfigure.g_AutoBackup = False
            Return
        End If

        ' In auto mode a running WM process aborts the backup. Interactively the user may go on,
        ' with Cancel as the default button.
        If Process.GetProcessesByName("WM").Length > 0 Then
            If frmConfigure.g_AutoBackup Then
                ' Hmm - is windowmaker running?  Should we wait a moment?
                frmConfigure.Text = "AutoBackup failed - WindowMaker running"
                frmConfigure.g_AutoBackup = False
                Return
            End If
            ' Some other user might be using Windowmaker
            If MessageBox.Show(Me, "WindowMaker is running and may prevent a" & vbNewLine & _
            "clean backup.  Press OK to continue anyway.", "SolbeNo - WindowMaker Running", _
            MessageBoxButtons.OKCancel, MessageBoxIcon.Error, _
            MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then Return
        End If

        ' Make sure that we know what file to backup to
        ' Start with a default zip name
        strDestFolder = txtDestination.Text
        ' A destination ending in ".zip" is used as the archive path itself. Otherwise the archive
        ' is "Backup " plus year-month-day in that folder, so a second backup on the same day hits
        ' the existing-file check below.
        If Strings.Right(strDestFolder, 4) = ".zip" Then
            ' The user specifically designated a file
            strZipName = ExtractFileNameFromPath(strDestFolder, False)
        Else
            ' Make up a name based on a folder name and the date
            If Not My.Computer.FileSystem.DirectoryExists(strDestFolder) Then

                If frmConfigure.g_AutoBackup Then
                    frmConfigure.Text = "AutoBackup failed - No Backup Folder found"
                    frmConfigure.g_AutoBackup = False
                    Return
                End If

                ' Does the user want to create the folder?
                If MessageBox.Show("Folder " & strDestFolder & " does not exist." & vbNewLine & _
                "Press OK to make the folder and continue.", _
                "SolbeNo - Backup Directory Missing", MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then Return

                Try
                    My.Computer.FileSystem.CreateDirectory(strDestFolder)
                Catch err As Exception
                End Try

            End If
            ' Get a default file name
            strZipName = "Backup" & Now.ToString(" yyyy-MM-dd") & ".zip"

            ' The destination folder must exist.
            strDestFolder = IO.Path.Combine(txtDestination.Text, strZipName)
        End If

        ' strDestFolder now holds the full archive path in both branches.
        If My.Computer.FileSystem.FileExists(strDestFolder) Then
            ' In auto mode an existing archive is never overwritten; the run stops.
            If frmConfigure.g_AutoBackup Then
                frmConfigure.Text = "AutoBackup failed - Duplicate Backup file name"
                frmConfigure.g_AutoBackup = False
                Return
            End If
            If MessageBox.Show(strDestFolder & " already exists." & vbNewLine & _
            "Press OK only if you are sure that you want to" & vbNewLine & _
            "OVERWRITE the existing backup file.", "SolbeNo - Overwriting Existing Backup", _
            MessageBoxButtons.OKCancel, MessageBoxIcon.Error, _
            MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then Return
        End If

        m_BackupCancelled = False

        lblAction.Text = "Adding..."
        lblItemName.Text = ""
        lblPctDone.Text = ""
        lblBytesSoFar.Text = ""
        lblElapsedTime.Text = ""
        prgRestore.Value = 0
        BusyBackingUp = True

        ' A fresh Archive is built for every run. Because the field is WithEvents, the Exception
        ' and Progress handlers move to the new instance.
        Archiver = New Archive
        Archiver.IncludeSubs = True
        Archiver.PreservePath = True

        lblMessage.Text = "Assembling file list"
        ' Add each file to the archive
        SyncLock lvwBackup
            For i = 0 To lvwBackup.Items.Count - 1
                If m_BackupCancelled Then
                    lblMessage.Text = "Backup cancelled"
                    frmConfigure.g_AutoBackup = False
                    Return
                End If
                strFileToBackup = lvwBackup.Items(i).Text
                Using g As Graphics = lblItemName.CreateGraphics
                If g.MeasureString(strFileToBackup, lblItemName.Font).Width <= lblItemName.ClientSize.Width Then
                    lblItemName.Text = strFileToBackup
                Else
                    lblItemName.Text = strFileToBackup
                End If
                End Using
                lblPctDone.Text = "Item " & CStr(i + 1) & " of " & CStr(lvwBackup.Items.Count)
                ' Entries that no longer exist are skipped without a message, and failures from
                ' Add are swallowed.
                If My.Computer.FileSystem.DirectoryExists(strFileToBackup) OrElse My.Computer.FileSystem.FileExists(strFileToBackup) Then
                    If m_BackupCancelled Then
                        lblMessage.Text = "Backup cancelled"
                        frmConfigure.g_AutoBackup = False
                        Return
                    End If
                    ' This seems to need some work
                    Try
                        Archiver.Add(strFileToBackup)

                    Catch err As ZipException
                        ' Something screwed up

                    Catch err As System.Exception
                        ' Should catch any other error(s)

                    End Try
                End If
            Next
        End SyncLock

        If m_BackupCancelled Then
            frmConfigure.g_AutoBackup = False
            lblMessage.Text = "Backup cancelled"

        Else
            lblAction.Text = "Zipping..."
            lblItemName.Text = ""
            lblPctDone.Text = ""
            m_BackupStartTime = Now()

            ' Save the file (showing progress)
            ' Provide information to the Zip progress
            ' Then the Archiver Progress event will update the destination list
            lblMessage.Text = "Creating " & strDestFolder
            ' Reset before zipping; Archiver_Exception sets these while Zip runs.
            m_BackupBotched = False
            m_BotchedFileCount = 0
            m_BackupBadlyBotched = False

            Try
                Archiver.Zip(strDestFolder)

            Catch err As ZipException
                ' Something screwed up
                MessageBox.Show(err.Message)
                m_BackupCancelled = True

            Catch err As BusyException
                '  Invalid action for the current state.
                ' - An asynchronous operation is already underway

            Catch err As Exception
                ' Should catch any other error(s)
                MessageBox.Show(err.Message)
                m_BackupCancelled = True
            End Try

            ' Archiver is set to Nothing after every run, so Progressor and cmdCancel_Click have
            ' to cope with Nothing.
            Try
                If Archiver IsNot Nothing Then
                    If Archiver.Busy Then
                        ' Attempt to deal with Object Reference Not Set
                        Archiver.Abort()
                        Archiver.Clear()
                    End If
                    Archiver = Nothing
                End If
            Catch err As Exception
            End Try

            ' A cancel can also come from the Cancel button in Archiver_Exception, or from a failed Zip.
            If m_BackupCancelled Then
                frmConfigure.g_AutoBackup = False
                lblMessage.Text = "Backup cancelled"

            ElseIf m_BackupBotched Then
                ' Any non-105 error renames the file with "Failed". Code 105 errors alone rename
                ' it with "Incomplete". Only a clean run is recorded in the registry.
                If m_BackupBadlyBotched Then
                    strZipName = MakeIncompleteFileName(strDestFolder, "Failed")
                    ' RenameFile takes only the new file name, which is why MakeIncompleteFileName
                    ' returns a name without a folder.
                    My.Computer.FileSystem.RenameFile(strDestFolder, strZipName)
                    MessageBox.Show("Serious problems occured during the backup process." & vbNewLine & vbNewLine & _
                    "The resulting file has been saved as:" & vbNewLine & "'" & strZipName & "'." & _
                    vbNewLine & vbNewLine & "It cannot be relied upon as a system backup.", "SolbeNo - Failed Backup", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else
                    ' I want to change the name of the resulting zip file, so that poeple are warned
                    strZipName = MakeIncompleteFileName(strDestFolder)
                    My.Computer.FileSystem.RenameFile(strDestFolder, strZipName)
                    MessageBox.Show("Errors occured during the backup process." & vbNewLine & _
                    IIf(m_BotchedFileCount > 1, m_BotchedFileCount & " files were not copied.", " One file was not copied.") & vbNewLine & _
                    vbNewLine & _
                    "The resulting file has been saved as:" & vbNewLine & "'" & strZipName & "'.", _
                    "SolbeNo - Incomplete Backup", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                ' strZipName is only a file name here, so the folder is joined back on.
                lblMessage.Text = "Backup Incomplete: " & ShowSizes(m_BytesBackedUp) & " Copied to: " & _
                ExtractPathFromFullFileName(strDestFolder) & "\" & strZipName

            Else
                lblMessage.Text = "Backup Complete: " & ShowSizes(m_BytesBackedUp) & " Copied to: " & strDestFolder
                ' Save the successful (only) file name in the registry
                SaveSetting("CSRestore", "Files", "BackupZipFile", strDestFolder)
            End If
        End If
        BusyBackingUp = False

    End Sub

    ''' <summary>
    ''' Returns the first free file name, without its folder. For "Backup.zip" the candidates are
    ''' "Incomplete Backup.zip", then "Incomplete (2) Backup.zip", "Incomplete (3) Backup.zip" and
    ''' so on. Numbering starts at 2.
    ''' </summary>
    Private Function MakeIncompleteFileName(ByVal FullPath As String, Optional ByVal Incomplete As String = "Incomplete") As String
        Dim strFolder As String
        Dim strFile As String
        Dim strShortFileName As String
        Dim n As Integer

        strFolder = IO.Path.GetDirectoryName(FullPath) & "\"
        strFile = IO.Path.GetFileName(FullPath)

        strShortFileName = Incomplete & " " & strFile
        n = 1
        Do While My.Computer.FileSystem.FileExists(strFolder & strShortFileName)
            n = n + 1
            strShortFileName = Incomplete & " (" & CStr(n) & ") " & strFile
        Loop
        Return strShortFileName

    End Function

    Private Sub cmdRemoveAll_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        lblMessage.Text = ""
        SyncLock lvwBackup
            lvwBackup.Items.Clear()
        End SyncLock
        lvwBackup_SelectedIndexChanged(s, e)
        ' Update the buttons etc
        m_FileListUpdated = True
        lblTotal.Text = "Total: 0 Bytes"
        ToolTip1.SetToolTip(lblTotal, "")

    End Sub

    Private Sub cmdViewDestination_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdViewDestination.Click
        ' Open up a Explorer window on the selected backup directory
        lblMessage.Text = ""
        ' Quotes are stripped so the path cannot break out of the quoted argument.
        Shell("explorer """ & Replace(txtDestination.Text, """", "") & """", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' The remove-duplicates and search menus stay disabled until SetlblTotalText runs at the end
    ''' of the sizing thread.
    ''' </summary>
    Private Sub FindFolderSizes()
        ' Pro tempore
        lblTotal.Text = "Processing..."
        ToolTip1.SetToolTip(lblTotal, "Still calculating file sizes")
        frmConfigure.mnuBackupHelpRemoveDuplicates.Enabled = False
        frmConfigure.mnuBackupHelpSearch.Enabled = False
        m_StillFindingSizes = True
        Dim t As New System.Threading.Thread(AddressOf ThreadedFindFolderSize)
        t.Start()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so every ListView read or write goes through Invoke. Only rows
    ''' whose Size tag is 0 are measured, so rows with a known size are skipped.
    ''' mnuHelpTotalSize_Click zeroes every tag to force a full re-measure.
    ''' </summary>
    Private Sub ThreadedFindFolderSize()
        Dim TotalSize As Long
        Dim FileSize As Long
        Dim i As Integer
        Dim FileName As String

        Try
            For i = 0 To lvwBackup.Items.Count - 1
                FileSize = lvwBackup.Invoke(New GetItemSize(AddressOf GetFileSize), i)
                If FileSize = 0 Then
                    FileName = lvwBackup.Invoke(New GetItemName(AddressOf GetFileName), i)
                    If My.Computer.FileSystem.DirectoryExists(FileName) Then
                        FileSize = GetFolderSize(FileName)
                        lvwBackup.Invoke(New SetItemSize(AddressOf SetFileSize), i, FileSize)
                    ElseIf My.Computer.FileSystem.FileExists(FileName) Then
                        FileSize = My.Computer.FileSystem.GetFileInfo(FileName).Length
                        lvwBackup.Invoke(New SetItemSize(AddressOf SetFileSize), i, FileSize)
                    End If
                End If
                ' Sizes already known from earlier runs are added here too, so the total covers
                ' every row.
                TotalSize = TotalSize + FileSize
            Next
            ' Update the total
            lblTotal.Invoke(New SetTotalSize(AddressOf SetlblTotalText), "Total: " & ShowSizes(TotalSize))
        Catch err As Exception

        End Try
        ' Cleared even when the loop ends in an exception.
        m_StillFindingSizes = False

    End Sub


    Private Function GetFileName(ByVal Row As Integer) As String
        Return lvwBackup.Items(Row).Text
    End Function

    Private Function GetFileSize(ByVal Row As Integer) As Long
        Return CLng(lvwBackup.Items(Row).SubItems(Columns.Size).Tag)
    End Function

    Private Sub SetFileSize(ByVal Row As Integer, ByVal Size As Long)
        lvwBackup.Items(Row).SubItems(Columns.Size).Tag = Size
        lvwBackup.Items(Row).SubItems(Columns.Size).Text = ShowSizes(Size)
    End Sub

    Private Sub SetlblTotalText(ByVal lblTotalText As String)
        lblTotal.Text = lblTotalText
        ToolTip1.SetToolTip(lblTotal, "The total size of the items listed for backing up")
        frmConfigure.mnuBackupHelpRemoveDuplicates.Enabled = True
        frmConfigure.mnuBackupHelpSearch.Enabled = True
    End Sub

    Private Sub ShowTotalSize()
        ' Put up a message about the current total size of files to be backed up
        Dim i As Integer
        Dim nTotal As Double

        nTotal = 0
        SyncLock lvwBackup
            For i = 0 To lvwBackup.Items.Count - 1
                nTotal += lvwBackup.Items(i).SubItems(Columns.Size).Tag
            Next
        End SyncLock
        lblTotal.Text = "Total: " & ShowSizes(nTotal)

    End Sub

    ''' <summary>
    ''' Me_Shown reads back only FileListPath and always opens Default.bkup in that folder, so the
    ''' saved name is not used at startup.
    ''' </summary>
    Private Sub SaveBackupListFileName()
        ' Note the path and name of a backup file that has been successfully read or written
        With My.Computer.Registry
            .SetValue(c_RegistryEntry, "FileListName", IO.Path.GetFileNameWithoutExtension(m_BackupListFileName))
            .SetValue(c_RegistryEntry, "FileListPath", IO.Path.GetDirectoryName(m_BackupListFileName))
        End With

    End Sub

    Friend Sub mnuFileSaveAs_Click(ByVal s As Object, ByVal e As System.EventArgs)
        SaveFileAs()
    End Sub

    Private Sub SaveFileAs()
        With dlgSaveFileList
            If lvwBackup.Items.Count <= 0 Then
                MessageBox.Show("There are no file or folder " & vbNewLine & "locations to save", _
                    "SolbeNo - Backup File List", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' Get the name of a (new or prexisting) file to save to
            .Filter = "Backup files (*.bkup)|*.bkup"
            If .ShowDialog <> DialogResult.Cancel Then
                If Len(.FileName) = 0 Then Return

                ' If the file doesn't exist, a new file will be created

                m_BackupListFileName = .FileName
                SaveBackupListFileName()
                SaveFile()

            End If
        End With

    End Sub

    Friend Sub mnuFileSave_Click(ByVal s As Object, ByVal e As System.EventArgs)
        SaveFile()

    End Sub

    Private Sub SaveFile()
        Dim strBackupList As String
        Dim i As Integer

        If lvwBackup.Items.Count <= 0 Then
            MessageBox.Show("There are no file or folder " & vbNewLine & "locations to save", _
                    "SolbeNo - Backup File List", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Unlike SaveFileAs, this path does not update the registry.
        If Len(m_BackupListFileName) = 0 Then
            ' Get the name of a (new or prexisting) file to save to
            SaveFileAs()
            Return
        End If

        strBackupList = ""
        SyncLock lvwBackup
            For i = 0 To lvwBackup.Items.Count - 1
                strBackupList = strBackupList & lvwBackup.Items(i).Text & vbNewLine
            Next
        End SyncLock
        ' Overwrites the file with one path per line, the layout ReadAndShowFileList splits on.
        My.Computer.FileSystem.WriteAllText(m_BackupListFileName, strBackupList, False)
        m_FileListUpdated = False

    End Sub

    Friend Sub mnuFileExit_Click(ByVal s As Object, ByVal e As System.EventArgs)
        cmdExit_Click(s, e)
    End Sub

    ''' <summary>
    ''' The flag is set first, so cmdBackup_Click sees the cancel even if the lines below throw.
    ''' After a run Archiver is Nothing, the Busy check throws, and BusyBackingUp is left as
    ''' cmdBackup_Click set it.
    ''' </summary>
    Friend Sub cmdCancel_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Stop an existing backup
        m_BackupCancelled = True
        Try
            If Archiver.Busy Then
                Archiver.Abort()
            End If
            BusyBackingUp = False

        Catch Err As Exception
            ' Archiver may not exist any more - that's OK
        End Try
    End Sub

    ''' <summary>
    ''' Every error marks the backup as botched. Code 105 is counted as one file not copied; any
    ''' other code marks it badly botched. Cancel is the default button, so pressing Enter stops the
    ''' backup, in auto mode as well.
    ''' </summary>
    Private Sub Archiver_Exception(ByVal s As Object, ByVal e As Dart.PowerTCP.Zip.ExceptionEventArgs) Handles Archiver.Exception
        Dim str As String
        ' An error happened - some file is probably being used
        ' Note that an error occured

        m_BackupBotched = True

        Try
            If e.Exception.ErrorCode = 105 Then
                m_BotchedFileCount = m_BotchedFileCount + 1
                str = "The file compression program has been unable " & vbNewLine & _
                "to copy a file.  This usually means that some" & vbNewLine & _
                "other program is using that file right now. " & vbNewLine & vbNewLine & _
                "Press    OK     to continue the backup." & vbNewLine & _
                "Press Cancel  to stop the backup now."
            Else
                m_BackupBadlyBotched = True
                str = "The file compression program has " & vbNewLine & _
                "reported the following error:" & vbNewLine & vbNewLine & _
                e.Exception.Message & vbNewLine & vbNewLine & _
                "Press    OK     to continue the backup." & vbNewLine & _
                "Press Cancel  to stop the backup now."
            End If

            If MessageBox.Show(str, "SolbeNo - Backup Error", _
            MessageBoxButtons.OKCancel, MessageBoxIcon.Error, _
            MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then
                ' Don't let the user backup over to a corrupt file
                cmdCancel_Click(Archiver, New EventArgs)
            End If

        Catch
            ' Archiver may have gone away
        End Try

    End Sub

    ''' <summary>
    ''' Only CompressingFile updates the display. The Saved status supplies the byte count shown in
    ''' the completion message.
    ''' </summary>
    Private Sub Archiver_Progress(ByVal s As Object, ByVal e As Dart.PowerTCP.Zip.ProgressEventArgs) Handles Archiver.Progress
        ' Update the progress display on the form's thread
        ' When a file is compressed, show its name and the overall progress

        Try
            If e.Status = Status.CompressingFile Then
                ' The right hand part of the progress bar 
                Invoke(New ShowProgress(AddressOf Progressor), _
                e.Item.Path & e.Item.Name, e.ProcessedTotalBytes, e.TotalBytes)

            ElseIf e.Status = Status.Saved Then
                m_BytesBackedUp = e.ProcessedTotalBytes
                m_TotalBytes = e.TotalBytes
            End If
        Catch err As Exception
        End Try

    End Sub

    Private Sub Progressor(ByVal ItemName As String, ByVal BytesSoFar As Long, ByVal BytesTotal As Long)
        Dim sglPct As Single
        ' An Invoke can arrive after cmdBackup_Click has released the archive.
        If Archiver Is Nothing Then
            ' Sometimes, the thread is executed after the archive has been destroyed
            Return
        End If
        lblItemName.Text = ShrinkTilItFits(ItemName, lblItemName, "/"c)
        ' Prevents division by zero.
        If BytesTotal <= 0 Then Return
        ' 30 MB of 120 MB gives 25, which is both the bar value and "25% finished.".
        sglPct = CSng(100 * BytesSoFar / BytesTotal)
        prgRestore.Value = CInt(sglPct)
        lblPctDone.Text = CStr(CInt(sglPct)) & "% finished."
        lblBytesSoFar.Text = Format(BytesSoFar / 1048576, "0.0") & " of " & Format(BytesTotal / 1048576, "0.0") & " MB"
        ' sglPct is reused for elapsed seconds. Above 66 s it is shown in minutes, so 90 s reads
        ' "1.5 minutes elapsed time".
        sglPct = DateDiff("s", m_BackupStartTime, Now)
        If sglPct > 66 Then
            lblElapsedTime.Text = Format(sglPct / 60, "0.0") & " minutes elapsed time"
        Else
            lblElapsedTime.Text = CStr(CInt(sglPct)) & " seconds elapsed time"
        End If
        ' Right-aligns the elapsed time with the end of the bar and centres the byte count between
        ' the two labels on either side.
        lblElapsedTime.Left = prgRestore.Right - lblElapsedTime.Width
        lblBytesSoFar.Left = (lblPctDone.Right + lblElapsedTime.Left) / 2 - lblBytesSoFar.Width / 2

    End Sub

    Private m_BackingUp As Boolean
    ''' <summary>
    ''' The single place that switches controls between idle and busy. The progress box shows only
    ''' while busy, and the layout is redone to fit it.
    ''' </summary>
    Private Property BusyBackingUp() As Boolean
        Get
            Return m_BackingUp
        End Get
        Set(ByVal value As Boolean)
            m_BackingUp = value
            cmdBackup.Visible = (Not value)
            cmdExit.Enabled = (Not value)
            cmdCancel.Visible = value
            cmdAddAFolder.Enabled = (Not value)
            cmdAddFiles.Enabled = (Not value)
            cmdRemoveAll.Enabled = (Not value) And lvwBackup.Items.Count > 0
            cmdRemove.Enabled = (Not value) And lvwBackup.Items.Count > 0 And lvwBackup.SelectedItems.Count > 0
            frmConfigure.mnuBackupHelpRemoveDuplicates.Enabled = (Not value) And lvwBackup.Items.Count > 1
            cmdBrowse.Enabled = (Not value)
            cmdViewDestination.Enabled = (Not value)
            txtDestination.ReadOnly = value
            txtDestination.BackColor = SystemColors.Window
            gbxProgress.Visible = value
            Me_Resize(Me, New EventArgs)
        End Set
    End Property

    Private Sub lvwBackup_KeyDown(ByVal s As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwBackup.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Delete the highlighted files
            If cmdRemove.Enabled Then
                cmdRemove_Click(cmdRemove, e)
            End If
        End If
    End Sub

    Private Sub lvwBackup_MouseUp(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwBackup.MouseUp
        ' No context menu during a backup.
        If m_BackingUp Or e.Button <> MouseButtons.Right Then Return

        Select Case lvwBackup.SelectedItems.Count
            Case 0
                Return
            Case 1
                mnuItemRemove.Text = "Remove the highlighted item"
            Case Else
                mnuItemRemove.Text = "Remove the " & CStr(lvwBackup.SelectedItems.Count) & " highlighted items"
        End Select

        mnuRemove.Show(lvwBackup, e.Location)

    End Sub

    ''' <summary>
    ''' Clicking the sorted column flips the order. A new column keeps the current order: with Path
    ''' ascending, a click on Size gives Size ascending, and a second click gives Size descending.
    ''' </summary>
    Private Sub lvwBackup_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwBackup.ColumnClick
        ' Sort the specified column
        If m_StillFindingSizes Or m_BackingUp Then Return
        If e.Column = m_SortColumn Then
            m_SortOrder = IIf(m_SortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
        End If
        lvwBackup.Columns(m_SortColumn).ImageKey = "" ' Turn off the arrow
        m_SortColumn = CType(e.Column, Columns)
        lvwBackup.Columns(m_SortColumn).ImageKey = IIf(m_SortOrder = SortOrder.Ascending, "UPArrow", "DownArrow")
        lvwBackup.ListViewItemSorter = New ListViewItemComparer(m_SortColumn, m_SortOrder)

    End Sub

    Friend Sub mnuHelpSearch_Click(ByVal s As Object, ByVal e As System.EventArgs)
        Dim strSearchListFile As String
        Dim i As Integer
        Dim astrItems() As String
        ' A list of what to search for will be kept in a 
        ' file called SolbeNoSearch in the Startup folder
        ' Open up that file and read in the lines
        Application.DoEvents()
        ' The search list is always read from the startup folder. If it is missing, automatic
        ' backup stops.
        strSearchListFile = Application.StartupPath & "\SolbeNoSearch.ini"
        If Not My.Computer.FileSystem.FileExists(strSearchListFile) Then
            frmConfigure.Text = "AutoBackup failed - No SolbeNoSearch.ini"
            frmConfigure.g_AutoBackup = False
            Return
        End If
        astrItems = Split(My.Computer.FileSystem.ReadAllText(strSearchListFile), vbNewLine)
        For i = 0 To UBound(astrItems)
            AddFromSearch(Trim(astrItems(i)))
        Next
        FindFolderSizes()
        m_FileListUpdated = True

    End Sub

    ''' <summary>
    ''' A line naming an existing file or folder is added directly. Otherwise it is used as a Dir
    ''' pattern, and only matching files, not folders, are added.
    ''' </summary>
    Private Sub AddFromSearch(ByVal FullPath As String)
        Dim strFile As String
        Dim strFilePath As String
        If Len(FullPath) = 0 Then Return
        If AddOneItem(FullPath) Then Return
        ' Dir returns "" when nothing matches, and bare names without the folder.
        strFile = Dir(FullPath, FileAttribute.Normal)
        If Len(strFile) = 0 Then Return
        strFilePath = IO.Path.GetDirectoryName(FullPath) & IO.Path.DirectorySeparatorChar
        Do While Not strFile = ""
            ' If this file is already in the list, it won't be added again 
            AddOneItem(strFilePath & strFile)
            ' Dir() continues the last pattern. This works only because AddOneItem makes no Dir
            ' call of its own.
            strFile = Dir()
        Loop
    End Sub

    Private Sub Me_MouseWheel(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            lvwBackup.Select()
        Catch err As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes exact repeats and any entry inside a listed folder. The list is first sorted by
    ''' path, ascending, so repeats sit next to each other and a folder's path comes just before the
    ''' items it contains. Under Option Compare Text both tests ignore case.
    ''' </summary>
    Friend Sub mnuHelpRemoveDuplicates_Click(ByVal s As Object, ByVal e As System.EventArgs)
        ' Scroll down the File List to get rid of duplicate items
        ' or items contained in listed folders
        ' Be sure to keep the ListView sorted by path
        ' while looking for duplicates
        Dim i As Integer
        Dim strItem1 As String
        Dim strItem2 As String
        Dim blnRemovedIt As Boolean

        If lvwBackup.Items.Count <= 1 Then Return

        lvwBackup.Columns(m_SortColumn).ImageKey = ""
        m_SortColumn = Columns.Path
        m_SortOrder = SortOrder.Ascending
        ' Assigning a new sorter re-sorts the ListView at once, so the loop below walks items in
        ' path order.
        lvwBackup.ListViewItemSorter = New ListViewItemComparer(m_SortColumn, m_SortOrder)
        lvwBackup.Columns(0).ImageKey = ("UPArrow")

        blnRemovedIt = False
        i = 0
        ' The count is re-read on every pass because items are removed inside the loop.
        Do While i < lvwBackup.Items.Count - 1
            strItem1 = lvwBackup.Items(i).Text
            strItem2 = lvwBackup.Items(i + 1).Text
            If strItem1 = strItem2 Then
                ' Get rid of the duplicate
                SyncLock lvwBackup
                    ' For equal paths the earlier copy goes and the later one is compared again.
                    lvwBackup.Items.RemoveAt(i)
                    blnRemovedIt = True
                End SyncLock

            ElseIf Strings.Right(strItem1, 1) = IO.Path.DirectorySeparatorChar AndAlso Strings.Left(strItem2, Len(strItem1)) = strItem1 Then
                ' A folder contains the items after it that start with its path
                ' so the contained item can go
                SyncLock lvwBackup
                    ' i is not advanced, so the same folder goes on absorbing every following item
                    ' it contains.
                    lvwBackup.Items.RemoveAt(i + 1)
                    blnRemovedIt = True
                End SyncLock

            Else
                ' Move on to the next item
                i = i + 1

            End If

        Loop

        If blnRemovedIt Then
            ' Update the total size
            ShowTotalSize()
        End If

    End Sub

    Friend Sub mnuHelpTotalSize_Click(ByVal s As Object, ByVal e As System.EventArgs)
        ' Set the size of all file system objects to zero to encourage a recalculation

        Dim i As Integer
        For i = 0 To lvwBackup.Items.Count - 1
            lvwBackup.Items(i).SubItems(Columns.Size).Tag = 0
            lvwBackup.Items(i).SubItems(Columns.Size).Text = ""
        Next
        FindFolderSizes()

    End Sub

    Friend Sub mnuHelpConfigure_Click(ByVal s As Object, ByVal e As System.EventArgs)
        Shell("notepad " & Application.StartupPath & "\SolbeNoSearch.ini", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Also called directly to refresh button states after the list changes.
    ''' </summary>
    Private Sub lvwBackup_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles lvwBackup.SelectedIndexChanged
        ' Update the tooltip according to exactly what item is selected
        ' Don't do anything while a backup is running
        If m_BackingUp Then Return
        With lvwBackup
            If .Items.Count <= 0 Then
                ' If there is nothing to backup, there is no point in other actions
                cmdRemove.Enabled = False
                cmdRemoveAll.Enabled = False
                cmdBackup.Enabled = False
                Return
            End If
            cmdBackup.Enabled = (Len(txtDestination.Text) > 0)
            cmdRemoveAll.Enabled = True
            frmConfigure.mnuBackupHelpRemoveDuplicates.Enabled = (.Items.Count > 1)
            cmdRemove.Enabled = (.SelectedItems.Count > 0)
            If .SelectedItems.Count > 1 Then
                ToolTip1.SetToolTip(cmdRemove, "Remove the " & .SelectedItems.Count & " selected  items")
            ElseIf .SelectedItems.Count = 1 Then
                ToolTip1.SetToolTip(cmdRemove, "Remove " & .SelectedItems(0).Text)
            Else
                ToolTip1.SetToolTip(cmdRemove, "")
            End If
        End With

    End Sub

    Private Sub txtDestination_TextChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles txtDestination.TextChanged
        cmdBackup.Enabled = lvwBackup.Items.Count > 0 And Len(txtDestination.Text) > 0
        cmdViewDestination.Enabled = Len(txtDestination.Text) > 0
        TextBox_TextChanged(s) ' Resize the text
    End Sub

    ''' <summary>
    ''' Switches only between 9 and 8 point; other sizes are left alone.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal s As Object)
        ' Reduce the font size to fit the contents
        Dim TheTextBox As TextBox = CType(s, TextBox)

        With TheTextBox
            If .Font.Size = 9 Then
                If Not WillTextFit(TheTextBox, .Text) Then
                    ' Change the font to a smaller font
                    .Font = New System.Drawing.Font(.Font.FontFamily, 8)
                End If
            ElseIf .Font.Size = 8 Then
                If WillTextFit(TheTextBox, .Text) Then
                    ' Change the font to a larger font
                    .Font = New System.Drawing.Font(.Font.FontFamily, 9)
                    ' Fitting at 8 point does not mean fitting at 9, so the text is measured again
                    ' and 8 is restored if needed.
                    If Not WillTextFit(TheTextBox, .Text) Then
                        .Font = New System.Drawing.Font(.Font.FontFamily, 8)
                    End If
                End If
            End If
        End With
    End Sub

    Private Function WillTextFit(ByVal txt As TextBox, ByVal str As String) As Boolean
        Dim size As SizeF
        ' Find the size of the text
        Using g As Graphics = txt.CreateGraphics
            size = g.MeasureString(str, txt.Font)
        End Using
        ' Is it all visible?
        Return size.Width <= txt.ClientSize.Width
    End Function

    Private Sub mnuItemRemove_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles mnuItemRemove.Click
        cmdRemove_Click(s, e)

    End Sub

    ''' <summary>
    ''' Spreads spare height as equal gaps: 4 gaps, or 5 with the progress box. Beyond 20 pixels per
    ''' gap the list grows instead. With the designer sizes (418 - 162 - 62 - 27 = 167) and progress
    ''' hidden, the list grows by 87 and each gap is 20. With progress shown, 167 - 79 = 88, and
    ''' each gap is 88 / 5, rounded to 18.
    ''' </summary>
    Private Sub Me_Resize(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim nExcess As Integer
        Dim nHeightOld As Integer
        Dim nTrack As Integer

        nTrack = 20

        ' The group box's height minus the list's height, kept fixed while the list is resized.
        nHeightOld = gbxBackupList.Height - lvwBackup.Height
        ' Allocate some extra height between low buttons and list view
        If gbxProgress.Visible Then
            nExcess = ClientSize.Height - gbxBackupList.Height - gbxZipFile.Height - (cmdCancel.Height + 4) - gbxProgress.Height
            If nExcess < 0 Then
                lvwBackup.Height = Math.Max(0, lvwBackup.Height + nExcess)
                gbxBackupList.Height = lvwBackup.Height + nHeightOld
                nExcess = 0

            ElseIf nExcess > (5 * nTrack) Then
                lvwBackup.Height = Math.Max(0, lvwBackup.Height + (nExcess - (5 * nTrack)))
                gbxBackupList.Height = lvwBackup.Height + nHeightOld
                nExcess = nTrack

            Else
                nExcess = nExcess / 5

            End If

        Else
            nExcess = ClientSize.Height - gbxBackupList.Height - gbxZipFile.Height - (cmdCancel.Height + 4)
            If nExcess < 0 Then
                lvwBackup.Height = Math.Max(0, lvwBackup.Height + nExcess)
                gbxBackupList.Height = lvwBackup.Height + nHeightOld
                nExcess = 0

            ElseIf nExcess > (4 * nTrack) Then
                lvwBackup.Height = lvwBackup.Height + (nExcess - (4 * nTrack))
                gbxBackupList.Height = lvwBackup.Height + nHeightOld
                nExcess = nTrack

            Else
                nExcess = nExcess / 4

            End If
        End If
        gbxBackupList.Top = nExcess
        ' Keeps the buttons 12 pixels above the bottom of the group box as it grows.
        cmdAddFiles.Top = gbxBackupList.Height - cmdAddFiles.Height - 12
        cmdAddAFolder.Top = cmdAddFiles.Top
        cmdRemove.Top = cmdAddFiles.Top
        cmdRemoveAll.Top = cmdAddFiles.Top
        lblTotal.Top = cmdAddFiles.Top
        gbxZipFile.Top = gbxBackupList.Bottom + nExcess
        cmdExit.Top = gbxZipFile.Bottom + nExcess + 4
        cmdBackup.Top = cmdExit.Top
        cmdCancel.Top = cmdBackup.Top
        lblMessage.Top = cmdExit.Top
        gbxProgress.Top = cmdExit.Bottom + nExcess

    End Sub
End Class
