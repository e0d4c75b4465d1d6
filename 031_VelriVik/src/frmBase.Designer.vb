<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBase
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBase))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalFlowChartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VideosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommunityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.YouTubeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WrittenInstructionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneralUsageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpecialOperationsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpecialOperationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RepairLicenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReturnLicenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtActId = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtEndUserOrg = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSalesContactName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSalesContactEmail = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbxProjectSegment = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkType = New System.Windows.Forms.CheckedListBox()
        Me.nudCopies = New System.Windows.Forms.NumericUpDown()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnProcess = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSavePdf = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = Me.Font ' Mono: the strip's larger menu font pushes items past the fixed width, out of reach
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.HelpToolStripMenuItem, Me.SpecialOperationsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(307, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphicalFlowChartToolStripMenuItem, Me.VideosToolStripMenuItem, Me.WrittenInstructionToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(127, 20)
        Me.HelpToolStripMenuItem.Text = "Instruction and Help"
        '
        'GraphicalFlowChartToolStripMenuItem
        '
        Me.GraphicalFlowChartToolStripMenuItem.Name = "GraphicalFlowChartToolStripMenuItem"
        Me.GraphicalFlowChartToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.GraphicalFlowChartToolStripMenuItem.Text = "Graphical Flow Chart"
        '
        'VideosToolStripMenuItem
        '
        Me.VideosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommunityToolStripMenuItem, Me.YouTubeToolStripMenuItem})
        Me.VideosToolStripMenuItem.Name = "VideosToolStripMenuItem"
        Me.VideosToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.VideosToolStripMenuItem.Text = "Videos"
        '
        'CommunityToolStripMenuItem
        '
        Me.CommunityToolStripMenuItem.Name = "CommunityToolStripMenuItem"
        Me.CommunityToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.CommunityToolStripMenuItem.Text = "Community"
        '
        'YouTubeToolStripMenuItem
        '
        Me.YouTubeToolStripMenuItem.Name = "YouTubeToolStripMenuItem"
        Me.YouTubeToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.YouTubeToolStripMenuItem.Text = "YouTube"
        '
        'WrittenInstructionToolStripMenuItem
        '
        Me.WrittenInstructionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeneralUsageToolStripMenuItem, Me.SpecialOperationsToolStripMenuItem1})
        Me.WrittenInstructionToolStripMenuItem.Name = "WrittenInstructionToolStripMenuItem"
        Me.WrittenInstructionToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.WrittenInstructionToolStripMenuItem.Text = "Written instruction"
        '
        'GeneralUsageToolStripMenuItem
        '
        Me.GeneralUsageToolStripMenuItem.Name = "GeneralUsageToolStripMenuItem"
        Me.GeneralUsageToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.GeneralUsageToolStripMenuItem.Text = "General Usage"
        '
        'SpecialOperationsToolStripMenuItem1
        '
        Me.SpecialOperationsToolStripMenuItem1.Name = "SpecialOperationsToolStripMenuItem1"
        Me.SpecialOperationsToolStripMenuItem1.Size = New System.Drawing.Size(172, 22)
        Me.SpecialOperationsToolStripMenuItem1.Text = "Special Operations"
        '
        'SpecialOperationsToolStripMenuItem
        '
        Me.SpecialOperationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepairLicenseToolStripMenuItem, Me.ReturnLicenseToolStripMenuItem})
        Me.SpecialOperationsToolStripMenuItem.Enabled = False
        Me.SpecialOperationsToolStripMenuItem.Name = "SpecialOperationsToolStripMenuItem"
        Me.SpecialOperationsToolStripMenuItem.Size = New System.Drawing.Size(117, 20)
        Me.SpecialOperationsToolStripMenuItem.Text = "Special Operations"
        '
        'RepairLicenseToolStripMenuItem
        '
        Me.RepairLicenseToolStripMenuItem.Name = "RepairLicenseToolStripMenuItem"
        Me.RepairLicenseToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.RepairLicenseToolStripMenuItem.Text = "Repair License"
        '
        'ReturnLicenseToolStripMenuItem
        '
        Me.ReturnLicenseToolStripMenuItem.Name = "ReturnLicenseToolStripMenuItem"
        Me.ReturnLicenseToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.ReturnLicenseToolStripMenuItem.Text = "Return License"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 426)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(307, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'txtActId
        '
        Me.txtActId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtActId.Location = New System.Drawing.Point(121, 22)
        Me.txtActId.Name = "txtActId"
        Me.txtActId.Size = New System.Drawing.Size(147, 20)
        Me.txtActId.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Activation ID"
        '
        'txtEndUserOrg
        '
        Me.txtEndUserOrg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEndUserOrg.Location = New System.Drawing.Point(121, 48)
        Me.txtEndUserOrg.Name = "txtEndUserOrg"
        Me.txtEndUserOrg.Size = New System.Drawing.Size(147, 20)
        Me.txtEndUserOrg.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "End user organization"
        '
        'txtSalesContactName
        '
        Me.txtSalesContactName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSalesContactName.Location = New System.Drawing.Point(121, 74)
        Me.txtSalesContactName.Name = "txtSalesContactName"
        Me.txtSalesContactName.Size = New System.Drawing.Size(147, 20)
        Me.txtSalesContactName.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Sales contact name"
        '
        'txtSalesContactEmail
        '
        Me.txtSalesContactEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSalesContactEmail.Location = New System.Drawing.Point(121, 100)
        Me.txtSalesContactEmail.Name = "txtSalesContactEmail"
        Me.txtSalesContactEmail.Size = New System.Drawing.Size(147, 20)
        Me.txtSalesContactEmail.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Sales contact email"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 129)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Project segment"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 153)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Project type"
        '
        'cbxProjectSegment
        '
        Me.cbxProjectSegment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxProjectSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxProjectSegment.FormattingEnabled = True
        Me.cbxProjectSegment.Items.AddRange(New Object() {"Hotels", "Education", "Healthcare", "Pharmaceutical industry", "Commercial", "Retail", "Residential", "Government & Military", "Industry & Technology", "Other"})
        Me.cbxProjectSegment.Location = New System.Drawing.Point(121, 126)
        Me.cbxProjectSegment.Name = "cbxProjectSegment"
        Me.cbxProjectSegment.Size = New System.Drawing.Size(147, 21)
        Me.cbxProjectSegment.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkType)
        Me.GroupBox1.Controls.Add(Me.nudCopies)
        Me.GroupBox1.Controls.Add(Me.btnGenerate)
        Me.GroupBox1.Controls.Add(Me.txtEndUserOrg)
        Me.GroupBox1.Controls.Add(Me.txtActId)
        Me.GroupBox1.Controls.Add(Me.cbxProjectSegment)
        Me.GroupBox1.Controls.Add(Me.txtSalesContactName)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtSalesContactEmail)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(283, 288)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Generate request file"
        '
        'chkType
        '
        Me.chkType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkType.CheckOnClick = True
        Me.chkType.FormattingEnabled = True
        Me.chkType.Items.AddRange(New Object() {"HVAC", "Security", "Lighting", "Process control"})
        Me.chkType.Location = New System.Drawing.Point(121, 153)
        Me.chkType.Name = "chkType"
        Me.chkType.Size = New System.Drawing.Size(147, 64)
        Me.chkType.TabIndex = 5
        Me.chkType.ThreeDCheckBoxes = True
        '
        'nudCopies
        '
        Me.nudCopies.Location = New System.Drawing.Point(121, 223)
        Me.nudCopies.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCopies.Name = "nudCopies"
        Me.nudCopies.Size = New System.Drawing.Size(48, 20)
        Me.nudCopies.TabIndex = 6
        Me.nudCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnGenerate
        '
        Me.btnGenerate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerate.Enabled = False
        Me.btnGenerate.Location = New System.Drawing.Point(195, 254)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(73, 23)
        Me.btnGenerate.TabIndex = 7
        Me.btnGenerate.Text = "Generate"
        Me.btnGenerate.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 225)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Copies to activate"
        '
        'dlgSaveFile
        '
        Me.dlgSaveFile.DefaultExt = "xml"
        Me.dlgSaveFile.Filter = """xml files|*.xml"""
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnProcess)
        Me.GroupBox2.Controls.Add(Me.btnBrowse)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtFileName)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 321)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(283, 92)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Process response file"
        '
        'btnProcess
        '
        Me.btnProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProcess.Enabled = False
        Me.btnProcess.Location = New System.Drawing.Point(195, 59)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(73, 23)
        Me.btnProcess.TabIndex = 3
        Me.btnProcess.Text = "Process"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Enabled = False
        Me.btnBrowse.Location = New System.Drawing.Point(244, 32)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(24, 21)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "File name"
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.Location = New System.Drawing.Point(9, 32)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(229, 20)
        Me.txtFileName.TabIndex = 0
        Me.txtFileName.TabStop = False
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.Filter = "xml file (*.xml) | *.xml"
        Me.dlgOpenFile.Title = "Select reponse xml file"
        '
        'dlgSavePdf
        '
        Me.dlgSavePdf.DefaultExt = "pdf"
        Me.dlgSavePdf.FileName = "EVBETIX Offline Activation Flow"
        Me.dlgSavePdf.Filter = "pdf file|*.pdf"
        Me.dlgSavePdf.Title = "EVBETIX Offline Activation Flow"
        '
        'frmBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(307, 448)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Offline Activation Tool"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents txtActId As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEndUserOrg As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSalesContactName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSalesContactEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbxProjectSegment As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    Friend WithEvents nudCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnProcess As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents chkType As System.Windows.Forms.CheckedListBox
    Friend WithEvents GraphicalFlowChartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WrittenInstructionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecialOperationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReturnLicenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepairLicenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VideosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommunityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YouTubeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GeneralUsageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecialOperationsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgSavePdf As System.Windows.Forms.SaveFileDialog

End Class
