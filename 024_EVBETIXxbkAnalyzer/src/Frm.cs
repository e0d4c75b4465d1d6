using System.Drawing;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>Enums and the dialog set-up the tool windows share.</summary>
    public static class Frm
    {
        /// <summary>The databases a history window releases in cleanUp.</summary>
        public enum Databases { Events, Historical }

        /// <summary>Makes f a small dialog centred on its owner, with ok as its accept button (when given).</summary>
        internal static void AsDialog(Form f, Button ok, Size size, string text, bool sizable = false)
        {
            f.AcceptButton = ok;
            f.ClientSize = size;
            f.Font = new Font("Segoe UI", 8.25F);
            if (!sizable)
            {
                f.FormBorderStyle = FormBorderStyle.FixedDialog;
                f.MaximizeBox = false;
            }
            f.MinimizeBox = false;
            f.ShowIcon = false;
            f.ShowInTaskbar = false;
            f.StartPosition = FormStartPosition.CenterParent;
            f.Text = text;
        }
    }

    /// <summary>ProgressPercentage values that tell frmHistTrendLogs's workers apart.</summary>
    public enum ProgressX { SetDefault = 0, SetPositive5 = 5, SetPositive6 = 6 }
}
