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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBase))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.LinkstToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebServiceURLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportManagerURLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebReportsAdministratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tpX = New System.Windows.Forms.TabControl()
        Me.tp01 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnGetDebugInformation = New System.Windows.Forms.Button()
        Me.grpServCtrl = New System.Windows.Forms.GroupBox()
        Me.imgReg = New System.Windows.Forms.PictureBox()
        Me.imgWait = New System.Windows.Forms.PictureBox()
        Me.imgStop = New System.Windows.Forms.PictureBox()
        Me.btnServReg = New System.Windows.Forms.Button()
        Me.btnServStop = New System.Windows.Forms.Button()
        Me.btnServStart = New System.Windows.Forms.Button()
        Me.imgStart = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnLogAnalyze = New System.Windows.Forms.Button()
        Me.btnLogLive = New System.Windows.Forms.Button()
        Me.btnLogOpen = New System.Windows.Forms.Button()
        Me.btnLogCopy = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbxPort = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSetESIP = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSetESPort = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxLogLevel = New System.Windows.Forms.ComboBox()
        Me.tp02 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnLogSqlServerInformation = New System.Windows.Forms.Button()
        Me.btnLogSqlTop10Alr = New System.Windows.Forms.Button()
        Me.btnLogSqlEventAlarmLast = New System.Windows.Forms.Button()
        Me.btnLogSqlEventSequence = New System.Windows.Forms.Button()
        Me.btnLogSqlLastLogged = New System.Windows.Forms.Button()
        Me.btnLogSqlFirstLogged = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnLogSqlRefLogVal = New System.Windows.Forms.Button()
        Me.btnLogSqlMeters = New System.Windows.Forms.Button()
        Me.btnLogSqlLogVal = New System.Windows.Forms.Button()
        Me.btnLogSqlEntity = New System.Windows.Forms.Button()
        Me.btnLogSqlRep = New System.Windows.Forms.Button()
        Me.btnLogSqlServ = New System.Windows.Forms.Button()
        Me.btnLogSqlEvt = New System.Windows.Forms.Button()
        Me.btnLogSqlEvtLog = New System.Windows.Forms.Button()
        Me.tp04 = New System.Windows.Forms.TabPage()
        Me.btnFixAddIUSR = New System.Windows.Forms.Button()
        Me.btnFixAppuserPermission = New System.Windows.Forms.Button()
        Me.btnFixIndexOutOfRange = New System.Windows.Forms.Button()
        Me.btnFixDeleteDuplicateEvents = New System.Windows.Forms.Button()
        Me.btnFixEventsNotUpdating = New System.Windows.Forms.Button()
        Me.btnFixUpdateBase = New System.Windows.Forms.Button()
        Me.btnFixAppPool = New System.Windows.Forms.Button()
        Me.btnFixSPUpdate = New System.Windows.Forms.Button()
        Me.btnFixEntityDelete = New System.Windows.Forms.Button()
        Me.btnFixEntityUpdate = New System.Windows.Forms.Button()
        Me.btnFixUpdateValue = New System.Windows.Forms.Button()
        Me.btnFixResyncRep = New System.Windows.Forms.Button()
        Me.tp05 = New System.Windows.Forms.TabPage()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnMaintDelEtLogRecords = New System.Windows.Forms.Button()
        Me.btnMaintDelMeter = New System.Windows.Forms.Button()
        Me.btnMaintDelServ = New System.Windows.Forms.Button()
        Me.btnMaintShrink = New System.Windows.Forms.Button()
        Me.btnMaintDefrag = New System.Windows.Forms.Button()
        Me.btnMaintDelEventOlderThan = New System.Windows.Forms.Button()
        Me.btnMaintDelFutureEvents = New System.Windows.Forms.Button()
        Me.btnMaintResLogVal = New System.Windows.Forms.Button()
        Me.btnMaintDelReport = New System.Windows.Forms.Button()
        Me.btnMaintDelEtLog = New System.Windows.Forms.Button()
        Me.servCtrl = New System.ServiceProcess.ServiceController()
        Me.servTim = New System.Windows.Forms.Timer(Me.components)
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dlgFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.bgwSql = New System.ComponentModel.BackgroundWorker()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSaveDebug = New System.Windows.Forms.SaveFileDialog()
        Me.bgwGetDebug = New System.ComponentModel.BackgroundWorker()
        Me.lblTestOutput = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.tpX.SuspendLayout()
        Me.tp01.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grpServCtrl.SuspendLayout()
        CType(Me.imgReg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgStop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tp02.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tp04.SuspendLayout()
        Me.tp05.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LinkstToolStripMenuItem, Me.AboutToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(280, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'LinkstToolStripMenuItem
        '
        Me.LinkstToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebServiceURLToolStripMenuItem, Me.ReportManagerURLToolStripMenuItem, Me.WebReportsToolStripMenuItem, Me.WebReportsAdministratorToolStripMenuItem})
        Me.LinkstToolStripMenuItem.Name = "LinkstToolStripMenuItem"
        Me.LinkstToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.LinkstToolStripMenuItem.Text = "Links"
        Me.LinkstToolStripMenuItem.Visible = False
        '
        'WebServiceURLToolStripMenuItem
        '
        Me.WebServiceURLToolStripMenuItem.Name = "WebServiceURLToolStripMenuItem"
        Me.WebServiceURLToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.WebServiceURLToolStripMenuItem.Text = "Web Service URL"
        '
        'ReportManagerURLToolStripMenuItem
        '
        Me.ReportManagerURLToolStripMenuItem.Name = "ReportManagerURLToolStripMenuItem"
        Me.ReportManagerURLToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.ReportManagerURLToolStripMenuItem.Text = "Report Manager URL"
        '
        'WebReportsToolStripMenuItem
        '
        Me.WebReportsToolStripMenuItem.Name = "WebReportsToolStripMenuItem"
        Me.WebReportsToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.WebReportsToolStripMenuItem.Text = "WebReports"
        '
        'WebReportsAdministratorToolStripMenuItem
        '
        Me.WebReportsAdministratorToolStripMenuItem.Name = "WebReportsAdministratorToolStripMenuItem"
        Me.WebReportsAdministratorToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.WebReportsAdministratorToolStripMenuItem.Text = "WebReports Administrator"
        Me.WebReportsAdministratorToolStripMenuItem.Visible = False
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
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(127, 20)
        Me.HelpToolStripMenuItem.Text = "Help and Instruction"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 452)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(280, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'tpX
        '
        Me.tpX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tpX.Controls.Add(Me.tp01)
        Me.tpX.Controls.Add(Me.tp02)
        Me.tpX.Controls.Add(Me.tp04)
        Me.tpX.Controls.Add(Me.tp05)
        Me.tpX.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpX.Location = New System.Drawing.Point(12, 27)
        Me.tpX.Name = "tpX"
        Me.tpX.SelectedIndex = 0
        Me.tpX.Size = New System.Drawing.Size(256, 393)
        Me.tpX.TabIndex = 0
        '
        'tp01
        '
        Me.tp01.Controls.Add(Me.GroupBox5)
        Me.tp01.Controls.Add(Me.grpServCtrl)
        Me.tp01.Controls.Add(Me.GroupBox1)
        Me.tp01.Controls.Add(Me.GroupBox3)
        Me.tp01.Location = New System.Drawing.Point(4, 22)
        Me.tp01.Name = "tp01"
        Me.tp01.Padding = New System.Windows.Forms.Padding(3)
        Me.tp01.Size = New System.Drawing.Size(248, 367)
        Me.tp01.TabIndex = 0
        Me.tp01.Text = "General"
        Me.tp01.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnGetDebugInformation)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 293)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(236, 58)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Debugging"
        '
        'btnGetDebugInformation
        '
        Me.btnGetDebugInformation.Enabled = False
        Me.btnGetDebugInformation.Location = New System.Drawing.Point(6, 21)
        Me.btnGetDebugInformation.Name = "btnGetDebugInformation"
        Me.btnGetDebugInformation.Size = New System.Drawing.Size(224, 23)
        Me.btnGetDebugInformation.TabIndex = 0
        Me.btnGetDebugInformation.Text = "Get Debug Information"
        Me.btnGetDebugInformation.UseVisualStyleBackColor = True
        '
        'grpServCtrl
        '
        Me.grpServCtrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpServCtrl.Controls.Add(Me.imgReg)
        Me.grpServCtrl.Controls.Add(Me.imgWait)
        Me.grpServCtrl.Controls.Add(Me.imgStop)
        Me.grpServCtrl.Controls.Add(Me.btnServReg)
        Me.grpServCtrl.Controls.Add(Me.btnServStop)
        Me.grpServCtrl.Controls.Add(Me.btnServStart)
        Me.grpServCtrl.Controls.Add(Me.imgStart)
        Me.grpServCtrl.Location = New System.Drawing.Point(6, 143)
        Me.grpServCtrl.Name = "grpServCtrl"
        Me.grpServCtrl.Size = New System.Drawing.Size(236, 82)
        Me.grpServCtrl.TabIndex = 1
        Me.grpServCtrl.TabStop = False
        Me.grpServCtrl.Text = "Service Control"
        '
        'imgReg
        '
        Me.imgReg.Image = CType(resources.GetObject("imgReg.Image"), System.Drawing.Image)
        Me.imgReg.Location = New System.Drawing.Point(20, 24)
        Me.imgReg.Name = "imgReg"
        Me.imgReg.Size = New System.Drawing.Size(48, 48)
        Me.imgReg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgReg.TabIndex = 3
        Me.imgReg.TabStop = False
        Me.imgReg.Visible = False
        '
        'imgWait
        '
        Me.imgWait.Image = CType(resources.GetObject("imgWait.Image"), System.Drawing.Image)
        Me.imgWait.Location = New System.Drawing.Point(20, 21)
        Me.imgWait.Name = "imgWait"
        Me.imgWait.Size = New System.Drawing.Size(48, 48)
        Me.imgWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWait.TabIndex = 1
        Me.imgWait.TabStop = False
        Me.imgWait.Visible = False
        '
        'imgStop
        '
        Me.imgStop.Image = CType(resources.GetObject("imgStop.Image"), System.Drawing.Image)
        Me.imgStop.Location = New System.Drawing.Point(20, 21)
        Me.imgStop.Name = "imgStop"
        Me.imgStop.Size = New System.Drawing.Size(48, 48)
        Me.imgStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgStop.TabIndex = 2
        Me.imgStop.TabStop = False
        Me.imgStop.Visible = False
        '
        'btnServReg
        '
        Me.btnServReg.Location = New System.Drawing.Point(86, 50)
        Me.btnServReg.Name = "btnServReg"
        Me.btnServReg.Size = New System.Drawing.Size(144, 23)
        Me.btnServReg.TabIndex = 2
        Me.btnServReg.Text = "Register Agent"
        Me.btnServReg.UseVisualStyleBackColor = True
        Me.btnServReg.Visible = False
        '
        'btnServStop
        '
        Me.btnServStop.Enabled = False
        Me.btnServStop.Location = New System.Drawing.Point(161, 21)
        Me.btnServStop.Name = "btnServStop"
        Me.btnServStop.Size = New System.Drawing.Size(69, 23)
        Me.btnServStop.TabIndex = 1
        Me.btnServStop.Text = "Stop"
        Me.btnServStop.UseVisualStyleBackColor = True
        '
        'btnServStart
        '
        Me.btnServStart.Enabled = False
        Me.btnServStart.Location = New System.Drawing.Point(86, 21)
        Me.btnServStart.Name = "btnServStart"
        Me.btnServStart.Size = New System.Drawing.Size(69, 23)
        Me.btnServStart.TabIndex = 0
        Me.btnServStart.Text = "Start"
        Me.btnServStart.UseVisualStyleBackColor = True
        '
        'imgStart
        '
        Me.imgStart.Image = CType(resources.GetObject("imgStart.Image"), System.Drawing.Image)
        Me.imgStart.Location = New System.Drawing.Point(20, 21)
        Me.imgStart.Name = "imgStart"
        Me.imgStart.Size = New System.Drawing.Size(48, 48)
        Me.imgStart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgStart.TabIndex = 0
        Me.imgStart.TabStop = False
        Me.imgStart.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnLogAnalyze)
        Me.GroupBox1.Controls.Add(Me.btnLogLive)
        Me.GroupBox1.Controls.Add(Me.btnLogOpen)
        Me.GroupBox1.Controls.Add(Me.btnLogCopy)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 231)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(236, 56)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Agent Text Logs"
        '
        'btnLogAnalyze
        '
        Me.btnLogAnalyze.Enabled = False
        Me.btnLogAnalyze.Location = New System.Drawing.Point(6, 21)
        Me.btnLogAnalyze.Name = "btnLogAnalyze"
        Me.btnLogAnalyze.Size = New System.Drawing.Size(57, 23)
        Me.btnLogAnalyze.TabIndex = 0
        Me.btnLogAnalyze.Text = "Analyze"
        Me.btnLogAnalyze.UseVisualStyleBackColor = True
        '
        'btnLogLive
        '
        Me.btnLogLive.Enabled = False
        Me.btnLogLive.Location = New System.Drawing.Point(69, 21)
        Me.btnLogLive.Name = "btnLogLive"
        Me.btnLogLive.Size = New System.Drawing.Size(50, 23)
        Me.btnLogLive.TabIndex = 1
        Me.btnLogLive.Text = "Live"
        Me.btnLogLive.UseVisualStyleBackColor = True
        '
        'btnLogOpen
        '
        Me.btnLogOpen.Enabled = False
        Me.btnLogOpen.Location = New System.Drawing.Point(125, 21)
        Me.btnLogOpen.Name = "btnLogOpen"
        Me.btnLogOpen.Size = New System.Drawing.Size(50, 23)
        Me.btnLogOpen.TabIndex = 2
        Me.btnLogOpen.Text = "Open"
        Me.btnLogOpen.UseVisualStyleBackColor = True
        '
        'btnLogCopy
        '
        Me.btnLogCopy.Enabled = False
        Me.btnLogCopy.Location = New System.Drawing.Point(181, 21)
        Me.btnLogCopy.Name = "btnLogCopy"
        Me.btnLogCopy.Size = New System.Drawing.Size(50, 23)
        Me.btnLogCopy.TabIndex = 3
        Me.btnLogCopy.Text = "Copy"
        Me.btnLogCopy.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cbxPort)
        Me.GroupBox3.Controls.Add(Me.btnApply)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtSetESIP)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtSetESPort)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.cbxLogLevel)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(236, 131)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Settings"
        '
        'cbxPort
        '
        Me.cbxPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPort.Enabled = False
        Me.cbxPort.FormattingEnabled = True
        Me.cbxPort.Items.AddRange(New Object() {"HTTP", "HTTPS"})
        Me.cbxPort.Location = New System.Drawing.Point(118, 46)
        Me.cbxPort.Name = "cbxPort"
        Me.cbxPort.Size = New System.Drawing.Size(56, 21)
        Me.cbxPort.TabIndex = 1
        '
        'btnApply
        '
        Me.btnApply.Enabled = False
        Me.btnApply.Location = New System.Drawing.Point(118, 101)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(112, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "ES IP address"
        '
        'txtSetESIP
        '
        Me.txtSetESIP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSetESIP.Enabled = False
        Me.txtSetESIP.Location = New System.Drawing.Point(118, 18)
        Me.txtSetESIP.Name = "txtSetESIP"
        Me.txtSetESIP.Size = New System.Drawing.Size(112, 22)
        Me.txtSetESIP.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "ES port"
        '
        'txtSetESPort
        '
        Me.txtSetESPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSetESPort.Enabled = False
        Me.txtSetESPort.Location = New System.Drawing.Point(181, 46)
        Me.txtSetESPort.Name = "txtSetESPort"
        Me.txtSetESPort.Size = New System.Drawing.Size(49, 22)
        Me.txtSetESPort.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Agent Log level"
        '
        'cbxLogLevel
        '
        Me.cbxLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLogLevel.Enabled = False
        Me.cbxLogLevel.FormattingEnabled = True
        Me.cbxLogLevel.Items.AddRange(New Object() {"FATAL", "ERROR", "WARN", "INFO", "DEBUG"})
        Me.cbxLogLevel.Location = New System.Drawing.Point(118, 74)
        Me.cbxLogLevel.Name = "cbxLogLevel"
        Me.cbxLogLevel.Size = New System.Drawing.Size(112, 21)
        Me.cbxLogLevel.TabIndex = 3
        '
        'tp02
        '
        Me.tp02.Controls.Add(Me.GroupBox4)
        Me.tp02.Controls.Add(Me.GroupBox2)
        Me.tp02.Location = New System.Drawing.Point(4, 22)
        Me.tp02.Name = "tp02"
        Me.tp02.Padding = New System.Windows.Forms.Padding(3)
        Me.tp02.Size = New System.Drawing.Size(248, 367)
        Me.tp02.TabIndex = 1
        Me.tp02.Text = "Database"
        Me.tp02.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnLogSqlServerInformation)
        Me.GroupBox4.Controls.Add(Me.btnLogSqlTop10Alr)
        Me.GroupBox4.Controls.Add(Me.btnLogSqlEventAlarmLast)
        Me.GroupBox4.Controls.Add(Me.btnLogSqlEventSequence)
        Me.GroupBox4.Controls.Add(Me.btnLogSqlLastLogged)
        Me.GroupBox4.Controls.Add(Me.btnLogSqlFirstLogged)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 151)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(236, 200)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Queries"
        '
        'btnLogSqlServerInformation
        '
        Me.btnLogSqlServerInformation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogSqlServerInformation.Enabled = False
        Me.btnLogSqlServerInformation.Location = New System.Drawing.Point(6, 21)
        Me.btnLogSqlServerInformation.Name = "btnLogSqlServerInformation"
        Me.btnLogSqlServerInformation.Size = New System.Drawing.Size(224, 23)
        Me.btnLogSqlServerInformation.TabIndex = 0
        Me.btnLogSqlServerInformation.Text = "SQL Server Information"
        Me.btnLogSqlServerInformation.UseVisualStyleBackColor = True
        '
        'btnLogSqlTop10Alr
        '
        Me.btnLogSqlTop10Alr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogSqlTop10Alr.Enabled = False
        Me.btnLogSqlTop10Alr.Location = New System.Drawing.Point(6, 166)
        Me.btnLogSqlTop10Alr.Name = "btnLogSqlTop10Alr"
        Me.btnLogSqlTop10Alr.Size = New System.Drawing.Size(224, 23)
        Me.btnLogSqlTop10Alr.TabIndex = 5
        Me.btnLogSqlTop10Alr.Text = "Top alarms"
        Me.btnLogSqlTop10Alr.UseVisualStyleBackColor = True
        '
        'btnLogSqlEventAlarmLast
        '
        Me.btnLogSqlEventAlarmLast.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogSqlEventAlarmLast.Enabled = False
        Me.btnLogSqlEventAlarmLast.Location = New System.Drawing.Point(6, 137)
        Me.btnLogSqlEventAlarmLast.Name = "btnLogSqlEventAlarmLast"
        Me.btnLogSqlEventAlarmLast.Size = New System.Drawing.Size(224, 23)
        Me.btnLogSqlEventAlarmLast.TabIndex = 4
        Me.btnLogSqlEventAlarmLast.Text = "Event and alarm records information"
        Me.btnLogSqlEventAlarmLast.UseVisualStyleBackColor = True
        '
        'btnLogSqlEventSequence
        '
        Me.btnLogSqlEventSequence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogSqlEventSequence.Enabled = False
        Me.btnLogSqlEventSequence.Location = New System.Drawing.Point(6, 108)
        Me.btnLogSqlEventSequence.Name = "btnLogSqlEventSequence"
        Me.btnLogSqlEventSequence.Size = New System.Drawing.Size(224, 23)
        Me.btnLogSqlEventSequence.TabIndex = 3
        Me.btnLogSqlEventSequence.Text = "Check event sequence number gaps"
        Me.btnLogSqlEventSequence.UseVisualStyleBackColor = True
        '
        'btnLogSqlLastLogged
        '
        Me.btnLogSqlLastLogged.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogSqlLastLogged.Enabled = False
        Me.btnLogSqlLastLogged.Location = New System.Drawing.Point(6, 79)
        Me.btnLogSqlLastLogged.Name = "btnLogSqlLastLogged"
        Me.btnLogSqlLastLogged.Size = New System.Drawing.Size(224, 23)
        Me.btnLogSqlLastLogged.TabIndex = 2
        Me.btnLogSqlLastLogged.Text = "Last time stamp for each log (Slow)"
        Me.btnLogSqlLastLogged.UseVisualStyleBackColor = True
        '
        'btnLogSqlFirstLogged
        '
        Me.btnLogSqlFirstLogged.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogSqlFirstLogged.Enabled = False
        Me.btnLogSqlFirstLogged.Location = New System.Drawing.Point(6, 50)
        Me.btnLogSqlFirstLogged.Name = "btnLogSqlFirstLogged"
        Me.btnLogSqlFirstLogged.Size = New System.Drawing.Size(224, 23)
        Me.btnLogSqlFirstLogged.TabIndex = 1
        Me.btnLogSqlFirstLogged.Text = "First time stamp for each log (Slow)"
        Me.btnLogSqlFirstLogged.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlRefLogVal)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlMeters)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlLogVal)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlEntity)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlRep)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlServ)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlEvt)
        Me.GroupBox2.Controls.Add(Me.btnLogSqlEvtLog)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(236, 139)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tables"
        '
        'btnLogSqlRefLogVal
        '
        Me.btnLogSqlRefLogVal.Enabled = False
        Me.btnLogSqlRefLogVal.Location = New System.Drawing.Point(121, 108)
        Me.btnLogSqlRefLogVal.Name = "btnLogSqlRefLogVal"
        Me.btnLogSqlRefLogVal.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlRefLogVal.TabIndex = 6
        Me.btnLogSqlRefLogVal.Text = "Ref. Log Values"
        Me.btnLogSqlRefLogVal.UseVisualStyleBackColor = True
        '
        'btnLogSqlMeters
        '
        Me.btnLogSqlMeters.Enabled = False
        Me.btnLogSqlMeters.Location = New System.Drawing.Point(6, 108)
        Me.btnLogSqlMeters.Name = "btnLogSqlMeters"
        Me.btnLogSqlMeters.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlMeters.TabIndex = 6
        Me.btnLogSqlMeters.Text = "Meters"
        Me.btnLogSqlMeters.UseVisualStyleBackColor = True
        '
        'btnLogSqlLogVal
        '
        Me.btnLogSqlLogVal.Enabled = False
        Me.btnLogSqlLogVal.Location = New System.Drawing.Point(121, 79)
        Me.btnLogSqlLogVal.Name = "btnLogSqlLogVal"
        Me.btnLogSqlLogVal.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlLogVal.TabIndex = 5
        Me.btnLogSqlLogVal.Text = "Log Values"
        Me.btnLogSqlLogVal.UseVisualStyleBackColor = True
        '
        'btnLogSqlEntity
        '
        Me.btnLogSqlEntity.Enabled = False
        Me.btnLogSqlEntity.Location = New System.Drawing.Point(6, 79)
        Me.btnLogSqlEntity.Name = "btnLogSqlEntity"
        Me.btnLogSqlEntity.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlEntity.TabIndex = 4
        Me.btnLogSqlEntity.Text = "Entity Data"
        Me.btnLogSqlEntity.UseVisualStyleBackColor = True
        '
        'btnLogSqlRep
        '
        Me.btnLogSqlRep.Enabled = False
        Me.btnLogSqlRep.Location = New System.Drawing.Point(121, 21)
        Me.btnLogSqlRep.Name = "btnLogSqlRep"
        Me.btnLogSqlRep.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlRep.TabIndex = 1
        Me.btnLogSqlRep.Text = "Reports"
        Me.btnLogSqlRep.UseVisualStyleBackColor = True
        '
        'btnLogSqlServ
        '
        Me.btnLogSqlServ.Enabled = False
        Me.btnLogSqlServ.Location = New System.Drawing.Point(6, 21)
        Me.btnLogSqlServ.Name = "btnLogSqlServ"
        Me.btnLogSqlServ.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlServ.TabIndex = 0
        Me.btnLogSqlServ.Text = "Servers"
        Me.btnLogSqlServ.UseVisualStyleBackColor = True
        '
        'btnLogSqlEvt
        '
        Me.btnLogSqlEvt.Enabled = False
        Me.btnLogSqlEvt.Location = New System.Drawing.Point(121, 50)
        Me.btnLogSqlEvt.Name = "btnLogSqlEvt"
        Me.btnLogSqlEvt.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlEvt.TabIndex = 3
        Me.btnLogSqlEvt.Text = "Events"
        Me.btnLogSqlEvt.UseVisualStyleBackColor = True
        '
        'btnLogSqlEvtLog
        '
        Me.btnLogSqlEvtLog.Enabled = False
        Me.btnLogSqlEvtLog.Location = New System.Drawing.Point(6, 50)
        Me.btnLogSqlEvtLog.Name = "btnLogSqlEvtLog"
        Me.btnLogSqlEvtLog.Size = New System.Drawing.Size(109, 23)
        Me.btnLogSqlEvtLog.TabIndex = 2
        Me.btnLogSqlEvtLog.Text = "Event Logs"
        Me.btnLogSqlEvtLog.UseVisualStyleBackColor = True
        '
        'tp04
        '
        Me.tp04.Controls.Add(Me.btnFixAddIUSR)
        Me.tp04.Controls.Add(Me.btnFixAppuserPermission)
        Me.tp04.Controls.Add(Me.btnFixIndexOutOfRange)
        Me.tp04.Controls.Add(Me.btnFixDeleteDuplicateEvents)
        Me.tp04.Controls.Add(Me.btnFixEventsNotUpdating)
        Me.tp04.Controls.Add(Me.btnFixUpdateBase)
        Me.tp04.Controls.Add(Me.btnFixAppPool)
        Me.tp04.Controls.Add(Me.btnFixSPUpdate)
        Me.tp04.Controls.Add(Me.btnFixEntityDelete)
        Me.tp04.Controls.Add(Me.btnFixEntityUpdate)
        Me.tp04.Controls.Add(Me.btnFixUpdateValue)
        Me.tp04.Controls.Add(Me.btnFixResyncRep)
        Me.tp04.Location = New System.Drawing.Point(4, 22)
        Me.tp04.Name = "tp04"
        Me.tp04.Padding = New System.Windows.Forms.Padding(3)
        Me.tp04.Size = New System.Drawing.Size(248, 367)
        Me.tp04.TabIndex = 3
        Me.tp04.Text = "Fixes"
        Me.tp04.UseVisualStyleBackColor = True
        '
        'btnFixAddIUSR
        '
        Me.btnFixAddIUSR.Enabled = False
        Me.btnFixAddIUSR.Location = New System.Drawing.Point(6, 267)
        Me.btnFixAddIUSR.Name = "btnFixAddIUSR"
        Me.btnFixAddIUSR.Size = New System.Drawing.Size(236, 23)
        Me.btnFixAddIUSR.TabIndex = 9
        Me.btnFixAddIUSR.Text = "Give access to 'NT AUTHORITY\IUSR'"
        Me.btnFixAddIUSR.UseVisualStyleBackColor = True
        '
        'btnFixAppuserPermission
        '
        Me.btnFixAppuserPermission.Enabled = False
        Me.btnFixAppuserPermission.Location = New System.Drawing.Point(6, 238)
        Me.btnFixAppuserPermission.Name = "btnFixAppuserPermission"
        Me.btnFixAppuserPermission.Size = New System.Drawing.Size(236, 23)
        Me.btnFixAppuserPermission.TabIndex = 8
        Me.btnFixAppuserPermission.Text = "Appuser not having correct permissions"
        Me.btnFixAppuserPermission.UseVisualStyleBackColor = True
        '
        'btnFixIndexOutOfRange
        '
        Me.btnFixIndexOutOfRange.Enabled = False
        Me.btnFixIndexOutOfRange.Location = New System.Drawing.Point(6, 209)
        Me.btnFixIndexOutOfRange.Name = "btnFixIndexOutOfRange"
        Me.btnFixIndexOutOfRange.Size = New System.Drawing.Size(236, 23)
        Me.btnFixIndexOutOfRange.TabIndex = 7
        Me.btnFixIndexOutOfRange.Text = "Index out of range when logging in"
        Me.btnFixIndexOutOfRange.UseVisualStyleBackColor = True
        '
        'btnFixDeleteDuplicateEvents
        '
        Me.btnFixDeleteDuplicateEvents.Enabled = False
        Me.btnFixDeleteDuplicateEvents.Location = New System.Drawing.Point(6, 180)
        Me.btnFixDeleteDuplicateEvents.Name = "btnFixDeleteDuplicateEvents"
        Me.btnFixDeleteDuplicateEvents.Size = New System.Drawing.Size(236, 23)
        Me.btnFixDeleteDuplicateEvents.TabIndex = 6
        Me.btnFixDeleteDuplicateEvents.Text = "Delete duplicate alarm events"
        Me.btnFixDeleteDuplicateEvents.UseVisualStyleBackColor = True
        '
        'btnFixEventsNotUpdating
        '
        Me.btnFixEventsNotUpdating.Enabled = False
        Me.btnFixEventsNotUpdating.Location = New System.Drawing.Point(6, 151)
        Me.btnFixEventsNotUpdating.Name = "btnFixEventsNotUpdating"
        Me.btnFixEventsNotUpdating.Size = New System.Drawing.Size(236, 23)
        Me.btnFixEventsNotUpdating.TabIndex = 5
        Me.btnFixEventsNotUpdating.Text = "Events not updating"
        Me.btnFixEventsNotUpdating.UseVisualStyleBackColor = True
        '
        'btnFixUpdateBase
        '
        Me.btnFixUpdateBase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixUpdateBase.Enabled = False
        Me.btnFixUpdateBase.Location = New System.Drawing.Point(6, 35)
        Me.btnFixUpdateBase.Name = "btnFixUpdateBase"
        Me.btnFixUpdateBase.Size = New System.Drawing.Size(236, 23)
        Me.btnFixUpdateBase.TabIndex = 1
        Me.btnFixUpdateBase.Text = "Update base values"
        Me.btnFixUpdateBase.UseVisualStyleBackColor = True
        '
        'btnFixAppPool
        '
        Me.btnFixAppPool.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixAppPool.Enabled = False
        Me.btnFixAppPool.Location = New System.Drawing.Point(6, 296)
        Me.btnFixAppPool.Name = "btnFixAppPool"
        Me.btnFixAppPool.Size = New System.Drawing.Size(236, 23)
        Me.btnFixAppPool.TabIndex = 10
        Me.btnFixAppPool.Text = "Reset application pools .NET version"
        Me.btnFixAppPool.UseVisualStyleBackColor = True
        '
        'btnFixSPUpdate
        '
        Me.btnFixSPUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixSPUpdate.Enabled = False
        Me.btnFixSPUpdate.Location = New System.Drawing.Point(6, 325)
        Me.btnFixSPUpdate.Name = "btnFixSPUpdate"
        Me.btnFixSPUpdate.Size = New System.Drawing.Size(236, 23)
        Me.btnFixSPUpdate.TabIndex = 11
        Me.btnFixSPUpdate.Text = "Apply SQL database hotfix file"
        Me.btnFixSPUpdate.UseVisualStyleBackColor = True
        '
        'btnFixEntityDelete
        '
        Me.btnFixEntityDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixEntityDelete.Enabled = False
        Me.btnFixEntityDelete.Location = New System.Drawing.Point(3, 122)
        Me.btnFixEntityDelete.Name = "btnFixEntityDelete"
        Me.btnFixEntityDelete.Size = New System.Drawing.Size(236, 23)
        Me.btnFixEntityDelete.TabIndex = 4
        Me.btnFixEntityDelete.Text = "Delete invalid entity data"
        Me.btnFixEntityDelete.UseVisualStyleBackColor = True
        '
        'btnFixEntityUpdate
        '
        Me.btnFixEntityUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixEntityUpdate.Enabled = False
        Me.btnFixEntityUpdate.Location = New System.Drawing.Point(6, 93)
        Me.btnFixEntityUpdate.Name = "btnFixEntityUpdate"
        Me.btnFixEntityUpdate.Size = New System.Drawing.Size(236, 23)
        Me.btnFixEntityUpdate.TabIndex = 3
        Me.btnFixEntityUpdate.Text = "Perform entity data update"
        Me.btnFixEntityUpdate.UseVisualStyleBackColor = True
        '
        'btnFixUpdateValue
        '
        Me.btnFixUpdateValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixUpdateValue.Enabled = False
        Me.btnFixUpdateValue.Location = New System.Drawing.Point(6, 64)
        Me.btnFixUpdateValue.Name = "btnFixUpdateValue"
        Me.btnFixUpdateValue.Size = New System.Drawing.Size(236, 23)
        Me.btnFixUpdateValue.TabIndex = 2
        Me.btnFixUpdateValue.Text = "Update log values"
        Me.btnFixUpdateValue.UseVisualStyleBackColor = True
        '
        'btnFixResyncRep
        '
        Me.btnFixResyncRep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixResyncRep.Enabled = False
        Me.btnFixResyncRep.Location = New System.Drawing.Point(6, 6)
        Me.btnFixResyncRep.Name = "btnFixResyncRep"
        Me.btnFixResyncRep.Size = New System.Drawing.Size(236, 23)
        Me.btnFixResyncRep.TabIndex = 0
        Me.btnFixResyncRep.Text = "Resync reports to Enterprise Server"
        Me.btnFixResyncRep.UseVisualStyleBackColor = True
        '
        'tp05
        '
        Me.tp05.Controls.Add(Me.Label7)
        Me.tp05.Controls.Add(Me.Label6)
        Me.tp05.Controls.Add(Me.Label5)
        Me.tp05.Controls.Add(Me.Label4)
        Me.tp05.Controls.Add(Me.btnMaintDelEtLogRecords)
        Me.tp05.Controls.Add(Me.btnMaintDelMeter)
        Me.tp05.Controls.Add(Me.btnMaintDelServ)
        Me.tp05.Controls.Add(Me.btnMaintShrink)
        Me.tp05.Controls.Add(Me.btnMaintDefrag)
        Me.tp05.Controls.Add(Me.btnMaintDelEventOlderThan)
        Me.tp05.Controls.Add(Me.btnMaintDelFutureEvents)
        Me.tp05.Controls.Add(Me.btnMaintResLogVal)
        Me.tp05.Controls.Add(Me.btnMaintDelReport)
        Me.tp05.Controls.Add(Me.btnMaintDelEtLog)
        Me.tp05.Location = New System.Drawing.Point(4, 22)
        Me.tp05.Name = "tp05"
        Me.tp05.Padding = New System.Windows.Forms.Padding(3)
        Me.tp05.Size = New System.Drawing.Size(248, 367)
        Me.tp05.TabIndex = 4
        Me.tp05.Text = "Maintenance"
        Me.tp05.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 289)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Events"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Trend Logs"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Objects"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "SQL Server"
        '
        'btnMaintDelEtLogRecords
        '
        Me.btnMaintDelEtLogRecords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelEtLogRecords.Enabled = False
        Me.btnMaintDelEtLogRecords.Location = New System.Drawing.Point(6, 229)
        Me.btnMaintDelEtLogRecords.Name = "btnMaintDelEtLogRecords"
        Me.btnMaintDelEtLogRecords.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelEtLogRecords.TabIndex = 6
        Me.btnMaintDelEtLogRecords.Text = "Delete extended trendlog records"
        Me.btnMaintDelEtLogRecords.UseVisualStyleBackColor = True
        '
        'btnMaintDelMeter
        '
        Me.btnMaintDelMeter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelMeter.Enabled = False
        Me.btnMaintDelMeter.Location = New System.Drawing.Point(6, 153)
        Me.btnMaintDelMeter.Name = "btnMaintDelMeter"
        Me.btnMaintDelMeter.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelMeter.TabIndex = 4
        Me.btnMaintDelMeter.Text = "Delete meter reference"
        Me.btnMaintDelMeter.UseVisualStyleBackColor = True
        '
        'btnMaintDelServ
        '
        Me.btnMaintDelServ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelServ.Enabled = False
        Me.btnMaintDelServ.Location = New System.Drawing.Point(6, 124)
        Me.btnMaintDelServ.Name = "btnMaintDelServ"
        Me.btnMaintDelServ.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelServ.TabIndex = 3
        Me.btnMaintDelServ.Text = "Delete server reference"
        Me.btnMaintDelServ.UseVisualStyleBackColor = True
        '
        'btnMaintShrink
        '
        Me.btnMaintShrink.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintShrink.Enabled = False
        Me.btnMaintShrink.Location = New System.Drawing.Point(3, 48)
        Me.btnMaintShrink.Name = "btnMaintShrink"
        Me.btnMaintShrink.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintShrink.TabIndex = 1
        Me.btnMaintShrink.Text = "Shrink SQL database files (Slow)"
        Me.btnMaintShrink.UseVisualStyleBackColor = True
        '
        'btnMaintDefrag
        '
        Me.btnMaintDefrag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDefrag.Enabled = False
        Me.btnMaintDefrag.Location = New System.Drawing.Point(3, 19)
        Me.btnMaintDefrag.Name = "btnMaintDefrag"
        Me.btnMaintDefrag.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDefrag.TabIndex = 0
        Me.btnMaintDefrag.Text = "Reindex all tables (Slow)"
        Me.btnMaintDefrag.UseVisualStyleBackColor = True
        '
        'btnMaintDelEventOlderThan
        '
        Me.btnMaintDelEventOlderThan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelEventOlderThan.Enabled = False
        Me.btnMaintDelEventOlderThan.Location = New System.Drawing.Point(6, 334)
        Me.btnMaintDelEventOlderThan.Name = "btnMaintDelEventOlderThan"
        Me.btnMaintDelEventOlderThan.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelEventOlderThan.TabIndex = 9
        Me.btnMaintDelEventOlderThan.Text = "Delete events and alarms older than..."
        Me.btnMaintDelEventOlderThan.UseVisualStyleBackColor = True
        '
        'btnMaintDelFutureEvents
        '
        Me.btnMaintDelFutureEvents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelFutureEvents.Enabled = False
        Me.btnMaintDelFutureEvents.Location = New System.Drawing.Point(6, 305)
        Me.btnMaintDelFutureEvents.Name = "btnMaintDelFutureEvents"
        Me.btnMaintDelFutureEvents.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelFutureEvents.TabIndex = 8
        Me.btnMaintDelFutureEvents.Text = "Delete future events, alarms and trends"
        Me.btnMaintDelFutureEvents.UseVisualStyleBackColor = True
        '
        'btnMaintResLogVal
        '
        Me.btnMaintResLogVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintResLogVal.Enabled = False
        Me.btnMaintResLogVal.Location = New System.Drawing.Point(6, 258)
        Me.btnMaintResLogVal.Name = "btnMaintResLogVal"
        Me.btnMaintResLogVal.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintResLogVal.TabIndex = 7
        Me.btnMaintResLogVal.Text = "Reset extended trendlog values"
        Me.btnMaintResLogVal.UseVisualStyleBackColor = True
        '
        'btnMaintDelReport
        '
        Me.btnMaintDelReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelReport.Enabled = False
        Me.btnMaintDelReport.Location = New System.Drawing.Point(6, 95)
        Me.btnMaintDelReport.Name = "btnMaintDelReport"
        Me.btnMaintDelReport.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelReport.TabIndex = 2
        Me.btnMaintDelReport.Text = "Delete report reference"
        Me.btnMaintDelReport.UseVisualStyleBackColor = True
        '
        'btnMaintDelEtLog
        '
        Me.btnMaintDelEtLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaintDelEtLog.Enabled = False
        Me.btnMaintDelEtLog.Location = New System.Drawing.Point(6, 200)
        Me.btnMaintDelEtLog.Name = "btnMaintDelEtLog"
        Me.btnMaintDelEtLog.Size = New System.Drawing.Size(236, 23)
        Me.btnMaintDelEtLog.TabIndex = 5
        Me.btnMaintDelEtLog.Text = "Delete extended trendlog"
        Me.btnMaintDelEtLog.UseVisualStyleBackColor = True
        '
        'servCtrl
        '
        Try
            Me.servCtrl.ServiceName = "StruxureWare Reporting Agent"
        Catch ex As NotImplementedException 'Mono has no Windows service control; the service buttons end in their own handling
        End Try
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(193, 426)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'dlgFolderBrowser
        '
        Me.dlgFolderBrowser.Description = "Select the folder where you want to copy the log files to"
        '
        'bgwSql
        '
        Me.bgwSql.WorkerReportsProgress = True
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.DefaultExt = "sql"
        Me.dlgOpenFile.Filter = "SQL files|*.sql"
        Me.dlgOpenFile.RestoreDirectory = True
        Me.dlgOpenFile.Title = "Select the SQL database hotfix file"
        '
        'dlgSaveDebug
        '
        Me.dlgSaveDebug.DefaultExt = "zip"
        Me.dlgSaveDebug.FileName = "EVBETIX Reports Debug Information"
        Me.dlgSaveDebug.Filter = "zip file|*.zip"
        Me.dlgSaveDebug.Title = "Save debug information"
        '
        'bgwGetDebug
        '
        Me.bgwGetDebug.WorkerReportsProgress = True
        '
        'lblTestOutput
        '
        Me.lblTestOutput.AutoSize = True
        Me.lblTestOutput.Location = New System.Drawing.Point(9, 421)
        Me.lblTestOutput.Name = "lblTestOutput"
        Me.lblTestOutput.Size = New System.Drawing.Size(0, 13)
        Me.lblTestOutput.TabIndex = 4
        '
        'frmBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(280, 474)
        Me.Controls.Add(Me.lblTestOutput)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.tpX)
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
        Me.Text = "EVBETIX Reports Agent Config"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.tpX.ResumeLayout(False)
        Me.tp01.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.grpServCtrl.ResumeLayout(False)
        Me.grpServCtrl.PerformLayout()
        CType(Me.imgReg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgStop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tp02.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.tp04.ResumeLayout(False)
        Me.tp05.ResumeLayout(False)
        Me.tp05.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tpX As System.Windows.Forms.TabControl
    Friend WithEvents tp01 As System.Windows.Forms.TabPage
    Friend WithEvents tp02 As System.Windows.Forms.TabPage
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents servCtrl As System.ServiceProcess.ServiceController
    Friend WithEvents servTim As System.Windows.Forms.Timer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSetESPort As System.Windows.Forms.TextBox
    Friend WithEvents txtSetESIP As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents dlgFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnLogSqlRep As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlServ As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlEvt As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlEvtLog As System.Windows.Forms.Button
    Friend WithEvents bgwSql As System.ComponentModel.BackgroundWorker
    Friend WithEvents tp04 As System.Windows.Forms.TabPage
    Friend WithEvents btnFixEntityUpdate As System.Windows.Forms.Button
    Friend WithEvents btnFixUpdateValue As System.Windows.Forms.Button
    Friend WithEvents btnFixResyncRep As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlMeters As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlLogVal As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlEntity As System.Windows.Forms.Button
    Friend WithEvents LinkstToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebServiceURLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportManagerURLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLogOpen As System.Windows.Forms.Button
    Friend WithEvents btnLogCopy As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxLogLevel As System.Windows.Forms.ComboBox
    Friend WithEvents btnLogSqlRefLogVal As System.Windows.Forms.Button
    Friend WithEvents btnFixUpdateBase As System.Windows.Forms.Button
    Friend WithEvents btnFixSPUpdate As System.Windows.Forms.Button
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnFixAppPool As System.Windows.Forms.Button
    Friend WithEvents grpServCtrl As System.Windows.Forms.GroupBox
    Friend WithEvents imgReg As System.Windows.Forms.PictureBox
    Friend WithEvents imgWait As System.Windows.Forms.PictureBox
    Friend WithEvents imgStop As System.Windows.Forms.PictureBox
    Friend WithEvents btnServReg As System.Windows.Forms.Button
    Friend WithEvents btnServStop As System.Windows.Forms.Button
    Friend WithEvents btnServStart As System.Windows.Forms.Button
    Friend WithEvents imgStart As System.Windows.Forms.PictureBox
    Friend WithEvents btnFixEventsNotUpdating As System.Windows.Forms.Button
    Friend WithEvents btnFixIndexOutOfRange As System.Windows.Forms.Button
    Friend WithEvents btnFixAppuserPermission As System.Windows.Forms.Button
    Friend WithEvents btnFixAddIUSR As System.Windows.Forms.Button
    Friend WithEvents WebReportsAdministratorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLogSqlEventSequence As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlFirstLogged As System.Windows.Forms.Button
    Friend WithEvents btnLogLive As System.Windows.Forms.Button
    Friend WithEvents btnFixDeleteDuplicateEvents As System.Windows.Forms.Button
    Friend WithEvents btnLogAnalyze As System.Windows.Forms.Button
    Friend WithEvents tp05 As System.Windows.Forms.TabPage
    Friend WithEvents btnMaintResLogVal As System.Windows.Forms.Button
    Friend WithEvents btnMaintDelReport As System.Windows.Forms.Button
    Friend WithEvents btnMaintDelEtLog As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlEventAlarmLast As System.Windows.Forms.Button
    Friend WithEvents btnMaintDelFutureEvents As System.Windows.Forms.Button
    Friend WithEvents btnMaintDelEventOlderThan As System.Windows.Forms.Button
    Friend WithEvents btnMaintShrink As System.Windows.Forms.Button
    Friend WithEvents btnMaintDefrag As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetDebugInformation As System.Windows.Forms.Button
    Friend WithEvents dlgSaveDebug As System.Windows.Forms.SaveFileDialog
    Friend WithEvents bgwGetDebug As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnLogSqlTop10Alr As System.Windows.Forms.Button
    Friend WithEvents lblTestOutput As System.Windows.Forms.Label
    Friend WithEvents btnLogSqlServerInformation As System.Windows.Forms.Button
    Friend WithEvents btnMaintDelServ As System.Windows.Forms.Button
    Friend WithEvents btnMaintDelEtLogRecords As System.Windows.Forms.Button
    Friend WithEvents btnLogSqlLastLogged As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnMaintDelMeter As System.Windows.Forms.Button
    Friend WithEvents cbxPort As System.Windows.Forms.ComboBox
    Friend WithEvents btnFixEntityDelete As System.Windows.Forms.Button

End Class
