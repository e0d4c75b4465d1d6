/*
 * Main window, doing two jobs on one form. Opening a backup first closes any tool windows and the
 * previous XbkBackup, then reads the new file, lists its header in lvBackup, and enables the Tools
 * menu only if the read succeeded. Every tool window gets the same xbk by ref. A load check builds
 * a fresh Global from the exe's appSettings and passes it and bgWorkCheck to an XbkAnalyzer, whose
 * DoWork runs on the worker thread. Progress arrives as BgWorkReport objects; on completion the
 * servers fill lvServers, and v.LoadReport can then be saved.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// The main window: opens one backup and shows its header, opens the tool windows on it, runs the load check
    /// over a folder of backups, lists the servers with their result and saves the encrypted load report.
    /// </summary>
    public class frmMain : Form
    {
        private IContainer components = null;
        private MenuStrip menuStrip1;
        private ToolStripMenuItem fileToolStripMenuItem, openToolStripMenuItem, loadCheckToolStripMenuItem,
            saveReportToolStripMenuItem, exitToolStripMenuItem, toolsToolStripMenuItem, databasesToolStripMenuItem,
            serversToolStripMenuItem, extractToolStripMenuItem, eventsToolStripMenuItem, trendLogsToolStripMenuItem;
        internal ListView lvBackup;
        private Panel pnlCheck;
        internal CheckBox chkCustom;
        internal Button btnAbort, btnErrors, btnInfo;
        internal ListView lvServers;
        private StatusStrip statusStrip1;
        internal ToolStripProgressBar prgCheck;
        internal ToolStripStatusLabel lblStatus;
        private OpenFileDialog dlgOpen;
        private FolderBrowserDialog dlgFolder;
        private SaveFileDialog dlgSave;
        /// <summary>
        /// Worker that runs the load check; its Abort stops the thread at once, and the run then
        /// completes as cancelled.
        /// </summary>
        internal AbortableBackgroundWorker bgWorkCheck;

        /// <summary>
        /// The open backup, owned by this form: it is disposed in CloseXbk and Dispose, and the
        /// tool windows share it by ref.
        /// </summary>
        internal XbkBackup xbk;
        /// <summary>
        /// Settings and results of the latest load check; it is replaced at each StartLoadCheck and
        /// is null until the first check.
        /// </summary>
        internal Global v;
        internal XbkAnalyzer analyzer;

        public frmMain()
        {
            InitializeComponent();
            // Taken after InitializeComponent has set ClientSize, so the window can never shrink
            // below its designed size.
            MinimumSize = Size;
            EnableTools(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (xbk != null)
                {
                    xbk.Dispose();
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region backup

        /// <summary>Reads one backup and shows its header; the tool windows open on it unless it is damaged.</summary>
        public void OpenXbk(string path)
        {
            // Owned tool windows hold the old backup, so they must close before it is disposed and
            // replaced.
            CloseXbk();
            xbk = new XbkBackup(path);
            string error = "";
            try
            {
                xbk.ReadContent();
            }
            catch (Exception ex)
            {
                // A read failure does not propagate: its message becomes the Error row, and the
                // tools stay disabled.
                error = ex.Message;
            }
            // A read that throws nothing can still find a damaged archive; the extractor's message
            // is then shown as the error.
            if (error == "" && xbk.ArchiveDamaged)
            {
                error = xbk.ExtractResult;
            }

            lvBackup.Items.Clear();
            AddRow("File", path);
            AddRow("Archive", xbk.ArchiveType);
            // On error only File, Archive and Error are listed, because the header fields may be
            // unread.
            if (error != "")
            {
                AddRow("Error", error);
            }
            else
            {
                AddRow("Server Name", xbk.ServerName);
                AddRow("Server Type", xbk.ServerType);
                AddRow("Server Version", xbk.ServerVersion);
                AddRow("Serial Number", xbk.ServerSerial);
                AddRow("Backup Time", xbk.BackupTime.ToLocalTime().ToString());
                AddRow("Comment", xbk.XbkComment);
                AddRow("Configuration", DbText(xbk.HasConfiguration, xbk.PathConfiguration.Count, xbk.SizeConfiguration));
                AddRow("Event", DbText(xbk.HasEvent, xbk.PathEvent.Count, xbk.SizeEvent));
                AddRow("Trend", DbText(xbk.HasTrend, xbk.PathTrend.Count, xbk.SizeTrend));
                AddRow("UDT Files", xbk.CountUdt + " - " + Functions.lenToFileSize(xbk.SizeUdt));
            }
            lvBackup.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
            Text = "EVBETIX xbk Analyzer - " + Path.GetFileName(path);
            // Tools are usable only after a clean read; a damaged archive leaves them off.
            EnableTools(error == "");
        }

        private void CloseXbk()
        {
            // Tool and report windows are shown with Show(this), which makes them owned forms, so
            // all of them close here.
            foreach (Form f in OwnedForms)
            {
                f.Close();
            }
            if (xbk != null)
            {
                xbk.Dispose();
                xbk = null;
            }
            EnableTools(false);
        }

        private void AddRow(string name, string value)
        {
            lvBackup.Items.Add(new ListViewItem(new[] { name, value ?? "" }));
        }

        private static string DbText(bool has, int files, long size)
        {
            if (!has)
            {
                return "Not included in backup";
            }
            // Example: has true, 3 files, 1536 bytes gives "1.5 KB - split in 3 files"; a single
            // file gives just "1.5 KB".
            return Functions.lenToFileSize(size) + (files > 1 ? " - split in " + files + " files" : "");
        }

        private void EnableTools(bool enable)
        {
            foreach (ToolStripItem item in toolsToolStripMenuItem.DropDownItems)
            {
                item.Enabled = enable;
            }
        }

        /// <summary>Creates the tool window of that menu position (0 Databases … 4 Trend Log Viewer) on the open backup and shows it.</summary>
        internal Form OpenTool(int index)
        {
            // The index is the item's position in the Tools menu, matching the AddRange order in
            // InitializeComponent. Any other value, such as -1, falls to the Trend Log Viewer.
            Form frm;
            switch (index)
            {
                case 0:
                    frm = new frmSqlite(ref xbk);
                    break;
                case 1:
                    frm = new frmRepServers(ref xbk);
                    break;
                case 2:
                    frm = new frmExtractUdt(ref xbk);
                    break;
                case 3:
                    frm = new frmHistEvents(ref xbk);
                    break;
                default:
                    frm = new frmHistTrendLogs(ref xbk);
                    break;
            }
            frm.Show(this);
            return frm;
        }

        private void tool_Click(object sender, EventArgs e)
        {
            OpenTool(toolsToolStripMenuItem.DropDownItems.IndexOf((ToolStripItem)sender));
        }

        private void openToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dlgOpen.ShowDialog(this) == DialogResult.OK)
            {
                OpenXbk(dlgOpen.FileName);
            }
        }

        #endregion
        #region load check

        /// <summary>
        /// Starts the load check over a folder: the last backup of each subfolder, or with custom every .xbk in it.
        /// The lists and the key come from the program's settings.
        /// </summary>
        public void StartLoadCheck(string folder, bool custom)
        {
            // Reads appSettings from the .config file beside the executable; a missing key yields
            // "" and so an empty list.
            Configuration cfg = ConfigurationManager.OpenExeConfiguration(typeof(frmMain).Assembly.Location);
            // A new Global per run keeps LoadReport and LastError from an earlier check out of
            // this one.
            v = new Global();
            v.XbkPath = folder;
            v.customCheck = custom;
            v.SerialsCritical = SettingList(cfg, "SerialsCritical");
            v.VersionsCritical = SettingList(cfg, "VersionsCritical");
            v.VersionsCandidate = SettingList(cfg, "VersionsCandidate");
            v.EncryptionKey = Setting(cfg, "EncryptionKey");

            analyzer = new XbkAnalyzer();
            // The analyzer gets references to this same Global and worker; its results are read
            // back from v when the run completes.
            analyzer.SetGlobal(ref v, ref bgWorkCheck);

            lvServers.Items.Clear();
            prgCheck.Value = 0;
            lblStatus.Text = "Load check: " + folder;
            // RunWorkerAsync throws while the worker is busy, so the menu stays off until
            // RunWorkerCompleted turns it back on.
            loadCheckToolStripMenuItem.Enabled = false;
            saveReportToolStripMenuItem.Enabled = false;
            btnAbort.Enabled = true;
            bgWorkCheck.RunWorkerAsync();
        }

        private static string Setting(Configuration cfg, string key)
        {
            KeyValueConfigurationElement e = cfg.AppSettings.Settings[key];
            return e == null ? "" : e.Value;
        }

        private static List<string> SettingList(Configuration cfg, string key)
        {
            // Example: " 1.2, ,3.0 " gives ["1.2", "3.0"]; blank entries are dropped after
            // trimming.
            return Setting(cfg, key).Split(',').Select(s => s.Trim()).Where(s => s != "").ToList();
        }

        private void bgWorkCheck_DoWork(object sender, DoWorkEventArgs e)
        {
            // Runs on the worker thread; the UI is updated only through ProgressChanged and
            // RunWorkerCompleted.
            analyzer.DoWork();
        }

        private void bgWorkCheck_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // UserState must be a BgWorkReport, or the cast throws. Maximum is kept at 1 or more
            // and Value is clamped, e.g. Servers 0 and Current 0 give Maximum 1 and Value 0.
            BgWorkReport report = (BgWorkReport)e.UserState;
            prgCheck.Maximum = Math.Max(1, report.Servers);
            prgCheck.Value = Math.Min(prgCheck.Maximum, report.Current);
            lblStatus.Text = report.Current + "/" + report.Servers + " - " + report.Status;
        }

        private void bgWorkCheck_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            btnAbort.Enabled = false;
            loadCheckToolStripMenuItem.Enabled = true;
            // Error is checked before Cancelled; an aborted run has e.Cancel set by
            // AbortableBackgroundWorker, so it lands in the second branch and leaves the list
            // empty.
            if (e.Error != null)
            {
                lblStatus.Text = "Load check failed: " + e.Error.Message;
                return;
            }
            if (e.Cancelled)
            {
                lblStatus.Text = "Load check aborted";
                return;
            }
            foreach (EvbetixServerInfo serv in analyzer.Servers)
            {
                // Damaged takes precedence over ServerOk in the text, but the colour depends on
                // ServerOk alone.
                string result = serv.Damaged ? "Damaged" : serv.ServerOk ? "OK" : "Error";
                ListViewItem item = new ListViewItem(new[] { serv.ServerName, serv.XbkName, serv.ServerVersion, serv.ServerType, serv.SerialNumber, result });
                item.ForeColor = serv.ServerOk ? Color.DarkGreen : Color.DarkRed;
                lvServers.Items.Add(item);
            }
            lvServers.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);
            // Saving is offered only when the analyzer produced a non-empty report.
            saveReportToolStripMenuItem.Enabled = v.LoadReport != "";
            lblStatus.Text = v.LastError != "" ? "Load check: " + v.LastError
                : "Load check finished - " + analyzer.Servers.Count + " servers, " + analyzer.Servers.Count(s => !s.ServerOk) + " with errors";
        }

        private void btnAbort_Click(object sender, EventArgs e)
        {
            // Aborts the worker thread immediately rather than asking it to stop; completion then
            // reports the run as cancelled.
            bgWorkCheck.Abort();
        }

        /// <summary>Opens frmErrReport on the server of that row: "err" the error report, "inf" the summary.</summary>
        internal Form ShowServerReport(int index, string t)
        {
            // Rows were added in the order of analyzer.Servers, so a row index selects its server.
            EvbetixServerInfo serv = analyzer.Servers[index];
            frmErrReport frm = new frmErrReport(ref serv, t);
            frm.Show(this);
            return frm;
        }

        private void btnReport_Click(object sender, EventArgs e)
        {
            // Acts only with exactly one selected row; a double-click has a sender other than
            // btnInfo and so opens the error report.
            if (lvServers.SelectedIndices.Count == 1)
            {
                ShowServerReport(lvServers.SelectedIndices[0], sender == btnInfo ? "inf" : "err");
            }
        }

        /// <summary>Writes the encrypted load report of the last check.</summary>
        public void SaveLoadReport(string path)
        {
            // Writes the text already encrypted by the analyzer; the menu item is enabled only
            // after a check that produced a report.
            File.WriteAllText(path, v.LoadReport);
        }

        private void loadCheckToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dlgFolder.ShowDialog(this) == DialogResult.OK)
            {
                StartLoadCheck(dlgFolder.SelectedPath, chkCustom.Checked);
            }
        }

        private void saveReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dlgSave.ShowDialog(this) == DialogResult.OK)
            {
                SaveLoadReport(dlgSave.FileName);
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // A running check is aborted first so that the worker thread does not outlive the
            // window.
            if (bgWorkCheck.IsBusy)
            {
                bgWorkCheck.Abort();
            }
            base.OnFormClosing(e);
        }

        #endregion

        /// <summary>
        /// Docking is laid out from the last control added to the first: the status strip, menu,
        /// lvBackup and pnlCheck take their edges first, and lvServers fills what remains.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmMain));
            menuStrip1 = new MenuStrip();
            fileToolStripMenuItem = new ToolStripMenuItem("&File");
            openToolStripMenuItem = new ToolStripMenuItem("&Open xbk...", null, openToolStripMenuItem_Click, Keys.Control | Keys.O);
            loadCheckToolStripMenuItem = new ToolStripMenuItem("&Load check...", null, loadCheckToolStripMenuItem_Click, Keys.Control | Keys.L);
            saveReportToolStripMenuItem = new ToolStripMenuItem("&Save load report...", null, saveReportToolStripMenuItem_Click, Keys.Control | Keys.S);
            exitToolStripMenuItem = new ToolStripMenuItem("E&xit", null, (s, e) => Close());
            toolsToolStripMenuItem = new ToolStripMenuItem("&Tools");
            databasesToolStripMenuItem = new ToolStripMenuItem("&Databases", null, tool_Click);
            serversToolStripMenuItem = new ToolStripMenuItem("&Report - Servers", null, tool_Click);
            extractToolStripMenuItem = new ToolStripMenuItem("E&xtract", null, tool_Click);
            eventsToolStripMenuItem = new ToolStripMenuItem("&Event Viewer", null, tool_Click);
            trendLogsToolStripMenuItem = new ToolStripMenuItem("&Trend Log Viewer", null, tool_Click);
            lvBackup = new ListView();
            pnlCheck = new Panel();
            chkCustom = new CheckBox();
            btnAbort = new Button();
            btnErrors = new Button();
            btnInfo = new Button();
            lvServers = new ListView();
            statusStrip1 = new StatusStrip();
            prgCheck = new ToolStripProgressBar();
            lblStatus = new ToolStripStatusLabel();
            dlgOpen = new OpenFileDialog();
            dlgFolder = new FolderBrowserDialog();
            dlgSave = new SaveFileDialog();
            bgWorkCheck = new AbortableBackgroundWorker();
            SuspendLayout();
            //
            // menuStrip1
            //
            fileToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { openToolStripMenuItem, loadCheckToolStripMenuItem, saveReportToolStripMenuItem, new ToolStripSeparator(), exitToolStripMenuItem });
            toolsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { databasesToolStripMenuItem, serversToolStripMenuItem, extractToolStripMenuItem, eventsToolStripMenuItem, trendLogsToolStripMenuItem });
            menuStrip1.Items.AddRange(new ToolStripItem[] { fileToolStripMenuItem, toolsToolStripMenuItem });
            saveReportToolStripMenuItem.Enabled = false;
            //
            // lvBackup
            //
            lvBackup.Dock = DockStyle.Top;
            lvBackup.Height = 232;
            lvBackup.View = View.Details;
            lvBackup.FullRowSelect = true;
            lvBackup.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            lvBackup.Columns.Add("Backup", 120);
            lvBackup.Columns.Add("", 480);
            //
            // pnlCheck
            //
            pnlCheck.Dock = DockStyle.Top;
            pnlCheck.Height = 34;
            chkCustom.Text = "Load check: all .xbk files in the folder (custom check)";
            chkCustom.Location = new Point(8, 8);
            chkCustom.AutoSize = true;
            btnAbort.Text = "Abort";
            btnAbort.Location = new Point(340, 5);
            btnAbort.Enabled = false;
            btnAbort.Click += btnAbort_Click;
            btnErrors.Text = "Errors";
            btnErrors.Location = new Point(420, 5);
            btnErrors.Click += btnReport_Click;
            btnInfo.Text = "Information";
            btnInfo.Location = new Point(500, 5);
            btnInfo.Width = 90;
            btnInfo.Click += btnReport_Click;
            pnlCheck.Controls.AddRange(new Control[] { chkCustom, btnAbort, btnErrors, btnInfo });
            //
            // lvServers
            //
            lvServers.Dock = DockStyle.Fill;
            lvServers.View = View.Details;
            lvServers.FullRowSelect = true;
            lvServers.MultiSelect = false;
            lvServers.Columns.Add("Server", 140);
            lvServers.Columns.Add("Backup", 160);
            lvServers.Columns.Add("Version", 70);
            lvServers.Columns.Add("Type", 60);
            lvServers.Columns.Add("Serial", 80);
            lvServers.Columns.Add("Result", 80);
            lvServers.DoubleClick += btnReport_Click;
            //
            // statusStrip1
            //
            statusStrip1.Items.AddRange(new ToolStripItem[] { prgCheck, lblStatus });
            //
            // dialogs
            //
            dlgOpen.Filter = "xbk backup (*.xbk)|*.xbk|All files (*.*)|*.*";
            dlgFolder.Description = "Folder of backups for the load check";
            dlgSave.Filter = "Load report (*.txt)|*.txt|All files (*.*)|*.*";
            dlgSave.FileName = "LoadReport.txt";
            //
            // bgWorkCheck
            //
            bgWorkCheck.WorkerReportsProgress = true;
            bgWorkCheck.WorkerSupportsCancellation = true;
            bgWorkCheck.DoWork += bgWorkCheck_DoWork;
            bgWorkCheck.ProgressChanged += bgWorkCheck_ProgressChanged;
            bgWorkCheck.RunWorkerCompleted += bgWorkCheck_RunWorkerCompleted;
            //
            // frmMain
            //
            AutoScaleDimensions = new SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            ClientSize = new Size(640, 520);
            Controls.Add(lvServers);
            Controls.Add(pnlCheck);
            Controls.Add(lvBackup);
            Controls.Add(menuStrip1);
            Controls.Add(statusStrip1);
            Font = new Font("Segoe UI", 8.25F);
            Icon = ((Icon)(resources.GetObject("$this.Icon")));
            MainMenuStrip = menuStrip1;
            Name = "frmMain";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "EVBETIX xbk Analyzer";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
