/*
 * Shows a dialog for choosing how history times are shown. The constructor copies the caller's
 * option and offset text into _opt and _tz, and the caller reads them back afterwards. If the
 * dialog closes without OK, both fields keep their starting values. The offset list is built from
 * the base offsets of the system time zones.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// The time zone the history windows show times in: local (0), UTC (1) or a fixed offset "+hh:mm" (2); the
    /// choice is in _opt and _tz after OK.
    /// </summary>
    public class frmHist_TimeZone : Form
    {
        /// <summary>
        /// The ref parameters are only read; the result is returned through these fields.
        /// </summary>
        public int _opt;
        public string _tz;

        internal RadioButton optLocal, optUtc, optOffset;
        internal ComboBox cboOffset;
        internal Button btnOk;

        public frmHist_TimeZone(ref int opt, ref string tz)
        {
            _opt = opt;
            _tz = tz;

            optLocal = new RadioButton { Text = "Local time", Location = new Point(12, 12), AutoSize = true, Checked = opt == 0 };
            optUtc = new RadioButton { Text = "UTC", Location = new Point(12, 38), AutoSize = true, Checked = opt == 1 };
            optOffset = new RadioButton { Text = "UTC offset:", Location = new Point(12, 64), AutoSize = true, Checked = opt == 2 };
            cboOffset = new ComboBox { Location = new Point(110, 62), Width = 90, DropDownStyle = ComboBoxStyle.DropDownList };
            // Base offsets of every system zone plus zero, deduplicated and sorted ascending
            // before being formatted, so UTC is listed even if no zone has a zero base offset.
            List<string> offsets = TimeZoneInfo.GetSystemTimeZones().Select(z => z.BaseUtcOffset).Concat(new[] { TimeSpan.Zero })
                .Distinct().OrderBy(o => o).Select(OffsetText).ToList();
            cboOffset.Items.AddRange(offsets.ToArray());
            // A stored offset is kept only if it matches a listed text exactly; null or an
            // unlisted value selects the local zone's base offset.
            cboOffset.SelectedItem = offsets.Contains(tz ?? "") ? tz : OffsetText(TimeZoneInfo.Local.BaseUtcOffset);
            btnOk = new Button { Text = "OK", Location = new Point(125, 100), DialogResult = DialogResult.OK };
            btnOk.Click += btnOk_Click;
            Controls.AddRange(new Control[] { optLocal, optUtc, optOffset, cboOffset, btnOk });

            Frm.AsDialog(this, btnOk, new Size(214, 136), "Time zone");
        }

        private static string OffsetText(TimeSpan offset)
        {
            // Duration strips the sign, which the hh format cannot show, so it is added in front:
            // -3.5 hours gives "-03:30" and zero gives "+00:00".
            return (offset < TimeSpan.Zero ? "-" : "+") + offset.Duration().ToString(@"hh\:mm");
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            _opt = optUtc.Checked ? 1 : optOffset.Checked ? 2 : 0;
            // Saved whatever option is chosen, so an earlier offset survives a switch to Local or
            // UTC.
            _tz = cboOffset.SelectedItem as string;
        }
    }
}
