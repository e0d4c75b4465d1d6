/*
 * Lists the trend logs stored in a backup and shows the samples of the selected one. On load,
 * bgWorkCfg extracts the configuration and trend databases if needed, reads the trend log list
 * into p, and the completion handler fills the left grid, with the derived table name in hidden
 * cell 3. Selecting exactly one row starts bgWorkTrend, which queries that table under the current
 * filter mode, rewrites each row's timestamp, record type and information text, and binds the
 * result to dgvValues. Export writes one CSV for a single selection, or runs bgWorkExport to write
 * one file per selected log into a chosen folder. The working flag blocks selection handling until
 * the first load completes, and the menus are disabled while a worker runs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Implements IHistFilter through the Public region properties, and frmFilt is built with this
    /// instance, so filter mode, limits, dates and column lists are read and written through those
    /// properties.
    /// </summary>
    public class frmHistTrendLogs : Form, IHistFilter
    {
        private IContainer components = null;
        private DataGridView dgv;
        private StatusStrip statusStrip1;
        private ToolStripStatusLabel lblStatus;
        private DataGridView dgvValues;
        private MenuStrip menuStrip1;
        private ToolStripMenuItem exportToolStripMenuItem;
        private SaveFileDialog dlgExport;
        private DataGridViewTextBoxColumn colPath;
        private DataGridViewTextBoxColumn colType;
        private DataGridViewTextBoxColumn colGUID;
        private DataGridViewTextBoxColumn colTrendTableName;
        private SplitContainer splitContainer1;
        private ToolStripMenuItem filterToolStripMenuItem;
        private FolderBrowserDialog dlgExportFolder;
        private ToolStripMenuItem timeToolStripMenuItem;

        /// <summary>
        /// Opened once per load on the single configuration file and released by cleanUp(1) when
        /// bgWorkCfg completes.
        /// </summary>
        private Sqlite sqlCfg;
        /// <summary>
        /// Recreated by each trend query and export run, and released by cleanUp(3) or cleanUp(4)
        /// afterwards.
        /// </summary>
        private Sqlite sqlTrend;
        private AbortableBackgroundWorker bgWorkCfg;
        private AbortableBackgroundWorker bgWorkTrend;
        private AbortableBackgroundWorker bgWorkExport;
        private XbkBackup xbk;
        /// <summary>
        /// Trend log list read by bgWorkCfg_DoWork. It is set only when the query succeeds, and the
        /// completion handler turns it into grid rows.
        /// </summary>
        private List<EvbetixPropertyDb> p;
        /// <summary>
        /// Column names shown in dgvValues and written by the multi-file export. The constructor
        /// seeds it with four names.
        /// </summary>
        private List<String> visibleColumns;
        /// <summary>
        /// Filled once, from the column names of the first successful trend result, then left as
        /// is.
        /// </summary>
        private List<String> availableColumns;
        /// <summary>
        /// The last query result. The worker writes it and SetColumns or the export loop reads it,
        /// so each new query replaces what the grid is bound to.
        /// </summary>
        private DataSet ds;
        private DataTable dt;
        private BindingSource bs;
        private frmHistTrendLogs_Filter frmFilt;
        /// <summary>
        /// Selects how samples are queried: 0 takes the last queryLimit records, 1 takes
        /// filterRecords records, 2 takes the filterDateStart to filterDateStop range, and any
        /// other value behaves like 0.
        /// </summary>
        private int filterType;
        private frmHist_TimeZone frmTz;
        /// <summary>
        /// Display mode used by TimeAdjustment. It stays 0 (local time) until the Time dialog
        /// returns OK.
        /// </summary>
        private int opt;
        /// <summary>
        /// Offset text for mode 2, parsed as hours and minutes separated by ':'.
        /// </summary>
        private string tz;
        private List<EvbetixPropertyCountDb> trendTypes;

        /// <summary>
        /// Starts true so selection events raised while the left grid is being filled are ignored.
        /// Only a successful bgWorkCfg completion clears it.
        /// </summary>
        private bool working = true;
        /// <summary>
        /// Default record count for filter mode 0. GetQueryLimit can replace it with a value from
        /// the registry.
        /// </summary>
        private long queryLimit = 1000;
		private long filterRecords = 10000;
		private DateTime filterDateStart = new DateTime();
		private DateTime filterDateStop = new DateTime();

        /// <summary>
        /// Only the reference in value is kept. The ref on the parameter does not tie later changes
        /// of the caller's variable to xbk.
        /// </summary>
        public frmHistTrendLogs(ref XbkBackup value)
        {
            InitializeComponent();
            xbk = value;
            // Sets a provisional minimum from the designer size. Load sets it again once the form
            // has its shown size.
            MinimumSize = Size;

            visibleColumns = new List<String>()
            {
            "TimeStamp",
            "Value",
            "RecordType",
            "Information"
            };

            availableColumns = new List<String>();
            
            // Wired here rather than in InitializeComponent, so every selection change, including
            // those during filling, goes through ChangeSelectedLog and its working check.
            dgv.SelectionChanged += new EventHandler(dgv_SelectionChanged);
			// Runs before the dialogs are built, so queryLimit already holds any registry value
			// when frmFilt is created with this form.
			GetQueryLimit();
			
			frmFilt = new frmHistTrendLogs_Filter(this, xbk);
			// Receives the current opt (0) and tz (null). Later choices come back through
			// frmTz._opt and frmTz._tz in timeToolStripMenuItem_Click, not through these ref
			// arguments.
			frmTz = new frmHist_TimeZone(ref opt, ref tz);
		}


        /// <summary>
        /// Releases only designer components. The Sqlite instances are released separately through
        /// cleanUp.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds a split layout: the log list dgv on the left, where only Path is visible and
        /// Type, GUID and table name are hidden, and the sample grid dgvValues on the right. All
        /// three workers share bgWork_ProgressChanged, and the Export, Filter and Time menus start
        /// disabled.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmHistTrendLogs));
            this.dgv = new System.Windows.Forms.DataGridView();
            this.colPath = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colGUID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTrendTableName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.dgvValues = new System.Windows.Forms.DataGridView();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.exportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.filterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.dlgExport = new System.Windows.Forms.SaveFileDialog();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.dlgExportFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.bgWorkCfg = new AbortableBackgroundWorker();
            this.bgWorkTrend = new AbortableBackgroundWorker();
            this.bgWorkExport = new AbortableBackgroundWorker();
            this.timeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).BeginInit();
            this.statusStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvValues)).BeginInit();
            this.menuStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgv
            // 
            this.dgv.AllowUserToAddRows = false;
            this.dgv.AllowUserToDeleteRows = false;
            this.dgv.AllowUserToResizeRows = false;
            this.dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgv.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgv.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colPath,
            this.colType,
            this.colGUID,
            this.colTrendTableName});
            this.dgv.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgv.Location = new System.Drawing.Point(0, 0);
            this.dgv.Name = "dgv";
            this.dgv.ReadOnly = true;
            this.dgv.RowHeadersVisible = false;
            this.dgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgv.Size = new System.Drawing.Size(534, 478);
            this.dgv.TabIndex = 0;
            // 
            // colPath
            // 
            this.colPath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colPath.HeaderText = "Path";
            this.colPath.MinimumWidth = 120;
            this.colPath.Name = "colPath";
            this.colPath.ReadOnly = true;
            // 
            // colType
            // 
            this.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            this.colType.HeaderText = "Type";
            this.colType.Name = "colType";
            this.colType.ReadOnly = true;
            this.colType.Visible = false;
            this.colType.Width = 56;
            // 
            // colGUID
            // 
            this.colGUID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            this.colGUID.FillWeight = 1F;
            this.colGUID.HeaderText = "GUID";
            this.colGUID.Name = "colGUID";
            this.colGUID.ReadOnly = true;
            this.colGUID.Visible = false;
            this.colGUID.Width = 59;
            // 
            // colTrendTableName
            // 
            this.colTrendTableName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            this.colTrendTableName.FillWeight = 1F;
            this.colTrendTableName.HeaderText = "Trend Table Name";
            this.colTrendTableName.Name = "colTrendTableName";
            this.colTrendTableName.ReadOnly = true;
            this.colTrendTableName.Visible = false;
            this.colTrendTableName.Width = 121;
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lblStatus});
            this.statusStrip1.Location = new System.Drawing.Point(0, 508);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.statusStrip1.Size = new System.Drawing.Size(987, 22);
            this.statusStrip1.TabIndex = 1;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // lblStatus
            // 
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(0, 17);
            // 
            // dgvValues
            // 
            this.dgvValues.AllowUserToAddRows = false;
            this.dgvValues.AllowUserToDeleteRows = false;
            this.dgvValues.AllowUserToResizeRows = false;
            this.dgvValues.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgvValues.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvValues.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvValues.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvValues.Location = new System.Drawing.Point(0, 0);
            this.dgvValues.Name = "dgvValues";
            this.dgvValues.ReadOnly = true;
            this.dgvValues.RowHeadersVisible = false;
            this.dgvValues.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvValues.Size = new System.Drawing.Size(425, 478);
            this.dgvValues.TabIndex = 2;
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.exportToolStripMenuItem,
            this.filterToolStripMenuItem,
            this.timeToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.menuStrip1.Size = new System.Drawing.Size(987, 24);
            this.menuStrip1.TabIndex = 3;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // exportToolStripMenuItem
            // 
            this.exportToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.exportToolStripMenuItem.Enabled = false;
            this.exportToolStripMenuItem.Name = "exportToolStripMenuItem";
            this.exportToolStripMenuItem.Size = new System.Drawing.Size(52, 20);
            this.exportToolStripMenuItem.Text = "Export";
            this.exportToolStripMenuItem.Click += new System.EventHandler(this.exportToolStripMenuItem_Click);
            // 
            // filterToolStripMenuItem
            // 
            this.filterToolStripMenuItem.Enabled = false;
            this.filterToolStripMenuItem.Name = "filterToolStripMenuItem";
            this.filterToolStripMenuItem.Size = new System.Drawing.Size(45, 20);
            this.filterToolStripMenuItem.Text = "Filter";
            this.filterToolStripMenuItem.Click += new System.EventHandler(this.filterToolStripMenuItem_Click);
            // 
            // dlgExport
            // 
            this.dlgExport.DefaultExt = "csv";
            this.dlgExport.Filter = "csv file|*.csv";
            this.dlgExport.Title = "Enter the file name for the exported data";
            // 
            // splitContainer1
            // 
            this.splitContainer1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer1.BackColor = System.Drawing.Color.Transparent;
            this.splitContainer1.Location = new System.Drawing.Point(12, 27);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.dgv);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.dgvValues);
            this.splitContainer1.Size = new System.Drawing.Size(963, 478);
            this.splitContainer1.SplitterDistance = 534;
            this.splitContainer1.TabIndex = 4;
            // 
            // dlgExportFolder
            // 
            this.dlgExportFolder.Description = "Select folder for csv exports";
            // 
            // bgWorkCfg
            // 
            this.bgWorkCfg.WorkerReportsProgress = true;
            this.bgWorkCfg.WorkerSupportsCancellation = true;
            this.bgWorkCfg.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkCfg_DoWork);
            this.bgWorkCfg.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
            this.bgWorkCfg.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkCfg_RunWorkerCompleted);
            // 
            // bgWorkTrend
            // 
            this.bgWorkTrend.WorkerReportsProgress = true;
            this.bgWorkTrend.WorkerSupportsCancellation = true;
            this.bgWorkTrend.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkTrend_DoWork);
            this.bgWorkTrend.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
            this.bgWorkTrend.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkTrend_RunWorkerCompleted);
            // 
            // bgWorkExport
            // 
            this.bgWorkExport.WorkerReportsProgress = true;
            this.bgWorkExport.WorkerSupportsCancellation = true;
            this.bgWorkExport.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkExport_DoWork);
            this.bgWorkExport.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
            this.bgWorkExport.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkExport_RunWorkerCompleted);
            // 
            // timeToolStripMenuItem
            // 
            this.timeToolStripMenuItem.Enabled = false;
            this.timeToolStripMenuItem.Name = "timeToolStripMenuItem";
            this.timeToolStripMenuItem.Size = new System.Drawing.Size(46, 20);
            this.timeToolStripMenuItem.Text = "Time";
            this.timeToolStripMenuItem.Click += new System.EventHandler(this.timeToolStripMenuItem_Click);
            // 
            // frmHistTrendLogs
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(987, 530);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.menuStrip1);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "frmHistTrendLogs";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "EVBETIX xbk Analyzer - Historical Data - Trend Log Viewer";
            this.Load += new System.EventHandler(this.frmRepLocalServer_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).EndInit();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvValues)).EndInit();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion


		/// <summary>
		/// Starts the background load. MinimumSize is reset because the shown form may differ from
		/// the size seen in the constructor.
		/// </summary>
		private void frmRepLocalServer_Load(object sender, EventArgs e)
        {
            GenerateReport();
            MinimumSize = Size;
        }


		/// <summary>
		/// Paints a horizontal gradient bitmap as the background. If the existing bitmap already
		/// matches the client size, it is kept; otherwise it is disposed and rebuilt.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs e)
		{
			try
			{
				base.OnLayout(e);

				if (this.BackgroundImage != null)
				{
					// Returning here avoids allocating a new bitmap on every layout pass when the
					// size has not changed.
					if (this.BackgroundImage.Size.Equals(ClientSize)) { return; }
					this.BackgroundImage.Dispose();
					this.BackgroundImage = null;
				}

				Rectangle fb1 = new Rectangle(new Point(0, 0), ClientSize);
				// A zero client size, such as when the window is minimized, makes this constructor
				// throw. The catch below only writes the message to the console, leaving no
				// background image until a later layout.
				Bitmap im1 = new Bitmap(ClientSize.Width, ClientSize.Height);
				Graphics g = Graphics.FromImage(im1);
				LinearGradientBrush b = new LinearGradientBrush(fb1, ControlPaint.LightLight(this.BackColor), this.BackColor, LinearGradientMode.Horizontal);
				// A focus of 0.0 puts BackColor at the left edge and fades it to the lighter
				// colour toward the right edge.
				b.SetBlendTriangularShape(0.0F);
				g.FillRectangle(b, fb1);

				g.Dispose();
				b.Dispose();

				this.BackgroundImage = im1;
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
			}
		}


        #region ProtectedCriticalMethod

        /// <summary>
        /// Index 1 disposes sqlCfg, while 3 and 4 both dispose sqlTrend. Any other index only
        /// forces a collection. The fields still hold the disposed objects, and each worker assigns
        /// a new Sqlite before using one.
        /// </summary>
        private void cleanUp(int idx)
        {
            switch (idx)
            {
                case 1:
                    if (sqlCfg != null)
                    {
                        sqlCfg.Dispose();
                    }
                    break;
                case 3:
                    if (sqlTrend != null)
                    {
                        sqlTrend.Dispose();
                    }
                    break;
                case 4:
                    if (sqlTrend != null)
                    {
                        sqlTrend.Dispose();
                    }
                    break;
            }

            GC.Collect();
        }
        #endregion

        #region Public
        public List<string> VisibleColumns
        {
            get { return visibleColumns; }
            set { visibleColumns = value; }
        }

        public List<string> AvailableColumns
        {
            get { return availableColumns; }
            set { availableColumns = value; }
        }

		/// <summary>
		/// Record count used for filter mode 0 and for unknown modes.
		/// </summary>
		public long QueryLimit
		{
			get { return queryLimit; }
			set { queryLimit = value; }
		}

		public int FilterType
		{
			get { return filterType; }
			set { filterType = value; }
		}

		/// <summary>
		/// Record count used for filter mode 1.
		/// </summary>
		public long FilterRecords
		{
			get { return filterRecords; }
			set { filterRecords = value; }
		}

		/// <summary>
		/// Start of the range for filter mode 2. It is converted with ToUniversalTime before being
		/// passed to the query.
		/// </summary>
		public DateTime FilterDateStart
		{
			get { return filterDateStart; }
			set { filterDateStart = value; }
		}

		public DateTime FilterDateStop
		{
			get { return filterDateStop; }
			set { filterDateStop = value; }
		}	
        #endregion


        #region ProtectedBackGroundInteractions

        /// <summary>
        /// Menus are disabled first so Export, Filter and Time cannot start other work while the
        /// configuration load runs. RunWorkerAsync throws if the worker is already busy, so this
        /// must run only once per form.
        /// </summary>
        private void GenerateReport()
        {
            enblDsabl(false);
            bgWorkCfg.RunWorkerAsync();
        }

        /// <summary>
        /// Registry.GetValue returns null when the key is missing and returns the passed queryLimit
        /// when only the value is missing, so in both cases the current limit stays. A stored
        /// "5000" gives 5000. A non-numeric text shows a message box and leaves queryLimit
        /// unchanged.
        /// </summary>
        public void GetQueryLimit()
        {
            object val = Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\Zallanex Electric\EVBETIX xbk Analyzer", @"frmHistTrendLogs_QueryLimit", queryLimit);

            if (val != null)
            {
                try
                {
                    queryLimit = Convert.ToInt64(val);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + "\r\n\r\nRead value: " + val.ToString(), "Error parsing query limit from registry", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        }
        #endregion


        #region BackGroundWorkerReport

        /// <summary>
        /// Does nothing unless the backup has a configuration database. Exceptions are caught and
        /// dropped here, so the completion handler's e.Error stays null for them and p simply stays
        /// unset.
        /// </summary>
        private void bgWorkCfg_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if (xbk.HasConfiguration)
                {
                    BgWorkReport Report = new BgWorkReport();

                    // A configuration or trend database split across several files stops the load
                    // with only a status message. Nothing is read in that case, so the grid stays
                    // empty and the menus stay disabled.
                    if (xbk.PathConfiguration.Count > 1)
                    {
                        Report.Message = "Db split in " + xbk.PathConfiguration.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                    }
                    else if (xbk.PathTrend.Count > 1)
                    {
                        Report.Message = "Db split in " + xbk.PathTrend.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
                    }
                    else
                    {
                        if (!xbk.IsExtractedConfiguration)// Must extract backup archive
                        {
                            Report.Message = "Extracting configuration db - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                            bgWorkCfg.ReportProgress((int)ProgressX.SetDefault, Report);
                            xbk.ExtractFiles(xbk.PathConfiguration);
                        }

                        // The trend database is also extracted here, so the later selection and
                        // export workers normally find IsExtractedTrend already true.
                        if (!xbk.IsExtractedTrend)// Must extract backup archive
                        {
                            Report.Message = "Extracting trend db - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
                            bgWorkCfg.ReportProgress((int)ProgressX.SetDefault, Report);
                            xbk.ExtractFiles(xbk.PathTrend);
                        }

                        Report.Message = "Reading from database...";
                        bgWorkCfg.ReportProgress((int)ProgressX.SetDefault, Report);

                        // Checked again after extraction. If the file is still not extracted, the
                        // status shows xbk.ExtractResult instead of reading.
                        if (xbk.IsExtractedConfiguration)
						{
                            sqlCfg = new Sqlite(xbk.XbkWorkFolder + xbk.PathConfiguration[0]);

                            bool result = sqlCfg.QueryTrendLogs();
                            if (!result)
                            {
                                Report.Message = "Error reading database...";
                                Report.Cursor = Cursors.Help;
                                Report.IsWorking = false;
                                Report.IsOk = false;
                            }
                            else
                            {
                                Report.Message = "Properties read";
								Report.Cursor = Cursors.Default;
								Report.IsWorking = false;
								Report.IsOk = true;

								p = sqlCfg.TrendLogs;
							}
						}
                        else
                        {
                            Report.Message = xbk.ExtractResult;
                            Report.Cursor = Cursors.Help;
							Report.IsWorking = false;
							Report.IsOk = false;
						}
                    }

                    // A single final report is posted for every path inside HasConfiguration.
                    // ProgressChanged runs it on the UI thread and puts the message in the status
                    // bar.
                    bgWorkCfg.ReportProgress((int)ProgressX.SetDefault, Report);
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// On error or cancel, this returns before working is cleared, so row selection stays
        /// ignored.
        /// </summary>
        private void bgWorkCfg_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.ToString(), @"Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if (e.Cancelled)
            {
                return;
            }

            cleanUp(1);

            if (p != null && p.Count > 0)
            {
                foreach (EvbetixPropertyDb log in p)
                {
                    // The table name in the fourth cell is derived from the hex GUID. The trend
                    // and export workers read it as Cells[3].
                    dgv.Rows.Add(log.Path, Functions.TypeNameToName(log.Name), Functions.GuidB64ToGuidHex(log.GUID), Functions.TrendGuidToTableName(Functions.GuidB64ToGuidHex(log.GUID)));
                }

                // Clears the first-row selection the grid makes while filling, so no trend query
                // runs until the user picks a row. Working is still true at this point, so the
                // fill itself triggers nothing.
                dgv.ClearSelection();
                lblStatus.Text = "Report generated - " + dgv.Rows.Count + " trendlogs listed";
                enblDsabl(true);
            }

            // Cleared even when no logs were listed. In that case the menus stay disabled.
            working = false;
        }

        /// <summary>
        /// Loads samples for the single selected log. The selected row and cell 3 are read here, so
        /// the selection must not change shape before the worker reaches the switch.
        /// </summary>
        private void bgWorkTrend_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if (xbk.HasTrend)
				{
					BgWorkReport Report = new BgWorkReport();

					if (xbk.PathTrend.Count > 1)
					{
						Report.Message = "Db split in " + xbk.PathTrend.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
					}
					else
                    {
                        if (!xbk.IsExtractedTrend)// Must extract backup archive
                        {
                            Report.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
                            bgWorkTrend.ReportProgress((int)ProgressX.SetPositive5, Report);
                            xbk.ExtractFiles(xbk.PathTrend);
                        }

                        Report.Message = "Reading from database...";
                        bgWorkTrend.ReportProgress((int)ProgressX.SetPositive5, Report);

                        if (xbk.IsExtractedTrend)
						{
							sqlTrend = new Sqlite(xbk.XbkWorkFolder + xbk.PathTrend[0]);

                            bool result = false;

							// Modes 0, 1 and the default pass two default DateTime values and a
							// count. Mode 2 passes count 0 with the range in UTC.
							switch (filterType)
							{
								case 0: //Last # Records
									result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[0].Cells[3].Value.ToString(), queryLimit, new DateTime(), new DateTime());
									break;
								case 1: //# Records
									result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[0].Cells[3].Value.ToString(), filterRecords, new DateTime(), new DateTime());
									break;
								case 2: //Time Range
									result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[0].Cells[3].Value.ToString(), 0, filterDateStart.ToUniversalTime(), filterDateStop.ToUniversalTime());
									break;
								default:
									result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[0].Cells[3].Value.ToString(), queryLimit, new DateTime(), new DateTime());
									break;
							}

							if (!result)
                            {
                                Report.Message = "Error reading database...";
                                Report.Cursor = Cursors.Help;
                                Report.IsWorking = false;
                                Report.IsOk = false;
                            }
                            else
                            {
								// Sample types are queried after the samples. Each row's TYPEID is
								// matched against each type's Count to find its name.
								sqlTrend.QueryTrendSampleTypes();
                                trendTypes = sqlTrend.TrendTypes;

                                ds = new DataSet();
                                dt = new DataTable();
                                // Only this BindingSource survives; ds and dt are replaced right
                                // after. SetColumns binds through bs.
                                bs = new BindingSource();

                                ds = sqlTrend.Trends;
								
								short _TYPEID;

								foreach (DataRow hst in ds.Tables[0].Rows)
                                {
                                    // The stored timestamp is parsed, adjusted by TimeAdjustment
                                    // for the Time menu setting, and written back as
                                    // current-culture text.
                                    hst["TimeStamp"] = TimeAdjustment(Functions.DateTimeEvbetixToDateTime(hst["TimeStamp"].ToString())).ToString();
									_TYPEID = Convert.ToInt16(hst["TYPEID"]);

									foreach (EvbetixPropertyCountDb tt in trendTypes)
									{
										if (tt.Count == _TYPEID)
										{
											// Keeps the last dotted segment and strips "Record"
											// and "TLog". For example, x.y.AnalogTLogRecord
											// becomes AnalogTLogRecord, then AnalogTLog, then
											// Analog.
											hst["RecordType"] = tt.PropertyString.Split('.').Last().Replace("Record", "").Replace("TLog", "");
											if (_TYPEID == 6)
											{
												hst["Information"] += "Constant: " + hst["MeterConstant"].ToString() + " - MaxVal: " + hst["MaxValue"].ToString();
											}
											break;
										}
									}

									// Information starts as DBNull, whose text is empty, so these
									// += concatenations build a plain string. Event text from
									// EnumTrendEventId is appended only when Event holds a value.
									if (hst["Event"] != null)
									{
										if (hst["Event"] == DBNull.Value)
										{
											hst["Information"] += hst["Description"].ToString() + hst["Comment"].ToString();
										}
										else
										{
											hst["Information"] += hst["Description"].ToString() + hst["Comment"].ToString() + Functions.EnumTrendEventId(Convert.ToInt16(hst["Event"]));
										}
									}
								}

								dt = ds.Tables[0];

                                if (dt.Rows.Count > 0)
                                {
                                    // Row count plus the timestamps of the final row, labelled
                                    // First, and of row 0, labelled Last.
                                    Report.Message = "Trends read - " + dt.Rows.Count.ToString() + " records shown - First: " + dt.Rows[dt.Rows.Count - 1].ItemArray[dt.Columns["TimeStamp"].Ordinal] + " - Last: " + dt.Rows[0].ItemArray[dt.Columns["TimeStamp"].Ordinal];
                                }
                                else
                                {
                                    Report.Message = "Trends read - Nothing to show";
                                }
                                Report.Cursor = Cursors.Default;
                                Report.IsWorking = false;
                                Report.IsOk = true;
                            }
						}
                        else
                        {
                            Report.Message = xbk.ExtractResult;
                            Report.Cursor = Cursors.Help;
							Report.IsWorking = false;
							Report.IsOk = false;
						}
                    }

                    bgWorkTrend.ReportProgress((int)ProgressX.SetPositive5, Report);
                }
            }
			catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Runs on the UI thread after DoWork. It also runs when DoWork caught an exception, in
        /// which case SetColumns rebinds whatever dt already holds.
        /// </summary>
        private void bgWorkTrend_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.ToString(), @"Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if (e.Cancelled)
            {
                // Handle the case where the user cancelled the operation.
                return;
            }


            // Captures the column list only once, so availableColumns reflects the first
            // successful result.
            if (availableColumns.Count <= 0)
            {
                GetColumns();
            }

            //Reset Columns and Size
            SetColumns();

            //Clean up
            cleanUp(3);

            enblDsabl(true);
        }

        /// <summary>
        /// Writes one CSV per selected log, using the same filter mode and row rewriting as
        /// bgWorkTrend_DoWork. The trend database is opened once and reused for every file.
        /// </summary>
        private void bgWorkExport_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if (xbk.HasTrend)
                {
                    BgWorkReport Report = new BgWorkReport();

                    if (xbk.PathTrend.Count > 1)
                    {
                        Report.Message = "Db split in " + xbk.PathTrend.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
                    }
                    else
                    {
                        if (!xbk.IsExtractedTrend)// Must extract backup archive
                        {
                            Report.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeTrend);
                            bgWorkExport.ReportProgress((int)ProgressX.SetPositive6, Report);
                            xbk.ExtractFiles(xbk.PathTrend);
                        }

                        Report.Message = "Reading from database...";
                        bgWorkExport.ReportProgress((int)ProgressX.SetPositive6, Report);

                        if (xbk.IsExtractedTrend)
                        {
							// The culture's list separator is the field delimiter: "," under en-US
							// and ";" under many European cultures.
							String delimiter = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
							sqlTrend = new Sqlite(xbk.XbkWorkFolder + xbk.PathTrend[0]);

							// Types are read once before the loop and reused for every exported
							// log.
							bool result = sqlTrend.QueryTrendSampleTypes();
							if (!result)
							{
								Report.Message = "Error reading database...";
								Report.Cursor = Cursors.Help;
								Report.IsWorking = false;
								Report.IsOk = false;
							}
							else
							{
								trendTypes = sqlTrend.TrendTypes;

								for (int x = 0; x < dgv.SelectedRows.Count; x++)
								{ 
									result = false;

									Report.Message = "Exporting #" + (x + 1).ToString() + "/" + dgv.SelectedRows.Count.ToString() + " - " + dgv.SelectedRows[x].Cells["colPath"].Value.ToString();
									bgWorkExport.ReportProgress((int)ProgressX.SetPositive6, Report);

									// No extension is added, and '/' becomes '~'. A path
									// /Site/Trends/Log1 in folder C:\out becomes
									// C:\out\~Site~Trends~Log1.
									String filename = dlgExportFolder.SelectedPath + Path.DirectorySeparatorChar + dgv.SelectedRows[x].Cells["colPath"].Value.ToString().Replace('/', '~');
									String text = "";
									if (File.Exists(filename))
									{
										File.Delete(filename);
									}

									System.IO.StreamWriter file = new System.IO.StreamWriter(filename);

									switch (filterType)
									{
										case 0: //Last # Records
											result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[x].Cells[3].Value.ToString(), queryLimit, new DateTime(), new DateTime());
											break;
										case 1: //# Records
											result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[x].Cells[3].Value.ToString(), filterRecords, new DateTime(), new DateTime());
											break;
										case 2: //Time Range
											result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[x].Cells[3].Value.ToString(), 0, filterDateStart.ToUniversalTime(), filterDateStop.ToUniversalTime());
											break;
										default:
											result = sqlTrend.QueryTrendSamples(dgv.SelectedRows[x].Cells[3].Value.ToString(), queryLimit, new DateTime(), new DateTime());
											break;
									}

									ds = new DataSet();
									dt = new DataTable();

									ds = sqlTrend.Trends;
									short _TYPEID;

									foreach (DataRow hst in ds.Tables[0].Rows)
									{
										// Export timestamps always use ToLocalTime rather than
										// TimeAdjustment, so the Time menu choice does not apply
										// to files written here.
										hst["TimeStamp"] = Functions.DateTimeEvbetixToDateTime(hst["TimeStamp"].ToString()).ToLocalTime().ToString();
										_TYPEID = Convert.ToInt16(hst["TYPEID"]);

										foreach (EvbetixPropertyCountDb tt in trendTypes)
										{
											if (tt.Count == _TYPEID)
											{
												hst["RecordType"] = tt.PropertyString.Split('.').Last().Replace("Record", "").Replace("TLog", "");
												if (_TYPEID == 6)
												{
													hst["Information"] += "Constant: " + hst["MeterConstant"].ToString() + " - MaxVal: " + hst["MaxValue"].ToString();
												}
												break;
											}
										}
										
										if (hst["Event"] != null)
										{
											if (hst["Event"] == DBNull.Value)
											{
												hst["Information"] += hst["Description"].ToString() + hst["Comment"].ToString();
											}
											else
											{
												hst["Information"] += hst["Description"].ToString() + hst["Comment"].ToString() + Functions.EnumTrendEventId(Convert.ToInt16(hst["Event"]));
											}
										}
									}

									dt = ds.Tables[0];
									
                                    // An empty result leaves the new file with no header and no
                                    // rows.
                                    if (dt.Rows.Count > 0)
                                    { 
                                        bool before = false;
                                        
                                        for (int hdr = 0; hdr <= dt.Columns.Count - 1; hdr++)
                                        {
                                            // Only visibleColumns are written, in table column
                                            // order. A column named ID gets the header RowID.
                                            if (visibleColumns.Contains(dt.Columns[hdr].ColumnName))
                                            {
                                                if (before)
                                                {
                                                    file.Write(delimiter);
                                                }
                                                var val = dt.Columns[hdr].ColumnName;
                                                if (val == "ID")
                                                {
                                                    val = "RowID";
                                                }
                                                file.Write(val);
                                                before = true;
                                            }
                                        }
                                        file.WriteLine();

                                        for (int hst = 0; hst <= dt.Rows.Count - 1; hst++)
                                        {
                                            // Line breaks go between rows, so the file has no
                                            // trailing newline after the last row.
                                            if (hst > 0) { file.WriteLine(); }
                                            before = false;
                                            for (int hdr = 0; hdr <= dt.Columns.Count - 1; hdr++)
                                            {
                                                if (visibleColumns.Contains(dt.Columns[hdr].ColumnName))
                                                {
                                                    if (before)
                                                    {
                                                        file.Write(delimiter);
                                                    }
                                                    text = dt.Rows[hst][hdr].ToString();
                                                    // Double quotes are removed, then any field
                                                    // containing the delimiter is wrapped in quotes.
                                                    // With ";" as delimiter, a;b becomes "a;b". CRLF
                                                    // inside a field becomes LF.
                                                    text = text.Replace("\"", "");
                                                    if (text.Contains(delimiter))
                                                    {
                                                        text = "\"" + text + "\"";
                                                    }
                                                    text = text.Replace(Environment.NewLine, "\n");
                                                    file.Write(text);
                                                    before = true;
                                                }
                                            }
                                        }
                                    }
                                    file.Close();
                                }

								// Set after every selected log has been written. A failed sample
								// query does not stop the loop.
								Report.Message = "Export finished...";
								Report.Cursor = Cursors.Default;
								Report.IsWorking = false;
								Report.IsOk = true;
							}
						}
                        else
                        {
                            Report.Message = xbk.ExtractResult;
                            Report.Cursor = Cursors.Help;
							Report.IsWorking = false;
							Report.IsOk = false;
						}
                    }

                    bgWorkExport.ReportProgress((int)ProgressX.SetPositive6, Report);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        private void bgWorkExport_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.ToString(), @"Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if (e.Cancelled)
            {
                // Handle the case where the user cancelled the operation.
                return;
            }

            //Clean up
            cleanUp(4);

            enblDsabl(true);
        }

        /// <summary>
        /// Each worker reports with its own code: SetDefault for configuration, SetPositive5 for
        /// trend and SetPositive6 for export. All three copy the message to the status bar, and
        /// other codes are ignored.
        /// </summary>
        private void bgWork_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (e.ProgressPercentage == (int)ProgressX.SetDefault)
            {
                BgWorkReport Report = (BgWorkReport)e.UserState;

                //Report message
                this.lblStatus.Text = Report.Message;
            }
            else if (e.ProgressPercentage == (int)ProgressX.SetPositive5)
            {
                BgWorkReport Report = (BgWorkReport)e.UserState;
                //Report message
                this.lblStatus.Text = Report.Message;
            }
            else if (e.ProgressPercentage == (int)ProgressX.SetPositive6)
            {
                BgWorkReport Report = (BgWorkReport)e.UserState;
                //Report message
                this.lblStatus.Text = Report.Message;
            }
        }
        #endregion

        #region Trends
        private void dgv_SelectionChanged(object sender, EventArgs e)
        {
            ChangeSelectedLog();
        }

        /// <summary>
        /// With one row selected, this starts a trend query. With several, it stops any running
        /// query and shows the count. With none, it stops and clears. Nothing happens until the
        /// initial load clears working.
        /// </summary>
        private void ChangeSelectedLog()
        {
            if (working)
                return;

            ClearInformation();

            if (dgv.SelectedRows.Count == 1)
            { 
				UpdateValues();
            }
            else if (dgv.SelectedRows.Count > 1)
            {
                if (bgWorkTrend.IsBusy)
                {
                    bgWorkTrend.Abort();
                }
                lblStatus.Text = dgv.SelectedRows.Count + " logs selected";
            }
            else
            {
                if (bgWorkTrend.IsBusy)
                {
                    bgWorkTrend.Abort();
                }
                ClearInformation();
            }
        }

        /// <summary>
        /// The grid is unbound first. If a query is still running, no new one is queued, so a
        /// selection made during a query does not start its own load.
        /// </summary>
        public void UpdateValues()
        {
            dgvValues.DataSource = null;
            if (!bgWorkTrend.IsBusy && dgv.SelectedRows.Count == 1)
            {
                bgWorkTrend.RunWorkerAsync();
            }
        }

        private void ClearInformation()
        {
            if (working)
                return;

            dgvValues.DataSource = null;
            lblStatus.Text = "";
        }

        /// <summary>
        /// Does nothing before the first query has produced ds.
        /// </summary>
        private void GetColumns()
        {
            if (ds == null)
            {
                return;
            }

            foreach (DataColumn col in ds.Tables[0].Columns)
            {
                availableColumns.Add(col.ColumnName);
            }
        }

        public void SetColumns()
        {
            if (dt == null)
            {
                return;
            }

            dgvValues.DataSource = null;
            bs.DataSource = null;

            // With zero or several logs selected, the values grid stays unbound.
            if (dgv.SelectedRows.Count != 1)
            {
                return;
            }

            for (int x = 0; x < dt.Columns.Count; x++)
            {
                if (visibleColumns.Contains(dt.Columns[x].ColumnName))
                {
                    dt.Columns[x].ColumnMapping = MappingType.Element;
                }
                else
                {
                    dt.Columns[x].ColumnMapping = MappingType.Hidden;
                }
            }


            bs.DataSource = dt.DefaultView;
            dgvValues.DataSource = bs;
            
            dgvValues.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells);
        }


        /// <summary>
        /// Exports what dgvValues currently shows: the header text of each grid column, then each
        /// row's cell values. It uses the same quoting and RowID rule as the multi-file export.
        /// </summary>
        private void ExportToCsv(DataGridView gridIn, SaveFileDialog dlg)
        {
            String delimiter = CultureInfo.CurrentCulture.TextInfo.ListSeparator;

            if (dgv.SelectedRows.Count != 1)
            {
                return;
            }
            else if (dgvValues.Rows.Count <= 0)
            {
                return;
            }

            // Suggests the log path with '/' replaced by '~'. The dialog's DefaultExt supplies
            // .csv.
            dlg.FileName = dgv.SelectedRows[0].Cells["colPath"].Value.ToString().Replace('/', '~');
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                string filename = dlg.FileName;

                if (gridIn.RowCount > 0)
                {
                    string value = "";
                    DataGridViewRow dvrTemp = new DataGridViewRow();

                    StreamWriter file = new StreamWriter(filename);
                    for (int i = 0; i <= gridIn.Columns.Count - 1; i++)
                    {
                        if (i > 0) { file.Write(delimiter); }
                        var val = gridIn.Columns[i].HeaderText;
                        if (val == "ID")
                        {
                            val = "RowID";
                        }
                        file.Write(val);
                    }
                    file.WriteLine();

                    for (int j = 0; j <= gridIn.Rows.Count - 1; j++)
                    {
                        if (j > 0) { file.WriteLine(); }

                        dvrTemp = gridIn.Rows[j];
                        for (int i = 0; i <= gridIn.Columns.Count - 1; i++)
                        {
                            if (i > 0) { file.Write(delimiter); }

                            value = dvrTemp.Cells[i].Value.ToString();
                            value = value.Replace("\"", "");
                            if (value.Contains(delimiter))
                            {
                                value = "\"" + value + "\"";
                            }
                            value = value.Replace(Environment.NewLine, "\n");
                            file.Write(value);
                        }
                    }
                    file.Close();
                }
            }
        }

        /// <summary>
        /// Requires at least two selected logs and a non-empty folder. Menus are disabled until
        /// bgWorkExport completes.
        /// </summary>
        private void ExportToCsvMulti()
        {
            if (dgv.SelectedRows.Count <= 1)
            {
                return;
            }

            if (dlgExportFolder.ShowDialog() == DialogResult.OK && dlgExportFolder.SelectedPath != "")
            {
                enblDsabl(false);
                bgWorkExport.RunWorkerAsync();
            }
        }


        private void exportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dgv.SelectedRows.Count == 1)
            {
                ExportToCsv(dgvValues, dlgExport);
            }
            else if (dgv.SelectedRows.Count > 1)
            {
                ExportToCsvMulti();
            }
        }

        /// <summary>
        /// The dialog's result is not checked here, and no query is started from this handler.
        /// </summary>
        private void filterToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmFilt.ShowDialog();
        }

        #endregion


        #region Timestamps Adjustment
        /// <summary>
        /// Switches the Filter, Time and Export menus together. Every worker start passes false,
        /// and each completion path that reaches the end passes true.
        /// </summary>
        private void enblDsabl(bool enbl)
        {
			filterToolStripMenuItem.Enabled = enbl;
			timeToolStripMenuItem.Enabled = enbl;
			exportToolStripMenuItem.Enabled = enbl;
		}

		private DateTime TimeAdjustment(DateTime ts)
		{
			// opt 0 converts to machine local time, opt 2 adds the fixed offset in tz, and any
			// other value keeps the timestamp exactly as DateTimeEvbetixToDateTime returned it.
			if (opt == 0)
			{
				ts = ts.ToLocalTime();
			}
			else if (opt == 2)
			{
				// The sign is stripped before parsing. "+02:30" adds 2 hours and then 30 minutes.
				ts = ts.AddHours(Convert.ToInt32(tz.Replace("+", "").Split(':')[0]));
				ts = ts.AddMinutes(Convert.ToInt32(tz.Replace("+", "").Split(':')[1]));
			}
			return ts;
		}
	
		/// <summary>
		/// On OK, the new mode and offset are stored and the selection is handled again, so a
		/// single selected log is queried again with the new time display.
		/// </summary>
		private void timeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (frmTz.ShowDialog() == DialogResult.OK)
			{
				opt = frmTz._opt;
				tz = frmTz._tz;
				ChangeSelectedLog();
			}
		}
		#endregion
	}
}
