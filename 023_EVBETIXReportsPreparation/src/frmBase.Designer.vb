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
        Me.btnPrepare = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.LinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NETFramework4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnkNETdirect = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnkNETpage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSSQL2012ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnk2012direct = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnk2012page = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSSQL2014ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnk2014direct = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnk2014page = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSSQL2016ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnk2016direct = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnk2016page = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSSQLManagementStudioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnkSSMSdirect = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnkSSMSpage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TipsStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstallerCrashesDuringFIPSEnabledToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Error1001ImportingReportPackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UACErrorOpeningReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SQLConfigurationErrorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreparationFailsDueToDISMErrorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.barProgress = New System.Windows.Forms.ProgressBar()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        Me.chkShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnSqlHelper = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrepare
        '
        Me.btnPrepare.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrepare.Location = New System.Drawing.Point(6, 71)
        Me.btnPrepare.Name = "btnPrepare"
        Me.btnPrepare.Size = New System.Drawing.Size(236, 23)
        Me.btnPrepare.TabIndex = 0
        Me.btnPrepare.Text = "Prepare"
        Me.btnPrepare.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = Me.Font ' Mono: the strip's larger menu font pushes items past the fixed width, out of reach
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LinksToolStripMenuItem, Me.TipsStripMenuItem1, Me.HelpToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(272, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'LinksToolStripMenuItem
        '
        Me.LinksToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NETFramework4ToolStripMenuItem, Me.MSSQL2012ToolStripMenuItem, Me.MSSQL2014ToolStripMenuItem, Me.MSSQL2016ToolStripMenuItem, Me.MSSQLManagementStudioToolStripMenuItem})
        Me.LinksToolStripMenuItem.Name = "LinksToolStripMenuItem"
        Me.LinksToolStripMenuItem.Size = New System.Drawing.Size(78, 20)
        Me.LinksToolStripMenuItem.Text = "Downloads"
        '
        'NETFramework4ToolStripMenuItem
        '
        Me.NETFramework4ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lnkNETdirect, Me.lnkNETpage})
        Me.NETFramework4ToolStripMenuItem.Image = CType(resources.GetObject("NETFramework4ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NETFramework4ToolStripMenuItem.Name = "NETFramework4ToolStripMenuItem"
        Me.NETFramework4ToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.NETFramework4ToolStripMenuItem.Text = "NET Framework 4.6.2"
        '
        'lnkNETdirect
        '
        Me.lnkNETdirect.Name = "lnkNETdirect"
        Me.lnkNETdirect.Size = New System.Drawing.Size(157, 22)
        Me.lnkNETdirect.Text = "Direct Link"
        '
        'lnkNETpage
        '
        Me.lnkNETpage.Name = "lnkNETpage"
        Me.lnkNETpage.Size = New System.Drawing.Size(157, 22)
        Me.lnkNETpage.Text = "Download Page"
        '
        'MSSQL2012ToolStripMenuItem
        '
        Me.MSSQL2012ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lnk2012direct, Me.lnk2012page})
        Me.MSSQL2012ToolStripMenuItem.Image = CType(resources.GetObject("MSSQL2012ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MSSQL2012ToolStripMenuItem.Name = "MSSQL2012ToolStripMenuItem"
        Me.MSSQL2012ToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.MSSQL2012ToolStripMenuItem.Text = "MS SQL 2012 SP3"
        '
        'lnk2012direct
        '
        Me.lnk2012direct.Name = "lnk2012direct"
        Me.lnk2012direct.Size = New System.Drawing.Size(157, 22)
        Me.lnk2012direct.Text = "Direct Link"
        '
        'lnk2012page
        '
        Me.lnk2012page.Name = "lnk2012page"
        Me.lnk2012page.Size = New System.Drawing.Size(157, 22)
        Me.lnk2012page.Text = "Download Page"
        '
        'MSSQL2014ToolStripMenuItem
        '
        Me.MSSQL2014ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lnk2014direct, Me.lnk2014page})
        Me.MSSQL2014ToolStripMenuItem.Image = CType(resources.GetObject("MSSQL2014ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MSSQL2014ToolStripMenuItem.Name = "MSSQL2014ToolStripMenuItem"
        Me.MSSQL2014ToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.MSSQL2014ToolStripMenuItem.Text = "MS SQL 2014 SP2"
        '
        'lnk2014direct
        '
        Me.lnk2014direct.Name = "lnk2014direct"
        Me.lnk2014direct.Size = New System.Drawing.Size(157, 22)
        Me.lnk2014direct.Text = "Direct Link"
        '
        'lnk2014page
        '
        Me.lnk2014page.Name = "lnk2014page"
        Me.lnk2014page.Size = New System.Drawing.Size(157, 22)
        Me.lnk2014page.Text = "Download Page"
        '
        'MSSQL2016ToolStripMenuItem
        '
        Me.MSSQL2016ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lnk2016direct, Me.lnk2016page})
        Me.MSSQL2016ToolStripMenuItem.Image = CType(resources.GetObject("MSSQL2016ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MSSQL2016ToolStripMenuItem.Name = "MSSQL2016ToolStripMenuItem"
        Me.MSSQL2016ToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.MSSQL2016ToolStripMenuItem.Text = "MS SQL 2016 SP1"
        '
        'lnk2016direct
        '
        Me.lnk2016direct.Name = "lnk2016direct"
        Me.lnk2016direct.Size = New System.Drawing.Size(157, 22)
        Me.lnk2016direct.Text = "Direct Link"
        '
        'lnk2016page
        '
        Me.lnk2016page.Name = "lnk2016page"
        Me.lnk2016page.Size = New System.Drawing.Size(157, 22)
        Me.lnk2016page.Text = "Download Page"
        '
        'MSSQLManagementStudioToolStripMenuItem
        '
        Me.MSSQLManagementStudioToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lnkSSMSdirect, Me.lnkSSMSpage})
        Me.MSSQLManagementStudioToolStripMenuItem.Image = CType(resources.GetObject("MSSQLManagementStudioToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MSSQLManagementStudioToolStripMenuItem.Name = "MSSQLManagementStudioToolStripMenuItem"
        Me.MSSQLManagementStudioToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.MSSQLManagementStudioToolStripMenuItem.Text = "MS SQL Management Studio"
        '
        'lnkSSMSdirect
        '
        Me.lnkSSMSdirect.Name = "lnkSSMSdirect"
        Me.lnkSSMSdirect.Size = New System.Drawing.Size(157, 22)
        Me.lnkSSMSdirect.Text = "Direct Link"
        '
        'lnkSSMSpage
        '
        Me.lnkSSMSpage.Name = "lnkSSMSpage"
        Me.lnkSSMSpage.Size = New System.Drawing.Size(157, 22)
        Me.lnkSSMSpage.Text = "Download Page"
        '
        'TipsStripMenuItem1
        '
        Me.TipsStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstallerCrashesDuringFIPSEnabledToolStripMenuItem, Me.Error1001ImportingReportPackToolStripMenuItem, Me.UACErrorOpeningReportsToolStripMenuItem, Me.SQLConfigurationErrorToolStripMenuItem, Me.PreparationFailsDueToDISMErrorToolStripMenuItem})
        Me.TipsStripMenuItem1.Name = "TipsStripMenuItem1"
        Me.TipsStripMenuItem1.Size = New System.Drawing.Size(41, 20)
        Me.TipsStripMenuItem1.Text = "Tips"
        '
        'InstallerCrashesDuringFIPSEnabledToolStripMenuItem
        '
        Me.InstallerCrashesDuringFIPSEnabledToolStripMenuItem.Name = "InstallerCrashesDuringFIPSEnabledToolStripMenuItem"
        Me.InstallerCrashesDuringFIPSEnabledToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.InstallerCrashesDuringFIPSEnabledToolStripMenuItem.Text = "Installer crashes during (FIPS enabled)"
        '
        'Error1001ImportingReportPackToolStripMenuItem
        '
        Me.Error1001ImportingReportPackToolStripMenuItem.Name = "Error1001ImportingReportPackToolStripMenuItem"
        Me.Error1001ImportingReportPackToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.Error1001ImportingReportPackToolStripMenuItem.Text = "Error 1001 during installation"
        '
        'UACErrorOpeningReportsToolStripMenuItem
        '
        Me.UACErrorOpeningReportsToolStripMenuItem.Name = "UACErrorOpeningReportsToolStripMenuItem"
        Me.UACErrorOpeningReportsToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.UACErrorOpeningReportsToolStripMenuItem.Text = "UAC error opening reports"
        '
        'SQLConfigurationErrorToolStripMenuItem
        '
        Me.SQLConfigurationErrorToolStripMenuItem.Name = "SQLConfigurationErrorToolStripMenuItem"
        Me.SQLConfigurationErrorToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.SQLConfigurationErrorToolStripMenuItem.Text = "SQL Configuration failure"
        '
        'PreparationFailsDueToDISMErrorToolStripMenuItem
        '
        Me.PreparationFailsDueToDISMErrorToolStripMenuItem.Name = "PreparationFailsDueToDISMErrorToolStripMenuItem"
        Me.PreparationFailsDueToDISMErrorToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.PreparationFailsDueToDISMErrorToolStripMenuItem.Text = "Preparation fails due to DISM error"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'barProgress
        '
        Me.barProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.barProgress.Location = New System.Drawing.Point(6, 19)
        Me.barProgress.MarqueeAnimationSpeed = 0
        Me.barProgress.Name = "barProgress"
        Me.barProgress.Size = New System.Drawing.Size(236, 23)
        Me.barProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.barProgress.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 200)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(272, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'bgWork
        '
        Me.bgWork.WorkerReportsProgress = True
        '
        'chkShow
        '
        Me.chkShow.AutoSize = True
        Me.chkShow.Location = New System.Drawing.Point(6, 48)
        Me.chkShow.Name = "chkShow"
        Me.chkShow.Size = New System.Drawing.Size(127, 17)
        Me.chkShow.TabIndex = 4
        Me.chkShow.Text = "Show verbose output"
        Me.chkShow.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.barProgress)
        Me.GroupBox1.Controls.Add(Me.chkShow)
        Me.GroupBox1.Controls.Add(Me.btnPrepare)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 102)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Windows Roles and Features"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.btnSqlHelper)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 135)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 52)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "SQL Server Installation Helper"
        '
        'btnSqlHelper
        '
        Me.btnSqlHelper.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSqlHelper.Location = New System.Drawing.Point(6, 19)
        Me.btnSqlHelper.Name = "btnSqlHelper"
        Me.btnSqlHelper.Size = New System.Drawing.Size(236, 23)
        Me.btnSqlHelper.TabIndex = 0
        Me.btnSqlHelper.Text = "Open"
        Me.btnSqlHelper.UseVisualStyleBackColor = True
        '
        'frmBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Menu
        Me.ClientSize = New System.Drawing.Size(272, 222)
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
        Me.Text = "EVBETIX Reports Preparation"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPrepare As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents barProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkShow As System.Windows.Forms.CheckBox
    Friend WithEvents LinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NETFramework4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkNETdirect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkNETpage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TipsStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Error1001ImportingReportPackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSSQL2012ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnk2012direct As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnk2012page As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSqlHelper As System.Windows.Forms.Button
    Friend WithEvents InstallerCrashesDuringFIPSEnabledToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UACErrorOpeningReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SQLConfigurationErrorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreparationFailsDueToDISMErrorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSSQL2014ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnk2014direct As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnk2014page As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSSQL2016ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnk2016direct As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnk2016page As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSSQLManagementStudioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkSSMSdirect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkSSMSpage As System.Windows.Forms.ToolStripMenuItem

End Class
