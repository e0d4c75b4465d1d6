/*
 * Builds a filter dialog shared by the history windows through IHistFilter. It reads the host's
 * current limit, filter type and record count to set up the controls. OK writes every field back,
 * whichever option is chosen, then calls the reread action so the host queries again with the new
 * filter. The two subclasses differ only in which host method they pass as that action.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>The filter settings of a history window (frmHistEvents, frmHistTrendLogs).</summary>
    public interface IHistFilter
    {
        long QueryLimit { get; }
        int FilterType { get; set; }
        long FilterRecords { get; set; }
        DateTime FilterDateStart { get; set; }
        DateTime FilterDateStop { get; set; }
    }

    /// <summary>
    /// The filter of the history windows: the last records up to the registry limit (0), a number of records (1),
    /// or a date range (2). The range starts as the day before the backup was taken. OK sets the window's filter
    /// and has it read again.
    /// </summary>
    public abstract class frmHist_Filter : Form
    {
        internal RadioButton optLimit, optRecords, optRange;
        internal NumericUpDown numRecords;
        internal DateTimePicker dtStart, dtStop;
        internal Button btnOk;

        private readonly IHistFilter host;
        private readonly Action reread;

        protected frmHist_Filter(IHistFilter host, XbkBackup xbk, Action reread)
        {
            this.host = host;
            this.reread = reread;
            long queryLimit = host.QueryLimit;
            int filterType = host.FilterType;
            long filterRecords = host.FilterRecords;
            // A BackupTime whose year is 1 is the DateTime default, meaning no backup time is
            // known; the current time is used instead.
            DateTime stop = xbk != null && xbk.BackupTime.Year > 1 ? xbk.BackupTime.ToLocalTime() : DateTime.Now;

            optLimit = new RadioButton { Text = "Last " + queryLimit + " records", Location = new Point(12, 12), AutoSize = true, Checked = filterType == 0 };
            optRecords = new RadioButton { Text = "Last records:", Location = new Point(12, 40), AutoSize = true, Checked = filterType == 1 };
            // Math.Max keeps the start value within Minimum = 1, so a stored count of 0 shows as
            // 1.
            numRecords = new NumericUpDown { Location = new Point(130, 38), Width = 120, Minimum = 1, Maximum = int.MaxValue, Value = Math.Max(1, filterRecords) };
            optRange = new RadioButton { Text = "From:", Location = new Point(12, 70), AutoSize = true, Checked = filterType == 2 };
            // The range defaults to the 24 hours before stop, e.g. stop at 14:30 gives a start at
            // 14:30 the previous day. The host's earlier FilterDateStart and FilterDateStop are
            // not read back into the pickers.
            dtStart = new DateTimePicker { Location = new Point(130, 68), Width = 180, Format = DateTimePickerFormat.Custom, CustomFormat = "yyyy-MM-dd HH:mm:ss", Value = stop.AddDays(-1) };
            dtStop = new DateTimePicker { Location = new Point(130, 96), Width = 180, Format = DateTimePickerFormat.Custom, CustomFormat = "yyyy-MM-dd HH:mm:ss", Value = stop };
            Label lblTo = new Label { Text = "To:", Location = new Point(30, 100), AutoSize = true };
            btnOk = new Button { Text = "OK", Location = new Point(235, 130), DialogResult = DialogResult.OK };
            btnOk.Click += btnOk_Click;
            Controls.AddRange(new Control[] { optLimit, optRecords, numRecords, optRange, dtStart, lblTo, dtStop, btnOk });

            Frm.AsDialog(this, btnOk, new Size(324, 166), "Filter");
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // If no radio button is checked, the type falls back to 0, the registry limit.
            host.FilterType = optRecords.Checked ? 1 : optRange.Checked ? 2 : 0;
            host.FilterRecords = (long)numRecords.Value;
            host.FilterDateStart = dtStart.Value;
            host.FilterDateStop = dtStop.Value;
            // Runs only after all four fields are set, so the reread sees the complete new filter.
            reread();
        }
    }

    /// <summary>
    /// Rereads events through the host's GenerateReport after OK.
    /// </summary>
    public class frmHistEvents_Filter : frmHist_Filter
    {
        public frmHistEvents_Filter(frmHistEvents host, XbkBackup xbk) : base(host, xbk, host.GenerateReport)
        {
        }
    }

    /// <summary>
    /// Rereads trend logs through the host's UpdateValues after OK.
    /// </summary>
    public class frmHistTrendLogs_Filter : frmHist_Filter
    {
        public frmHistTrendLogs_Filter(frmHistTrendLogs host, XbkBackup xbk) : base(host, xbk, host.UpdateValues)
        {
        }
    }
}
