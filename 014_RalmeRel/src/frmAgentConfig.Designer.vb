<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAgentConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAgentConfig))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblESReadInterval = New System.Windows.Forms.Label()
        Me.nudESReadInterval = New System.Windows.Forms.NumericUpDown()
        Me.nudHistoricalDataReadInterval = New System.Windows.Forms.NumericUpDown()
        Me.nudEntityDataUpdateInterval = New System.Windows.Forms.NumericUpDown()
        Me.nudASReadInterval = New System.Windows.Forms.NumericUpDown()
        Me.nudFailureRetryInterval = New System.Windows.Forms.NumericUpDown()
        Me.nudASReadCount = New System.Windows.Forms.NumericUpDown()
        Me.nudmaxHistoricalReadAttempt = New System.Windows.Forms.NumericUpDown()
        Me.nudnumLogTimeRecordToRead = New System.Windows.Forms.NumericUpDown()
        Me.nudnumEventRecordToRead = New System.Windows.Forms.NumericUpDown()
        Me.nudmaxTotalRecordsHistorical = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        CType(Me.nudESReadInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHistoricalDataReadInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudEntityDataUpdateInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudASReadInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFailureRetryInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudASReadCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudmaxHistoricalReadAttempt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudnumLogTimeRecordToRead, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudnumEventRecordToRead, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudmaxTotalRecordsHistorical, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "HistoricalDataReadInterval"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 99)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "ASReadInterval"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "EntityDataUpdateInterval"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "FailureRetryInterval"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "ASReadCount"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(131, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "maxHistoricalReadAttempt"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 73)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(142, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "numLogTimeRecordToRead"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 99)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "numEventRecordToRead"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 125)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(133, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "maxTotalRecordsHistorical"
        '
        'lblESReadInterval
        '
        Me.lblESReadInterval.AutoSize = True
        Me.lblESReadInterval.Location = New System.Drawing.Point(6, 21)
        Me.lblESReadInterval.Name = "lblESReadInterval"
        Me.lblESReadInterval.Size = New System.Drawing.Size(82, 13)
        Me.lblESReadInterval.TabIndex = 10
        Me.lblESReadInterval.Text = "ESReadInterval"
        '
        'nudESReadInterval
        '
        Me.nudESReadInterval.Location = New System.Drawing.Point(179, 19)
        Me.nudESReadInterval.Maximum = New Decimal(New Integer() {86400000, 0, 0, 0})
        Me.nudESReadInterval.Minimum = New Decimal(New Integer() {300000, 0, 0, 0})
        Me.nudESReadInterval.Name = "nudESReadInterval"
        Me.nudESReadInterval.Size = New System.Drawing.Size(96, 20)
        Me.nudESReadInterval.TabIndex = 0
        Me.nudESReadInterval.Value = New Decimal(New Integer() {300000, 0, 0, 0})
        '
        'nudHistoricalDataReadInterval
        '
        Me.nudHistoricalDataReadInterval.Location = New System.Drawing.Point(179, 45)
        Me.nudHistoricalDataReadInterval.Maximum = New Decimal(New Integer() {86400000, 0, 0, 0})
        Me.nudHistoricalDataReadInterval.Minimum = New Decimal(New Integer() {300000, 0, 0, 0})
        Me.nudHistoricalDataReadInterval.Name = "nudHistoricalDataReadInterval"
        Me.nudHistoricalDataReadInterval.Size = New System.Drawing.Size(96, 20)
        Me.nudHistoricalDataReadInterval.TabIndex = 1
        Me.nudHistoricalDataReadInterval.Value = New Decimal(New Integer() {300000, 0, 0, 0})
        '
        'nudEntityDataUpdateInterval
        '
        Me.nudEntityDataUpdateInterval.Location = New System.Drawing.Point(179, 71)
        Me.nudEntityDataUpdateInterval.Maximum = New Decimal(New Integer() {86400000, 0, 0, 0})
        Me.nudEntityDataUpdateInterval.Minimum = New Decimal(New Integer() {900000, 0, 0, 0})
        Me.nudEntityDataUpdateInterval.Name = "nudEntityDataUpdateInterval"
        Me.nudEntityDataUpdateInterval.Size = New System.Drawing.Size(96, 20)
        Me.nudEntityDataUpdateInterval.TabIndex = 2
        Me.nudEntityDataUpdateInterval.Value = New Decimal(New Integer() {900000, 0, 0, 0})
        '
        'nudASReadInterval
        '
        Me.nudASReadInterval.Location = New System.Drawing.Point(179, 97)
        Me.nudASReadInterval.Maximum = New Decimal(New Integer() {86400000, 0, 0, 0})
        Me.nudASReadInterval.Minimum = New Decimal(New Integer() {300000, 0, 0, 0})
        Me.nudASReadInterval.Name = "nudASReadInterval"
        Me.nudASReadInterval.Size = New System.Drawing.Size(96, 20)
        Me.nudASReadInterval.TabIndex = 3
        Me.nudASReadInterval.Value = New Decimal(New Integer() {600000, 0, 0, 0})
        '
        'nudFailureRetryInterval
        '
        Me.nudFailureRetryInterval.Location = New System.Drawing.Point(179, 123)
        Me.nudFailureRetryInterval.Maximum = New Decimal(New Integer() {86400000, 0, 0, 0})
        Me.nudFailureRetryInterval.Minimum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.nudFailureRetryInterval.Name = "nudFailureRetryInterval"
        Me.nudFailureRetryInterval.Size = New System.Drawing.Size(96, 20)
        Me.nudFailureRetryInterval.TabIndex = 4
        Me.nudFailureRetryInterval.Value = New Decimal(New Integer() {60000, 0, 0, 0})
        '
        'nudASReadCount
        '
        Me.nudASReadCount.Location = New System.Drawing.Point(179, 19)
        Me.nudASReadCount.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudASReadCount.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudASReadCount.Name = "nudASReadCount"
        Me.nudASReadCount.Size = New System.Drawing.Size(96, 20)
        Me.nudASReadCount.TabIndex = 0
        Me.nudASReadCount.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'nudmaxHistoricalReadAttempt
        '
        Me.nudmaxHistoricalReadAttempt.Location = New System.Drawing.Point(179, 45)
        Me.nudmaxHistoricalReadAttempt.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudmaxHistoricalReadAttempt.Name = "nudmaxHistoricalReadAttempt"
        Me.nudmaxHistoricalReadAttempt.Size = New System.Drawing.Size(96, 20)
        Me.nudmaxHistoricalReadAttempt.TabIndex = 1
        Me.nudmaxHistoricalReadAttempt.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'nudnumLogTimeRecordToRead
        '
        Me.nudnumLogTimeRecordToRead.Location = New System.Drawing.Point(179, 71)
        Me.nudnumLogTimeRecordToRead.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudnumLogTimeRecordToRead.Name = "nudnumLogTimeRecordToRead"
        Me.nudnumLogTimeRecordToRead.Size = New System.Drawing.Size(96, 20)
        Me.nudnumLogTimeRecordToRead.TabIndex = 2
        Me.nudnumLogTimeRecordToRead.Value = New Decimal(New Integer() {5000, 0, 0, 0})
        '
        'nudnumEventRecordToRead
        '
        Me.nudnumEventRecordToRead.Location = New System.Drawing.Point(179, 97)
        Me.nudnumEventRecordToRead.Maximum = New Decimal(New Integer() {150000, 0, 0, 0})
        Me.nudnumEventRecordToRead.Name = "nudnumEventRecordToRead"
        Me.nudnumEventRecordToRead.Size = New System.Drawing.Size(96, 20)
        Me.nudnumEventRecordToRead.TabIndex = 3
        Me.nudnumEventRecordToRead.Value = New Decimal(New Integer() {50000, 0, 0, 0})
        '
        'nudmaxTotalRecordsHistorical
        '
        Me.nudmaxTotalRecordsHistorical.Location = New System.Drawing.Point(179, 123)
        Me.nudmaxTotalRecordsHistorical.Maximum = New Decimal(New Integer() {200000, 0, 0, 0})
        Me.nudmaxTotalRecordsHistorical.Minimum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.nudmaxTotalRecordsHistorical.Name = "nudmaxTotalRecordsHistorical"
        Me.nudmaxTotalRecordsHistorical.Size = New System.Drawing.Size(96, 20)
        Me.nudmaxTotalRecordsHistorical.TabIndex = 4
        Me.nudmaxTotalRecordsHistorical.Value = New Decimal(New Integer() {50000, 0, 0, 0})
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblESReadInterval)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.nudESReadInterval)
        Me.GroupBox1.Controls.Add(Me.nudFailureRetryInterval)
        Me.GroupBox1.Controls.Add(Me.nudHistoricalDataReadInterval)
        Me.GroupBox1.Controls.Add(Me.nudASReadInterval)
        Me.GroupBox1.Controls.Add(Me.nudEntityDataUpdateInterval)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(286, 156)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Timers (milli seconds)"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.nudmaxTotalRecordsHistorical)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.nudnumEventRecordToRead)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.nudnumLogTimeRecordToRead)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.nudmaxHistoricalReadAttempt)
        Me.GroupBox2.Controls.Add(Me.nudASReadCount)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 174)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(286, 156)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Records to Read"
        '
        'btnDefaults
        '
        Me.btnDefaults.Location = New System.Drawing.Point(12, 336)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(75, 23)
        Me.btnDefaults.TabIndex = 2
        Me.btnDefaults.TabStop = False
        Me.btnDefaults.Text = "Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(223, 336)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmAgentConfig
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(310, 368)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDefaults)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAgentConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Agent Configuration"
        CType(Me.nudESReadInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHistoricalDataReadInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudEntityDataUpdateInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudASReadInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFailureRetryInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudASReadCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudmaxHistoricalReadAttempt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudnumLogTimeRecordToRead, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudnumEventRecordToRead, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudmaxTotalRecordsHistorical, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblESReadInterval As System.Windows.Forms.Label
    Friend WithEvents nudESReadInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudHistoricalDataReadInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudEntityDataUpdateInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudASReadInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudFailureRetryInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudASReadCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudmaxHistoricalReadAttempt As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudnumLogTimeRecordToRead As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudnumEventRecordToRead As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudmaxTotalRecordsHistorical As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
