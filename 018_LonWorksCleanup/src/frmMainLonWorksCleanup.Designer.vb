<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainLonWorksCleanup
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainLonWorksCleanup))
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtDBDumpFile = New System.Windows.Forms.TextBox
        Me.lblDBDumpFile = New System.Windows.Forms.Label
        Me.lvwPoints = New System.Windows.Forms.ListView
        Me.ch_Tagname = New System.Windows.Forms.ColumnHeader
        Me.ch_Point = New System.Windows.Forms.ColumnHeader
        Me.ch_AccessName = New System.Windows.Forms.ColumnHeader
        Me.ch_TagType = New System.Windows.Forms.ColumnHeader
        Me.ch_Error = New System.Windows.Forms.ColumnHeader
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.sfd = New System.Windows.Forms.SaveFileDialog
        Me.cmdReadVELNORELReport = New System.Windows.Forms.Button
        Me.ofd = New System.Windows.Forms.OpenFileDialog
        Me.cmdSaveDBDump = New System.Windows.Forms.Button
        Me.tab = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lvwAccesses = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lvwSubsystems = New System.Windows.Forms.ListView
        Me.ch_Name = New System.Windows.Forms.ColumnHeader
        Me.ch_Path = New System.Windows.Forms.ColumnHeader
        Me.ch_ObjectPath = New System.Windows.Forms.ColumnHeader
        Me.ch_Line = New System.Windows.Forms.ColumnHeader
        Me.ch_Accesses = New System.Windows.Forms.ColumnHeader
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.lvwFunctionBlocks = New System.Windows.Forms.ListView
        Me.ch_BlockNames = New System.Windows.Forms.ColumnHeader
        Me.ch_Access = New System.Windows.Forms.ColumnHeader
        Me.ch_LineNumber = New System.Windows.Forms.ColumnHeader
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.lvwDevices = New System.Windows.Forms.ListView
        Me.ch_DeviceName = New System.Windows.Forms.ColumnHeader
        Me.lblBlab = New System.Windows.Forms.Label
        Me.tab.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(925, 32)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(84, 26)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtDBDumpFile
        '
        Me.txtDBDumpFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBDumpFile.Location = New System.Drawing.Point(172, 34)
        Me.txtDBDumpFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDBDumpFile.Name = "txtDBDumpFile"
        Me.txtDBDumpFile.Size = New System.Drawing.Size(729, 22)
        Me.txtDBDumpFile.TabIndex = 4
        Me.txtDBDumpFile.Text = "   Click Browse to locate the DBDump file to modify"
        '
        'lblDBDumpFile
        '
        Me.lblDBDumpFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDBDumpFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDBDumpFile.Location = New System.Drawing.Point(87, 24)
        Me.lblDBDumpFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDBDumpFile.Name = "lblDBDumpFile"
        Me.lblDBDumpFile.Size = New System.Drawing.Size(74, 42)
        Me.lblDBDumpFile.TabIndex = 3
        Me.lblDBDumpFile.Text = "DBDump File:"
        Me.lblDBDumpFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lvwPoints
        '
        Me.lvwPoints.AllowColumnReorder = True
        Me.lvwPoints.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_Tagname, Me.ch_Point, Me.ch_AccessName, Me.ch_TagType, Me.ch_Error})
        Me.lvwPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwPoints.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvwPoints.FullRowSelect = True
        Me.lvwPoints.GridLines = True
        Me.lvwPoints.HideSelection = False
        Me.lvwPoints.Location = New System.Drawing.Point(3, 3)
        Me.lvwPoints.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwPoints.Name = "lvwPoints"
        Me.lvwPoints.ShowGroups = False
        Me.lvwPoints.Size = New System.Drawing.Size(958, 258)
        Me.lvwPoints.SmallImageList = Me.imlColumnHeaders
        Me.lvwPoints.TabIndex = 15
        Me.lvwPoints.Tag = "2"
        Me.lvwPoints.UseCompatibleStateImageBehavior = False
        Me.lvwPoints.View = System.Windows.Forms.View.Details
        '
        'ch_Tagname
        '
        Me.ch_Tagname.Text = " Tagname"
        Me.ch_Tagname.Width = 180
        '
        'ch_Point
        '
        Me.ch_Point.Text = " Point"
        Me.ch_Point.Width = 300
        '
        'ch_AccessName
        '
        Me.ch_AccessName.Text = " Access"
        Me.ch_AccessName.Width = 90
        '
        'ch_TagType
        '
        Me.ch_TagType.Text = " Tag Type"
        Me.ch_TagType.Width = 90
        '
        'ch_Error
        '
        Me.ch_Error.Text = " Note"
        Me.ch_Error.Width = 270
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        '
        'cmdReadVELNORELReport
        '
        Me.cmdReadVELNORELReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdReadVELNORELReport.Enabled = False
        Me.cmdReadVELNORELReport.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReadVELNORELReport.Location = New System.Drawing.Point(41, 469)
        Me.cmdReadVELNORELReport.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdReadVELNORELReport.Name = "cmdReadVELNORELReport"
        Me.cmdReadVELNORELReport.Size = New System.Drawing.Size(236, 26)
        Me.cmdReadVELNORELReport.TabIndex = 20
        Me.cmdReadVELNORELReport.Text = "Read LonWorks Report"
        Me.cmdReadVELNORELReport.UseCompatibleTextRendering = True
        Me.cmdReadVELNORELReport.UseVisualStyleBackColor = True
        '
        'cmdSaveDBDump
        '
        Me.cmdSaveDBDump.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveDBDump.Enabled = False
        Me.cmdSaveDBDump.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveDBDump.Location = New System.Drawing.Point(777, 469)
        Me.cmdSaveDBDump.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSaveDBDump.Name = "cmdSaveDBDump"
        Me.cmdSaveDBDump.Size = New System.Drawing.Size(236, 26)
        Me.cmdSaveDBDump.TabIndex = 22
        Me.cmdSaveDBDump.Text = "Save DBDump File"
        Me.cmdSaveDBDump.UseCompatibleTextRendering = True
        Me.cmdSaveDBDump.UseVisualStyleBackColor = True
        '
        'tab
        '
        Me.tab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tab.Controls.Add(Me.TabPage1)
        Me.tab.Controls.Add(Me.TabPage2)
        Me.tab.Controls.Add(Me.TabPage3)
        Me.tab.Controls.Add(Me.TabPage4)
        Me.tab.Controls.Add(Me.TabPage5)
        Me.tab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab.Location = New System.Drawing.Point(41, 74)
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        Me.tab.Size = New System.Drawing.Size(972, 340)
        Me.tab.TabIndex = 24
        Me.tab.Tag = "2"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvwAccesses)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(964, 264)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Accesses"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvwAccesses
        '
        Me.lvwAccesses.AllowColumnReorder = True
        Me.lvwAccesses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvwAccesses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwAccesses.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwAccesses.FullRowSelect = True
        Me.lvwAccesses.GridLines = True
        Me.lvwAccesses.Location = New System.Drawing.Point(3, 3)
        Me.lvwAccesses.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwAccesses.Name = "lvwAccesses"
        Me.lvwAccesses.ShowGroups = False
        Me.lvwAccesses.ShowItemToolTips = True
        Me.lvwAccesses.Size = New System.Drawing.Size(958, 258)
        Me.lvwAccesses.SmallImageList = Me.imlColumnHeaders
        Me.lvwAccesses.TabIndex = 17
        Me.lvwAccesses.Tag = "1"
        Me.lvwAccesses.UseCompatibleStateImageBehavior = False
        Me.lvwAccesses.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Access Name"
        Me.ColumnHeader1.Width = 148
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Application"
        Me.ColumnHeader2.Width = 172
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Topic"
        Me.ColumnHeader3.Width = 307
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvwPoints)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(964, 264)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Points"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lvwSubsystems)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(964, 264)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Subsystems"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lvwSubsystems
        '
        Me.lvwSubsystems.AllowColumnReorder = True
        Me.lvwSubsystems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_Name, Me.ch_Path, Me.ch_ObjectPath, Me.ch_Line, Me.ch_Accesses})
        Me.lvwSubsystems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwSubsystems.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwSubsystems.FullRowSelect = True
        Me.lvwSubsystems.GridLines = True
        Me.lvwSubsystems.Location = New System.Drawing.Point(0, 0)
        Me.lvwSubsystems.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwSubsystems.Name = "lvwSubsystems"
        Me.lvwSubsystems.ShowGroups = False
        Me.lvwSubsystems.ShowItemToolTips = True
        Me.lvwSubsystems.Size = New System.Drawing.Size(964, 264)
        Me.lvwSubsystems.SmallImageList = Me.imlColumnHeaders
        Me.lvwSubsystems.TabIndex = 18
        Me.lvwSubsystems.Tag = "3"
        Me.lvwSubsystems.UseCompatibleStateImageBehavior = False
        Me.lvwSubsystems.View = System.Windows.Forms.View.Details
        '
        'ch_Name
        '
        Me.ch_Name.Text = "Name"
        Me.ch_Name.Width = 120
        '
        'ch_Path
        '
        Me.ch_Path.Text = "Path"
        Me.ch_Path.Width = 172
        '
        'ch_ObjectPath
        '
        Me.ch_ObjectPath.Text = "Object Path"
        Me.ch_ObjectPath.Width = 307
        '
        'ch_Line
        '
        Me.ch_Line.Text = "Line"
        '
        'ch_Accesses
        '
        Me.ch_Accesses.Text = "Access(es)"
        Me.ch_Accesses.Width = 180
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lvwFunctionBlocks)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(964, 264)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Function Blocks"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lvwFunctionBlocks
        '
        Me.lvwFunctionBlocks.AllowColumnReorder = True
        Me.lvwFunctionBlocks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_BlockNames, Me.ch_Access, Me.ch_LineNumber})
        Me.lvwFunctionBlocks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwFunctionBlocks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwFunctionBlocks.GridLines = True
        Me.lvwFunctionBlocks.Location = New System.Drawing.Point(0, 0)
        Me.lvwFunctionBlocks.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwFunctionBlocks.Name = "lvwFunctionBlocks"
        Me.lvwFunctionBlocks.ShowGroups = False
        Me.lvwFunctionBlocks.ShowItemToolTips = True
        Me.lvwFunctionBlocks.Size = New System.Drawing.Size(964, 264)
        Me.lvwFunctionBlocks.SmallImageList = Me.imlColumnHeaders
        Me.lvwFunctionBlocks.TabIndex = 18
        Me.lvwFunctionBlocks.Tag = "4"
        Me.lvwFunctionBlocks.UseCompatibleStateImageBehavior = False
        Me.lvwFunctionBlocks.View = System.Windows.Forms.View.Details
        '
        'ch_BlockNames
        '
        Me.ch_BlockNames.Text = "Block Name"
        Me.ch_BlockNames.Width = 148
        '
        'ch_Access
        '
        Me.ch_Access.Text = "Access"
        Me.ch_Access.Width = 172
        '
        'ch_LineNumber
        '
        Me.ch_LineNumber.Text = "Line"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lvwDevices)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(964, 314)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Devices"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'lvwDevices
        '
        Me.lvwDevices.AllowColumnReorder = True
        Me.lvwDevices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_DeviceName})
        Me.lvwDevices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwDevices.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwDevices.GridLines = True
        Me.lvwDevices.Location = New System.Drawing.Point(0, 0)
        Me.lvwDevices.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwDevices.Name = "lvwDevices"
        Me.lvwDevices.ShowGroups = False
        Me.lvwDevices.ShowItemToolTips = True
        Me.lvwDevices.Size = New System.Drawing.Size(964, 314)
        Me.lvwDevices.SmallImageList = Me.imlColumnHeaders
        Me.lvwDevices.TabIndex = 19
        Me.lvwDevices.Tag = "5"
        Me.lvwDevices.UseCompatibleStateImageBehavior = False
        Me.lvwDevices.View = System.Windows.Forms.View.Details
        '
        'ch_DeviceName
        '
        Me.ch_DeviceName.Text = "Name"
        Me.ch_DeviceName.Width = 148
        '
        'lblBlab
        '
        Me.lblBlab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBlab.Location = New System.Drawing.Point(41, 437)
        Me.lblBlab.Name = "lblBlab"
        Me.lblBlab.Size = New System.Drawing.Size(972, 14)
        Me.lblBlab.TabIndex = 25
        Me.lblBlab.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMainLonWorksCleanup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1056, 514)
        Me.Controls.Add(Me.lblBlab)
        Me.Controls.Add(Me.tab)
        Me.Controls.Add(Me.cmdSaveDBDump)
        Me.Controls.Add(Me.cmdReadVELNORELReport)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtDBDumpFile)
        Me.Controls.Add(Me.lblDBDumpFile)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(800, 266)
        Me.Name = "frmMainLonWorksCleanup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LonWorks Cleanup"
        Me.tab.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private txtDBDumpFile As System.Windows.Forms.TextBox
    Private lblDBDumpFile As System.Windows.Forms.Label
    Private WithEvents lvwPoints As System.Windows.Forms.ListView
    Private ch_Tagname As System.Windows.Forms.ColumnHeader
    Private ch_Point As System.Windows.Forms.ColumnHeader
    Private ch_TagType As System.Windows.Forms.ColumnHeader
    Private sfd As System.Windows.Forms.SaveFileDialog
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
    Private WithEvents cmdReadVELNORELReport As System.Windows.Forms.Button
    Private WithEvents ch_Error As System.Windows.Forms.ColumnHeader
    Private WithEvents cmdSaveDBDump As System.Windows.Forms.Button
    Private WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Private WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Private WithEvents ch_AccessName As System.Windows.Forms.ColumnHeader
    Private WithEvents lvwAccesses As System.Windows.Forms.ListView
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Private WithEvents lblBlab As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents lvwSubsystems As System.Windows.Forms.ListView
    Private WithEvents ch_Name As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Path As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_ObjectPath As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Line As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Accesses As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Private WithEvents lvwFunctionBlocks As System.Windows.Forms.ListView
    Private WithEvents ch_BlockNames As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Access As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_LineNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Private WithEvents lvwDevices As System.Windows.Forms.ListView
    Private WithEvents ch_DeviceName As System.Windows.Forms.ColumnHeader
    Private lvw As System.Windows.Forms.ListView

End Class
