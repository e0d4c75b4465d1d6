/*
 * Fills a details list view with one row per device, and a label with the summary text, when the
 * form loads, from properties the caller sets before showing it.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using EVBETIX;

namespace DordeRen
{
  /// <summary>
  /// Communication statistics: Tx, Rx and errors per device, and the time span of the log
  /// </summary>
  public class frmStats : Form
  {
    internal ListView lvwDevices;
    internal Label lblSummary;

    public List<LonWorks.LonWorksDevice> LonWorksDevices { get; set; }
    public string Summary { get; set; }

    public frmStats()
    {
      InitializeComponent();
    }

    protected override void OnLoad(System.EventArgs e)
    {
      base.OnLoad(e);
      lblSummary.Text = Summary;
      // LonWorksDevices must be set before the form is shown; a null list throws here.
      foreach (LonWorks.LonWorksDevice d in LonWorksDevices)
      {
        // Cell order follows the column order added in InitializeComponent.
        lvwDevices.Items.Add(new ListViewItem(new string[] { d.ToString(), d.Tx.ToString(), d.Rx.ToString(), d.Errors.ToString(),
          d.NeuronId, d.ProgramId, d.Manufacturer, d.DeviceType, d.DeviceVersion }));
      }
    }

    private void InitializeComponent()
    {
      this.lvwDevices = new ListView();
      this.lblSummary = new Label();
      this.SuspendLayout();
      this.lvwDevices.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.lvwDevices.FullRowSelect = true;
      this.lvwDevices.Location = new System.Drawing.Point(12, 12);
      this.lvwDevices.Name = "lvwDevices";
      this.lvwDevices.Size = new System.Drawing.Size(760, 350);
      this.lvwDevices.View = View.Details;
      this.lvwDevices.Columns.Add("Device", 90);
      this.lvwDevices.Columns.Add("Tx", 50, HorizontalAlignment.Right);
      this.lvwDevices.Columns.Add("Rx", 50, HorizontalAlignment.Right);
      this.lvwDevices.Columns.Add("Errors", 50, HorizontalAlignment.Right);
      this.lvwDevices.Columns.Add("Neuron ID", 100);
      this.lvwDevices.Columns.Add("Program ID", 150);
      this.lvwDevices.Columns.Add("Manufacturer", 120);
      this.lvwDevices.Columns.Add("Type", 80);
      this.lvwDevices.Columns.Add("Version", 60);
      this.lblSummary.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.lblSummary.Location = new System.Drawing.Point(12, 370);
      this.lblSummary.Name = "lblSummary";
      this.lblSummary.Size = new System.Drawing.Size(760, 20);
      this.ClientSize = new System.Drawing.Size(784, 396);
      this.Controls.Add(this.lvwDevices);
      this.Controls.Add(this.lblSummary);
      this.Name = "frmStats";
      this.ShowInTaskbar = false;
      this.StartPosition = FormStartPosition.CenterParent;
      this.Text = "Communication Statistics";
      this.ResumeLayout(false);
    }
  }
}
