<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSqlEvt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSqlEvt))
        Me.dgvEvt = New System.Windows.Forms.DataGridView()
        Me.colDateTimeStamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSeqNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOriginatedDevice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOriginalSeqNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSystemEventId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        CType(Me.dgvEvt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEvt
        '
        Me.dgvEvt.AllowUserToAddRows = False
        Me.dgvEvt.AllowUserToDeleteRows = False
        Me.dgvEvt.AllowUserToResizeRows = False
        Me.dgvEvt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvEvt.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvEvt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEvt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDateTimeStamp, Me.colType, Me.colSeqNo, Me.colOriginatedDevice, Me.colOriginalSeqNo, Me.colSystemEventId, Me.colUserName})
        Me.dgvEvt.Location = New System.Drawing.Point(12, 12)
        Me.dgvEvt.Name = "dgvEvt"
        Me.dgvEvt.ReadOnly = True
        Me.dgvEvt.RowHeadersVisible = False
        Me.dgvEvt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvEvt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEvt.Size = New System.Drawing.Size(745, 368)
        Me.dgvEvt.TabIndex = 0
        '
        'colDateTimeStamp
        '
        Me.colDateTimeStamp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colDateTimeStamp.HeaderText = "DateTimeStamp"
        Me.colDateTimeStamp.Name = "colDateTimeStamp"
        Me.colDateTimeStamp.ReadOnly = True
        Me.colDateTimeStamp.Width = 108
        '
        'colType
        '
        Me.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colType.HeaderText = "Type"
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        Me.colType.Width = 56
        '
        'colSeqNo
        '
        Me.colSeqNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colSeqNo.HeaderText = "SeqNo"
        Me.colSeqNo.Name = "colSeqNo"
        Me.colSeqNo.ReadOnly = True
        Me.colSeqNo.Width = 65
        '
        'colOriginatedDevice
        '
        Me.colOriginatedDevice.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colOriginatedDevice.HeaderText = "OriginatedDevice"
        Me.colOriginatedDevice.Name = "colOriginatedDevice"
        Me.colOriginatedDevice.ReadOnly = True
        Me.colOriginatedDevice.Width = 114
        '
        'colOriginalSeqNo
        '
        Me.colOriginalSeqNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colOriginalSeqNo.HeaderText = "OriginalSeqNo"
        Me.colOriginalSeqNo.Name = "colOriginalSeqNo"
        Me.colOriginalSeqNo.ReadOnly = True
        '
        'colSystemEventId
        '
        Me.colSystemEventId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colSystemEventId.HeaderText = "SystemEventId"
        Me.colSystemEventId.Name = "colSystemEventId"
        Me.colSystemEventId.ReadOnly = True
        Me.colSystemEventId.Width = 103
        '
        'colUserName
        '
        Me.colUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colUserName.HeaderText = "UserName"
        Me.colUserName.Name = "colUserName"
        Me.colUserName.ReadOnly = True
        Me.colUserName.Width = 82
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
        'frmSqlEvt
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 421)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvEvt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(785, 459)
        Me.Name = "frmSqlEvt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Reports Agent Config - SQL Information - Events"
        CType(Me.dgvEvt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvEvt As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents colDateTimeStamp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeqNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOriginatedDevice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOriginalSeqNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSystemEventId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserName As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
