using System;
using System.Windows.Forms;

namespace DordeRen
{
  /// <summary>
  /// Start of the program: runs the main form
  /// </summary>
  static class Program
  {
    [STAThread]
    static void Main()
    {
      Application.EnableVisualStyles();
      Application.SetCompatibleTextRenderingDefault(false);
      Application.Run(new frmBase());
    }
  }
}
