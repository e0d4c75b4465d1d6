<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainLanleRen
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainLanleRen))
    Me.cmdBrowse = New System.Windows.Forms.Button()
    Me.txtApplDir = New System.Windows.Forms.TextBox()
    Me.lblApplDir = New System.Windows.Forms.Label()
    Me.fbdTagnames = New System.Windows.Forms.FolderBrowserDialog()
    Me.lvw = New System.Windows.Forms.ListView()
    Me.ch_Tagname = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ch_Point = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ch_TagType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ch_Missing = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
    Me.lblTagCount = New System.Windows.Forms.Label()
    Me.cmdNW8Points = New System.Windows.Forms.Button()
    Me.sfd = New System.Windows.Forms.SaveFileDialog()
    Me.cmdBACnetPoints = New System.Windows.Forms.Button()
    Me.sfdBACnetPoints = New System.Windows.Forms.SaveFileDialog()
    Me.cboGCMs = New System.Windows.Forms.ComboBox()
    Me.cmdCheckRPTFile = New System.Windows.Forms.Button()
    Me.ofd = New System.Windows.Forms.OpenFileDialog()
    Me.cmdRemoveMissingPoints = New System.Windows.Forms.Button()
    Me.cmdConvertNW8Points = New System.Windows.Forms.Button()
    Me.TT = New System.Windows.Forms.ToolTip(Me.components)
    Me.SuspendLayout()
    '
    'cmdBrowse
    '
    Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdBrowse.Location = New System.Drawing.Point(925, 37)
    Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdBrowse.Name = "cmdBrowse"
    Me.cmdBrowse.Size = New System.Drawing.Size(84, 30)
    Me.cmdBrowse.TabIndex = 5
    Me.cmdBrowse.Text = "Browse"
    Me.cmdBrowse.UseCompatibleTextRendering = True
    Me.cmdBrowse.UseVisualStyleBackColor = True
    '
    'txtApplDir
    '
    Me.txtApplDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtApplDir.Location = New System.Drawing.Point(172, 39)
    Me.txtApplDir.Margin = New System.Windows.Forms.Padding(4)
    Me.txtApplDir.Name = "txtApplDir"
    Me.txtApplDir.Size = New System.Drawing.Size(729, 23)
    Me.txtApplDir.TabIndex = 4
    Me.txtApplDir.Text = "   Click Browse to locate the InTouch Application Directory"
    '
    'lblApplDir
    '
    Me.lblApplDir.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblApplDir.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
    Me.lblApplDir.Location = New System.Drawing.Point(48, 27)
    Me.lblApplDir.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblApplDir.Name = "lblApplDir"
    Me.lblApplDir.Size = New System.Drawing.Size(113, 48)
    Me.lblApplDir.TabIndex = 3
    Me.lblApplDir.Text = "Application Directory:"
    Me.lblApplDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lvw
    '
    Me.lvw.AllowColumnReorder = True
    Me.lvw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lvw.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_Tagname, Me.ch_Point, Me.ch_TagType, Me.ch_Missing})
    Me.lvw.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.lvw.FullRowSelect = True
    Me.lvw.GridLines = True
    Me.lvw.HideSelection = False
    Me.lvw.Location = New System.Drawing.Point(41, 96)
    Me.lvw.Margin = New System.Windows.Forms.Padding(4)
    Me.lvw.Name = "lvw"
    Me.lvw.ShowGroups = False
    Me.lvw.ShowItemToolTips = True
    Me.lvw.Size = New System.Drawing.Size(961, 345)
    Me.lvw.SmallImageList = Me.imlColumnHeaders
    Me.lvw.TabIndex = 15
    Me.lvw.UseCompatibleStateImageBehavior = False
    Me.lvw.View = System.Windows.Forms.View.Details
    '
    'ch_Tagname
    '
    Me.ch_Tagname.Text = "Tagname"
    Me.ch_Tagname.Width = 180
    '
    'ch_Point
    '
    Me.ch_Point.Text = "Point"
    Me.ch_Point.Width = 300
    '
    'ch_TagType
    '
    Me.ch_TagType.Text = "Tag Type"
    Me.ch_TagType.Width = 90
    '
    'ch_Missing
    '
    Me.ch_Missing.Text = "*"
    Me.ch_Missing.Width = 20
    '
    'imlColumnHeaders
    '
    Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
    Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
    Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
    '
    'lblTagCount
    '
    Me.lblTagCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTagCount.Location = New System.Drawing.Point(300, 464)
    Me.lblTagCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblTagCount.Name = "lblTagCount"
    Me.lblTagCount.Size = New System.Drawing.Size(442, 30)
    Me.lblTagCount.TabIndex = 16
    Me.lblTagCount.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'cmdNW8Points
    '
    Me.cmdNW8Points.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdNW8Points.Enabled = False
    Me.cmdNW8Points.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdNW8Points.Location = New System.Drawing.Point(772, 464)
    Me.cmdNW8Points.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdNW8Points.Name = "cmdNW8Points"
    Me.cmdNW8Points.Size = New System.Drawing.Size(236, 30)
    Me.cmdNW8Points.TabIndex = 17
    Me.cmdNW8Points.Text = "Generate NW8 Points "
    Me.cmdNW8Points.UseCompatibleTextRendering = True
    Me.cmdNW8Points.UseVisualStyleBackColor = True
    '
    'cmdBACnetPoints
    '
    Me.cmdBACnetPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdBACnetPoints.Enabled = False
    Me.cmdBACnetPoints.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdBACnetPoints.Location = New System.Drawing.Point(772, 511)
    Me.cmdBACnetPoints.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdBACnetPoints.Name = "cmdBACnetPoints"
    Me.cmdBACnetPoints.Size = New System.Drawing.Size(236, 30)
    Me.cmdBACnetPoints.TabIndex = 18
    Me.cmdBACnetPoints.Text = "Generate BACnet Points "
    Me.cmdBACnetPoints.UseCompatibleTextRendering = True
    Me.cmdBACnetPoints.UseVisualStyleBackColor = True
    '
    'cboGCMs
    '
    Me.cboGCMs.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.cboGCMs.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboGCMs.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.cboGCMs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboGCMs.Location = New System.Drawing.Point(411, 514)
    Me.cboGCMs.Name = "cboGCMs"
    Me.cboGCMs.Size = New System.Drawing.Size(221, 24)
    Me.cboGCMs.Sorted = True
    Me.cboGCMs.TabIndex = 19
    '
    'cmdCheckRPTFile
    '
    Me.cmdCheckRPTFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cmdCheckRPTFile.Enabled = False
    Me.cmdCheckRPTFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCheckRPTFile.Location = New System.Drawing.Point(41, 464)
    Me.cmdCheckRPTFile.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdCheckRPTFile.Name = "cmdCheckRPTFile"
    Me.cmdCheckRPTFile.Size = New System.Drawing.Size(236, 30)
    Me.cmdCheckRPTFile.TabIndex = 20
    Me.cmdCheckRPTFile.Text = "Check RPT File"
    Me.cmdCheckRPTFile.UseCompatibleTextRendering = True
    Me.cmdCheckRPTFile.UseVisualStyleBackColor = True
    '
    'cmdRemoveMissingPoints
    '
    Me.cmdRemoveMissingPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cmdRemoveMissingPoints.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdRemoveMissingPoints.Location = New System.Drawing.Point(41, 511)
    Me.cmdRemoveMissingPoints.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdRemoveMissingPoints.Name = "cmdRemoveMissingPoints"
    Me.cmdRemoveMissingPoints.Size = New System.Drawing.Size(236, 30)
    Me.cmdRemoveMissingPoints.TabIndex = 21
    Me.cmdRemoveMissingPoints.Text = "Remove Missing Points"
    Me.cmdRemoveMissingPoints.UseCompatibleTextRendering = True
    Me.cmdRemoveMissingPoints.UseVisualStyleBackColor = True
    Me.cmdRemoveMissingPoints.Visible = False
    '
    'cmdConvertNW8Points
    '
    Me.cmdConvertNW8Points.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cmdConvertNW8Points.Enabled = False
    Me.cmdConvertNW8Points.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdConvertNW8Points.Location = New System.Drawing.Point(41, 576)
    Me.cmdConvertNW8Points.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdConvertNW8Points.Name = "cmdConvertNW8Points"
    Me.cmdConvertNW8Points.Size = New System.Drawing.Size(236, 30)
    Me.cmdConvertNW8Points.TabIndex = 22
    Me.cmdConvertNW8Points.Text = "Convert NW8 Points"
    Me.cmdConvertNW8Points.UseCompatibleTextRendering = True
    Me.cmdConvertNW8Points.UseVisualStyleBackColor = True
    '
    'frmMainLanleRen
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1056, 625)
    Me.Controls.Add(Me.cmdConvertNW8Points)
    Me.Controls.Add(Me.cmdRemoveMissingPoints)
    Me.Controls.Add(Me.cmdCheckRPTFile)
    Me.Controls.Add(Me.cboGCMs)
    Me.Controls.Add(Me.cmdBACnetPoints)
    Me.Controls.Add(Me.cmdNW8Points)
    Me.Controls.Add(Me.lblTagCount)
    Me.Controls.Add(Me.lvw)
    Me.Controls.Add(Me.cmdBrowse)
    Me.Controls.Add(Me.txtApplDir)
    Me.Controls.Add(Me.lblApplDir)
    Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MinimumSize = New System.Drawing.Size(800, 300)
    Me.Name = "frmMainLanleRen"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "NW8000/TALMETEC Point Conversion"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents cmdBrowse As System.Windows.Forms.Button
  Private txtApplDir As System.Windows.Forms.TextBox
  Private lblApplDir As System.Windows.Forms.Label
  Private fbdTagnames As System.Windows.Forms.FolderBrowserDialog
  Private WithEvents lvw As System.Windows.Forms.ListView
  Private ch_Tagname As System.Windows.Forms.ColumnHeader
  Private ch_Point As System.Windows.Forms.ColumnHeader
  Private ch_TagType As System.Windows.Forms.ColumnHeader
  Private lblTagCount As System.Windows.Forms.Label
  Private WithEvents cmdNW8Points As System.Windows.Forms.Button
  Private sfd As SaveFileDialog
  Private WithEvents cmdBACnetPoints As System.Windows.Forms.Button
  Private sfdBACnetPoints As SaveFileDialog
  Private WithEvents cboGCMs As System.Windows.Forms.ComboBox
  Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
  Private WithEvents cmdCheckRPTFile As System.Windows.Forms.Button
  Private WithEvents ch_Missing As System.Windows.Forms.ColumnHeader
  Private WithEvents cmdRemoveMissingPoints As System.Windows.Forms.Button
  Private WithEvents cmdConvertNW8Points As System.Windows.Forms.Button
  Private WithEvents ofd As OpenFileDialog
  Private WithEvents TT As System.Windows.Forms.ToolTip

End Class
