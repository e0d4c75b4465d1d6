<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogEvt
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogEvt))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        Me.menuSearches = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimeoutExpiredRunTheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvResult = New System.Windows.Forms.DataGridView()
        Me.colDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabController = New System.Windows.Forms.TabControl()
        Me.tabResult = New System.Windows.Forms.TabPage()
        Me.tabLogPaths = New System.Windows.Forms.TabPage()
        Me.dgvLogPaths = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dgvLogs = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFirstInSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastInSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastInDb = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStart = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRequested = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotalHist = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabLogIssues = New System.Windows.Forms.TabPage()
        Me.dgvLogIssues = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabEvents = New System.Windows.Forms.TabPage()
        Me.dgvEvents = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEvtFirstInSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEvtLastInSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastSeqNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMaxSeqNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colXferCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabWarns = New System.Windows.Forms.TabPage()
        Me.dgvWarns = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabErrors = New System.Windows.Forms.TabPage()
        Me.dgvErrors = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabDataProcess = New System.Windows.Forms.TabPage()
        Me.dgvDataProcess = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.timRead = New System.Windows.Forms.Timer(Me.components)
        Me.cbxEtLogs = New System.Windows.Forms.ComboBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.menuSearches.SuspendLayout()
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabController.SuspendLayout()
        Me.tabResult.SuspendLayout()
        Me.tabLogPaths.SuspendLayout()
        CType(Me.dgvLogPaths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvLogs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLogIssues.SuspendLayout()
        CType(Me.dgvLogIssues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabEvents.SuspendLayout()
        CType(Me.dgvEvents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabWarns.SuspendLayout()
        CType(Me.dgvWarns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabErrors.SuspendLayout()
        CType(Me.dgvErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDataProcess.SuspendLayout()
        CType(Me.dgvDataProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(894, 477)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(813, 477)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.TabStop = False
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'bgWork
        '
        Me.bgWork.WorkerReportsProgress = True
        Me.bgWork.WorkerSupportsCancellation = True
        '
        'menuSearches
        '
        Me.menuSearches.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem, Me.TimeoutExpiredRunTheToolStripMenuItem, Me.ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem})
        Me.menuSearches.Name = "menuSearches"
        Me.menuSearches.Size = New System.Drawing.Size(788, 114)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(787, 22)
        Me.ToolStripMenuItem1.Text = "Sequence contains no elements (Refer to Lessons Learned article 17527)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(787, 22)
        Me.ToolStripMenuItem2.Text = "Events record mismatch - resetting index to 1 (Run the ""Events not updating"" fix)"
        '
        'CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem
        '
        Me.CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem.Name = "CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem"
        Me.CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem.Size = New System.Drawing.Size(787, 22)
        Me.CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem.Text = "Cannot insert duplicate key in object 'dbo.tbLoggedEntities' (Defect #26668 - Req" & _
    "uest hotfix)"
        '
        'TimeoutExpiredRunTheToolStripMenuItem
        '
        Me.TimeoutExpiredRunTheToolStripMenuItem.Name = "TimeoutExpiredRunTheToolStripMenuItem"
        Me.TimeoutExpiredRunTheToolStripMenuItem.Size = New System.Drawing.Size(787, 22)
        Me.TimeoutExpiredRunTheToolStripMenuItem.Text = "PerformEntityDataUpdate: SqlException thrown while connecting ReportDB. Timeout e" & _
    "xpired. (Run the ""Perform entity data update"" fix)"
        '
        'ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem
        '
        Me.ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem.Name = "ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem"
        Me.ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem.Size = New System.Drawing.Size(787, 22)
        Me.ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem.Text = "Procedure or function spInsertEvents has too many arguments specified (Defect #28" & _
    "101 - Request hotfix 1.6.1.11400)"
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = False
        Me.dgvResult.AllowUserToDeleteRows = False
        Me.dgvResult.AllowUserToResizeRows = False
        Me.dgvResult.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDateTime, Me.Column14, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13})
        Me.dgvResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResult.GridColor = System.Drawing.SystemColors.Control
        Me.dgvResult.Location = New System.Drawing.Point(3, 3)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.ReadOnly = True
        Me.dgvResult.RowHeadersVisible = False
        Me.dgvResult.RowTemplate.Height = 20
        Me.dgvResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvResult.Size = New System.Drawing.Size(943, 427)
        Me.dgvResult.TabIndex = 5
        '
        'colDateTime
        '
        Me.colDateTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colDateTime.HeaderText = "Timestamp"
        Me.colDateTime.Name = "colDateTime"
        Me.colDateTime.ReadOnly = True
        Me.colDateTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colDateTime.Width = 130
        '
        'Column14
        '
        Me.Column14.HeaderText = "Read Type"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "ASObjects"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "EventEntities"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Events"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "AlarmEvents"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "GroupAccounts"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "LoggedEntities"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "LogPointEntities"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "LogTimeValues"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "ServerObjects"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column10
        '
        Me.Column10.HeaderText = "UserAccounts"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "ServerEntities"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        Me.Column12.HeaderText = "UserProfiles"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column13
        '
        Me.Column13.HeaderText = "Total No of Records"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 130
        '
        'tabController
        '
        Me.tabController.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabController.Controls.Add(Me.tabResult)
        Me.tabController.Controls.Add(Me.tabLogPaths)
        Me.tabController.Controls.Add(Me.TabPage2)
        Me.tabController.Controls.Add(Me.tabLogIssues)
        Me.tabController.Controls.Add(Me.tabEvents)
        Me.tabController.Controls.Add(Me.tabWarns)
        Me.tabController.Controls.Add(Me.tabErrors)
        Me.tabController.Controls.Add(Me.tabDataProcess)
        Me.tabController.Location = New System.Drawing.Point(12, 12)
        Me.tabController.Name = "tabController"
        Me.tabController.SelectedIndex = 0
        Me.tabController.Size = New System.Drawing.Size(957, 459)
        Me.tabController.TabIndex = 2
        '
        'tabResult
        '
        Me.tabResult.Controls.Add(Me.dgvResult)
        Me.tabResult.Location = New System.Drawing.Point(4, 22)
        Me.tabResult.Name = "tabResult"
        Me.tabResult.Padding = New System.Windows.Forms.Padding(3)
        Me.tabResult.Size = New System.Drawing.Size(949, 433)
        Me.tabResult.TabIndex = 0
        Me.tabResult.Text = "Read Operation Statistic"
        Me.tabResult.UseVisualStyleBackColor = True
        '
        'tabLogPaths
        '
        Me.tabLogPaths.Controls.Add(Me.dgvLogPaths)
        Me.tabLogPaths.Location = New System.Drawing.Point(4, 22)
        Me.tabLogPaths.Name = "tabLogPaths"
        Me.tabLogPaths.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLogPaths.Size = New System.Drawing.Size(949, 433)
        Me.tabLogPaths.TabIndex = 6
        Me.tabLogPaths.Text = "Logs Paths"
        Me.tabLogPaths.UseVisualStyleBackColor = True
        '
        'dgvLogPaths
        '
        Me.dgvLogPaths.AllowUserToAddRows = False
        Me.dgvLogPaths.AllowUserToDeleteRows = False
        Me.dgvLogPaths.AllowUserToResizeRows = False
        Me.dgvLogPaths.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLogPaths.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLogPaths.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16})
        Me.dgvLogPaths.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLogPaths.GridColor = System.Drawing.SystemColors.Control
        Me.dgvLogPaths.Location = New System.Drawing.Point(3, 3)
        Me.dgvLogPaths.Name = "dgvLogPaths"
        Me.dgvLogPaths.ReadOnly = True
        Me.dgvLogPaths.RowHeadersVisible = False
        Me.dgvLogPaths.RowTemplate.Height = 20
        Me.dgvLogPaths.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLogPaths.Size = New System.Drawing.Size(943, 427)
        Me.dgvLogPaths.TabIndex = 7
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn16.HeaderText = "Log path"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.dgvLogs)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(949, 433)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Log Reads"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'dgvLogs
        '
        Me.dgvLogs.AllowUserToAddRows = False
        Me.dgvLogs.AllowUserToDeleteRows = False
        Me.dgvLogs.AllowUserToResizeRows = False
        Me.dgvLogs.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLogs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLogs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.colPath, Me.colFirstInSource, Me.colLastInSource, Me.colLastInDb, Me.colStart, Me.colRequested, Me.colTotalHist})
        Me.dgvLogs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLogs.GridColor = System.Drawing.SystemColors.Control
        Me.dgvLogs.Location = New System.Drawing.Point(3, 3)
        Me.dgvLogs.Name = "dgvLogs"
        Me.dgvLogs.ReadOnly = True
        Me.dgvLogs.RowHeadersVisible = False
        Me.dgvLogs.RowTemplate.Height = 20
        Me.dgvLogs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLogs.Size = New System.Drawing.Size(943, 427)
        Me.dgvLogs.TabIndex = 6
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Timestamp"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 130
        '
        'colPath
        '
        Me.colPath.HeaderText = "Log path"
        Me.colPath.Name = "colPath"
        Me.colPath.ReadOnly = True
        Me.colPath.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPath.Width = 500
        '
        'colFirstInSource
        '
        Me.colFirstInSource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colFirstInSource.HeaderText = "First record (ES)"
        Me.colFirstInSource.Name = "colFirstInSource"
        Me.colFirstInSource.ReadOnly = True
        Me.colFirstInSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colFirstInSource.Width = 110
        '
        'colLastInSource
        '
        Me.colLastInSource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLastInSource.HeaderText = "Last record (ES)"
        Me.colLastInSource.Name = "colLastInSource"
        Me.colLastInSource.ReadOnly = True
        Me.colLastInSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colLastInSource.Width = 110
        '
        'colLastInDb
        '
        Me.colLastInDb.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLastInDb.HeaderText = "Last record (SQL)"
        Me.colLastInDb.Name = "colLastInDb"
        Me.colLastInDb.ReadOnly = True
        Me.colLastInDb.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colLastInDb.Width = 110
        '
        'colStart
        '
        Me.colStart.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colStart.HeaderText = "Start read"
        Me.colStart.Name = "colStart"
        Me.colStart.ReadOnly = True
        Me.colStart.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colStart.Width = 110
        '
        'colRequested
        '
        Me.colRequested.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colRequested.HeaderText = "Requested records"
        Me.colRequested.Name = "colRequested"
        Me.colRequested.ReadOnly = True
        Me.colRequested.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colRequested.Width = 110
        '
        'colTotalHist
        '
        Me.colTotalHist.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colTotalHist.HeaderText = "Total historical records"
        Me.colTotalHist.Name = "colTotalHist"
        Me.colTotalHist.ReadOnly = True
        Me.colTotalHist.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colTotalHist.Visible = False
        Me.colTotalHist.Width = 130
        '
        'tabLogIssues
        '
        Me.tabLogIssues.Controls.Add(Me.dgvLogIssues)
        Me.tabLogIssues.Location = New System.Drawing.Point(4, 22)
        Me.tabLogIssues.Name = "tabLogIssues"
        Me.tabLogIssues.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLogIssues.Size = New System.Drawing.Size(949, 433)
        Me.tabLogIssues.TabIndex = 5
        Me.tabLogIssues.Text = "Log Read Issues"
        Me.tabLogIssues.UseVisualStyleBackColor = True
        '
        'dgvLogIssues
        '
        Me.dgvLogIssues.AllowUserToAddRows = False
        Me.dgvLogIssues.AllowUserToDeleteRows = False
        Me.dgvLogIssues.AllowUserToResizeRows = False
        Me.dgvLogIssues.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLogIssues.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLogIssues.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn9, Me.Column16, Me.DataGridViewTextBoxColumn10, Me.Column17, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn15})
        Me.dgvLogIssues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLogIssues.GridColor = System.Drawing.SystemColors.Control
        Me.dgvLogIssues.Location = New System.Drawing.Point(3, 3)
        Me.dgvLogIssues.Name = "dgvLogIssues"
        Me.dgvLogIssues.ReadOnly = True
        Me.dgvLogIssues.RowHeadersVisible = False
        Me.dgvLogIssues.RowTemplate.Height = 20
        Me.dgvLogIssues.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLogIssues.Size = New System.Drawing.Size(943, 427)
        Me.dgvLogIssues.TabIndex = 7
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Timestamp First"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 130
        '
        'Column16
        '
        Me.Column16.HeaderText = "Timestamp Last"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Width = 130
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Log path"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 500
        '
        'Column17
        '
        Me.Column17.HeaderText = "Comment"
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column17.Width = 150
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn11.HeaderText = "First record (ES)"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 120
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 120
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn12.HeaderText = "Last record (ES)"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 120
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 120
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn13.HeaderText = "Last record (SQL)"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 120
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 120
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn15.HeaderText = "Requested records"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 135
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 135
        '
        'tabEvents
        '
        Me.tabEvents.Controls.Add(Me.dgvEvents)
        Me.tabEvents.Location = New System.Drawing.Point(4, 22)
        Me.tabEvents.Name = "tabEvents"
        Me.tabEvents.Padding = New System.Windows.Forms.Padding(3)
        Me.tabEvents.Size = New System.Drawing.Size(949, 433)
        Me.tabEvents.TabIndex = 2
        Me.tabEvents.Text = "Event Reads"
        Me.tabEvents.UseVisualStyleBackColor = True
        '
        'dgvEvents
        '
        Me.dgvEvents.AllowUserToAddRows = False
        Me.dgvEvents.AllowUserToDeleteRows = False
        Me.dgvEvents.AllowUserToResizeRows = False
        Me.dgvEvents.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvEvents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEvents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.colEvtFirstInSource, Me.colEvtLastInSource, Me.colLastSeqNo, Me.colMaxSeqNo, Me.colXferCount, Me.Column15, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn5})
        Me.dgvEvents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvEvents.GridColor = System.Drawing.SystemColors.Control
        Me.dgvEvents.Location = New System.Drawing.Point(3, 3)
        Me.dgvEvents.Name = "dgvEvents"
        Me.dgvEvents.ReadOnly = True
        Me.dgvEvents.RowHeadersVisible = False
        Me.dgvEvents.RowTemplate.Height = 20
        Me.dgvEvents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEvents.Size = New System.Drawing.Size(943, 427)
        Me.dgvEvents.TabIndex = 6
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Timestamp"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 130
        '
        'colEvtFirstInSource
        '
        Me.colEvtFirstInSource.HeaderText = "First Event (ES)"
        Me.colEvtFirstInSource.Name = "colEvtFirstInSource"
        Me.colEvtFirstInSource.ReadOnly = True
        Me.colEvtFirstInSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colEvtLastInSource
        '
        Me.colEvtLastInSource.HeaderText = "Last Event (ES)"
        Me.colEvtLastInSource.Name = "colEvtLastInSource"
        Me.colEvtLastInSource.ReadOnly = True
        Me.colEvtLastInSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colLastSeqNo
        '
        Me.colLastSeqNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLastSeqNo.HeaderText = "Last Event (SQL)"
        Me.colLastSeqNo.Name = "colLastSeqNo"
        Me.colLastSeqNo.ReadOnly = True
        Me.colLastSeqNo.Width = 115
        '
        'colMaxSeqNo
        '
        Me.colMaxSeqNo.HeaderText = "Transfer Start"
        Me.colMaxSeqNo.Name = "colMaxSeqNo"
        Me.colMaxSeqNo.ReadOnly = True
        Me.colMaxSeqNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colXferCount
        '
        Me.colXferCount.HeaderText = "Transfer Count"
        Me.colXferCount.Name = "colXferCount"
        Me.colXferCount.ReadOnly = True
        Me.colXferCount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column15
        '
        Me.Column15.HeaderText = "Objects Returned"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn6.HeaderText = "Last Time (SQL)"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Last GUID (SQL)"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 250
        '
        'tabWarns
        '
        Me.tabWarns.Controls.Add(Me.dgvWarns)
        Me.tabWarns.Location = New System.Drawing.Point(4, 22)
        Me.tabWarns.Name = "tabWarns"
        Me.tabWarns.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWarns.Size = New System.Drawing.Size(949, 433)
        Me.tabWarns.TabIndex = 3
        Me.tabWarns.Text = "Warnings"
        Me.tabWarns.UseVisualStyleBackColor = True
        '
        'dgvWarns
        '
        Me.dgvWarns.AllowUserToAddRows = False
        Me.dgvWarns.AllowUserToDeleteRows = False
        Me.dgvWarns.AllowUserToResizeRows = False
        Me.dgvWarns.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvWarns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWarns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.dgvWarns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvWarns.GridColor = System.Drawing.SystemColors.Control
        Me.dgvWarns.Location = New System.Drawing.Point(3, 3)
        Me.dgvWarns.Name = "dgvWarns"
        Me.dgvWarns.ReadOnly = True
        Me.dgvWarns.RowHeadersVisible = False
        Me.dgvWarns.RowTemplate.Height = 20
        Me.dgvWarns.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWarns.Size = New System.Drawing.Size(943, 427)
        Me.dgvWarns.TabIndex = 7
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Timestamp"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 130
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Message"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 1000
        '
        'tabErrors
        '
        Me.tabErrors.Controls.Add(Me.dgvErrors)
        Me.tabErrors.Location = New System.Drawing.Point(4, 22)
        Me.tabErrors.Name = "tabErrors"
        Me.tabErrors.Padding = New System.Windows.Forms.Padding(3)
        Me.tabErrors.Size = New System.Drawing.Size(949, 433)
        Me.tabErrors.TabIndex = 4
        Me.tabErrors.Text = "Errors"
        Me.tabErrors.UseVisualStyleBackColor = True
        '
        'dgvErrors
        '
        Me.dgvErrors.AllowUserToAddRows = False
        Me.dgvErrors.AllowUserToDeleteRows = False
        Me.dgvErrors.AllowUserToResizeRows = False
        Me.dgvErrors.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvErrors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvErrors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        Me.dgvErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvErrors.GridColor = System.Drawing.SystemColors.Control
        Me.dgvErrors.Location = New System.Drawing.Point(3, 3)
        Me.dgvErrors.Name = "dgvErrors"
        Me.dgvErrors.ReadOnly = True
        Me.dgvErrors.RowHeadersVisible = False
        Me.dgvErrors.RowTemplate.Height = 20
        Me.dgvErrors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvErrors.Size = New System.Drawing.Size(943, 427)
        Me.dgvErrors.TabIndex = 8
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Timestamp"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Width = 130
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Message"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 1000
        '
        'tabDataProcess
        '
        Me.tabDataProcess.Controls.Add(Me.dgvDataProcess)
        Me.tabDataProcess.Location = New System.Drawing.Point(4, 22)
        Me.tabDataProcess.Name = "tabDataProcess"
        Me.tabDataProcess.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDataProcess.Size = New System.Drawing.Size(949, 433)
        Me.tabDataProcess.TabIndex = 7
        Me.tabDataProcess.Text = "Data Processing"
        Me.tabDataProcess.UseVisualStyleBackColor = True
        '
        'dgvDataProcess
        '
        Me.dgvDataProcess.AllowUserToAddRows = False
        Me.dgvDataProcess.AllowUserToDeleteRows = False
        Me.dgvDataProcess.AllowUserToResizeRows = False
        Me.dgvDataProcess.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvDataProcess.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDataProcess.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn17})
        Me.dgvDataProcess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDataProcess.GridColor = System.Drawing.SystemColors.Control
        Me.dgvDataProcess.Location = New System.Drawing.Point(3, 3)
        Me.dgvDataProcess.Name = "dgvDataProcess"
        Me.dgvDataProcess.ReadOnly = True
        Me.dgvDataProcess.RowHeadersVisible = False
        Me.dgvDataProcess.RowTemplate.Height = 20
        Me.dgvDataProcess.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDataProcess.Size = New System.Drawing.Size(943, 427)
        Me.dgvDataProcess.TabIndex = 8
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Timestamp"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn14.Width = 130
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Message"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn17.Width = 1000
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 503)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(981, 22)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'timRead
        '
        Me.timRead.Interval = 300
        '
        'cbxEtLogs
        '
        Me.cbxEtLogs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxEtLogs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxEtLogs.Enabled = False
        Me.cbxEtLogs.FormattingEnabled = True
        Me.cbxEtLogs.Location = New System.Drawing.Point(47, 478)
        Me.cbxEtLogs.Name = "cbxEtLogs"
        Me.cbxEtLogs.Size = New System.Drawing.Size(760, 21)
        Me.cbxEtLogs.TabIndex = 8
        Me.cbxEtLogs.Visible = False
        '
        'lblFilter
        '
        Me.lblFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(12, 481)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblFilter.TabIndex = 9
        Me.lblFilter.Text = "Filter"
        Me.lblFilter.Visible = False
        '
        'frmLogEvt
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(981, 525)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.cbxEtLogs)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tabController)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(997, 563)
        Me.Name = "frmLogEvt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Reports Agent Config - Agent Log"
        Me.menuSearches.ResumeLayout(False)
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabController.ResumeLayout(False)
        Me.tabResult.ResumeLayout(False)
        Me.tabLogPaths.ResumeLayout(False)
        CType(Me.dgvLogPaths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dgvLogs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLogIssues.ResumeLayout(False)
        CType(Me.dgvLogIssues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabEvents.ResumeLayout(False)
        CType(Me.dgvEvents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabWarns.ResumeLayout(False)
        CType(Me.dgvWarns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabErrors.ResumeLayout(False)
        CType(Me.dgvErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDataProcess.ResumeLayout(False)
        CType(Me.dgvDataProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents menuSearches As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents CannotInsertDuplicateKeyInObjectdbotbLoggedEntitiesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimeoutExpiredRunTheToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ProcedureOrFunctionSpInsertEventsHasTooManyArgumentsSpecifiedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents dgvResult As DataGridView
    Friend WithEvents tabController As TabControl
    Friend WithEvents tabResult As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents dgvLogs As DataGridView
    Friend WithEvents tabEvents As TabPage
    Friend WithEvents dgvEvents As DataGridView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents timRead As Timer
    Friend WithEvents cbxEtLogs As ComboBox
    Friend WithEvents lblFilter As Label
    Friend WithEvents tabWarns As TabPage
    Friend WithEvents dgvWarns As DataGridView
    Friend WithEvents tabErrors As TabPage
    Friend WithEvents dgvErrors As DataGridView
    Friend WithEvents colDateTime As DataGridViewTextBoxColumn
    Friend WithEvents Column14 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents colPath As DataGridViewTextBoxColumn
    Friend WithEvents colFirstInSource As DataGridViewTextBoxColumn
    Friend WithEvents colLastInSource As DataGridViewTextBoxColumn
    Friend WithEvents colLastInDb As DataGridViewTextBoxColumn
    Friend WithEvents colStart As DataGridViewTextBoxColumn
    Friend WithEvents colRequested As DataGridViewTextBoxColumn
    Friend WithEvents colTotalHist As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents tabLogIssues As TabPage
    Friend WithEvents dgvLogIssues As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents colEvtFirstInSource As DataGridViewTextBoxColumn
    Friend WithEvents colEvtLastInSource As DataGridViewTextBoxColumn
    Friend WithEvents colLastSeqNo As DataGridViewTextBoxColumn
    Friend WithEvents colMaxSeqNo As DataGridViewTextBoxColumn
    Friend WithEvents colXferCount As DataGridViewTextBoxColumn
    Friend WithEvents Column15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents Column16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents Column17 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents tabLogPaths As TabPage
    Friend WithEvents dgvLogPaths As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents tabDataProcess As TabPage
    Friend WithEvents dgvDataProcess As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
End Class
