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
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pgBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegExToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegexMatchTracerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegExLabNETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WorkingFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.grpCon = New System.Windows.Forms.GroupBox()
        Me.chkInclude = New System.Windows.Forms.CheckBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtHttpsPort = New System.Windows.Forms.TextBox()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpRepl = New System.Windows.Forms.GroupBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.cbxReplaces = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.chkRegEx = New System.Windows.Forms.CheckBox()
        Me.rbnCust = New System.Windows.Forms.RadioButton()
        Me.rbnMultiple = New System.Windows.Forms.RadioButton()
        Me.rbnReplaces = New System.Windows.Forms.RadioButton()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.rbnDryRun = New System.Windows.Forms.RadioButton()
        Me.rbnExecute = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        Me.lblCurOpTitle = New System.Windows.Forms.Label()
        Me.timChk = New System.Windows.Forms.Timer(Me.components)
        Me.lblCurOp = New System.Windows.Forms.Label()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.grpCon.SuspendLayout()
        Me.grpRepl.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pgBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 552)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(880, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pgBar
        '
        Me.pgBar.MarqueeAnimationSpeed = 10
        Me.pgBar.Name = "pgBar"
        Me.pgBar.Size = New System.Drawing.Size(875, 16)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.RegExToolsToolStripMenuItem, Me.WorkingFolderToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(880, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'RegExToolsToolStripMenuItem
        '
        Me.RegExToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RegexMatchTracerToolStripMenuItem, Me.RegExLabNETToolStripMenuItem})
        Me.RegExToolsToolStripMenuItem.Name = "RegExToolsToolStripMenuItem"
        Me.RegExToolsToolStripMenuItem.Size = New System.Drawing.Size(82, 20)
        Me.RegExToolsToolStripMenuItem.Text = "RegEx Tools"
        '
        'RegexMatchTracerToolStripMenuItem
        '
        Me.RegexMatchTracerToolStripMenuItem.Name = "RegexMatchTracerToolStripMenuItem"
        Me.RegexMatchTracerToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.RegexMatchTracerToolStripMenuItem.Text = "RegEx Match Tracer"
        '
        'RegExLabNETToolStripMenuItem
        '
        Me.RegExLabNETToolStripMenuItem.Name = "RegExLabNETToolStripMenuItem"
        Me.RegExLabNETToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.RegExLabNETToolStripMenuItem.Text = "RegEx Lab .NET"
        '
        'WorkingFolderToolStripMenuItem
        '
        Me.WorkingFolderToolStripMenuItem.Name = "WorkingFolderToolStripMenuItem"
        Me.WorkingFolderToolStripMenuItem.Size = New System.Drawing.Size(83, 20)
        Me.WorkingFolderToolStripMenuItem.Text = "Work Folder"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'grpCon
        '
        Me.grpCon.BackColor = System.Drawing.Color.Transparent
        Me.grpCon.Controls.Add(Me.chkInclude)
        Me.grpCon.Controls.Add(Me.txtPassword)
        Me.grpCon.Controls.Add(Me.Label7)
        Me.grpCon.Controls.Add(Me.Label3)
        Me.grpCon.Controls.Add(Me.txtUsername)
        Me.grpCon.Controls.Add(Me.Label2)
        Me.grpCon.Controls.Add(Me.txtHttpsPort)
        Me.grpCon.Controls.Add(Me.txtServer)
        Me.grpCon.Controls.Add(Me.Label4)
        Me.grpCon.Controls.Add(Me.Label1)
        Me.grpCon.Location = New System.Drawing.Point(12, 27)
        Me.grpCon.Name = "grpCon"
        Me.grpCon.Size = New System.Drawing.Size(198, 150)
        Me.grpCon.TabIndex = 0
        Me.grpCon.TabStop = False
        Me.grpCon.Text = "Connection details"
        '
        'chkInclude
        '
        Me.chkInclude.AutoSize = True
        Me.chkInclude.Checked = True
        Me.chkInclude.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInclude.Location = New System.Drawing.Point(88, 125)
        Me.chkInclude.Name = "chkInclude"
        Me.chkInclude.Size = New System.Drawing.Size(64, 17)
        Me.chkInclude.TabIndex = 4
        Me.chkInclude.Text = "Include"
        Me.chkInclude.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(88, 97)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(104, 22)
        Me.txtPassword.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Sub Servers"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Password"
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(88, 71)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(104, 22)
        Me.txtUsername.TabIndex = 2
        Me.txtUsername.Text = "admin"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Username"
        '
        'txtHttpsPort
        '
        Me.txtHttpsPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHttpsPort.Location = New System.Drawing.Point(88, 45)
        Me.txtHttpsPort.Name = "txtHttpsPort"
        Me.txtHttpsPort.Size = New System.Drawing.Size(104, 22)
        Me.txtHttpsPort.TabIndex = 1
        Me.txtHttpsPort.Text = "443"
        '
        'txtServer
        '
        Me.txtServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServer.Location = New System.Drawing.Point(88, 19)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(104, 22)
        Me.txtServer.TabIndex = 0
        Me.txtServer.Text = "localhost"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "HTTPS port"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server"
        '
        'grpRepl
        '
        Me.grpRepl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRepl.BackColor = System.Drawing.Color.Transparent
        Me.grpRepl.Controls.Add(Me.btnSelect)
        Me.grpRepl.Controls.Add(Me.cbxReplaces)
        Me.grpRepl.Controls.Add(Me.Label6)
        Me.grpRepl.Controls.Add(Me.Label5)
        Me.grpRepl.Controls.Add(Me.txtReplace)
        Me.grpRepl.Controls.Add(Me.txtSearch)
        Me.grpRepl.Controls.Add(Me.chkRegEx)
        Me.grpRepl.Controls.Add(Me.rbnCust)
        Me.grpRepl.Controls.Add(Me.rbnMultiple)
        Me.grpRepl.Controls.Add(Me.rbnReplaces)
        Me.grpRepl.Location = New System.Drawing.Point(216, 27)
        Me.grpRepl.Name = "grpRepl"
        Me.grpRepl.Size = New System.Drawing.Size(652, 150)
        Me.grpRepl.TabIndex = 1
        Me.grpRepl.TabStop = False
        Me.grpRepl.Text = "Replaces"
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(201, 123)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(124, 21)
        Me.btnSelect.TabIndex = 7
        Me.btnSelect.Text = "Select from library"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'cbxReplaces
        '
        Me.cbxReplaces.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxReplaces.Enabled = False
        Me.cbxReplaces.FormattingEnabled = True
        Me.cbxReplaces.Location = New System.Drawing.Point(201, 97)
        Me.cbxReplaces.Name = "cbxReplaces"
        Me.cbxReplaces.Size = New System.Drawing.Size(445, 21)
        Me.cbxReplaces.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(148, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Replace"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(154, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Search"
        '
        'txtReplace
        '
        Me.txtReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReplace.Enabled = False
        Me.txtReplace.Location = New System.Drawing.Point(201, 48)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(445, 22)
        Me.txtReplace.TabIndex = 4
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Enabled = False
        Me.txtSearch.Location = New System.Drawing.Point(201, 22)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(445, 22)
        Me.txtSearch.TabIndex = 3
        '
        'chkRegEx
        '
        Me.chkRegEx.AutoSize = True
        Me.chkRegEx.Enabled = False
        Me.chkRegEx.Location = New System.Drawing.Point(201, 74)
        Me.chkRegEx.Name = "chkRegEx"
        Me.chkRegEx.Size = New System.Drawing.Size(124, 17)
        Me.chkRegEx.TabIndex = 5
        Me.chkRegEx.TabStop = False
        Me.chkRegEx.Text = "Regular Expression"
        Me.chkRegEx.UseVisualStyleBackColor = True
        '
        'rbnCust
        '
        Me.rbnCust.AutoSize = True
        Me.rbnCust.Checked = True
        Me.rbnCust.Location = New System.Drawing.Point(6, 23)
        Me.rbnCust.Name = "rbnCust"
        Me.rbnCust.Size = New System.Drawing.Size(64, 17)
        Me.rbnCust.TabIndex = 0
        Me.rbnCust.TabStop = True
        Me.rbnCust.Text = "Custom"
        Me.rbnCust.UseVisualStyleBackColor = True
        '
        'rbnMultiple
        '
        Me.rbnMultiple.AutoSize = True
        Me.rbnMultiple.Location = New System.Drawing.Point(6, 124)
        Me.rbnMultiple.Name = "rbnMultiple"
        Me.rbnMultiple.Size = New System.Drawing.Size(127, 17)
        Me.rbnMultiple.TabIndex = 1
        Me.rbnMultiple.Text = "Multiple Predefined"
        Me.rbnMultiple.UseVisualStyleBackColor = True
        '
        'rbnReplaces
        '
        Me.rbnReplaces.AutoSize = True
        Me.rbnReplaces.Location = New System.Drawing.Point(6, 99)
        Me.rbnReplaces.Name = "rbnReplaces"
        Me.rbnReplaces.Size = New System.Drawing.Size(81, 17)
        Me.rbnReplaces.TabIndex = 1
        Me.rbnReplaces.Text = "Predefined"
        Me.rbnReplaces.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplace.Location = New System.Drawing.Point(793, 526)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(75, 23)
        Me.btnReplace.TabIndex = 5
        Me.btnReplace.Text = "Replace"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'rbnDryRun
        '
        Me.rbnDryRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbnDryRun.AutoSize = True
        Me.rbnDryRun.BackColor = System.Drawing.Color.Transparent
        Me.rbnDryRun.Checked = True
        Me.rbnDryRun.Location = New System.Drawing.Point(654, 529)
        Me.rbnDryRun.Name = "rbnDryRun"
        Me.rbnDryRun.Size = New System.Drawing.Size(63, 17)
        Me.rbnDryRun.TabIndex = 3
        Me.rbnDryRun.TabStop = True
        Me.rbnDryRun.Text = "DryRun"
        Me.rbnDryRun.UseVisualStyleBackColor = False
        '
        'rbnExecute
        '
        Me.rbnExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbnExecute.AutoSize = True
        Me.rbnExecute.BackColor = System.Drawing.Color.Transparent
        Me.rbnExecute.Location = New System.Drawing.Point(723, 529)
        Me.rbnExecute.Name = "rbnExecute"
        Me.rbnExecute.Size = New System.Drawing.Size(64, 17)
        Me.rbnExecute.TabIndex = 4
        Me.rbnExecute.Text = "Execute"
        Me.rbnExecute.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.txtResult)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 183)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(856, 337)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Result"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Location = New System.Drawing.Point(6, 19)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResult.Size = New System.Drawing.Size(844, 312)
        Me.txtResult.TabIndex = 0
        Me.txtResult.TabStop = False
        '
        'bgWork
        '
        Me.bgWork.WorkerReportsProgress = True
        '
        'lblCurOpTitle
        '
        Me.lblCurOpTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurOpTitle.AutoSize = True
        Me.lblCurOpTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblCurOpTitle.Location = New System.Drawing.Point(9, 531)
        Me.lblCurOpTitle.Name = "lblCurOpTitle"
        Me.lblCurOpTitle.Size = New System.Drawing.Size(103, 13)
        Me.lblCurOpTitle.TabIndex = 6
        Me.lblCurOpTitle.Text = "Current operation:"
        Me.lblCurOpTitle.Visible = False
        '
        'timChk
        '
        '
        'lblCurOp
        '
        Me.lblCurOp.AutoSize = True
        Me.lblCurOp.BackColor = System.Drawing.Color.Transparent
        Me.lblCurOp.Location = New System.Drawing.Point(118, 531)
        Me.lblCurOp.MaximumSize = New System.Drawing.Size(528, 13)
        Me.lblCurOp.Name = "lblCurOp"
        Me.lblCurOp.Size = New System.Drawing.Size(0, 13)
        Me.lblCurOp.TabIndex = 7
        Me.lblCurOp.Visible = False
        '
        'frmBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(880, 574)
        Me.Controls.Add(Me.lblCurOp)
        Me.Controls.Add(Me.lblCurOpTitle)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.rbnExecute)
        Me.Controls.Add(Me.rbnDryRun)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.grpRepl)
        Me.Controls.Add(Me.grpCon)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Search and Replace GUI"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.grpCon.ResumeLayout(False)
        Me.grpCon.PerformLayout()
        Me.grpRepl.ResumeLayout(False)
        Me.grpRepl.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents grpCon As System.Windows.Forms.GroupBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpRepl As System.Windows.Forms.GroupBox
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents rbnDryRun As System.Windows.Forms.RadioButton
    Friend WithEvents rbnExecute As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtHttpsPort As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents chkRegEx As System.Windows.Forms.CheckBox
    Friend WithEvents rbnCust As System.Windows.Forms.RadioButton
    Friend WithEvents rbnReplaces As System.Windows.Forms.RadioButton
    Friend WithEvents pgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents RegExToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegexMatchTracerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegExLabNETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCurOpTitle As System.Windows.Forms.Label
    Public WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents timChk As System.Windows.Forms.Timer
    Friend WithEvents WorkingFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCurOp As System.Windows.Forms.Label
    Friend WithEvents cbxReplaces As System.Windows.Forms.ComboBox
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkInclude As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rbnMultiple As System.Windows.Forms.RadioButton
    Friend WithEvents btnSelect As System.Windows.Forms.Button

End Class
