namespace EVBETIX_xbk_Analyzer
{
    partial class frmExtractUdt
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
                sqlCfg.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmExtractUdt));
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.grpFilter = new System.Windows.Forms.GroupBox();
            this.txtFilter = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.chkDoc = new System.Windows.Forms.CheckBox();
            this.chkWpt = new System.Windows.Forms.CheckBox();
            this.chkXif = new System.Windows.Forms.CheckBox();
            this.chkMpxFunction = new System.Windows.Forms.CheckBox();
            this.chkMpxScript = new System.Windows.Forms.CheckBox();
            this.chkInfinetFunction = new System.Windows.Forms.CheckBox();
            this.chkInfinetScript = new System.Windows.Forms.CheckBox();
            this.chkb3Function = new System.Windows.Forms.CheckBox();
            this.chkb3Script = new System.Windows.Forms.CheckBox();
            this.chkMta = new System.Windows.Forms.CheckBox();
            this.chkFunction = new System.Windows.Forms.CheckBox();
            this.chkScript = new System.Windows.Forms.CheckBox();
            this.chkMpxFb = new System.Windows.Forms.CheckBox();
            this.chkFB = new System.Windows.Forms.CheckBox();
            this.chkTgml = new System.Windows.Forms.CheckBox();
            this.dgv = new System.Windows.Forms.DataGridView();
            this.colBase = new System.Windows.Forms.DataGridViewImageColumn();
            this.colBaseText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colPath = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colTypeName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnExtract = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.dlgFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.bgWorkCfg = new AbortableBackgroundWorker();
            this.bgWorkUdt = new AbortableBackgroundWorker();
            this.lblToggle = new System.Windows.Forms.LinkLabel();
            this.statusStrip1.SuspendLayout();
            this.grpFilter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).BeginInit();
            this.SuspendLayout();
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lblStatus});
            this.statusStrip1.Location = new System.Drawing.Point(0, 504);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(978, 22);
            this.statusStrip1.TabIndex = 1;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // lblStatus
            // 
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(0, 17);
            // 
            // grpFilter
            // 
            this.grpFilter.BackColor = System.Drawing.Color.Transparent;
            this.grpFilter.Controls.Add(this.lblToggle);
            this.grpFilter.Controls.Add(this.txtFilter);
            this.grpFilter.Controls.Add(this.label2);
            this.grpFilter.Controls.Add(this.chkDoc);
            this.grpFilter.Controls.Add(this.chkWpt);
            this.grpFilter.Controls.Add(this.chkXif);
            this.grpFilter.Controls.Add(this.chkMpxFunction);
            this.grpFilter.Controls.Add(this.chkMpxScript);
            this.grpFilter.Controls.Add(this.chkInfinetFunction);
            this.grpFilter.Controls.Add(this.chkInfinetScript);
            this.grpFilter.Controls.Add(this.chkb3Function);
            this.grpFilter.Controls.Add(this.chkb3Script);
            this.grpFilter.Controls.Add(this.chkMta);
            this.grpFilter.Controls.Add(this.chkFunction);
            this.grpFilter.Controls.Add(this.chkScript);
            this.grpFilter.Controls.Add(this.chkMpxFb);
            this.grpFilter.Controls.Add(this.chkFB);
            this.grpFilter.Controls.Add(this.chkTgml);
            this.grpFilter.Location = new System.Drawing.Point(12, 12);
            this.grpFilter.Name = "grpFilter";
            this.grpFilter.Size = new System.Drawing.Size(953, 95);
            this.grpFilter.TabIndex = 2;
            this.grpFilter.TabStop = false;
            this.grpFilter.Text = "Filter";
            // 
            // txtFilter
            // 
            this.txtFilter.Location = new System.Drawing.Point(91, 65);
            this.txtFilter.Name = "txtFilter";
            this.txtFilter.Size = new System.Drawing.Size(856, 22);
            this.txtFilter.TabIndex = 16;
            this.txtFilter.TextChanged += new System.EventHandler(this.filterChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(6, 68);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(65, 13);
            this.label2.TabIndex = 15;
            this.label2.Text = "Quick Filter";
            // 
            // chkDoc
            // 
            this.chkDoc.AutoSize = true;
            this.chkDoc.Checked = true;
            this.chkDoc.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkDoc.Location = new System.Drawing.Point(6, 42);
            this.chkDoc.Name = "chkDoc";
            this.chkDoc.Size = new System.Drawing.Size(79, 17);
            this.chkDoc.TabIndex = 8;
            this.chkDoc.Text = "Document";
            this.chkDoc.UseVisualStyleBackColor = true;
            this.chkDoc.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkWpt
            // 
            this.chkWpt.AutoSize = true;
            this.chkWpt.Checked = true;
            this.chkWpt.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkWpt.Location = new System.Drawing.Point(826, 19);
            this.chkWpt.Name = "chkWpt";
            this.chkWpt.Size = new System.Drawing.Size(122, 17);
            this.chkWpt.TabIndex = 7;
            this.chkWpt.Text = "I/A WorkPlace Tech";
            this.chkWpt.UseVisualStyleBackColor = true;
            this.chkWpt.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkXif
            // 
            this.chkXif.AutoSize = true;
            this.chkXif.Checked = true;
            this.chkXif.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkXif.Location = new System.Drawing.Point(225, 42);
            this.chkXif.Name = "chkXif";
            this.chkXif.Size = new System.Drawing.Size(41, 17);
            this.chkXif.TabIndex = 10;
            this.chkXif.Text = "XIF";
            this.chkXif.UseVisualStyleBackColor = true;
            this.chkXif.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkMpxFunction
            // 
            this.chkMpxFunction.AutoSize = true;
            this.chkMpxFunction.Checked = true;
            this.chkMpxFunction.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkMpxFunction.Location = new System.Drawing.Point(421, 42);
            this.chkMpxFunction.Name = "chkMpxFunction";
            this.chkMpxFunction.Size = new System.Drawing.Size(129, 17);
            this.chkMpxFunction.TabIndex = 12;
            this.chkMpxFunction.Text = "MPX Script Function";
            this.chkMpxFunction.UseVisualStyleBackColor = true;
            this.chkMpxFunction.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkMpxScript
            // 
            this.chkMpxScript.AutoSize = true;
            this.chkMpxScript.Checked = true;
            this.chkMpxScript.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkMpxScript.Location = new System.Drawing.Point(421, 19);
            this.chkMpxScript.Name = "chkMpxScript";
            this.chkMpxScript.Size = new System.Drawing.Size(126, 17);
            this.chkMpxScript.TabIndex = 4;
            this.chkMpxScript.Text = "MPX Script Program";
            this.chkMpxScript.UseVisualStyleBackColor = true;
            this.chkMpxScript.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkInfinetFunction
            // 
            this.chkInfinetFunction.AutoSize = true;
            this.chkInfinetFunction.Checked = true;
            this.chkInfinetFunction.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkInfinetFunction.Location = new System.Drawing.Point(682, 42);
            this.chkInfinetFunction.Name = "chkInfinetFunction";
            this.chkInfinetFunction.Size = new System.Drawing.Size(141, 17);
            this.chkInfinetFunction.TabIndex = 14;
            this.chkInfinetFunction.Text = "Infinet Script Function";
            this.chkInfinetFunction.UseVisualStyleBackColor = true;
            this.chkInfinetFunction.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkInfinetScript
            // 
            this.chkInfinetScript.AutoSize = true;
            this.chkInfinetScript.Checked = true;
            this.chkInfinetScript.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkInfinetScript.Location = new System.Drawing.Point(682, 19);
            this.chkInfinetScript.Name = "chkInfinetScript";
            this.chkInfinetScript.Size = new System.Drawing.Size(138, 17);
            this.chkInfinetScript.TabIndex = 6;
            this.chkInfinetScript.Text = "Infinet Script Program";
            this.chkInfinetScript.UseVisualStyleBackColor = true;
            this.chkInfinetScript.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkb3Function
            // 
            this.chkb3Function.AutoSize = true;
            this.chkb3Function.Checked = true;
            this.chkb3Function.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkb3Function.Location = new System.Drawing.Point(556, 42);
            this.chkb3Function.Name = "chkb3Function";
            this.chkb3Function.Size = new System.Drawing.Size(120, 17);
            this.chkb3Function.TabIndex = 13;
            this.chkb3Function.Text = "b3 Script Function";
            this.chkb3Function.UseVisualStyleBackColor = true;
            this.chkb3Function.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkb3Script
            // 
            this.chkb3Script.AutoSize = true;
            this.chkb3Script.Checked = true;
            this.chkb3Script.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkb3Script.Location = new System.Drawing.Point(556, 19);
            this.chkb3Script.Name = "chkb3Script";
            this.chkb3Script.Size = new System.Drawing.Size(117, 17);
            this.chkb3Script.TabIndex = 5;
            this.chkb3Script.Text = "b3 Script Program";
            this.chkb3Script.UseVisualStyleBackColor = true;
            this.chkb3Script.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkMta
            // 
            this.chkMta.AutoSize = true;
            this.chkMta.Checked = true;
            this.chkMta.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkMta.Location = new System.Drawing.Point(225, 19);
            this.chkMta.Name = "chkMta";
            this.chkMta.Size = new System.Drawing.Size(80, 17);
            this.chkMta.TabIndex = 2;
            this.chkMta.Text = "TAC Menta";
            this.chkMta.UseVisualStyleBackColor = true;
            this.chkMta.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkFunction
            // 
            this.chkFunction.AutoSize = true;
            this.chkFunction.Checked = true;
            this.chkFunction.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkFunction.Location = new System.Drawing.Point(311, 42);
            this.chkFunction.Name = "chkFunction";
            this.chkFunction.Size = new System.Drawing.Size(104, 17);
            this.chkFunction.TabIndex = 11;
            this.chkFunction.Text = "Script Function";
            this.chkFunction.UseVisualStyleBackColor = true;
            this.chkFunction.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkScript
            // 
            this.chkScript.AutoSize = true;
            this.chkScript.Checked = true;
            this.chkScript.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkScript.Location = new System.Drawing.Point(311, 19);
            this.chkScript.Name = "chkScript";
            this.chkScript.Size = new System.Drawing.Size(101, 17);
            this.chkScript.TabIndex = 3;
            this.chkScript.Text = "Script Program";
            this.chkScript.UseVisualStyleBackColor = true;
            this.chkScript.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkMpxFb
            // 
            this.chkMpxFb.AutoSize = true;
            this.chkMpxFb.Checked = true;
            this.chkMpxFb.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkMpxFb.Location = new System.Drawing.Point(91, 42);
            this.chkMpxFb.Name = "chkMpxFb";
            this.chkMpxFb.Size = new System.Drawing.Size(128, 17);
            this.chkMpxFb.TabIndex = 9;
            this.chkMpxFb.Text = "MPX Function Block";
            this.chkMpxFb.UseVisualStyleBackColor = true;
            this.chkMpxFb.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkFB
            // 
            this.chkFB.AutoSize = true;
            this.chkFB.Checked = true;
            this.chkFB.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkFB.Location = new System.Drawing.Point(91, 19);
            this.chkFB.Name = "chkFB";
            this.chkFB.Size = new System.Drawing.Size(103, 17);
            this.chkFB.TabIndex = 1;
            this.chkFB.Text = "Function Block";
            this.chkFB.UseVisualStyleBackColor = true;
            this.chkFB.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // chkTgml
            // 
            this.chkTgml.AutoSize = true;
            this.chkTgml.Checked = true;
            this.chkTgml.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkTgml.Location = new System.Drawing.Point(6, 19);
            this.chkTgml.Name = "chkTgml";
            this.chkTgml.Size = new System.Drawing.Size(66, 17);
            this.chkTgml.TabIndex = 0;
            this.chkTgml.Text = "Graphic";
            this.chkTgml.UseVisualStyleBackColor = true;
            this.chkTgml.CheckedChanged += new System.EventHandler(this.filterChanged);
            // 
            // dgv
            // 
            this.dgv.AllowUserToAddRows = false;
            this.dgv.AllowUserToDeleteRows = false;
            this.dgv.AllowUserToResizeRows = false;
            this.dgv.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgv.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgv.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colBase,
            this.colBaseText,
            this.colPath,
            this.colTypeName});
            this.dgv.Location = new System.Drawing.Point(12, 113);
            this.dgv.Name = "dgv";
            this.dgv.ReadOnly = true;
            this.dgv.RowHeadersVisible = false;
            this.dgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgv.Size = new System.Drawing.Size(954, 359);
            this.dgv.TabIndex = 3;
            this.dgv.TabStop = false;
            // 
            // colBase
            // 
            this.colBase.HeaderText = "";
            this.colBase.Name = "colBase";
            this.colBase.ReadOnly = true;
            this.colBase.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.colBase.Width = 20;
            // 
            // colBaseText
            // 
            this.colBaseText.HeaderText = "Base";
            this.colBaseText.Name = "colBaseText";
            this.colBaseText.ReadOnly = true;
            this.colBaseText.Visible = false;
            // 
            // colPath
            // 
            this.colPath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colPath.HeaderText = "Path";
            this.colPath.Name = "colPath";
            this.colPath.ReadOnly = true;
            // 
            // colTypeName
            // 
            this.colTypeName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colTypeName.FillWeight = 80F;
            this.colTypeName.HeaderText = "Type Name";
            this.colTypeName.MinimumWidth = 300;
            this.colTypeName.Name = "colTypeName";
            this.colTypeName.ReadOnly = true;
            this.colTypeName.Visible = false;
            // 
            // btnExtract
            // 
            this.btnExtract.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExtract.Enabled = false;
            this.btnExtract.Location = new System.Drawing.Point(891, 478);
            this.btnExtract.Name = "btnExtract";
            this.btnExtract.Size = new System.Drawing.Size(75, 23);
            this.btnExtract.TabIndex = 4;
            this.btnExtract.Text = "Extract";
            this.btnExtract.UseVisualStyleBackColor = true;
            this.btnExtract.Click += new System.EventHandler(this.btnExtract_Click);
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label1.AutoSize = true;
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Location = new System.Drawing.Point(9, 483);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(236, 13);
            this.label1.TabIndex = 5;
            this.label1.Text = "Select one or more objects and click \"Extract\"";
            // 
            // dlgFolder
            // 
            this.dlgFolder.Description = "Select folder for extracted files";
            // 
            // bgWorkCfg
            // 
            this.bgWorkCfg.WorkerReportsProgress = true;
            this.bgWorkCfg.WorkerSupportsCancellation = true;
            this.bgWorkCfg.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkCfg_DoWork);
            this.bgWorkCfg.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
            this.bgWorkCfg.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkCfg_RunWorkerCompleted);
            // 
            // bgWorkUdt
            // 
            this.bgWorkUdt.WorkerReportsProgress = true;
            this.bgWorkUdt.WorkerSupportsCancellation = true;
            this.bgWorkUdt.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWorkUdt_DoWork);
            this.bgWorkUdt.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWork_ProgressChanged);
            this.bgWorkUdt.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWorkUdt_RunWorkerCompleted);
            // 
            // lblToggle
            // 
            this.lblToggle.AutoSize = true;
            this.lblToggle.Location = new System.Drawing.Point(906, 43);
            this.lblToggle.Name = "lblToggle";
            this.lblToggle.Size = new System.Drawing.Size(41, 13);
            this.lblToggle.TabIndex = 17;
            this.lblToggle.TabStop = true;
            this.lblToggle.Text = "Toggle";
            this.lblToggle.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lblToggle_LinkClicked);
            // 
            // frmExtractUdt
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(978, 526);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnExtract);
            this.Controls.Add(this.dgv);
            this.Controls.Add(this.grpFilter);
            this.Controls.Add(this.statusStrip1);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Name = "frmExtractUdt";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "EVBETIX xbk Analyzer - Extract";
            this.Load += new System.EventHandler(this.frmExtractTgml_Load);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.grpFilter.ResumeLayout(false);
            this.grpFilter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripStatusLabel lblStatus;
        private System.Windows.Forms.GroupBox grpFilter;
        private System.Windows.Forms.CheckBox chkFunction;
        private System.Windows.Forms.CheckBox chkScript;
        private System.Windows.Forms.CheckBox chkFB;
        private System.Windows.Forms.CheckBox chkTgml;
        private System.Windows.Forms.DataGridView dgv;
        private System.Windows.Forms.Button btnExtract;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.FolderBrowserDialog dlgFolder;
        private System.Windows.Forms.CheckBox chkMta;
        private System.Windows.Forms.CheckBox chkb3Script;
        private System.Windows.Forms.CheckBox chkb3Function;
        private System.Windows.Forms.CheckBox chkXif;
        private System.Windows.Forms.CheckBox chkWpt;
        private System.Windows.Forms.DataGridViewImageColumn colBase;
        private System.Windows.Forms.DataGridViewTextBoxColumn colBaseText;
        private System.Windows.Forms.DataGridViewTextBoxColumn colPath;
        private System.Windows.Forms.DataGridViewTextBoxColumn colTypeName;
        private System.Windows.Forms.CheckBox chkDoc;
        private System.Windows.Forms.CheckBox chkMpxFunction;
        private System.Windows.Forms.CheckBox chkMpxScript;
        private System.Windows.Forms.CheckBox chkInfinetFunction;
        private System.Windows.Forms.CheckBox chkInfinetScript;
        private System.Windows.Forms.CheckBox chkMpxFb;
        private System.Windows.Forms.TextBox txtFilter;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.LinkLabel lblToggle;
        private AbortableBackgroundWorker bgWorkCfg;
        private AbortableBackgroundWorker bgWorkUdt;
    }
}
