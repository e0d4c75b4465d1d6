<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRestore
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
		Me.gbxBackupZipFile = New System.Windows.Forms.GroupBox
		Me.cmdBackupZipFile = New System.Windows.Forms.Button
		Me.txtBackupZipFile = New System.Windows.Forms.TextBox
		Me.gbxDestination = New System.Windows.Forms.GroupBox
		Me.cmdDestination = New System.Windows.Forms.Button
		Me.txtDestination = New System.Windows.Forms.TextBox
		Me.dlgFile = New System.Windows.Forms.OpenFileDialog
		Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
		Me.cmdExit = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdRestore = New System.Windows.Forms.Button
		Me.gbxProgress = New System.Windows.Forms.GroupBox
		Me.lblElapsedTime = New System.Windows.Forms.Label
		Me.lblBytesSoFar = New System.Windows.Forms.Label
		Me.lblItemName = New System.Windows.Forms.Label
		Me.lblAction = New System.Windows.Forms.Label
		Me.lblZip = New System.Windows.Forms.Label
		Me.lblPctDone = New System.Windows.Forms.Label
		Me.prgRestore = New System.Windows.Forms.ProgressBar
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Archiver = New Dart.PowerTCP.Zip.Archive
		Me.gbxBackupZipFile.SuspendLayout()
		Me.gbxDestination.SuspendLayout()
		Me.gbxProgress.SuspendLayout()
		Me.SuspendLayout()
		'
		'gbxBackupZipFile
		'
		Me.gbxBackupZipFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gbxBackupZipFile.BackColor = System.Drawing.SystemColors.Control
		Me.gbxBackupZipFile.Controls.Add(Me.cmdBackupZipFile)
		Me.gbxBackupZipFile.Controls.Add(Me.txtBackupZipFile)
		Me.gbxBackupZipFile.Location = New System.Drawing.Point(24, 46)
		Me.gbxBackupZipFile.Name = "gbxBackupZipFile"
		Me.gbxBackupZipFile.Size = New System.Drawing.Size(671, 95)
		Me.gbxBackupZipFile.TabIndex = 0
		Me.gbxBackupZipFile.TabStop = False
		Me.gbxBackupZipFile.Text = "Enter the full path of the zip file to restore from:"
		'
		'cmdBackupZipFile
		'
		Me.cmdBackupZipFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdBackupZipFile.Location = New System.Drawing.Point(572, 41)
		Me.cmdBackupZipFile.Name = "cmdBackupZipFile"
		Me.cmdBackupZipFile.Size = New System.Drawing.Size(77, 20)
		Me.cmdBackupZipFile.TabIndex = 1
		Me.cmdBackupZipFile.Text = "Browse"
		Me.cmdBackupZipFile.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdBackupZipFile.UseCompatibleTextRendering = True
		Me.cmdBackupZipFile.UseVisualStyleBackColor = True
		'
		'txtBackupZipFile
		'
		Me.txtBackupZipFile.AllowDrop = True
		Me.txtBackupZipFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtBackupZipFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtBackupZipFile.Location = New System.Drawing.Point(19, 41)
		Me.txtBackupZipFile.Name = "txtBackupZipFile"
		Me.txtBackupZipFile.Size = New System.Drawing.Size(531, 21)
		Me.txtBackupZipFile.TabIndex = 0
		'
		'gbxDestination
		'
		Me.gbxDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gbxDestination.Controls.Add(Me.cmdDestination)
		Me.gbxDestination.Controls.Add(Me.txtDestination)
		Me.gbxDestination.Location = New System.Drawing.Point(24, 167)
		Me.gbxDestination.Name = "gbxDestination"
		Me.gbxDestination.Size = New System.Drawing.Size(671, 95)
		Me.gbxDestination.TabIndex = 1
		Me.gbxDestination.TabStop = False
		Me.gbxDestination.Text = "Enter the root folder into which the .zip files will be extracted:"
		'
		'cmdDestination
		'
		Me.cmdDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdDestination.Location = New System.Drawing.Point(572, 41)
		Me.cmdDestination.Name = "cmdDestination"
		Me.cmdDestination.Size = New System.Drawing.Size(77, 20)
		Me.cmdDestination.TabIndex = 1
		Me.cmdDestination.Text = "Browse"
		Me.cmdDestination.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdDestination.UseCompatibleTextRendering = True
		Me.cmdDestination.UseVisualStyleBackColor = True
		'
		'txtDestination
		'
		Me.txtDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDestination.Location = New System.Drawing.Point(19, 41)
		Me.txtDestination.Name = "txtDestination"
		Me.txtDestination.Size = New System.Drawing.Size(531, 21)
		Me.txtDestination.TabIndex = 0
		'
		'dlgFolder
		'
		Me.dlgFolder.RootFolder = System.Environment.SpecialFolder.MyComputer
		'
		'cmdExit
		'
		Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdExit.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdExit.Location = New System.Drawing.Point(617, 293)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.Size = New System.Drawing.Size(77, 24)
		Me.cmdExit.TabIndex = 4
		Me.cmdExit.Text = "Exit"
		Me.cmdExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdExit, "Exit the Backup/Restore utility")
		Me.cmdExit.UseCompatibleTextRendering = True
		Me.cmdExit.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.Location = New System.Drawing.Point(518, 293)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(77, 24)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel "
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdCancel, "Cancel the current restore operation")
		Me.cmdCancel.UseCompatibleTextRendering = True
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdRestore
		'
		Me.cmdRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdRestore.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRestore.Location = New System.Drawing.Point(518, 293)
		Me.cmdRestore.Name = "cmdRestore"
		Me.cmdRestore.Size = New System.Drawing.Size(77, 24)
		Me.cmdRestore.TabIndex = 3
		Me.cmdRestore.Text = "Restore"
		Me.cmdRestore.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdRestore, "Restore a backed up system")
		Me.cmdRestore.UseCompatibleTextRendering = True
		Me.cmdRestore.UseVisualStyleBackColor = True
		'
		'gbxProgress
		'
		Me.gbxProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gbxProgress.Controls.Add(Me.lblElapsedTime)
		Me.gbxProgress.Controls.Add(Me.lblBytesSoFar)
		Me.gbxProgress.Controls.Add(Me.lblItemName)
		Me.gbxProgress.Controls.Add(Me.lblAction)
		Me.gbxProgress.Controls.Add(Me.lblZip)
		Me.gbxProgress.Controls.Add(Me.lblPctDone)
		Me.gbxProgress.Controls.Add(Me.prgRestore)
		Me.gbxProgress.Location = New System.Drawing.Point(27, 350)
		Me.gbxProgress.Name = "gbxProgress"
		Me.gbxProgress.Size = New System.Drawing.Size(671, 95)
		Me.gbxProgress.TabIndex = 5
		Me.gbxProgress.TabStop = False
		'
		'lblElapsedTime
		'
		Me.lblElapsedTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblElapsedTime.AutoSize = True
		Me.lblElapsedTime.Location = New System.Drawing.Point(614, 42)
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
		Me.lblBytesSoFar.Location = New System.Drawing.Point(269, 42)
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
		Me.lblItemName.AutoEllipsis = True
		Me.lblItemName.Location = New System.Drawing.Point(111, 16)
		Me.lblItemName.Name = "lblItemName"
		Me.lblItemName.Size = New System.Drawing.Size(537, 18)
		Me.lblItemName.TabIndex = 1
		'
		'lblAction
		'
		Me.lblAction.AutoSize = True
		Me.lblAction.Location = New System.Drawing.Point(9, 16)
		Me.lblAction.Name = "lblAction"
		Me.lblAction.Size = New System.Drawing.Size(77, 15)
		Me.lblAction.TabIndex = 0
		Me.lblAction.Text = "Processing..."
		'
		'lblZip
		'
		Me.lblZip.AutoSize = True
		Me.lblZip.Location = New System.Drawing.Point(9, 65)
		Me.lblZip.Name = "lblZip"
		Me.lblZip.Size = New System.Drawing.Size(34, 15)
		Me.lblZip.TabIndex = 5
		Me.lblZip.Text = "Total"
		'
		'lblPctDone
		'
		Me.lblPctDone.AutoSize = True
		Me.lblPctDone.Location = New System.Drawing.Point(9, 42)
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
		Me.prgRestore.Location = New System.Drawing.Point(64, 67)
		Me.prgRestore.Name = "prgRestore"
		Me.prgRestore.Size = New System.Drawing.Size(583, 15)
		Me.prgRestore.TabIndex = 6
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
		'frmRestore
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
		Me.ClientSize = New System.Drawing.Size(724, 475)
		Me.ControlBox = False
		Me.Controls.Add(Me.gbxProgress)
		Me.Controls.Add(Me.cmdRestore)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdExit)
		Me.Controls.Add(Me.gbxDestination)
		Me.Controls.Add(Me.gbxBackupZipFile)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmRestore"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Tag = ""
		Me.gbxBackupZipFile.ResumeLayout(False)
		Me.gbxBackupZipFile.PerformLayout()
		Me.gbxDestination.ResumeLayout(False)
		Me.gbxDestination.PerformLayout()
		Me.gbxProgress.ResumeLayout(False)
		Me.gbxProgress.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Private gbxBackupZipFile As System.Windows.Forms.GroupBox
	Private WithEvents cmdDestination As System.Windows.Forms.Button
	Private WithEvents cmdBackupZipFile As System.Windows.Forms.Button
	Private gbxDestination As System.Windows.Forms.GroupBox
	Private dlgFile As System.Windows.Forms.OpenFileDialog
	Private dlgFolder As System.Windows.Forms.FolderBrowserDialog
	Private WithEvents Archiver As Dart.PowerTCP.Zip.Archive
	Private WithEvents cmdExit As System.Windows.Forms.Button
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdRestore As System.Windows.Forms.Button
	Private WithEvents txtBackupZipFile As System.Windows.Forms.TextBox
	Private gbxProgress As System.Windows.Forms.GroupBox
	Private lblItemName As System.Windows.Forms.Label
	Private lblAction As System.Windows.Forms.Label
	Private lblZip As System.Windows.Forms.Label
	Private lblPctDone As System.Windows.Forms.Label
	Private lblBytesSoFar As System.Windows.Forms.Label
	Private lblElapsedTime As System.Windows.Forms.Label
	Private prgRestore As System.Windows.Forms.ProgressBar
	Private ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents txtDestination As System.Windows.Forms.TextBox
End Class
