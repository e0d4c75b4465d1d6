using System.Reflection;
using System.Windows.Forms;

namespace DordeRen
{
  /// <summary>
  /// About box: product, version, copyright and description of the program
  /// </summary>
  public class boxAbout : Form
  {
    internal Label lblInfo;
    Button btnOk;

    public boxAbout()
    {
      Assembly asm = Assembly.GetExecutingAssembly();
      lblInfo = new Label();
      btnOk = new Button();
      lblInfo.Location = new System.Drawing.Point(12, 12);
      lblInfo.Name = "lblInfo";
      lblInfo.Size = new System.Drawing.Size(330, 80);
      lblInfo.Text = "EVBETIX Lon Decoder\n"
        + string.Format("Version {0}", asm.GetName().Version) + "\n"
        + ((AssemblyCopyrightAttribute)asm.GetCustomAttribute(typeof(AssemblyCopyrightAttribute)))?.Copyright + "\n"
        + "Decodes LonWorks telegrams from server trace logs.";
      // With DialogResult set, clicking OK closes the box when it is shown modally; AcceptButton
      // makes Enter do the same.
      btnOk.DialogResult = DialogResult.OK;
      btnOk.Location = new System.Drawing.Point(267, 100);
      btnOk.Text = "OK";
      AcceptButton = btnOk;
      ClientSize = new System.Drawing.Size(354, 135);
      Controls.Add(lblInfo);
      Controls.Add(btnOk);
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = false;
      MinimizeBox = false;
      Name = "boxAbout";
      ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterParent;
      Text = "About EVBETIX Lon Decoder";
    }
  }
}
