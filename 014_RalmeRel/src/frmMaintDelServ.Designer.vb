<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaintDelServ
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMaintDelServ))
        Me.dgvEvt = New System.Windows.Forms.DataGridView()
        Me.cSel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastMod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHTTPPort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHTTPSPort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTCPPort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIPAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOIFlags = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        Me.bgWorkDel = New System.ComponentModel.BackgroundWorker()
        Me.lblProgress = New System.Windows.Forms.Label()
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
        Me.dgvEvt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cSel, Me.colGuid, Me.colType, Me.colName, Me.colLastMod, Me.colPath, Me.colHTTPPort, Me.colHTTPSPort, Me.colTCPPort, Me.colIPAddress, Me.colOIFlags, Me.colOS})
        Me.dgvEvt.Location = New System.Drawing.Point(12, 12)
        Me.dgvEvt.Name = "dgvEvt"
        Me.dgvEvt.RowHeadersVisible = False
        Me.dgvEvt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvEvt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEvt.Size = New System.Drawing.Size(745, 368)
        Me.dgvEvt.TabIndex = 0
        '
        'cSel
        '
        Me.cSel.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.cSel.FillWeight = 1.0!
        Me.cSel.HeaderText = "Select"
        Me.cSel.Name = "cSel"
        Me.cSel.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.cSel.Width = 43
        '
        'colGuid
        '
        Me.colGuid.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colGuid.HeaderText = "Guid"
        Me.colGuid.Name = "colGuid"
        Me.colGuid.ReadOnly = True
        Me.colGuid.Visible = False
        '
        'colType
        '
        Me.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colType.HeaderText = "Type"
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        Me.colType.Width = 56
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.Width = 60
        '
        'colLastMod
        '
        Me.colLastMod.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colLastMod.HeaderText = "LastMod"
        Me.colLastMod.Name = "colLastMod"
        Me.colLastMod.ReadOnly = True
        Me.colLastMod.Width = 73
        '
        'colPath
        '
        Me.colPath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colPath.HeaderText = "Path"
        Me.colPath.Name = "colPath"
        Me.colPath.ReadOnly = True
        Me.colPath.Width = 54
        '
        'colHTTPPort
        '
        Me.colHTTPPort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colHTTPPort.HeaderText = "HTTPPort"
        Me.colHTTPPort.Name = "colHTTPPort"
        Me.colHTTPPort.ReadOnly = True
        Me.colHTTPPort.Width = 80
        '
        'colHTTPSPort
        '
        Me.colHTTPSPort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colHTTPSPort.HeaderText = "HTTPSPort"
        Me.colHTTPSPort.Name = "colHTTPSPort"
        Me.colHTTPSPort.ReadOnly = True
        Me.colHTTPSPort.Width = 87
        '
        'colTCPPort
        '
        Me.colTCPPort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colTCPPort.HeaderText = "TCPPort"
        Me.colTCPPort.Name = "colTCPPort"
        Me.colTCPPort.ReadOnly = True
        Me.colTCPPort.Width = 72
        '
        'colIPAddress
        '
        Me.colIPAddress.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colIPAddress.HeaderText = "IPAddress"
        Me.colIPAddress.Name = "colIPAddress"
        Me.colIPAddress.ReadOnly = True
        Me.colIPAddress.Width = 80
        '
        'colOIFlags
        '
        Me.colOIFlags.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colOIFlags.HeaderText = "OIFlags"
        Me.colOIFlags.Name = "colOIFlags"
        Me.colOIFlags.ReadOnly = True
        Me.colOIFlags.Visible = False
        '
        'colOS
        '
        Me.colOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colOS.HeaderText = "OS"
        Me.colOS.Name = "colOS"
        Me.colOS.ReadOnly = True
        Me.colOS.Width = 47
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
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(601, 386)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 0
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'bgWork
        '
        Me.bgWork.WorkerReportsProgress = True
        Me.bgWork.WorkerSupportsCancellation = True
        '
        'bgWorkDel
        '
        Me.bgWorkDel.WorkerReportsProgress = True
        Me.bgWorkDel.WorkerSupportsCancellation = True
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(12, 391)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(0, 13)
        Me.lblProgress.TabIndex = 2
        '
        'frmMaintDelServ
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 421)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvEvt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(785, 459)
        Me.Name = "frmMaintDelServ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Reports Agent Config - SQL Information - Servers"
        CType(Me.dgvEvt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEvt As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents cSel As DataGridViewCheckBoxColumn

    Friend WithEvents colGuid As DataGridViewTextBoxColumn

    Friend WithEvents colType As DataGridViewTextBoxColumn

    Friend WithEvents colName As DataGridViewTextBoxColumn

    Friend WithEvents colLastMod As DataGridViewTextBoxColumn

    Friend WithEvents colPath As DataGridViewTextBoxColumn

    Friend WithEvents colHTTPPort As DataGridViewTextBoxColumn

    Friend WithEvents colHTTPSPort As DataGridViewTextBoxColumn

    Friend WithEvents colTCPPort As DataGridViewTextBoxColumn

    Friend WithEvents colIPAddress As DataGridViewTextBoxColumn

    Friend WithEvents colOIFlags As DataGridViewTextBoxColumn

    Friend WithEvents colOS As DataGridViewTextBoxColumn

    Friend WithEvents bgWorkDel As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblProgress As System.Windows.Forms.Label
End Class
