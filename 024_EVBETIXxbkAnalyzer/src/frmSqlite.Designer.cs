namespace EVBETIX_xbk_Analyzer
{
  partial class frmSqlite
  {
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSqlite));
      this.grpDb = new System.Windows.Forms.GroupBox();
      this.label3 = new System.Windows.Forms.Label();
      this.label2 = new System.Windows.Forms.Label();
      this.label1 = new System.Windows.Forms.Label();
      this.txtTrend = new System.Windows.Forms.TextBox();
      this.txtEvt = new System.Windows.Forms.TextBox();
      this.txtCnfg = new System.Windows.Forms.TextBox();
      this.ttInfo = new System.Windows.Forms.ToolTip(this.components);
      this.bgWorkDbAll = new AbortableBackgroundWorker();
      this.bgWorkCfg = new AbortableBackgroundWorker();
      this.bgWorkEvt = new AbortableBackgroundWorker();
      this.bgWorkTrend = new AbortableBackgroundWorker();
      this.grpDb.SuspendLayout();
      this.SuspendLayout();
      // 
      // grpDb
      // 
      this.grpDb.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                  | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.grpDb.BackColor = System.Drawing.Color.Transparent;
      this.grpDb.Controls.Add(this.label3);
      this.grpDb.Controls.Add(this.label2);
      this.grpDb.Controls.Add(this.label1);
      this.grpDb.Controls.Add(this.txtTrend);
      this.grpDb.Controls.Add(this.txtEvt);
      this.grpDb.Controls.Add(this.txtCnfg);
      this.grpDb.Location = new System.Drawing.Point(12, 12);
      this.grpDb.Name = "grpDb";
      this.grpDb.Size = new System.Drawing.Size(336, 116);
      this.grpDb.TabIndex = 0;
      this.grpDb.TabStop = false;
      this.grpDb.Text = "Databases";
      // 
      // label3
      // 
      this.label3.AutoSize = true;
      this.label3.Location = new System.Drawing.Point(6, 84);
      this.label3.Name = "label3";
      this.label3.Size = new System.Drawing.Size(36, 13);
      this.label3.TabIndex = 1;
      this.label3.Text = "Trend";
      // 
      // label2
      // 
      this.label2.AutoSize = true;
      this.label2.Location = new System.Drawing.Point(6, 53);
      this.label2.Name = "label2";
      this.label2.Size = new System.Drawing.Size(35, 13);
      this.label2.TabIndex = 1;
      this.label2.Text = "Event";
      // 
      // label1
      // 
      this.label1.AutoSize = true;
      this.label1.Location = new System.Drawing.Point(6, 22);
      this.label1.Name = "label1";
      this.label1.Size = new System.Drawing.Size(80, 13);
      this.label1.TabIndex = 1;
      this.label1.Text = "Configuration";
      // 
      // txtTrend
      // 
      this.txtTrend.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.txtTrend.BackColor = System.Drawing.SystemColors.Window;
      this.txtTrend.Cursor = System.Windows.Forms.Cursors.IBeam;
      this.txtTrend.Location = new System.Drawing.Point(92, 84);
      this.txtTrend.Name = "txtTrend";
      this.txtTrend.ReadOnly = true;
      this.txtTrend.Size = new System.Drawing.Size(238, 22);
      this.txtTrend.TabIndex = 0;
      this.txtTrend.TabStop = false;
      this.txtTrend.Click += new System.EventHandler(this.txtTrend_Click);
      // 
      // txtEvt
      // 
      this.txtEvt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.txtEvt.BackColor = System.Drawing.SystemColors.Window;
      this.txtEvt.Cursor = System.Windows.Forms.Cursors.IBeam;
      this.txtEvt.Location = new System.Drawing.Point(92, 50);
      this.txtEvt.Name = "txtEvt";
      this.txtEvt.ReadOnly = true;
      this.txtEvt.Size = new System.Drawing.Size(238, 22);
      this.txtEvt.TabIndex = 0;
      this.txtEvt.TabStop = false;
      this.txtEvt.Click += new System.EventHandler(this.txtEvt_Click);
      // 
      // txtCnfg
      // 
      this.txtCnfg.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.txtCnfg.BackColor = System.Drawing.SystemColors.Window;
      this.txtCnfg.Cursor = System.Windows.Forms.Cursors.IBeam;
      this.txtCnfg.Location = new System.Drawing.Point(92, 19);
      this.txtCnfg.Name = "txtCnfg";
      this.txtCnfg.ReadOnly = true;
      this.txtCnfg.Size = new System.Drawing.Size(238, 22);
      this.txtCnfg.TabIndex = 0;
      this.txtCnfg.TabStop = false;
      this.txtCnfg.Click += new System.EventHandler(this.txtCnfg_Click);
      // 
      // ttInfo
      // 
      this.ttInfo.AutoPopDelay = 10000;
      this.ttInfo.InitialDelay = 500;
      this.ttInfo.ReshowDelay = 100;
      this.ttInfo.ShowAlways = true;
      this.ttInfo.ToolTipTitle = "Information";
      // 
      // bgWorkDbAll
      // 
      this.bgWorkDbAll.WorkerReportsProgress = true;
      this.bgWorkDbAll.WorkerSupportsCancellation = true;
      this.bgWorkDbAll.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkDbAll_DoWork);
      this.bgWorkDbAll.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
      this.bgWorkDbAll.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkDbAll_RunWorkerCompleted);
      // 
      // bgWorkCfg
      // 
      this.bgWorkCfg.WorkerReportsProgress = true;
      this.bgWorkCfg.WorkerSupportsCancellation = true;
      this.bgWorkCfg.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkCfg_DoWork);
      this.bgWorkCfg.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
      this.bgWorkCfg.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkCfg_RunWorkerCompleted);
      // 
      // bgWorkEvt
      // 
      this.bgWorkEvt.WorkerReportsProgress = true;
      this.bgWorkEvt.WorkerSupportsCancellation = true;
      this.bgWorkEvt.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkEvt_DoWork);
      this.bgWorkEvt.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
      this.bgWorkEvt.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkEvt_RunWorkerCompleted);
      // 
      // bgWorkTrend
      // 
      this.bgWorkTrend.WorkerReportsProgress = true;
      this.bgWorkTrend.WorkerSupportsCancellation = true;
      this.bgWorkTrend.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkTrend_DoWork);
      this.bgWorkTrend.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
      this.bgWorkTrend.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkTrend_RunWorkerCompleted);
      // 
      // frmSqlite
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(360, 140);
      this.Controls.Add(this.grpDb);
      this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "frmSqlite";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "EVBETIX xbk Analyzer - SQLite";
      this.Load += new System.EventHandler(this.frmSqlite_Load);
      this.grpDb.ResumeLayout(false);
      this.grpDb.PerformLayout();
      this.ResumeLayout(false);
    }

    private AbortableBackgroundWorker bgWorkCfg;
    private AbortableBackgroundWorker bgWorkEvt;
    private AbortableBackgroundWorker bgWorkTrend;
    private AbortableBackgroundWorker bgWorkDbAll;
    private System.Windows.Forms.GroupBox grpDb;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.TextBox txtCnfg;
    private System.Windows.Forms.Label label3;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.TextBox txtTrend;
    private System.Windows.Forms.TextBox txtEvt;
    private System.Windows.Forms.ToolTip ttInfo;
  }
}
