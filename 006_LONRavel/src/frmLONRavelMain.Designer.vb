<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLONRavelMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLONRavelMain))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvw = New System.Windows.Forms.TreeView()
        Me.lblHeaderHeader = New System.Windows.Forms.Label()
        Me.lblListView = New System.Windows.Forms.Label()
        Me.lvw = New System.Windows.Forms.ListView()
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdBrowseLonMakerExportFile = New System.Windows.Forms.Button()
        Me.txtLonMakerExportFile = New System.Windows.Forms.TextBox()
        Me.lblLonMakerExportFile = New System.Windows.Forms.Label()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.imlMain = New System.Windows.Forms.ImageList(Me.components)
        Me.lblNotes = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(13, 95)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvw)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblHeaderHeader)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblListView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvw)
        Me.SplitContainer1.Size = New System.Drawing.Size(1136, 461)
        Me.SplitContainer1.SplitterDistance = 433
        Me.SplitContainer1.TabIndex = 0
        '
        'tvw
        '
        Me.tvw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvw.FullRowSelect = True
        Me.tvw.HideSelection = False
        Me.tvw.Location = New System.Drawing.Point(0, 0)
        Me.tvw.Name = "tvw"
        Me.tvw.Size = New System.Drawing.Size(433, 461)
        Me.tvw.TabIndex = 0
        '
        'lblHeaderHeader
        '
        Me.lblHeaderHeader.AutoSize = True
        Me.lblHeaderHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderHeader.ForeColor = System.Drawing.Color.Maroon
        Me.lblHeaderHeader.Location = New System.Drawing.Point(12, 3)
        Me.lblHeaderHeader.Name = "lblHeaderHeader"
        Me.lblHeaderHeader.Size = New System.Drawing.Size(0, 16)
        Me.lblHeaderHeader.TabIndex = 17
        '
        'lblListView
        '
        Me.lblListView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblListView.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblListView.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListView.Location = New System.Drawing.Point(0, 0)
        Me.lblListView.Name = "lblListView"
        Me.lblListView.Size = New System.Drawing.Size(699, 23)
        Me.lblListView.TabIndex = 15
        Me.lblListView.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvw
        '
        Me.lvw.AllowColumnReorder = True
        Me.lvw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvw.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvw.FullRowSelect = True
        Me.lvw.GridLines = True
        Me.lvw.HideSelection = False
        Me.lvw.Location = New System.Drawing.Point(0, 28)
        Me.lvw.Name = "lvw"
        Me.lvw.Size = New System.Drawing.Size(699, 433)
        Me.lvw.SmallImageList = Me.imlColumnHeaders
        Me.lvw.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvw.TabIndex = 14
        Me.lvw.UseCompatibleStateImageBehavior = False
        Me.lvw.View = System.Windows.Forms.View.Details
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        Me.imlColumnHeaders.Images.SetKeyName(2, "Blank_1x10_Fuchsia.bmp")
        '
        'cmdBrowseLonMakerExportFile
        '
        Me.cmdBrowseLonMakerExportFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseLonMakerExportFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseLonMakerExportFile.Location = New System.Drawing.Point(1052, 35)
        Me.cmdBrowseLonMakerExportFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowseLonMakerExportFile.Name = "cmdBrowseLonMakerExportFile"
        Me.cmdBrowseLonMakerExportFile.Size = New System.Drawing.Size(71, 26)
        Me.cmdBrowseLonMakerExportFile.TabIndex = 8
        Me.cmdBrowseLonMakerExportFile.Text = "Browse"
        Me.cmdBrowseLonMakerExportFile.UseCompatibleTextRendering = True
        Me.cmdBrowseLonMakerExportFile.UseVisualStyleBackColor = True
        '
        'txtLonMakerExportFile
        '
        Me.txtLonMakerExportFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLonMakerExportFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtLonMakerExportFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtLonMakerExportFile.Location = New System.Drawing.Point(115, 38)
        Me.txtLonMakerExportFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLonMakerExportFile.Name = "txtLonMakerExportFile"
        Me.txtLonMakerExportFile.ReadOnly = True
        Me.txtLonMakerExportFile.Size = New System.Drawing.Size(919, 20)
        Me.txtLonMakerExportFile.TabIndex = 7
        Me.txtLonMakerExportFile.Text = "   Click Browse to locate the LonMaker Export file"
        '
        'lblLonMakerExportFile
        '
        Me.lblLonMakerExportFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLonMakerExportFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblLonMakerExportFile.Location = New System.Drawing.Point(16, 19)
        Me.lblLonMakerExportFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLonMakerExportFile.Name = "lblLonMakerExportFile"
        Me.lblLonMakerExportFile.Size = New System.Drawing.Size(92, 59)
        Me.lblLonMakerExportFile.TabIndex = 6
        Me.lblLonMakerExportFile.Text = "LonMaker Export XML File:"
        Me.lblLonMakerExportFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'imlMain
        '
        Me.imlMain.ImageStream = CType(resources.GetObject("imlMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlMain.TransparentColor = System.Drawing.SystemColors.Control
        Me.imlMain.Images.SetKeyName(0, "Boxed red check 16x16.ico")
        '
        'lblNotes
        '
        Me.lblNotes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNotes.AutoSize = True
        Me.lblNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNotes.Location = New System.Drawing.Point(11, 566)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(0, 13)
        Me.lblNotes.TabIndex = 16
        '
        'frmLONRavelMain
        '
        Me.ClientSize = New System.Drawing.Size(1164, 585)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.cmdBrowseLonMakerExportFile)
        Me.Controls.Add(Me.txtLonMakerExportFile)
        Me.Controls.Add(Me.lblLonMakerExportFile)
        Me.Controls.Add(Me.SplitContainer1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLONRavelMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LONRavel"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdBrowseLonMakerExportFile As System.Windows.Forms.Button
    Private txtLonMakerExportFile As System.Windows.Forms.TextBox
    Private lblLonMakerExportFile As System.Windows.Forms.Label
    Private ofd As System.Windows.Forms.OpenFileDialog
    Private SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents tvw As System.Windows.Forms.TreeView
    Private TT As System.Windows.Forms.ToolTip
    Private lblListView As System.Windows.Forms.Label
    Private CH_NetworkVariable As System.Windows.Forms.ColumnHeader
    Private imlColumnHeaders As System.Windows.Forms.ImageList
    Friend WithEvents lvw As System.Windows.Forms.ListView
    Private imlMain As System.Windows.Forms.ImageList
    Private WithEvents lblNotes As System.Windows.Forms.Label
    Private WithEvents lblHeaderHeader As System.Windows.Forms.Label

End Class
