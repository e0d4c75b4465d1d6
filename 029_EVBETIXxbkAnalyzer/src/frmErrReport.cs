/*
 * Shows a read-only text window for one analyzed backup, holding either its raw error report or a
 * sectioned summary of the backup. The constructor that takes a server record first decodes that
 * record's error report if the Functions helper judges it to be Base64. It then picks what to show
 * from a mode string: "err" shows only the report, and "inf" builds the summary text. Any other
 * mode leaves the box empty, though the title still gains the server name.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Text.RegularExpressions;

namespace EVBETIX_xbk_Analyzer
{
    public class frmErrReport : Form
    {
        private IContainer components = null;
        private TextBox txtReport;

        /// <summary>
        /// Helper instance used for the Base64 check, decoding and the hardware line; size
        /// formatting goes through the static lenToFileSize instead.
        /// </summary>
        Functions f = new Functions();

        /// <summary>
        /// Builds the window with an empty report box and the designer title unchanged.
        /// </summary>
        public frmErrReport()
        {
            InitializeComponent();
        }

        public frmErrReport(ref EvbetixServerInfo serv, string t)
        {
            // Must run first so that txtReport exists and Size holds the designed size, which the
            // next line makes the smallest allowed size.
            InitializeComponent();

            //Restrict resize
            MinimumSize = Size;

            //Determine if erroreport is base64 encoded
            if (f.isBase64(serv.ErrorReport))
            {
                // Because serv is passed by ref, the caller's record also ends up holding the
                // decoded text.
                serv.ErrorReport = f.Base64Decode(serv.ErrorReport);
            }
            

            //Write information to textbox
            Text = Text + " - " + serv.ServerName;
            // The two modes are compared exactly and are mutually exclusive.
            if (t == "err")
            {
                // A multiline TextBox only breaks on CRLF, so each lone LF becomes CRLF; the
                // lookbehind leaves existing pairs alone, e.g. "a\nb\r\nc" becomes "a\r\nb\r\nc".
                txtReport.Text = Regex.Replace(serv.ErrorReport, @"(?<!\r)\n", "\r\n");
                Text = Text + " - Error Report";
            }
            if (t == "inf")
            {
                Text = Text + " - Information";

                string infText = $"*** Backup ***\r\n"; //Heading

                //General information about the analyzed file
                infText = infText + $"Backup Name: {serv.XbkName}\r\n";
                infText = infText + $"Backup Size: {Functions.lenToFileSize(serv.XbkSize)}\r\n";
                infText = infText + $"Backup Time: {serv.BackupTime}\r\n";
                infText = infText + $"Backup OK: {serv.ServerOk}\r\n";

                //Server settings from backup
                if (serv.XbkSize > 0)
                {
                    // Server, database, content, configuration and upgrade sections appear only
                    // when the backup size is positive.
                    infText = infText + $"\r\n*** Server ***\r\n";
                    infText = infText + $"Server Name: {serv.ServerName}\r\n";
                    infText = infText + $"Server Path: {serv.ServerPath}\r\n";
                    infText = infText + $"Server Type: {serv.ServerType}\r\n";
                    infText = infText + $"{f.GetLocalServer(serv, "HWVersion", "Server Hardware: ", "\r\n")}";
                    infText = infText + $"Server Serial: {serv.SerialNumber}\r\n";
                    infText = infText + $"Server Version: {serv.ServerVersion}\r\n";

                    //Database information from backup
                    if (serv.SizeConfiguration > 0)
                    {
                        // This heading belongs to the configuration block, so event or trend lines
                        // can appear without it when the configuration size is zero.
                        infText = infText + $"\r\n*** Databases ***\r\n";
                        infText = infText + $"Configuration OK: {serv.OkConfiguration}\r\n";
                        infText = infText + $"Configuration Size: {Functions.lenToFileSize(serv.SizeConfiguration)}\r\n";
                    }
                    if (serv.SizeEvent > 0)
                    {
                        infText = infText + $"Event OK: {serv.OkEvent}\r\n";
                        infText = infText + $"Event Size: {Functions.lenToFileSize(serv.SizeEvent)}\r\n";
                    }
                    if (serv.SizeTrend > 0)
                    {
                        infText = infText + $"Trend OK: {serv.OkTrend}\r\n";
                        infText = infText + $"Trend Size: {Functions.lenToFileSize(serv.SizeTrend)}\r\n";
                    }
                    
                    //UDT information from backup
                    if (serv.CountUdt > 0)
                    {
                        infText = infText + $"\r\n*** Content ***\r\n";
                        infText = infText + $"UDT OK: {serv.OkUdt}\r\n";
                        infText = infText + $"UDT Size: {Functions.lenToFileSize(serv.SizeUdt)}\r\n";
                        infText = infText + $"UDT Count: {serv.CountUdt}\r\n";
                    }

                    //Configuration information from backup
                    if (serv.SizeConfiguration > 0 && serv.OkConfiguration == true)
                    {
                        // Binding and trendlog figures appear only when a configuration exists and
                        // was read OK.
                        infText = infText + $"\r\n*** Configuration ***\r\n";
                        infText = infText + $"Trendlogs OK: {serv.TrendOk}\r\n";
                        infText = infText + $"Bindings Internal: {serv.BindsInternal}\r\n";
                        infText = infText + $"Bindings Reading from other server: {serv.BindsExternalOut}\r\n";
                        infText = infText + $"Bindings Being read by other server: {serv.BindsExternalIn}\r\n";
                    }

                    //Upgrade information from backup
                    if (serv.SizeConfiguration > 0 && serv.OkConfiguration == true && serv.UpgradeHistory.Count() > 0)
                    {
                        infText = infText + $"\r\n*** Upgrade History ***\r\n";
                        // Walks from the last stored entry to the first, e.g. three entries print
                        // as indexes 2, 1, 0.
                        for (int i = serv.UpgradeHistory.Count() - 1; i >= 0; i--)
                        {
                            infText = infText + $"{serv.UpgradeHistory[i].TimeOfUpgrade} - From: {serv.UpgradeHistory[i].FromVersion} - To: {serv.UpgradeHistory[i].ToVersion}\r\n";
                        }
                    }
                }

                //Error report shown last
                if (serv.ErrorReport != "")
                {
                    // Appended in "inf" mode after every other section, using the same newline
                    // conversion as "err" mode.
                    infText = infText + $"\r\n*** Error Report ***\r\n";
                    infText = infText + $"{Regex.Replace(serv.ErrorReport, @"(?<!\r)\n", "\r\n")}\r\n";
                }

                //Write to textbox
                txtReport.Text = infText;
            }
        }

        /// <summary>
        /// Releases the designer's component container before the base form cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out a single read-only, scrollable text box that fills a 624 by 458 client area,
        /// with scaling by DPI.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmErrReport));
            this.txtReport = new TextBox();
            this.SuspendLayout();
            // 
            // txtReport
            // 
            this.txtReport.BackColor = SystemColors.Window;
            this.txtReport.Dock = DockStyle.Fill;
            this.txtReport.Font = new Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.txtReport.Location = new Point(0, 0);
            this.txtReport.Multiline = true;
            this.txtReport.Name = "txtReport";
            this.txtReport.ReadOnly = true;
            this.txtReport.ScrollBars = ScrollBars.Both;
            this.txtReport.Size = new Size(624, 458);
            this.txtReport.TabIndex = 0;
            this.txtReport.TabStop = false;
            // 
            // frmErrReport
            // 
            this.AutoScaleDimensions = new SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.BackColor = SystemColors.Window;
            this.ClientSize = new Size(624, 458);
            this.Controls.Add(this.txtReport);
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmErrReport";
            this.SizeGripStyle = SizeGripStyle.Show;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "EVBETIX Load Analyzer";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
