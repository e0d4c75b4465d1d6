Option Compare Text
Imports Dart.PowerTCP.Zip         'for archive

Partial Public Class frmRestore
    Private m_RestoreStartTime As Date

    ''' <summary>
    ''' Returns False while a restore is running.
    ''' </summary>
    Friend Function OK() As Boolean
        Return Not BusyRestoring
    End Function

    Private Sub MyBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the tooltip for the Exit button on the configure screen
        frmConfigure.mnuFileExit.ToolTipText = "Terminate CS Backup/Restore"

        'Read last used set of parameter values from registry
        txtBackupZipFile.Text = GetSetting("CSRestore", "Files", "BackupZipFile", "C:\Backups\Backup.zip")
        txtDestination.Text = GetSetting("CSRestore", "Files", "Destination", "C:\")

        'ToolTips
        ToolTip1.SetToolTip(txtDestination, "Enter the name of the folder into " & vbCrLf _
            & "which the backup is to be restored")
        ToolTip1.SetToolTip(cmdDestination, "Change the folder to be restored into")

        ' Going through the setter also puts the controls in the idle state: Restore shown, Cancel
        ' and progress hidden.
        BusyRestoring = False 'initialize flag
        'Select all of the text in the txtBackupZip textbox 
        txtBackupZipFile.Select()
    End Sub

    Private Sub cmdBackupZipFile_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdBackupZipFile.Click
        dlgFile.CheckFileExists = True
        dlgFile.FileName = ""
        dlgFile.InitialDirectory = ExtractPathFromFullFileName(txtBackupZipFile.Text)
        dlgFile.Filter = "Zip files (*.zip)|*.zip"
        If dlgFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtBackupZipFile.Text = dlgFile.FileName
        End If
    End Sub

    Private Sub cmdDestination_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdDestination.Click
        dlgFolder.SelectedPath = txtDestination.Text
        ' The result is ignored. On cancel SelectedPath still holds the value set above, so the
        ' text is unchanged.
        dlgFolder.ShowDialog()
        txtDestination.Text = dlgFolder.SelectedPath
    End Sub

    Private Sub cmdRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRestore.Click
        'Strip leading and trailing spaces from the textboxes
        txtDestination.Text = Trim(txtDestination.Text)
        If Not My.Computer.FileSystem.DirectoryExists(txtDestination.Text) Then
            MessageBox.Show("The chosen directory does not exist.  Please choose " & vbCrLf _
                & "an existing destination folder to restore into.", "SolbeNoUtility", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmdDestination.Focus()
            Exit Sub
        End If
        ' The destination is saved before the zip file is checked, so it is remembered even when
        ' the zip file is rejected.
        SaveSetting("CSRestore", "Files", "Destination", txtDestination.Text)

        txtBackupZipFile.Text = Trim(txtBackupZipFile.Text)
        If Not My.Computer.FileSystem.FileExists(txtBackupZipFile.Text) Then
            MessageBox.Show("The chosen zip file does not exist.  Please " & vbCrLf _
                & "choose an existing backup file to restore from.", "SolbeNoUtility", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmdBackupZipFile.Focus()
            Exit Sub
        End If
        ' Option Compare Text makes this test case-insensitive, so ".ZIP" also passes.
        If Strings.Right(txtBackupZipFile.Text, 4) <> ".zip" Then
            MessageBox.Show("The chosen backup file is not a zip file.", "SolbeNoUtility", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmdBackupZipFile.Focus()
            Exit Sub
        End If
        SaveSetting("CSRestore", "Files", "BackupZipFile", txtBackupZipFile.Text)

        BusyRestoring = True

        'Establish the options we need
        'Note: Last Write Time of the file can not be accurately placed on all types of os,
        'so there are some cases in which the restore process will attempt to set the 
        'Last Write Time of an item and will fail.  To prevent the issuance of an error 
        'message that we are uninterested in, we capture the exception (below) that 
        'would otherwise occur.
        Archiver = New Archive
        ' Extracts the folder tree under the destination and replaces files already there.
        Archiver.IncludeSubs = True
        Archiver.PreservePath = True
        Archiver.Overwrite = Overwrite.Always
        Archiver.Clear()
        Try
            Archiver.Open(txtBackupZipFile.Text)
            ' The start time is taken after Open, so elapsed time covers only the unzip.
            m_RestoreStartTime = Now
            Archiver.Unzip(txtDestination.Text)
        Catch zipExcept As ZipException
            If zipExcept.ErrorCode <> ErrorCode.SetLastWriteTimeFailed Then
                MessageBox.Show(zipExcept.Message, "SolbeNoUtility", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                'Do nothing - some day someone may add file setting code to get rid of this
            End If
        Catch e2 As Exception
            MessageBox.Show(e2.Message, "SolbeNoUtility", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Reached after Unzip returns or after any exception is caught, so the form always leaves
        ' the busy state.
        BusyRestoring = False
    End Sub

    Private Property BusyRestoring() As Boolean
        Get
            Return m_Restoring
        End Get
        Set(ByVal RestoreState As Boolean)
            m_Restoring = RestoreState
            cmdRestore.Visible = Not RestoreState
            cmdCancel.Visible = RestoreState
            cmdExit.Enabled = Not RestoreState
            cmdBackupZipFile.Enabled = Not RestoreState
            txtBackupZipFile.ReadOnly = RestoreState
            ' Keeps the boxes white while they are ReadOnly, instead of the grey a ReadOnly box
            ' takes by default.
            txtBackupZipFile.BackColor = SystemColors.Window
            txtBackupZipFile.SelectionLength = 0
            cmdDestination.Enabled = Not RestoreState
            txtDestination.ReadOnly = RestoreState
            txtDestination.BackColor = SystemColors.Window
            txtDestination.SelectionLength = 0
            gbxProgress.Visible = RestoreState
        End Set
    End Property
    Private m_Restoring As Boolean

    Private Sub txtBackupZipFile_TextChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles txtBackupZipFile.TextChanged
        'As soon as we know each box has text in it, enable the Restore button
        cmdRestore.Enabled = Len(txtBackupZipFile.Text) > 0 And Len(txtDestination.Text) > 0
        TextBox_TextChanged(s)
    End Sub

    Private Sub txtDestination_TextChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles txtDestination.TextChanged
        'As soon as we know each box has text in it, enable the Restore button
        cmdRestore.Enabled = Len(txtBackupZipFile.Text) > 0 And Len(txtDestination.Text) > 0
        TextBox_TextChanged(s)
    End Sub

    Private Sub TextBox_TextChanged(ByVal s As Object)
        Dim txt As TextBox = CType(s, TextBox)
        With txt
            ' Only sizes 9 and 8 are switched between. Any other size is left unchanged.
            If .Font.Size = 9 Then
                If Not WillTextFit(txt, .Text) Then
                    .Font = New Font(.Font.FontFamily, 8)
                End If
            ElseIf .Font.Size = 8 Then
                If WillTextFit(txt, .Text) Then
                    .Font = New Font(.Font.FontFamily, 9)
                    'see if the longer text fits at the larger font size - if not change back to 8
                    If Not WillTextFit(txt, .Text) Then
                        .Font = New Font(.Font.FontFamily, 8)
                    End If
                End If
            End If
        End With
    End Sub

    Private Function WillTextFit(ByVal txt As TextBox, ByVal str As String) As Boolean
        ' Measures at the box's current font against its client width.
        Using g As Graphics = txt.CreateGraphics
            Return g.MeasureString(str, txt.Font).Width <= txt.ClientSize.Width
        End Using
    End Function

    Friend Sub mnuFileExit_Click(ByVal s As Object, ByVal e As System.EventArgs)
        cmdExit_Click(s, e) 'Common code
    End Sub

    Private Sub cmdExit_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
        frmConfigure.Close()
    End Sub

    Friend Sub cmdCancel_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Abort and Clear run only while the archive reports it is busy.
            If Archiver.Busy Then
                Archiver.Abort()
                Archiver.Clear()
                Archiver = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Archiver_Exception(ByVal s As Object, ByVal e As Dart.PowerTCP.Zip.ExceptionEventArgs) Handles Archiver.Exception
        Try
            MessageBox.Show(e.Exception.Message)
        Catch
        End Try
    End Sub

    Private Sub Archiver_Progress(ByVal s As Object, ByVal e As Dart.PowerTCP.Zip.ProgressEventArgs) Handles Archiver.Progress
        Try
            If e.Status = Status.Extract Then
                ' Invoke runs Progressor on the form's thread and waits for it to finish. Only
                ' Extract events update the display.
                Me.Invoke(New ShowProgress(AddressOf Progressor), New Object() {e.Item.Path & e.Item.Name, e.ProcessedTotalBytes, e.TotalBytes})
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Progressor(ByVal ItemName As String, ByVal BytesSoFar As Long, ByVal BytesTotal As Long)
        lblItemName.Text = ShrinkTilItFits(ItemName, lblItemName, "/"c)
        ' The item name is still shown, but the percentage is skipped so a zero total never
        ' divides.
        If BytesTotal <= 0 Then Exit Sub 'no items found to restore
        Const OneMB = 1024 * 1024
        ' For example, 50 MB done of 200 MB gives 25. This stays within the progress bar's 0 to
        ' 100 range only while BytesSoFar does not exceed BytesTotal.
        Dim PercentDone As Single = 100.0 * BytesSoFar / BytesTotal
        prgRestore.Value = CInt(PercentDone)
        lblPctDone.Text = CInt(PercentDone) & "% finished."
        lblBytesSoFar.Text = Format(BytesSoFar / OneMB, "0.0") & " of " & Format(BytesTotal / OneMB, "0.0") & " MB"
        Dim Elapsed As Single = DateDiff("s", m_RestoreStartTime, Now)
        ' Past 66 seconds the time is shown in minutes, so 90 seconds reads "1.5 minutes".
        If Elapsed > 66 Then
            lblElapsedTime.Text = Format(Elapsed / 60.0, "0.0") & " minutes elapsed time"
        Else
            lblElapsedTime.Text = CInt(Elapsed) & " seconds elapsed time"
        End If
        ' The elapsed label auto-sizes, so its right edge is pinned to the bar's right edge each
        ' time its text changes.
        lblElapsedTime.Left = prgRestore.Right - lblElapsedTime.Width
        ' Centres the byte count midway between the percent label and the elapsed label.
        lblBytesSoFar.Left = (lblPctDone.Right + lblElapsedTime.Left) / 2 - lblBytesSoFar.Width / 2
    End Sub
    Private Delegate Sub ShowProgress(ByVal ItemName As String, ByVal BytesSoFar As Long, ByVal BytesTotal As Long)

    Private Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String
        'Strip off the filename - knock off anything after
        'the last \ in the filename
        Dim block As Long = InStrRev(FullFileName, "\")
        If block = 0 Then
            Return ""
        Else
            ' "C:\Backups\Backup.zip" gives "C:\Backups". Text with no backslash gives "".
            Return Strings.Left(FullFileName, block - 1)
        End If
    End Function

    ''' <summary>
    ''' Spreads the leftover height evenly over five gaps. For example, a client height of 475 minus
    ''' 95 + 95 + 24 + 95 leaves 166, and 166 / 5 gives 33 pixels. Math.Max keeps the gap at zero or
    ''' above when the form is too short.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Compute uniform vertical spacing between objects on form
        Dim vertSpace As Integer = CInt(Math.Max(0, (Me.ClientSize.Height _
            - gbxBackupZipFile.Height - gbxDestination.Height - cmdExit.Height _
            - gbxProgress.Height) / 5))

        'Reposition functional components by their top to accomodate current 
        'Height of form - Backup zip file and Destination first
        gbxBackupZipFile.Top = vertSpace

        gbxDestination.Top = gbxBackupZipFile.Top + gbxBackupZipFile.Height + vertSpace
        'exit button is pushed way down
        cmdExit.Top = gbxDestination.Top + gbxDestination.Height + vertSpace

        'Cancel and Go button are just above exit button
        cmdCancel.Top = cmdExit.Top
        ' Restore and Cancel share one position. BusyRestoring keeps exactly one of them visible.
        cmdRestore.Top = cmdExit.Top

        'progress box just below exit
        gbxProgress.Top = cmdExit.Top + cmdExit.Height + vertSpace
    End Sub

End Class
