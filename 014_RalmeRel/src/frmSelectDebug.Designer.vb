<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectDebug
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectDebug))
        Me.chkConfigurationFiles = New System.Windows.Forms.CheckBox()
        Me.chkInstallationLogs = New System.Windows.Forms.CheckBox()
        Me.chkWindowsLogs = New System.Windows.Forms.CheckBox()
        Me.chkTrendData = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAgentLog = New System.Windows.Forms.CheckBox()
        Me.chkSystemInformation = New System.Windows.Forms.CheckBox()
        Me.chkSqlLogs = New System.Windows.Forms.CheckBox()
        Me.btnCollect = New System.Windows.Forms.Button()
        Me.chkEventData = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkConfigurationFiles
        '
        Me.chkConfigurationFiles.AutoSize = True
        Me.chkConfigurationFiles.BackColor = System.Drawing.Color.Transparent
        Me.chkConfigurationFiles.Checked = True
        Me.chkConfigurationFiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConfigurationFiles.Location = New System.Drawing.Point(6, 44)
        Me.chkConfigurationFiles.Name = "chkConfigurationFiles"
        Me.chkConfigurationFiles.Size = New System.Drawing.Size(125, 17)
        Me.chkConfigurationFiles.TabIndex = 1
        Me.chkConfigurationFiles.Text = "Configuration Files"
        Me.chkConfigurationFiles.UseVisualStyleBackColor = False
        '
        'chkInstallationLogs
        '
        Me.chkInstallationLogs.AutoSize = True
        Me.chkInstallationLogs.BackColor = System.Drawing.Color.Transparent
        Me.chkInstallationLogs.Checked = True
        Me.chkInstallationLogs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInstallationLogs.Location = New System.Drawing.Point(6, 90)
        Me.chkInstallationLogs.Name = "chkInstallationLogs"
        Me.chkInstallationLogs.Size = New System.Drawing.Size(111, 17)
        Me.chkInstallationLogs.TabIndex = 3
        Me.chkInstallationLogs.Text = "Installation Logs"
        Me.chkInstallationLogs.UseVisualStyleBackColor = False
        '
        'chkWindowsLogs
        '
        Me.chkWindowsLogs.AutoSize = True
        Me.chkWindowsLogs.BackColor = System.Drawing.Color.Transparent
        Me.chkWindowsLogs.Checked = True
        Me.chkWindowsLogs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWindowsLogs.Location = New System.Drawing.Point(137, 44)
        Me.chkWindowsLogs.Name = "chkWindowsLogs"
        Me.chkWindowsLogs.Size = New System.Drawing.Size(102, 17)
        Me.chkWindowsLogs.TabIndex = 5
        Me.chkWindowsLogs.Text = "Windows Logs"
        Me.chkWindowsLogs.UseVisualStyleBackColor = False
        '
        'chkTrendData
        '
        Me.chkTrendData.AutoSize = True
        Me.chkTrendData.BackColor = System.Drawing.Color.Transparent
        Me.chkTrendData.Location = New System.Drawing.Point(137, 67)
        Me.chkTrendData.Name = "chkTrendData"
        Me.chkTrendData.Size = New System.Drawing.Size(81, 17)
        Me.chkTrendData.TabIndex = 6
        Me.chkTrendData.Text = "Trend Data"
        Me.chkTrendData.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.chkAgentLog)
        Me.GroupBox1.Controls.Add(Me.chkSystemInformation)
        Me.GroupBox1.Controls.Add(Me.chkConfigurationFiles)
        Me.GroupBox1.Controls.Add(Me.chkEventData)
        Me.GroupBox1.Controls.Add(Me.chkTrendData)
        Me.GroupBox1.Controls.Add(Me.chkSqlLogs)
        Me.GroupBox1.Controls.Add(Me.chkInstallationLogs)
        Me.GroupBox1.Controls.Add(Me.chkWindowsLogs)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(261, 114)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select what to collect"
        '
        'chkAgentLog
        '
        Me.chkAgentLog.AutoSize = True
        Me.chkAgentLog.BackColor = System.Drawing.Color.Transparent
        Me.chkAgentLog.Checked = True
        Me.chkAgentLog.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAgentLog.Location = New System.Drawing.Point(6, 67)
        Me.chkAgentLog.Name = "chkAgentLog"
        Me.chkAgentLog.Size = New System.Drawing.Size(79, 17)
        Me.chkAgentLog.TabIndex = 2
        Me.chkAgentLog.Text = "Agent Log"
        Me.chkAgentLog.UseVisualStyleBackColor = False
        '
        'chkSystemInformation
        '
        Me.chkSystemInformation.AutoSize = True
        Me.chkSystemInformation.BackColor = System.Drawing.Color.Transparent
        Me.chkSystemInformation.Checked = True
        Me.chkSystemInformation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSystemInformation.Location = New System.Drawing.Point(6, 21)
        Me.chkSystemInformation.Name = "chkSystemInformation"
        Me.chkSystemInformation.Size = New System.Drawing.Size(125, 17)
        Me.chkSystemInformation.TabIndex = 0
        Me.chkSystemInformation.Text = "System Information"
        Me.chkSystemInformation.UseVisualStyleBackColor = False
        '
        'chkSqlLogs
        '
        Me.chkSqlLogs.AutoSize = True
        Me.chkSqlLogs.BackColor = System.Drawing.Color.Transparent
        Me.chkSqlLogs.Checked = True
        Me.chkSqlLogs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSqlLogs.Location = New System.Drawing.Point(137, 21)
        Me.chkSqlLogs.Name = "chkSqlLogs"
        Me.chkSqlLogs.Size = New System.Drawing.Size(106, 17)
        Me.chkSqlLogs.TabIndex = 4
        Me.chkSqlLogs.Text = "SQL Server Logs"
        Me.chkSqlLogs.UseVisualStyleBackColor = False
        '
        'btnCollect
        '
        Me.btnCollect.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnCollect.Location = New System.Drawing.Point(12, 132)
        Me.btnCollect.Name = "btnCollect"
        Me.btnCollect.Size = New System.Drawing.Size(261, 23)
        Me.btnCollect.TabIndex = 4
        Me.btnCollect.Text = "Collect"
        Me.btnCollect.UseVisualStyleBackColor = True
        '
        'chkEventData
        '
        Me.chkEventData.AutoSize = True
        Me.chkEventData.BackColor = System.Drawing.Color.Transparent
        Me.chkEventData.Location = New System.Drawing.Point(137, 90)
        Me.chkEventData.Name = "chkEventData"
        Me.chkEventData.Size = New System.Drawing.Size(81, 17)
        Me.chkEventData.TabIndex = 6
        Me.chkEventData.Text = "Event Data"
        Me.chkEventData.UseVisualStyleBackColor = False
        '
        'frmSelectDebug
        '
        Me.AcceptButton = Me.btnCollect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(285, 164)
        Me.Controls.Add(Me.btnCollect)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectDebug"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Get Debug Information"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkConfigurationFiles As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstallationLogs As System.Windows.Forms.CheckBox
    Friend WithEvents chkWindowsLogs As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrendData As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCollect As System.Windows.Forms.Button
    Friend WithEvents chkAgentLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkSystemInformation As System.Windows.Forms.CheckBox
    Friend WithEvents chkSqlLogs As System.Windows.Forms.CheckBox
    Friend WithEvents chkEventData As System.Windows.Forms.CheckBox
End Class
