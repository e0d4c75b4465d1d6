<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSqlEvtLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSqlEvtLog))
        Me.dgvEvtLog = New System.Windows.Forms.DataGridView()
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStartTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEndTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEventType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServerType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReadInterval = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumberOfRecords = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotalReadTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSeqNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        CType(Me.dgvEvtLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEvtLog
        '
        Me.dgvEvtLog.AllowUserToAddRows = False
        Me.dgvEvtLog.AllowUserToDeleteRows = False
        Me.dgvEvtLog.AllowUserToResizeRows = False
        Me.dgvEvtLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvEvtLog.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvEvtLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEvtLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colID, Me.colStartTime, Me.colEndTime, Me.colEventType, Me.colDescr, Me.colStatus, Me.colServerType, Me.colReadInterval, Me.colNumberOfRecords, Me.colTotalReadTime, Me.colSeqNo})
        Me.dgvEvtLog.Location = New System.Drawing.Point(12, 12)
        Me.dgvEvtLog.Name = "dgvEvtLog"
        Me.dgvEvtLog.ReadOnly = True
        Me.dgvEvtLog.RowHeadersVisible = False
        Me.dgvEvtLog.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvEvtLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEvtLog.Size = New System.Drawing.Size(745, 368)
        Me.dgvEvtLog.TabIndex = 0
        '
        'colID
        '
        Me.colID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.ReadOnly = True
        Me.colID.Width = 43
        '
        'colStartTime
        '
        Me.colStartTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colStartTime.HeaderText = "StartTime"
        Me.colStartTime.Name = "colStartTime"
        Me.colStartTime.ReadOnly = True
        Me.colStartTime.Width = 77
        '
        'colEndTime
        '
        Me.colEndTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colEndTime.HeaderText = "EndTime"
        Me.colEndTime.Name = "colEndTime"
        Me.colEndTime.ReadOnly = True
        Me.colEndTime.Width = 74
        '
        'colEventType
        '
        Me.colEventType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colEventType.HeaderText = "EventType"
        Me.colEventType.Name = "colEventType"
        Me.colEventType.ReadOnly = True
        Me.colEventType.Width = 84
        '
        'colDescr
        '
        Me.colDescr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colDescr.HeaderText = "Descr"
        Me.colDescr.Name = "colDescr"
        Me.colDescr.ReadOnly = True
        Me.colDescr.Visible = False
        '
        'colStatus
        '
        Me.colStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colStatus.HeaderText = "Status"
        Me.colStatus.Name = "colStatus"
        Me.colStatus.ReadOnly = True
        Me.colStatus.Width = 62
        '
        'colServerType
        '
        Me.colServerType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colServerType.HeaderText = "ServerType"
        Me.colServerType.Name = "colServerType"
        Me.colServerType.ReadOnly = True
        Me.colServerType.Width = 87
        '
        'colReadInterval
        '
        Me.colReadInterval.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colReadInterval.HeaderText = "ReadInterval"
        Me.colReadInterval.Name = "colReadInterval"
        Me.colReadInterval.ReadOnly = True
        Me.colReadInterval.Width = 93
        '
        'colNumberOfRecords
        '
        Me.colNumberOfRecords.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colNumberOfRecords.HeaderText = "NumberOfRecords"
        Me.colNumberOfRecords.Name = "colNumberOfRecords"
        Me.colNumberOfRecords.ReadOnly = True
        Me.colNumberOfRecords.Width = 120
        '
        'colTotalReadTime
        '
        Me.colTotalReadTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colTotalReadTime.HeaderText = "TotalReadTime"
        Me.colTotalReadTime.Name = "colTotalReadTime"
        Me.colTotalReadTime.ReadOnly = True
        Me.colTotalReadTime.Width = 105
        '
        'colSeqNo
        '
        Me.colSeqNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colSeqNo.HeaderText = "SeqNo"
        Me.colSeqNo.Name = "colSeqNo"
        Me.colSeqNo.ReadOnly = True
        Me.colSeqNo.Width = 65
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(682, 386)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(601, 386)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'bgWork
        '
        Me.bgWork.WorkerReportsProgress = True
        Me.bgWork.WorkerSupportsCancellation = True
        '
        'frmSqlEvtLog
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 421)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvEvtLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(785, 459)
        Me.Name = "frmSqlEvtLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Reports Agent Config - SQL Information - Event Log"
        CType(Me.dgvEvtLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvEvtLog As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStartTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEndTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEventType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colServerType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReadInterval As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNumberOfRecords As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTotalReadTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeqNo As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
