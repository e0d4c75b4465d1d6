<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainPelmeDor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainPelmeDor))
        Me.cmdBrowseForDBDump = New System.Windows.Forms.Button()
        Me.txtDBDumpFile = New System.Windows.Forms.TextBox()
        Me.lblDBDumpFile = New System.Windows.Forms.Label()
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.ofd2 = New System.Windows.Forms.OpenFileDialog()
        Me.cmdBrowseForApplicationPrintFile = New System.Windows.Forms.Button()
        Me.txtApplicationPrintFile = New System.Windows.Forms.TextBox()
        Me.lblApplicationPrintFile = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tabGCMS = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvwGCMs = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvwTagsByController = New System.Windows.Forms.ListView()
        Me.ch_Tagname = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ch_TagType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ch_Point = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tabWindows = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lvwWindows = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.lvwTagsByWindow = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblGCMs = New System.Windows.Forms.Label()
        Me.lblWindows = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tabGCMS.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.tabWindows.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdBrowseForDBDump
        '
        Me.cmdBrowseForDBDump.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseForDBDump.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseForDBDump.Location = New System.Drawing.Point(925, 37)
        Me.cmdBrowseForDBDump.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowseForDBDump.Name = "cmdBrowseForDBDump"
        Me.cmdBrowseForDBDump.Size = New System.Drawing.Size(84, 30)
        Me.cmdBrowseForDBDump.TabIndex = 5
        Me.cmdBrowseForDBDump.Text = "Browse"
        Me.cmdBrowseForDBDump.UseCompatibleTextRendering = True
        Me.cmdBrowseForDBDump.UseVisualStyleBackColor = True
        '
        'txtDBDumpFile
        '
        Me.txtDBDumpFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBDumpFile.Location = New System.Drawing.Point(135, 39)
        Me.txtDBDumpFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDBDumpFile.Name = "txtDBDumpFile"
        Me.txtDBDumpFile.Size = New System.Drawing.Size(766, 23)
        Me.txtDBDumpFile.TabIndex = 4
        Me.txtDBDumpFile.Text = "   Click Browse to locate the DBDump file"
        '
        'lblDBDumpFile
        '
        Me.lblDBDumpFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDBDumpFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDBDumpFile.Location = New System.Drawing.Point(53, 27)
        Me.lblDBDumpFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDBDumpFile.Name = "lblDBDumpFile"
        Me.lblDBDumpFile.Size = New System.Drawing.Size(74, 48)
        Me.lblDBDumpFile.TabIndex = 3
        Me.lblDBDumpFile.Text = "DBDump File:"
        Me.lblDBDumpFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        Me.imlColumnHeaders.Images.SetKeyName(2, "NoArrow")
        '
        'cmdBrowseForApplicationPrintFile
        '
        Me.cmdBrowseForApplicationPrintFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseForApplicationPrintFile.Enabled = False
        Me.cmdBrowseForApplicationPrintFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseForApplicationPrintFile.Location = New System.Drawing.Point(925, 85)
        Me.cmdBrowseForApplicationPrintFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowseForApplicationPrintFile.Name = "cmdBrowseForApplicationPrintFile"
        Me.cmdBrowseForApplicationPrintFile.Size = New System.Drawing.Size(84, 30)
        Me.cmdBrowseForApplicationPrintFile.TabIndex = 28
        Me.cmdBrowseForApplicationPrintFile.Text = "Browse"
        Me.cmdBrowseForApplicationPrintFile.UseCompatibleTextRendering = True
        Me.cmdBrowseForApplicationPrintFile.UseVisualStyleBackColor = True
        '
        'txtApplicationPrintFile
        '
        Me.txtApplicationPrintFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApplicationPrintFile.Enabled = False
        Me.txtApplicationPrintFile.Location = New System.Drawing.Point(135, 87)
        Me.txtApplicationPrintFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtApplicationPrintFile.Name = "txtApplicationPrintFile"
        Me.txtApplicationPrintFile.Size = New System.Drawing.Size(766, 23)
        Me.txtApplicationPrintFile.TabIndex = 27
        Me.txtApplicationPrintFile.Text = "   Click Browse to locate the Application's Print file"
        '
        'lblApplicationPrintFile
        '
        Me.lblApplicationPrintFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblApplicationPrintFile.Enabled = False
        Me.lblApplicationPrintFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblApplicationPrintFile.Location = New System.Drawing.Point(36, 65)
        Me.lblApplicationPrintFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblApplicationPrintFile.Name = "lblApplicationPrintFile"
        Me.lblApplicationPrintFile.Size = New System.Drawing.Size(91, 48)
        Me.lblApplicationPrintFile.TabIndex = 26
        Me.lblApplicationPrintFile.Text = "Application Print File:"
        Me.lblApplicationPrintFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(55, 143)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tabGCMS)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tabWindows)
        Me.SplitContainer1.Size = New System.Drawing.Size(954, 274)
        Me.SplitContainer1.SplitterDistance = 478
        Me.SplitContainer1.TabIndex = 29
        '
        'tabGCMS
        '
        Me.tabGCMS.Controls.Add(Me.TabPage1)
        Me.tabGCMS.Controls.Add(Me.TabPage2)
        Me.tabGCMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabGCMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabGCMS.Location = New System.Drawing.Point(0, 0)
        Me.tabGCMS.Name = "tabGCMS"
        Me.tabGCMS.SelectedIndex = 0
        Me.tabGCMS.Size = New System.Drawing.Size(478, 274)
        Me.tabGCMS.TabIndex = 31
        Me.tabGCMS.Tag = "1"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvwGCMs)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(416, 222)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "GCMs"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvwGCMs
        '
        Me.lvwGCMs.AllowColumnReorder = True
        Me.lvwGCMs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwGCMs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwGCMs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwGCMs.FullRowSelect = True
        Me.lvwGCMs.GridLines = True
        Me.lvwGCMs.Location = New System.Drawing.Point(3, 3)
        Me.lvwGCMs.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwGCMs.MultiSelect = False
        Me.lvwGCMs.Name = "lvwGCMs"
        Me.lvwGCMs.ShowGroups = False
        Me.lvwGCMs.ShowItemToolTips = True
        Me.lvwGCMs.Size = New System.Drawing.Size(410, 216)
        Me.lvwGCMs.SmallImageList = Me.imlColumnHeaders
        Me.lvwGCMs.TabIndex = 17
        Me.lvwGCMs.Tag = "1"
        Me.lvwGCMs.UseCompatibleStateImageBehavior = False
        Me.lvwGCMs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Controllers"
        Me.ColumnHeader1.Width = 148
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Tag Count"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader2.Width = 66
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvwTagsByController)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(470, 248)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tags"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvwTagsByController
        '
        Me.lvwTagsByController.AllowColumnReorder = True
        Me.lvwTagsByController.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_Tagname, Me.ch_TagType, Me.ch_Point})
        Me.lvwTagsByController.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTagsByController.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvwTagsByController.FullRowSelect = True
        Me.lvwTagsByController.GridLines = True
        Me.lvwTagsByController.HideSelection = False
        Me.lvwTagsByController.Location = New System.Drawing.Point(3, 3)
        Me.lvwTagsByController.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwTagsByController.Name = "lvwTagsByController"
        Me.lvwTagsByController.ShowGroups = False
        Me.lvwTagsByController.ShowItemToolTips = True
        Me.lvwTagsByController.Size = New System.Drawing.Size(464, 242)
        Me.lvwTagsByController.SmallImageList = Me.imlColumnHeaders
        Me.lvwTagsByController.TabIndex = 16
        Me.lvwTagsByController.Tag = "2"
        Me.lvwTagsByController.UseCompatibleStateImageBehavior = False
        Me.lvwTagsByController.View = System.Windows.Forms.View.Details
        '
        'ch_Tagname
        '
        Me.ch_Tagname.Text = "Tagname"
        Me.ch_Tagname.Width = 180
        '
        'ch_TagType
        '
        Me.ch_TagType.Text = "Type"
        Me.ch_TagType.Width = 50
        '
        'ch_Point
        '
        Me.ch_Point.Text = "Point"
        Me.ch_Point.Width = 300
        '
        'tabWindows
        '
        Me.tabWindows.Controls.Add(Me.TabPage3)
        Me.tabWindows.Controls.Add(Me.TabPage4)
        Me.tabWindows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabWindows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabWindows.Location = New System.Drawing.Point(0, 0)
        Me.tabWindows.Name = "tabWindows"
        Me.tabWindows.SelectedIndex = 0
        Me.tabWindows.Size = New System.Drawing.Size(472, 274)
        Me.tabWindows.TabIndex = 32
        Me.tabWindows.Tag = "1"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lvwWindows)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(410, 222)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Windows"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lvwWindows
        '
        Me.lvwWindows.AllowColumnReorder = True
        Me.lvwWindows.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvwWindows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwWindows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwWindows.FullRowSelect = True
        Me.lvwWindows.GridLines = True
        Me.lvwWindows.Location = New System.Drawing.Point(3, 3)
        Me.lvwWindows.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwWindows.MultiSelect = False
        Me.lvwWindows.Name = "lvwWindows"
        Me.lvwWindows.ShowGroups = False
        Me.lvwWindows.ShowItemToolTips = True
        Me.lvwWindows.Size = New System.Drawing.Size(404, 216)
        Me.lvwWindows.SmallImageList = Me.imlColumnHeaders
        Me.lvwWindows.TabIndex = 17
        Me.lvwWindows.Tag = "3"
        Me.lvwWindows.UseCompatibleStateImageBehavior = False
        Me.lvwWindows.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Windows"
        Me.ColumnHeader3.Width = 148
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Tag Count"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader4.Width = 66
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lvwTagsByWindow)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(464, 248)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Tags"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lvwTagsByWindow
        '
        Me.lvwTagsByWindow.AllowColumnReorder = True
        Me.lvwTagsByWindow.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader7, Me.ColumnHeader6})
        Me.lvwTagsByWindow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTagsByWindow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvwTagsByWindow.FullRowSelect = True
        Me.lvwTagsByWindow.GridLines = True
        Me.lvwTagsByWindow.HideSelection = False
        Me.lvwTagsByWindow.Location = New System.Drawing.Point(3, 3)
        Me.lvwTagsByWindow.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwTagsByWindow.Name = "lvwTagsByWindow"
        Me.lvwTagsByWindow.ShowGroups = False
        Me.lvwTagsByWindow.ShowItemToolTips = True
        Me.lvwTagsByWindow.Size = New System.Drawing.Size(458, 242)
        Me.lvwTagsByWindow.SmallImageList = Me.imlColumnHeaders
        Me.lvwTagsByWindow.TabIndex = 16
        Me.lvwTagsByWindow.Tag = "4"
        Me.lvwTagsByWindow.UseCompatibleStateImageBehavior = False
        Me.lvwTagsByWindow.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Tagname"
        Me.ColumnHeader5.Width = 180
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Point"
        Me.ColumnHeader6.Width = 300
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Type"
        Me.ColumnHeader7.Width = 50
        '
        'lblGCMs
        '
        Me.lblGCMs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGCMs.AutoSize = True
        Me.lblGCMs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGCMs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGCMs.Location = New System.Drawing.Point(52, 431)
        Me.lblGCMs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGCMs.Name = "lblGCMs"
        Me.lblGCMs.Size = New System.Drawing.Size(0, 13)
        Me.lblGCMs.TabIndex = 30
        Me.lblGCMs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWindows
        '
        Me.lblWindows.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWindows.AutoSize = True
        Me.lblWindows.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWindows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindows.Location = New System.Drawing.Point(1005, 431)
        Me.lblWindows.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWindows.Name = "lblWindows"
        Me.lblWindows.Size = New System.Drawing.Size(0, 13)
        Me.lblWindows.TabIndex = 31
        Me.lblWindows.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMainPelmeDor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1056, 465)
        Me.Controls.Add(Me.lblWindows)
        Me.Controls.Add(Me.lblGCMs)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.cmdBrowseForApplicationPrintFile)
        Me.Controls.Add(Me.txtApplicationPrintFile)
        Me.Controls.Add(Me.lblApplicationPrintFile)
        Me.Controls.Add(Me.cmdBrowseForDBDump)
        Me.Controls.Add(Me.txtDBDumpFile)
        Me.Controls.Add(Me.lblDBDumpFile)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(800, 300)
        Me.Name = "frmMainPelmeDor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TORRIDOR Usage Report"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.tabGCMS.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.tabWindows.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdBrowseForDBDump As System.Windows.Forms.Button
    Private txtDBDumpFile As System.Windows.Forms.TextBox
    Private lblDBDumpFile As System.Windows.Forms.Label
    Private sfd As System.Windows.Forms.SaveFileDialog
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
    Private WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Private WithEvents TT As System.Windows.Forms.ToolTip
    Private WithEvents ofd2 As System.Windows.Forms.OpenFileDialog
    Private WithEvents cmdBrowseForApplicationPrintFile As System.Windows.Forms.Button
    Private WithEvents txtApplicationPrintFile As System.Windows.Forms.TextBox
    Private WithEvents lblApplicationPrintFile As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents tabGCMS As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents lvwGCMs As System.Windows.Forms.ListView
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Private WithEvents lvwTagsByController As System.Windows.Forms.ListView
    Private WithEvents ch_Tagname As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Point As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_TagType As System.Windows.Forms.ColumnHeader
    Private WithEvents tabWindows As System.Windows.Forms.TabControl
    Private WithEvents lvwWindows As System.Windows.Forms.ListView
    Private WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Private WithEvents lvwTagsByWindow As System.Windows.Forms.ListView
    Private WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Private WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents TabPage4 As System.Windows.Forms.TabPage
    Private WithEvents lblGCMs As System.Windows.Forms.Label
    Private WithEvents lblWindows As System.Windows.Forms.Label

End Class
