<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigure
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigure))
        Me.tmrLicense = New System.Windows.Forms.Timer(Me.components)
        Me.tabFunction = New System.Windows.Forms.TabControl
        Me.tpgBackup = New System.Windows.Forms.TabPage
        Me.tpgRestore = New System.Windows.Forms.TabPage
        Me.MS = New System.Windows.Forms.MenuStrip
        Me.mnuBackupFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupFileSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupFileSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSeparatorAfterSaveAs = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupHelpConfigure = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparatorAfterConfigure = New System.Windows.Forms.ToolStripSeparator
        Me.mnuBackupHelpRemoveDuplicates = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupHelpTotalSize = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparatorAfterTotal = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.tabFunction.SuspendLayout()
        Me.MS.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrLicense
        '
        Me.tmrLicense.Interval = 3600000
        '
        'tabFunction
        '
        Me.tabFunction.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFunction.Controls.Add(Me.tpgBackup)
        Me.tabFunction.Controls.Add(Me.tpgRestore)
        Me.tabFunction.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabFunction.ItemSize = New System.Drawing.Size(120, 21)
        Me.tabFunction.Location = New System.Drawing.Point(15, 40)
        Me.tabFunction.Name = "tabFunction"
        Me.tabFunction.SelectedIndex = 0
        Me.tabFunction.Size = New System.Drawing.Size(578, 403)
        Me.tabFunction.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabFunction.TabIndex = 1
        '
        'tpgBackup
        '
        Me.tpgBackup.BackColor = System.Drawing.Color.Transparent
        Me.tpgBackup.Location = New System.Drawing.Point(4, 25)
        Me.tpgBackup.Name = "tpgBackup"
        Me.tpgBackup.Size = New System.Drawing.Size(570, 374)
        Me.tpgBackup.TabIndex = 0
        Me.tpgBackup.Text = "Backup"
        Me.tpgBackup.UseVisualStyleBackColor = True
        '
        'tpgRestore
        '
        Me.tpgRestore.BackColor = System.Drawing.SystemColors.Control
        Me.tpgRestore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.tpgRestore.Location = New System.Drawing.Point(4, 25)
        Me.tpgRestore.Name = "tpgRestore"
        Me.tpgRestore.Size = New System.Drawing.Size(570, 374)
        Me.tpgRestore.TabIndex = 1
        Me.tpgRestore.Text = "Restore"
        Me.tpgRestore.UseVisualStyleBackColor = True
        '
        'MS
        '
        Me.MS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBackupFile, Me.mnuHelp})
        Me.MS.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MS.Location = New System.Drawing.Point(0, 0)
        Me.MS.Name = "MS"
        Me.MS.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MS.Size = New System.Drawing.Size(608, 24)
        Me.MS.TabIndex = 0
        '
        'mnuBackupFile
        '
        Me.mnuBackupFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBackupFileOpen, Me.mnuBackupFileSave, Me.mnuBackupFileSaveAs, Me.mnuFileSeparatorAfterSaveAs, Me.mnuFileExit})
        Me.mnuBackupFile.Name = "mnuBackupFile"
        Me.mnuBackupFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuBackupFile.Text = "File"
        '
        'mnuBackupFileOpen
        '
        Me.mnuBackupFileOpen.Image = CType(resources.GetObject("mnuBackupFileOpen.Image"), System.Drawing.Image)
        Me.mnuBackupFileOpen.Name = "mnuBackupFileOpen"
        Me.mnuBackupFileOpen.Size = New System.Drawing.Size(135, 22)
        Me.mnuBackupFileOpen.Text = "&Open..."
        '
        'mnuBackupFileSave
        '
        Me.mnuBackupFileSave.Image = CType(resources.GetObject("mnuBackupFileSave.Image"), System.Drawing.Image)
        Me.mnuBackupFileSave.Name = "mnuBackupFileSave"
        Me.mnuBackupFileSave.Size = New System.Drawing.Size(135, 22)
        Me.mnuBackupFileSave.Text = "&Save"
        '
        'mnuBackupFileSaveAs
        '
        Me.mnuBackupFileSaveAs.Name = "mnuBackupFileSaveAs"
        Me.mnuBackupFileSaveAs.Size = New System.Drawing.Size(135, 22)
        Me.mnuBackupFileSaveAs.Text = "Save &as..."
        '
        'mnuFileSeparatorAfterSaveAs
        '
        Me.mnuFileSeparatorAfterSaveAs.Name = "mnuFileSeparatorAfterSaveAs"
        Me.mnuFileSeparatorAfterSaveAs.Size = New System.Drawing.Size(132, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(135, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBackupHelpSearch, Me.mnuBackupHelpConfigure, Me.mnuSeparatorAfterConfigure, Me.mnuBackupHelpRemoveDuplicates, Me.mnuBackupHelpTotalSize, Me.mnuSeparatorAfterTotal, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuBackupHelpSearch
        '
        Me.mnuBackupHelpSearch.Image = CType(resources.GetObject("mnuBackupHelpSearch.Image"), System.Drawing.Image)
        Me.mnuBackupHelpSearch.Name = "mnuBackupHelpSearch"
        Me.mnuBackupHelpSearch.Size = New System.Drawing.Size(247, 22)
        Me.mnuBackupHelpSearch.Text = "&Search for CS Components"
        '
        'mnuBackupHelpConfigure
        '
        Me.mnuBackupHelpConfigure.Name = "mnuBackupHelpConfigure"
        Me.mnuBackupHelpConfigure.Size = New System.Drawing.Size(247, 22)
        Me.mnuBackupHelpConfigure.Text = "&Configure Search"
        '
        'mnuSeparatorAfterConfigure
        '
        Me.mnuSeparatorAfterConfigure.Name = "mnuSeparatorAfterConfigure"
        Me.mnuSeparatorAfterConfigure.Size = New System.Drawing.Size(244, 6)
        '
        'mnuBackupHelpRemoveDuplicates
        '
        Me.mnuBackupHelpRemoveDuplicates.Name = "mnuBackupHelpRemoveDuplicates"
        Me.mnuBackupHelpRemoveDuplicates.Size = New System.Drawing.Size(247, 22)
        Me.mnuBackupHelpRemoveDuplicates.Text = "Remove Redundant Backup Items"
        '
        'mnuBackupHelpTotalSize
        '
        Me.mnuBackupHelpTotalSize.Name = "mnuBackupHelpTotalSize"
        Me.mnuBackupHelpTotalSize.Size = New System.Drawing.Size(247, 22)
        Me.mnuBackupHelpTotalSize.Text = "&Total Job Size"
        '
        'mnuSeparatorAfterTotal
        '
        Me.mnuSeparatorAfterTotal.Name = "mnuSeparatorAfterTotal"
        Me.mnuSeparatorAfterTotal.Size = New System.Drawing.Size(244, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Image = CType(resources.GetObject("mnuHelpAbout.Image"), System.Drawing.Image)
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(247, 22)
        Me.mnuHelpAbout.Text = "&About"
        '
        'frmConfigure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 457)
        Me.Controls.Add(Me.MS)
        Me.Controls.Add(Me.tabFunction)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(616, 450)
        Me.Name = "frmConfigure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Control Suite Backup/Restore Utility"
        Me.tabFunction.ResumeLayout(False)
        Me.MS.ResumeLayout(False)
        Me.MS.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tmrLicense As System.Windows.Forms.Timer
    Private WithEvents tabFunction As System.Windows.Forms.TabControl
    Private tpgBackup As System.Windows.Forms.TabPage
    Private tpgRestore As System.Windows.Forms.TabPage
    Private WithEvents MS As System.Windows.Forms.MenuStrip
    Private WithEvents mnuBackupFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBackupHelpConfigure As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackupFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackupFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackupFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSeparatorAfterSaveAs As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBackupHelpTotalSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparatorAfterConfigure As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSeparatorAfterTotal As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBackupHelpRemoveDuplicates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackupHelpSearch As System.Windows.Forms.ToolStripMenuItem
End Class
