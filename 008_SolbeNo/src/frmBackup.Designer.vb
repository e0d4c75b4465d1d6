<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBackup))
        Me.gbxBackupList = New System.Windows.Forms.GroupBox
        Me.lblTotal = New System.Windows.Forms.Label
        Me.cmdRemoveAll = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAddAFolder = New System.Windows.Forms.Button
        Me.cmdAddFiles = New System.Windows.Forms.Button
        Me.lvwBackup = New System.Windows.Forms.ListView
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.gbxZipFile = New System.Windows.Forms.GroupBox
        Me.cmdViewDestination = New System.Windows.Forms.Button
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtDestination = New System.Windows.Forms.TextBox
        Me.dlgOpenFileList = New System.Windows.Forms.OpenFileDialog
        Me.dlgAddAFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.dlgSaveFileList = New System.Windows.Forms.SaveFileDialog
        Me.Archiver = New Dart.PowerTCP.Zip.Archive
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdBackup = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.dlgOpenSourceFile = New System.Windows.Forms.OpenFileDialog
        Me.dlgDestinationFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.gbxProgress = New System.Windows.Forms.GroupBox
        Me.lblElapsedTime = New System.Windows.Forms.Label
        Me.lblBytesSoFar = New System.Windows.Forms.Label
        Me.lblItemName = New System.Windows.Forms.Label
        Me.lblAction = New System.Windows.Forms.Label
        Me.lblZip = New System.Windows.Forms.Label
        Me.lblPctDone = New System.Windows.Forms.Label
        Me.prgRestore = New System.Windows.Forms.ProgressBar
        Me.lblMessage = New System.Windows.Forms.Label
        Me.gbxBackupList.SuspendLayout()
        Me.gbxZipFile.SuspendLayout()
        Me.gbxProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxBackupList
        '
        Me.gbxBackupList.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxBackupList.Controls.Add(Me.lblTotal)
        Me.gbxBackupList.Controls.Add(Me.cmdRemoveAll)
        Me.gbxBackupList.Controls.Add(Me.cmdRemove)
        Me.gbxBackupList.Controls.Add(Me.cmdAddAFolder)
        Me.gbxBackupList.Controls.Add(Me.cmdAddFiles)
        Me.gbxBackupList.Controls.Add(Me.lvwBackup)
        Me.gbxBackupList.Location = New System.Drawing.Point(19, 35)
        Me.gbxBackupList.Margin = New System.Windows.Forms.Padding(4)
        Me.gbxBackupList.Name = "gbxBackupList"
        Me.gbxBackupList.Padding = New System.Windows.Forms.Padding(4)
        Me.gbxBackupList.Size = New System.Drawing.Size(569, 162)
        Me.gbxBackupList.TabIndex = 0
        Me.gbxBackupList.TabStop = False
        Me.gbxBackupList.Text = "Files and/or Folders to be backed up"
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.Location = New System.Drawing.Point(458, 130)
        Me.lblTotal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(94, 15)
        Me.lblTotal.TabIndex = 5
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoveAll.Location = New System.Drawing.Point(355, 127)
        Me.cmdRemoveAll.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(85, 19)
        Me.cmdRemoveAll.TabIndex = 4
        Me.cmdRemoveAll.Text = "Remove All"
        Me.cmdRemoveAll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRemoveAll.UseCompatibleTextRendering = True
        Me.cmdRemoveAll.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.Location = New System.Drawing.Point(254, 127)
        Me.cmdRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(85, 19)
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "Remove"
        Me.cmdRemove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRemove.UseCompatibleTextRendering = True
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'cmdAddAFolder
        '
        Me.cmdAddAFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddAFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddAFolder.Location = New System.Drawing.Point(116, 127)
        Me.cmdAddAFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddAFolder.Name = "cmdAddAFolder"
        Me.cmdAddAFolder.Size = New System.Drawing.Size(85, 19)
        Me.cmdAddAFolder.TabIndex = 2
        Me.cmdAddAFolder.Text = "Add a Folder"
        Me.cmdAddAFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddAFolder.UseCompatibleTextRendering = True
        Me.cmdAddAFolder.UseVisualStyleBackColor = True
        '
        'cmdAddFiles
        '
        Me.cmdAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddFiles.Location = New System.Drawing.Point(16, 127)
        Me.cmdAddFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddFiles.Name = "cmdAddFiles"
        Me.cmdAddFiles.Size = New System.Drawing.Size(85, 19)
        Me.cmdAddFiles.TabIndex = 1
        Me.cmdAddFiles.Text = "Add Files"
        Me.cmdAddFiles.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddFiles.UseCompatibleTextRendering = True
        Me.cmdAddFiles.UseVisualStyleBackColor = True
        '
        'lvwBackup
        '
        Me.lvwBackup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwBackup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwBackup.FullRowSelect = True
        Me.lvwBackup.GridLines = True
        Me.lvwBackup.HideSelection = False
        Me.lvwBackup.Location = New System.Drawing.Point(19, 29)
        Me.lvwBackup.Name = "lvwBackup"
        Me.lvwBackup.Size = New System.Drawing.Size(530, 84)
        Me.lvwBackup.SmallImageList = Me.imlColumnHeaders
        Me.lvwBackup.TabIndex = 0
        Me.lvwBackup.UseCompatibleStateImageBehavior = False
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        '
        'gbxZipFile
        '
        Me.gbxZipFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxZipFile.Controls.Add(Me.cmdViewDestination)
        Me.gbxZipFile.Controls.Add(Me.cmdBrowse)
        Me.gbxZipFile.Controls.Add(Me.txtDestination)
        Me.gbxZipFile.Location = New System.Drawing.Point(19, 212)
        Me.gbxZipFile.Margin = New System.Windows.Forms.Padding(4)
        Me.gbxZipFile.Name = "gbxZipFile"
        Me.gbxZipFile.Padding = New System.Windows.Forms.Padding(4)
        Me.gbxZipFile.Size = New System.Drawing.Size(569, 62)
        Me.gbxZipFile.TabIndex = 1
        Me.gbxZipFile.TabStop = False
        Me.gbxZipFile.Text = "Folder where the resulting backup file will be stored"
        '
        'cmdViewDestination
        '
        Me.cmdViewDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewDestination.Location = New System.Drawing.Point(474, 24)
        Me.cmdViewDestination.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdViewDestination.Name = "cmdViewDestination"
        Me.cmdViewDestination.Size = New System.Drawing.Size(73, 20)
        Me.cmdViewDestination.TabIndex = 2
        Me.cmdViewDestination.Text = "View"
        Me.cmdViewDestination.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdViewDestination.UseCompatibleTextRendering = True
        Me.cmdViewDestination.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(388, 24)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(73, 20)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtDestination
        '
        Me.txtDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDestination.Location = New System.Drawing.Point(18, 24)
        Me.txtDestination.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(357, 21)
        Me.txtDestination.TabIndex = 0
        '
        'Archiver
        '
        Me.Archiver.Comment = ""
        Me.Archiver.ExcludePattern = ""
        Me.Archiver.SelfExtractConfiguration = Nothing
        Me.Archiver.SpanConfiguration = Nothing
        Me.Archiver.TempFileDirectory = ""
        Me.Archiver.VolumeLabel = ""
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdExit.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(514, 289)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(72, 23)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExit.UseCompatibleTextRendering = True
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdBackup
        '
        Me.cmdBackup.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdBackup.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBackup.Location = New System.Drawing.Point(431, 289)
        Me.cmdBackup.Name = "cmdBackup"
        Me.cmdBackup.Size = New System.Drawing.Size(72, 23)
        Me.cmdBackup.TabIndex = 4
        Me.cmdBackup.Text = "Backup"
        Me.cmdBackup.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdBackup.UseCompatibleTextRendering = True
        Me.cmdBackup.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(431, 289)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel "
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancel.UseCompatibleTextRendering = True
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'gbxProgress
        '
        Me.gbxProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxProgress.Controls.Add(Me.lblElapsedTime)
        Me.gbxProgress.Controls.Add(Me.lblBytesSoFar)
        Me.gbxProgress.Controls.Add(Me.lblItemName)
        Me.gbxProgress.Controls.Add(Me.lblAction)
        Me.gbxProgress.Controls.Add(Me.lblZip)
        Me.gbxProgress.Controls.Add(Me.lblPctDone)
        Me.gbxProgress.Controls.Add(Me.prgRestore)
        Me.gbxProgress.Location = New System.Drawing.Point(19, 319)
        Me.gbxProgress.Name = "gbxProgress"
        Me.gbxProgress.Size = New System.Drawing.Size(569, 79)
        Me.gbxProgress.TabIndex = 6
        Me.gbxProgress.TabStop = False
        Me.gbxProgress.Visible = False
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.Location = New System.Drawing.Point(526, 34)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(28, 15)
        Me.lblElapsedTime.TabIndex = 4
        Me.lblElapsedTime.Text = "       "
        Me.lblElapsedTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBytesSoFar
        '
        Me.lblBytesSoFar.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblBytesSoFar.AutoSize = True
        Me.lblBytesSoFar.Location = New System.Drawing.Point(235, 34)
        Me.lblBytesSoFar.Name = "lblBytesSoFar"
        Me.lblBytesSoFar.Size = New System.Drawing.Size(28, 15)
        Me.lblBytesSoFar.TabIndex = 3
        Me.lblBytesSoFar.Text = "       "
        Me.lblBytesSoFar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblItemName
        '
        Me.lblItemName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblItemName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItemName.Location = New System.Drawing.Point(83, 13)
        Me.lblItemName.Name = "lblItemName"
        Me.lblItemName.Size = New System.Drawing.Size(468, 15)
        Me.lblItemName.TabIndex = 1
        '
        'lblAction
        '
        Me.lblAction.AutoSize = True
        Me.lblAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAction.Location = New System.Drawing.Point(7, 13)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(77, 15)
        Me.lblAction.TabIndex = 0
        Me.lblAction.Text = "Processing..."
        '
        'lblZip
        '
        Me.lblZip.AutoSize = True
        Me.lblZip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZip.Location = New System.Drawing.Point(7, 52)
        Me.lblZip.Name = "lblZip"
        Me.lblZip.Size = New System.Drawing.Size(34, 15)
        Me.lblZip.TabIndex = 5
        Me.lblZip.Text = "Total"
        '
        'lblPctDone
        '
        Me.lblPctDone.AutoSize = True
        Me.lblPctDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPctDone.Location = New System.Drawing.Point(7, 34)
        Me.lblPctDone.Name = "lblPctDone"
        Me.lblPctDone.Size = New System.Drawing.Size(25, 15)
        Me.lblPctDone.TabIndex = 2
        Me.lblPctDone.Text = "      "
        '
        'prgRestore
        '
        Me.prgRestore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgRestore.BackColor = System.Drawing.SystemColors.Window
        Me.prgRestore.Location = New System.Drawing.Point(48, 54)
        Me.prgRestore.Name = "prgRestore"
        Me.prgRestore.Size = New System.Drawing.Size(503, 12)
        Me.prgRestore.TabIndex = 6
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.AutoEllipsis = True
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(18, 295)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(403, 23)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmBackup
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ClientSize = New System.Drawing.Size(606, 418)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.gbxProgress)
        Me.Controls.Add(Me.gbxZipFile)
        Me.Controls.Add(Me.gbxBackupList)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdBackup)
        Me.Controls.Add(Me.lblMessage)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBackup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = ""
        Me.gbxBackupList.ResumeLayout(False)
        Me.gbxZipFile.ResumeLayout(False)
        Me.gbxZipFile.PerformLayout()
        Me.gbxProgress.ResumeLayout(False)
        Me.gbxProgress.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#Region "Windows Designed events"
    Private gbxZipFile As System.Windows.Forms.GroupBox
    Private WithEvents txtDestination As System.Windows.Forms.TextBox
    Private dlgOpenFileList As System.Windows.Forms.OpenFileDialog
    Private dlgSaveFileList As System.Windows.Forms.SaveFileDialog
    Private WithEvents Archiver As Dart.PowerTCP.Zip.Archive
    Private ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents cmdRemove As System.Windows.Forms.Button
    Private WithEvents cmdRemoveAll As System.Windows.Forms.Button
    Private dlgOpenSourceFile As System.Windows.Forms.OpenFileDialog
    Private WithEvents cmdAddFiles As System.Windows.Forms.Button
    Private WithEvents cmdAddAFolder As System.Windows.Forms.Button
    Private lblTotal As System.Windows.Forms.Label
    Private WithEvents cmdViewDestination As System.Windows.Forms.Button
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private dlgAddAFolder As System.Windows.Forms.FolderBrowserDialog
    Private dlgDestinationFolder As System.Windows.Forms.FolderBrowserDialog
    Private gbxProgress As System.Windows.Forms.GroupBox
    Private lblElapsedTime As System.Windows.Forms.Label
    Private lblBytesSoFar As System.Windows.Forms.Label
    Private lblItemName As System.Windows.Forms.Label
    Private lblAction As System.Windows.Forms.Label
    Private lblZip As System.Windows.Forms.Label
    Private lblPctDone As System.Windows.Forms.Label
    Private prgRestore As System.Windows.Forms.ProgressBar
    Private WithEvents cmdBackup As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdExit As System.Windows.Forms.Button
    Private gbxBackupList As System.Windows.Forms.GroupBox
    Private lblMessage As System.Windows.Forms.Label
    Friend WithEvents lvwBackup As System.Windows.Forms.ListView
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
#End Region
End Class
