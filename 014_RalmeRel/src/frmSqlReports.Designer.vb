<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSqlReports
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSqlReports))
        Me.dgvEvt = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        Me.btnResync = New System.Windows.Forms.Button()
        Me.bgWorkChange = New System.ComponentModel.BackgroundWorker()
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserReportName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSSRSReportLink = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colisDashBoard = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colisSytemOwned = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colisWinEsLinked = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dgvEvt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEvt
        '
        Me.dgvEvt.AllowUserToAddRows = False
        Me.dgvEvt.AllowUserToDeleteRows = False
        Me.dgvEvt.AllowUserToResizeRows = False
        Me.dgvEvt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvEvt.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvEvt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEvt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colID, Me.colUserReportName, Me.colSSRSReportLink, Me.colisDashBoard, Me.colisSytemOwned, Me.colisWinEsLinked})
        Me.dgvEvt.Location = New System.Drawing.Point(12, 12)
        Me.dgvEvt.Name = "dgvEvt"
        Me.dgvEvt.ReadOnly = True
        Me.dgvEvt.RowHeadersVisible = False
        Me.dgvEvt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvEvt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEvt.Size = New System.Drawing.Size(745, 368)
        Me.dgvEvt.TabIndex = 0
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
        'btnResync
        '
        Me.btnResync.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResync.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnResync.Location = New System.Drawing.Point(473, 386)
        Me.btnResync.Name = "btnResync"
        Me.btnResync.Size = New System.Drawing.Size(122, 23)
        Me.btnResync.TabIndex = 4
        Me.btnResync.TabStop = False
        Me.btnResync.Text = "Resync reports to ES"
        Me.btnResync.UseVisualStyleBackColor = True
        Me.btnResync.Visible = False
        '
        'bgWorkChange
        '
        Me.bgWorkChange.WorkerReportsProgress = True
        Me.bgWorkChange.WorkerSupportsCancellation = True
        '
        'colID
        '
        Me.colID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.ReadOnly = True
        Me.colID.Width = 43
        '
        'colUserReportName
        '
        Me.colUserReportName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colUserReportName.HeaderText = "UserReportName"
        Me.colUserReportName.Name = "colUserReportName"
        Me.colUserReportName.ReadOnly = True
        Me.colUserReportName.Width = 114
        '
        'colSSRSReportLink
        '
        Me.colSSRSReportLink.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colSSRSReportLink.HeaderText = "SSRSReportLink"
        Me.colSSRSReportLink.Name = "colSSRSReportLink"
        Me.colSSRSReportLink.ReadOnly = True
        Me.colSSRSReportLink.Width = 113
        '
        'colisDashBoard
        '
        Me.colisDashBoard.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colisDashBoard.HeaderText = "isDashBoard"
        Me.colisDashBoard.Name = "colisDashBoard"
        Me.colisDashBoard.ReadOnly = True
        Me.colisDashBoard.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colisDashBoard.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colisDashBoard.Width = 92
        '
        'colisSytemOwned
        '
        Me.colisSytemOwned.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colisSytemOwned.HeaderText = "isSytemOwned"
        Me.colisSytemOwned.Name = "colisSytemOwned"
        Me.colisSytemOwned.ReadOnly = True
        Me.colisSytemOwned.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colisSytemOwned.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colisSytemOwned.Width = 102
        '
        'colisWinEsLinked
        '
        Me.colisWinEsLinked.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colisWinEsLinked.HeaderText = "isWinEsLinked"
        Me.colisWinEsLinked.Name = "colisWinEsLinked"
        Me.colisWinEsLinked.ReadOnly = True
        Me.colisWinEsLinked.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colisWinEsLinked.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colisWinEsLinked.Width = 102
        '
        'frmSqlReports
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 421)
        Me.Controls.Add(Me.btnResync)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvEvt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(785, 459)
        Me.Name = "frmSqlReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Reports Agent Config - SQL Information - Report Group"
        CType(Me.dgvEvt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvEvt As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnResync As System.Windows.Forms.Button
    Friend WithEvents bgWorkChange As System.ComponentModel.BackgroundWorker
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserReportName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSSRSReportLink As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colisDashBoard As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colisSytemOwned As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colisWinEsLinked As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
