/*
 * Entry point: enables visual styles, then runs frmMain on the STA UI thread until it closes.
 */
using System;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmMain());
        }
    }
}
