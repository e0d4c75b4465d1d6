<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMainSIMmer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMainSIMmer))
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtRPTFileName = New System.Windows.Forms.TextBox
        Me.lblRPTFileName = New System.Windows.Forms.Label
        Me.ofdRPTFile = New System.Windows.Forms.OpenFileDialog
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.sfdExportXML = New System.Windows.Forms.SaveFileDialog
        Me.MS = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveSIMsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportSNVTsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.dgv_SIM = New System.Windows.Forms.DataGridView
        Me.SIMName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.XIFName = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.SIMType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NetAddr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Parnt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Addr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PointNum = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SNVTName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SNVTDetail = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PointType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Reference = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.sfdSIMData = New System.Windows.Forms.SaveFileDialog
        Me.ofdXIFFiles = New System.Windows.Forms.OpenFileDialog
        Me.MS.SuspendLayout()
        CType(Me.dgv_SIM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(893, 42)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(66, 23)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtRPTFileName
        '
        Me.txtRPTFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRPTFileName.Location = New System.Drawing.Point(77, 43)
        Me.txtRPTFileName.Name = "txtRPTFileName"
        Me.txtRPTFileName.Size = New System.Drawing.Size(790, 20)
        Me.txtRPTFileName.TabIndex = 7
        Me.txtRPTFileName.Text = "   Click Browse to locate the RPT or SIMmer file"
        '
        'lblRPTFileName
        '
        Me.lblRPTFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRPTFileName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblRPTFileName.Location = New System.Drawing.Point(18, 33)
        Me.lblRPTFileName.Name = "lblRPTFileName"
        Me.lblRPTFileName.Size = New System.Drawing.Size(51, 39)
        Me.lblRPTFileName.TabIndex = 6
        Me.lblRPTFileName.Text = "RPT File:"
        Me.lblRPTFileName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ofdRPTFile
        '
        Me.ofdRPTFile.Filter = "RPT files|*.rpt;*.SIMmer|All files|*.*"
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        '
        'sfdExportXML
        '
        Me.sfdExportXML.Filter = "xml|*.xml|All Files|*.*"
        Me.sfdExportXML.OverwritePrompt = False
        '
        'MS
        '
        Me.MS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuHelp})
        Me.MS.Location = New System.Drawing.Point(0, 0)
        Me.MS.Name = "MS"
        Me.MS.Size = New System.Drawing.Size(990, 24)
        Me.MS.TabIndex = 17
        Me.MS.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSIMsToolStripMenuItem, Me.OpenToolStripMenuItem, Me.ExportSNVTsToolStripMenuItem, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'SaveSIMsToolStripMenuItem
        '
        Me.SaveSIMsToolStripMenuItem.Enabled = False
        Me.SaveSIMsToolStripMenuItem.Name = "SaveSIMsToolStripMenuItem"
        Me.SaveSIMsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveSIMsToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.SaveSIMsToolStripMenuItem.Text = "&Save SIMs"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'ExportSNVTsToolStripMenuItem
        '
        Me.ExportSNVTsToolStripMenuItem.Enabled = False
        Me.ExportSNVTsToolStripMenuItem.Name = "ExportSNVTsToolStripMenuItem"
        Me.ExportSNVTsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExportSNVTsToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ExportSNVTsToolStripMenuItem.Text = "Export as folders of SNVTs"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.AutoSize = False
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(80, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(151, 22)
        Me.mnuHelpAbout.Text = "&About SIMmer"
        '
        'dgv_SIM
        '
        Me.dgv_SIM.AllowUserToAddRows = False
        Me.dgv_SIM.AllowUserToDeleteRows = False
        Me.dgv_SIM.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_SIM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_SIM.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SIMName, Me.XIFName, Me.SIMType, Me.NetAddr, Me.Parnt, Me.Addr, Me.PointNum, Me.SNVTName, Me.SNVTDetail, Me.PointType, Me.Reference})
        Me.dgv_SIM.Location = New System.Drawing.Point(31, 104)
        Me.dgv_SIM.Name = "dgv_SIM"
        Me.dgv_SIM.Size = New System.Drawing.Size(928, 412)
        Me.dgv_SIM.TabIndex = 18
        '
        'SIMName
        '
        Me.SIMName.HeaderText = "SIM Block Name"
        Me.SIMName.Name = "SIMName"
        Me.SIMName.ReadOnly = True
        Me.SIMName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'XIFName
        '
        Me.XIFName.HeaderText = "XIF Name"
        Me.XIFName.Name = "XIFName"
        Me.XIFName.Width = 120
        '
        'SIMType
        '
        Me.SIMType.HeaderText = "Type"
        Me.SIMType.Name = "SIMType"
        Me.SIMType.ReadOnly = True
        Me.SIMType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SIMType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SIMType.Width = 50
        '
        'NetAddr
        '
        Me.NetAddr.HeaderText = "NetAddr"
        Me.NetAddr.Name = "NetAddr"
        Me.NetAddr.ReadOnly = True
        Me.NetAddr.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NetAddr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NetAddr.Width = 60
        '
        'Parnt
        '
        Me.Parnt.HeaderText = "Parent"
        Me.Parnt.Name = "Parnt"
        Me.Parnt.ReadOnly = True
        Me.Parnt.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Parnt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Parnt.Width = 50
        '
        'Addr
        '
        Me.Addr.HeaderText = "Unit Addr"
        Me.Addr.Name = "Addr"
        Me.Addr.ReadOnly = True
        Me.Addr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Addr.Width = 80
        '
        'PointNum
        '
        Me.PointNum.HeaderText = "Pt#"
        Me.PointNum.Name = "PointNum"
        Me.PointNum.ReadOnly = True
        Me.PointNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PointNum.Width = 60
        '
        'SNVTName
        '
        Me.SNVTName.HeaderText = "SNVT Name"
        Me.SNVTName.Name = "SNVTName"
        Me.SNVTName.ReadOnly = True
        Me.SNVTName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SNVTDetail
        '
        Me.SNVTDetail.HeaderText = "SNVT Detail"
        Me.SNVTDetail.Name = "SNVTDetail"
        Me.SNVTDetail.ReadOnly = True
        Me.SNVTDetail.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PointType
        '
        Me.PointType.HeaderText = "Point Type"
        Me.PointType.Name = "PointType"
        Me.PointType.ReadOnly = True
        Me.PointType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Reference
        '
        Me.Reference.HeaderText = "Reference(s)"
        Me.Reference.Name = "Reference"
        Me.Reference.ReadOnly = True
        Me.Reference.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(31, 81)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(235, 17)
        Me.CheckBox1.TabIndex = 19
        Me.CheckBox1.Text = "Allow XIFs that produce blank SNVT Names"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'sfdSIMData
        '
        Me.sfdSIMData.OverwritePrompt = False
        Me.sfdSIMData.Title = "Select SIMmer file"
        '
        'ofdXIFFiles
        '
        Me.ofdXIFFiles.Filter = "XIF files|*.xif"
        Me.ofdXIFFiles.Multiselect = True
        '
        'FrmMainSIMmer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(990, 549)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.dgv_SIM)
        Me.Controls.Add(Me.MS)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtRPTFileName)
        Me.Controls.Add(Me.lblRPTFileName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmMainSIMmer"
        Me.Text = "SIMmer"
        Me.MS.ResumeLayout(False)
        Me.MS.PerformLayout()
        CType(Me.dgv_SIM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents txtRPTFileName As System.Windows.Forms.TextBox
    Private WithEvents lblRPTFileName As System.Windows.Forms.Label
    Private WithEvents ofdRPTFile As System.Windows.Forms.OpenFileDialog
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
    Private WithEvents MS As System.Windows.Forms.MenuStrip
    Private WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportSNVTsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sfdExportXML As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dgv_SIM As System.Windows.Forms.DataGridView
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents sfdSIMData As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveSIMsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ofdXIFFiles As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SIMName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XIFName As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents SIMType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NetAddr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Parnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Addr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PointNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SNVTName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SNVTDetail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PointType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Reference As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
