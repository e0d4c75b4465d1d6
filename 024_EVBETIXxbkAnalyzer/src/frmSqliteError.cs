/*
 * Shows one database check's error text in a read-only, scrollable multiline box, titled with the
 * database name.
 */
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// The error text of one database check (frmSqlite), read-only.
    /// </summary>
    public class frmSqliteError : Form
    {
        private TextBox txtError;

        public frmSqliteError(string errorText, string dbName)
        {
            txtError = new TextBox();
            txtError.Dock = DockStyle.Fill;
            txtError.Multiline = true;
            txtError.ReadOnly = true;
            txtError.ScrollBars = ScrollBars.Both;
            txtError.BackColor = SystemColors.Window;
            // The multiline TextBox breaks lines only at CRLF, so lone LFs are expanded; the
            // lookbehind leaves existing CRLF pairs alone: "a\nb\r\nc" becomes "a\r\nb\r\nc". Null
            // becomes empty.
            txtError.Text = Regex.Replace(errorText ?? "", @"(?<!\r)\n", "\r\n");
            Controls.Add(txtError);

            Frm.AsDialog(this, null, new Size(560, 380), "EVBETIX xbk Analyzer - " + dbName, true);
        }

        internal string ErrorText
        {
            get { return txtError.Text; }
        }
    }
}
