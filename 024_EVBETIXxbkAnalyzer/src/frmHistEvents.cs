/*
 * Shows the event records of an xbk backup in a read-only grid. When the window appears,
 * GenerateReport disables the menus and starts bgWorkEvt. DoWork extracts the event database if
 * needed, queries it according to filterType, rewrites times and numeric ids as readable text, and
 * leaves the result in ds and dt. RunWorkerCompleted builds the column list once, applies
 * visibleColumns, disposes the Sqlite handle and re-enables the menus. The column, filter and time
 * zone dialogs work with this form through its public properties, SetColumns and GenerateReport; a
 * time zone change re-runs the whole query. Export writes the grid's columns to a CSV file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Globalization;
using System.IO;

namespace EVBETIX_xbk_Analyzer
{
    public partial class frmHistEvents : Form, IHistFilter
    {
        /// <summary>
        /// Row count used when filterType is 0 or an unknown value; GetQueryLimit in the
        /// constructor may replace this default with the stored registry value.
        /// </summary>
        private long queryLimit = 2000;
        /// <summary>
        /// Row count used when filterType is 1.
        /// </summary>
        private long filterRecords = 10000;
        /// <summary>
        /// Start and stop of the range for filterType 2; both start as DateTime.MinValue and are
        /// converted to UTC just before the query.
        /// </summary>
        private DateTime filterDateStart = new DateTime();
        private DateTime filterDateStop = new DateTime();
        // database management
        private Sqlite sqlEvt;
        // background worker
        private AbortableBackgroundWorker bgWorkEvt;
        // xbk reference
        private XbkBackup xbk;
        // dataview and associated elements
        private DataSet ds;
        /// <summary>
        /// After a successful query this is ds.Tables[0] itself, so the hidden or shown mapping
        /// that SetColumns sets on its columns applies to the data just read.
        /// </summary>
        private DataTable dt;
        /// <summary>
        /// Sits between dt.DefaultView and the grid; SetColumns clears and reattaches it on every
        /// rebind.
        /// </summary>
        private BindingSource bs;
        // columns
        private frmHistEvents_Columns frmCols;
        /// <summary>
        /// First visible row saved before a rebind and restored afterwards, so the view does not
        /// jump back to the top.
        /// </summary>
        private int selIdx;
        // filter
        private frmHistEvents_Filter frmFilt;
        /// <summary>
        /// Picks the query in DoWork: 0 uses queryLimit, 1 uses filterRecords, 2 uses the date
        /// range, and any other value falls back to queryLimit.
        /// </summary>
        private int filterType;
        // time zone
        private frmHist_TimeZone frmTz;
        /// <summary>
        /// Used by TimeAdjustment: 0 converts to local time, 2 adds the tz offset, any other value
        /// leaves times as the database returns them. It is passed by ref to the time zone dialog's
        /// constructor and later copied from its _opt.
        /// </summary>
        private int opt;
        /// <summary>
        /// Offset text in "+hh:mm" form, read only when opt is 2.
        /// </summary>
        private string tz;
        // lists of columns
        private List<string> visibleColumns;
        /// <summary>
        /// Filled from the first result's column names and sorted; it stays empty until a query
        /// returns data.
        /// </summary>
        private List<string> availableColumns;
        // event types
        private List<EvbetixPropertyCountDb> eventTypes;

        /// <summary>
        /// The backup is passed by ref and kept in xbk, so extraction state and the work folder are
        /// shared with the caller and with the filter dialog.
        /// </summary>
        public frmHistEvents(ref XbkBackup value)
        {
            InitializeComponent();
            xbk = value;
            // Taken after InitializeComponent, so the designer size becomes the smallest allowed
            // size.
            this.MinimumSize = this.Size;
            // default columns
            visibleColumns = new List<string>() { "TYPEID", "TimeStamp", "SourceName", "Source", "UserName", "SystemEventId", "SystemAlarmId", "AlarmState", "Priority", "TriggeredTimestamp"};
            // Stays empty here and is filled by GetColumns after the first successful report.
            availableColumns = new List<string>();
            // query resource limit
            GetQueryLimit();
            // columns subroutine
            frmCols = new frmHistEvents_Columns(this);
            // filter subroutine
            frmFilt = new frmHistEvents_Filter(this, xbk);
            // time zone subroutine
            frmTz = new frmHist_TimeZone(ref opt, ref tz);
        }

        /// <summary>
        /// Loading is not used; the first query starts in frmHistEvents_Shown.
        /// </summary>
        private void frmHistEvents_Load(object sender, EventArgs e)
        {
            // nothing to do here
        }

        /// <summary>
        /// Runs the first query only once the window is on screen, so the status label can show
        /// progress while the worker runs.
        /// </summary>
        private void frmHistEvents_Shown(object sender, EventArgs e)
        {
            GenerateReport();
        }

        // Draw background gradient
        protected override void OnLayout(LayoutEventArgs e)
        {
            // Layout runs often; the gradient bitmap is rebuilt only when the client size has
            // changed. Errors, such as a zero-sized client area when new Bitmap rejects a width or
            // height of 0, are written to the console and leave the form without a gradient.
            try
            {
                base.OnLayout(e);

                if (BackgroundImage != null)
                {
                    if (BackgroundImage.Size.Equals(this.ClientSize))
                        return;
                    // The old bitmap is disposed before it is replaced, so each resize does not
                    // keep an unused image.
                    BackgroundImage.Dispose();
                    BackgroundImage = null;
                }
                Rectangle rectangle = new Rectangle(new Point(0, 0), ClientSize);
                Bitmap bitmap = new Bitmap(ClientSize.Width, ClientSize.Height);
                Graphics graphics = Graphics.FromImage(bitmap);

                Color c1 = ControlPaint.LightLight(this.BackColor);
                Color c2 = this.BackColor;
                // The gradient runs horizontally between a very light shade of BackColor and
                // BackColor itself.
                Brush grad = new System.Drawing.Drawing2D.LinearGradientBrush(rectangle, c1, c2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
                (grad as System.Drawing.Drawing2D.LinearGradientBrush).SetBlendTriangularShape((float)0.00);

                graphics.FillRectangle(grad, rectangle);
                graphics.Dispose();
                grad.Dispose();
                BackgroundImage = bitmap;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        // clean up
        private void cleanUp(int idx)
        {
            // Only the Events case releases anything. The Historical case and the default case do
            // nothing before the collection.
            switch ((Frm.Databases)idx)
            {
                case Frm.Databases.Events:
                    if (sqlEvt != null) sqlEvt.Dispose();
                    break;
                case Frm.Databases.Historical:
                    break;
                default:
                    break;
            }
            // Forces a garbage collection after disposal, so memory from the large result set can
            // be freed right away.
            GC.Collect();
        }

        // properties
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
        public long FilterRecords
        {
            get { return filterRecords; }
            set { filterRecords = value; }
        }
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

        // generate report from Event database
        public void GenerateReport()
        {
            // Menus are turned off before the worker starts, so no dialog can change filters,
            // columns or time zone, or start a second run, while RunWorkerAsync is busy; a second
            // call on a busy worker throws InvalidOperationException.
            enblDsabl(false);
            bgWorkEvt.RunWorkerAsync();
        }
        public void GetQueryLimit()
        {
            // Registry.GetValue returns the given default (the current queryLimit) when the value
            // name is missing, and null when the key does not exist; in that case queryLimit keeps
            // its value.
            object resultQueryLimit = Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\Zallanex Electric\EVBETIX xbk Analyzer",
                "frmHistEvents_QueryLimit", this.queryLimit);
            if (resultQueryLimit != null)
            {
                try
                {
                    // Non-numeric registry data throws here; the message box shows what was read,
                    // and queryLimit keeps its previous value.
                    this.queryLimit = Convert.ToInt64(resultQueryLimit);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + "\r\n\r\nRead value: " + resultQueryLimit.ToString(), "Error parsing query limit from registry",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        // event method handlers
        private void bgWorkEvt_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                // Without an event database nothing is reported or read, so the completion handler
                // finds ds null and leaves the grid empty.
                if (xbk.HasEvent)
                {
                    BgWorkReport workReport = new BgWorkReport();
                    // Check the history database split
                    if (xbk.PathEvent.Count > 1)
                    {
                        // A database split over several files is not opened; this message is the
                        // only report, and ds keeps whatever it held before.
                        workReport.Message = "Db split in " + xbk.PathEvent.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeEvent);
                    }
                    else
                    {
                        // Extract the file
                        workReport.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeEvent);
                        bgWorkEvt.ReportProgress((int)BgWorkReport.ProgressStatus.Report, workReport);
                        // Extraction is done only once per backup. The flag is checked again below
                        // because ExtractFiles can fail, and then xbk.ExtractResult is shown
                        // instead.
                        if (!xbk.IsExtractedEvent) xbk.ExtractFiles(xbk.PathEvent);

                        // Read file and report
                        workReport.Message = "Reading from database...";
                        bgWorkEvt.ReportProgress((int)BgWorkReport.ProgressStatus.Report, workReport);
                        if (xbk.IsExtractedEvent)
                        {
                            // Open the database
                            sqlEvt = new Sqlite(xbk.XbkWorkFolder + xbk.PathEvent[0]);
                            bool qryRes = false;
                            // based on query type query the database
                            switch (filterType)
                            {
                                case 0:
                                    qryRes = sqlEvt.QueryEvents(queryLimit);
                                    break;
                                case 1:
                                    qryRes = sqlEvt.QueryEvents(filterRecords);
                                    break;
                                case 2:
                                    // Both bounds are converted to UTC before they are passed to
                                    // the query.
                                    qryRes = sqlEvt.QueryEvents(0, filterDateStart.ToUniversalTime(), filterDateStop.ToUniversalTime());
                                    break;
                                default:
                                    qryRes = sqlEvt.QueryEvents(queryLimit);
                                    break;
                            }
                            if (!qryRes)
                            {
                                workReport.Message = "Error reading database...";
                                workReport.Cursor = Cursors.Help;
                                workReport.IsWorking = false;
                                workReport.IsOk = false;
                            }
                            else
                            {
                                // Loads the id-to-name list used below to replace the numeric
                                // TYPEID of each row.
                                sqlEvt.QueryEventTypes();
                                eventTypes = sqlEvt.EventTypes;
                                // the work
                                ds = new DataSet();
                                dt = new DataTable();
                                bs = new BindingSource();

                                ds = sqlEvt.Events;
                                // adjust time zone
                                foreach (DataRow row in ds.Tables[0].Rows)
                                {
                                    // TimeStamp is always converted. TriggeredTimestamp and
                                    // AcknowledgeTime are converted only when they are not empty
                                    // and not "0", so missing times stay as stored.
                                    row["TimeStamp"] = TimeAdjustment(Functions.DateTimeEvbetixToDateTime(row["TimeStamp"].ToString())).ToString();
                                    if (row["TriggeredTimestamp"] != null && row["TriggeredTimestamp"].ToString() != "" && row["TriggeredTimestamp"].ToString() != "0")
                                        row["TriggeredTimestamp"] = TimeAdjustment(Functions.DateTimeEvbetixToDateTime(row["TriggeredTimestamp"].ToString()));
                                    if (row["AcknowledgeTime"] != null && row["AcknowledgeTime"].ToString() != "" && row["AcknowledgeTime"].ToString() != "0")
                                        row["AcknowledgeTime"] = TimeAdjustment(Functions.DateTimeEvbetixToDateTime(row["AcknowledgeTime"].ToString()));

                                    // matches event id type
                                    Int64 res = Convert.ToInt64(row["TYPEID"].ToString());
                                    // Finds the event type whose Count equals the row's numeric id
                                    // and keeps only the last dot-separated part of its name; for
                                    // example "a.b.Alarm" gives "Alarm". Ids with no match stay
                                    // numeric.
                                    foreach (var item in eventTypes)
                                    {
                                        if (item.Count == res)
                                        {
                                            row["TYPEID"] = item.PropertyString.Split('.').Last();
                                            break;
                                        }
                                    }
                                    // Id and state columns are turned into names through the
                                    // Functions lookups. Empty cells are skipped; a value
                                    // Convert.ToInt16 cannot parse throws, and the exception goes
                                    // on to the completion handler as an error.
                                    if (row["SystemEventId"] != null && row["SystemEventId"].ToString() != "")
                                        row["SystemEventId"] = Functions.EnumSystemEventId(Convert.ToInt16(row["SystemEventId"].ToString()));
                                    if (row["SystemAlarmId"] != null && row["SystemAlarmId"].ToString() != "")
                                        row["SystemAlarmId"] = Functions.EnumSystemAlarmId(Convert.ToInt16(row["SystemAlarmId"].ToString()));
                                    if (row["AlarmState"] != null && row["AlarmState"].ToString() != "")
                                        row["AlarmState"] = Functions.EnumAlarmState(Convert.ToInt16(row["AlarmState"].ToString()));
                                    if (row["PreviousAlarmState"] != null && row["PreviousAlarmState"].ToString() != "")
                                        row["PreviousAlarmState"] = Functions.EnumAlarmState(Convert.ToInt16(row["PreviousAlarmState"].ToString()));
                                }
                                // load table
                                dt = ds.Tables[0];

                                // The final row is labelled First and row 0 Last, so the query's
                                // order is taken to be newest first.
                                if (dt.Rows.Count > 0)
                                {
                                    workReport.Message = "Events read - " + dt.Rows.Count.ToString() +
                                    " records shown - First: " + dt.Rows[dt.Rows.Count - 1].ItemArray[dt.Columns["TimeStamp"].Ordinal] +
                                    " - Last: " + dt.Rows[0].ItemArray[dt.Columns["TimeStamp"].Ordinal];
                                }
                                else
                                {
                                    workReport.Message = "Events read - Nothing to show";
                                }
                                workReport.Cursor = Cursors.Default;
                                workReport.IsWorking = false;
                                workReport.IsOk = true;
                            }
                        }
                        else
                        {
                            workReport.Message = xbk.ExtractResult;
                            workReport.Cursor = Cursors.Help;
                            workReport.IsWorking = false;
                            workReport.IsOk = false;
                        }
                    }
                    // A single closing report carries the result message; for a split database it
                    // is the only message sent.
                    bgWorkEvt.ReportProgress((int)BgWorkReport.ProgressStatus.Report, workReport);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged here and passed on, so RunWorkerCompleted sees them as
                // Error and does not rebuild the grid.
                Console.WriteLine(ex.Message);
                Console.WriteLine(ex.StackTrace);
                throw;
            }
        }
        private void bgWork_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // Only progress reports of type Report carry a BgWorkReport; other progress values are
            // ignored.
            if (e.ProgressPercentage == (int)BgWorkReport.ProgressStatus.Report)
            {
                BgWorkReport workReport = (BgWorkReport)e.UserState;
                lblStatus.Text = workReport.Message;
            }
        }
        private void bgWorkEvt_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // After a cancellation the menus stay disabled, because enblDsabl(true) is only
            // reached on normal completion or after an error.
            if (e.Error != null)
            {
                // The Sqlite handle is disposed and the menus come back, so the user can change
                // the filter and try again.
                lblStatus.Text = "Error reading database - " + e.Error.Message;
                cleanUp((int)Frm.Databases.Events);
                enblDsabl(true);
                MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            else if (e.Cancelled)
            {
                return;
            }
            // The column list is built only from the first result, so later reruns do not add the
            // same names twice; visibility is applied again every time.
            if (availableColumns.Count <= 0) GetColumns();
            SetColumns();
            // The database handle is released after each run, so the next run opens a new one.
            cleanUp((int)Frm.Databases.Events);
            enblDsabl(true);
        }
        // get Columns
        private void GetColumns()
        {
            // ds stays null when no query has succeeded, for example with a split database.
            if (ds == null) return;
            foreach (DataColumn item in ds.Tables[0].Columns)
            {
                availableColumns.Add(item.ColumnName);
            }
            availableColumns.Sort();
        }
        // set columns
        public void SetColumns()
        {
            // Returns when no query has produced a table yet.
            if (dt == null) return;
            // check for the first scrolling row display
            if (dgv != null && dgv.Rows.Count > 0)
            {
                // The scroll position is saved before unbinding, because clearing DataSource
                // empties the grid.
                selIdx = dgv.FirstDisplayedScrollingRowIndex;
            }
            dgv.DataSource = null;
            bs.DataSource = null;
            for (int i = 0; i < dt.Columns.Count; ++i)
            {
                if (visibleColumns.Contains(dt.Columns[i].ColumnName))
                {
                    // The grid builds columns only for Element-mapped columns of the DataView, so
                    // Hidden columns stay out of the view and out of the export.
                    dt.Columns[i].ColumnMapping = MappingType.Element;
                }
                else
                {
                    dt.Columns[i].ColumnMapping = MappingType.Hidden;
                }
            }
            bs.DataSource = dt.DefaultView;
            dgv.DataSource = bs;
            // check for the first scrolling row display
            if (dgv != null && dgv.Rows.Count > 0)
            {
                // The saved row is clamped to the new row count; for example, a saved row of 500
                // with 120 rows left scrolls to row 119.
                dgv.FirstDisplayedScrollingRowIndex = Math.Max(0, Math.Min(selIdx, dgv.Rows.Count - 1));
            }
            // Only displayed cells are measured, which keeps resizing fast on large tables.
            dgv.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells);
        }
        // disable menus 
        private void enblDsabl(bool enbl)
        {
            columnsToolStripMenuItem.Enabled = enbl;
            filterToolStripMenuItem.Enabled = enbl;
            exportToolStripMenuItem.Enabled = enbl;
            timeToolStripMenuItem.Enabled = enbl;
        }
        // time adjustment
        private DateTime TimeAdjustment(DateTime ts)
        {
            // ToLocalTime treats a time of unspecified kind as UTC, so times read from the
            // database are shifted by the machine's local offset.
            if (opt == 0) // local
            {
                ts = ts.ToLocalTime();
            }
            else if (opt == 2) // other time zone
            {
                // string = +hh:mm
                ts = ts.AddHours(Convert.ToInt32(tz.Replace("+","").Split(':')[0]));
                // For "+02:30" the plus sign is removed, 2 hours are added and then 30 minutes.
                ts = ts.AddMinutes(Convert.ToInt32(tz.Replace("+","").Split(':')[1]));
            }
            return ts;
        }
        // menu item clicked
        private void columnsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The column dialog is refreshed from this form's lists before it opens.
            frmCols.SetColumns();
            frmCols.ShowDialog();
        }
        private void filterToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmFilt.ShowDialog();
        }
        private void timeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Only OK copies the new choice; the query is then rerun, because times in ds have
            // already been converted and cannot be adjusted again in place.
            if (frmTz.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                opt = frmTz._opt;
                tz = frmTz._tz;
                GenerateReport();
            }
        }
        // export to csv
        private void ExportToCsv(DataGridView gridIn, SaveFileDialog dlg)
        {
            // The separator comes from the current culture, for example "," for en-US and ";" for
            // de-DE, so values are split correctly when the file is opened with the same regional
            // settings.
            string ListSep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            if (dgv.Rows.Count <= 0) return;
            // The suggested file name is the server name plus "_Events", with '/' replaced by '~'
            // because '/' cannot appear in a Windows file name.
            dlg.FileName = (xbk.ServerName + "_Events").Replace('/', '~');
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                string fileFull = dlg.FileName;
                if (gridIn.RowCount > 0)
                {
                    string value = "";
                    DataGridViewRow dr = new DataGridViewRow();
                    //Write Text to file
                    StreamWriter sw = new StreamWriter(fileFull);
                    //Write header columns
                    for (int i = 0; i <= gridIn.Columns.Count - 1; i++)
                    {
                        if (i > 0)
                        {
                            sw.Write(ListSep);
                        }
                        string columnText = gridIn.Columns[i].HeaderText;
                        // A column header of exactly "ID" is written as "RowID".
                        if (columnText == "ID")
                        {
                            columnText = "RowID";
                        }
                        sw.Write(columnText);
                    }
                    sw.WriteLine();
                    //Write records
                    for (int i = 0; i <= gridIn.Rows.Count - 1; i++)
                    {
                        // A newline is written before every record after the first, so the file
                        // has no line break after its last row.
                        if (i > 0)
                        {
                            sw.WriteLine();
                        }
                        dr = gridIn.Rows[i];
                        for (int j = 0; j <= gridIn.Columns.Count - 1; j++)
                        {
                            if (j > 0)
                            {
                                sw.Write(ListSep);
                            }

                            // Quotes are removed from every value, and the value is wrapped in
                            // quotes only if it contains the separator; with ";" as separator, a;b
                            // is written as "a;b" in quotes.
                            value = dr.Cells[j].Value.ToString();
                            value = value.Replace("\"", "");
                            if (value.Contains(ListSep))
                            {
                                value = "\"" + value + "\"";
                            }
                            // Embedded CRLF line breaks are reduced to LF.
                            value = value.Replace(Environment.NewLine, "\n");
                            sw.Write(value);
                        }
                    }
                    // Closing flushes the buffered text to the file.
                    sw.Close();
                }
            }
        }
        private void exportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ExportToCsv(dgv, dlgExport);
        }
    }
}
