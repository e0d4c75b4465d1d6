/*
 * Lets the user pick which of frmHistEvents' columns are shown. The constructor builds the list
 * and OK button but leaves the list empty; SetColumns must be called to fill it from the host's
 * AvailableColumns, checking each one the host's VisibleColumns contains. On OK, the checked names
 * replace the host's VisibleColumns and the host's SetColumns is called to apply them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Chooses the columns frmHistEvents shows: all its available columns, the visible ones checked.
    /// </summary>
    public class frmHistEvents_Columns : Form
    {
        private readonly frmHistEvents host;
        internal CheckedListBox lstColumns;
        internal Button btnOk;

        public frmHistEvents_Columns(frmHistEvents host)
        {
            this.host = host;

            lstColumns = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
            btnOk = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            btnOk.Click += btnOk_Click;
            Controls.Add(lstColumns);
            Controls.Add(btnOk);

            Frm.AsDialog(this, btnOk, new Size(240, 360), "Columns", true);
        }

        /// <summary>Fills the list from the host's available and visible columns.</summary>
        public void SetColumns()
        {
            // Clearing first lets SetColumns run again before each showing without duplicating
            // entries.
            lstColumns.Items.Clear();
            foreach (string c in host.AvailableColumns)
            {
                lstColumns.Items.Add(c, host.VisibleColumns.Contains(c));
            }
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            List<string> visible = new List<string>();
            foreach (object c in lstColumns.CheckedItems)
            {
                visible.Add(c.ToString());
            }
            // CheckedItems follow list order, so the new visible list keeps the AvailableColumns
            // order, not the order of clicking.
            host.VisibleColumns = visible;
            host.SetColumns();
        }
    }
}
