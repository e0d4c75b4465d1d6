/*
 * Shows a dialog with two checked lists, one of request codes and one of LacNet commands, and on
 * OK hands the owning frmBase the two-character codes of the checked items. The constructor fills
 * both lists from the static arrays once InitializeComponent has created the controls. On OK,
 * btnOk_Click reduces each list's checked items to codes through CheckedCodes, stores them in the
 * owner's MessageFilter and LacNetFilter, then calls SetFilter and closes. Cancel closes the
 * dialog without touching the owner.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace DordeRen
{
  /// <summary>
  /// Lets the user pick message codes and LacNet commands for the filter of frmBase
  /// </summary>
  public class frmMessageFilter : Form
  {
    /// <summary>
    /// Request codes as "code name"; "00" and "80" stand for application and network variable messages
    /// </summary>
    static readonly string[] messages = {
      "00 Application Message", "51 Query Status", "52 Proxy Command", "53 Clear Status", "54 Query XCVR Status",
      "61 Query ID", "62 Respond to Query", "63 Update Domain", "64 Leave Domain", "65 Update Key",
      "66 Update Address", "67 Query Address", "68 Query Net Variable Config", "69 Update Group Address Data",
      "6A Query Domain", "6B Update Net Variable Config", "6C Set Node Mode", "6D Read Memory", "6E Write Memory",
      "6F Checksum Recalculate", "70 Wink", "71 Memory Refresh", "72 Query SNVT", "73 Network Variable Fetch",
      "7D Device Escape Code", "7F Service PIN", "80 Network Variable Message" };
    /// <summary>
    /// LacNet commands as "code name"
    /// </summary>
    static readonly string[] lacNetCommands = {
      "10 IAm Heartbeat", "11 Group Heartbeat", "18 Restart Device", "19 Set Address Par.", "20 Get Address Par.",
      "21 Set Lock", "22 Get Lock", "30 Set Device Address", "31 Get Device Address", "32 Set Device Name",
      "33 Get Device Name", "34 Get Device Info", "35 Update Address", "36 Get Device Version", "40 TANV COV",
      "41 TANV Request", "42 TANV Request overflow", "43 TANV Request Ack.", "44 TANV Negative Ack.",
      "50 Set I/O Config", "51 Get I/O Config", "60 Who Is Device", "61 Who Has Module", "62 Who Has Object",
      "63 Read Value", "64 Write Value", "65 Get Override", "66 Set Override", "67 # of Week Schedules",
      "68 # of Holiday Schedules", "69 Read Week Schedule", "6A Read Holiday Schedule", "6B Write Week Schedule",
      "6C Write Holiday Schedule", "6D Who Is Module", "6E Who Is Object", "6F Who Is Device Ack.",
      "90 Get Archive Reference", "91 Set Archive Reference", "92 Invalidate Archive", "93 Validate Archive",
      "94 Modem", "95 Modem", "96 Modem", "97 Modem", "98 Modem", "99 Modem", "9A Modem", "9B Modem", "9C Modem",
      "9D Modem", "9E Modem", "9F Modem", "A0 Alarm From Xenta", "A1 Alarm From Xenta Ack.", "A2 Alarm Refresh",
      "A3 Alarm Refresh Ack.", "A4 Alarm Ack. in Vista", "A5 Get Alarm Text", "A6 Write Event", "A7 Read Event",
      "A8 Get Groups Online", "B0 Set Time", "B1 Get Time", "B2 Set Time Data", "B3 Get Time Data",
      "C0 File Xfer LonTalk", "C1 File Xfer TAC", "C2 Get File Index", "D0 Set Log Definition",
      "D1 Get Log Definition", "D2 Clear Log Data", "D3 Get Log Setup", "D4 Log Transfer", "E0 Get Parser State",
      "E1 Read Value Multiple" };

    /// <summary>
    /// The form whose MessageFilter and LacNetFilter OK overwrites; it is held from construction
    /// until the click.
    /// </summary>
    frmBase owner;
    internal CheckedListBox lstMessages;
    internal CheckedListBox lstLacNet;
    internal Button btnOk;
    Button btnCancel;
    Label lblMessages;
    Label lblLacNet;

    public frmMessageFilter(frmBase owner)
    {
      this.owner = owner;
      InitializeComponent();
      // Items can only be added once the lists exist, so this follows InitializeComponent; items
      // appear in array order.
      lstMessages.Items.AddRange(messages);
      lstLacNet.Items.AddRange(lacNetCommands);
    }

    /// <summary>
    /// Hands the checked codes to frmBase and applies the filter
    /// </summary>
    private void btnOk_Click(object sender, EventArgs e)
    {
      owner.MessageFilter = CheckedCodes(lstMessages);
      // Codes such as "51" occur in both arrays, but each list feeds its own property, so the two
      // never mix.
      owner.LacNetFilter = CheckedCodes(lstLacNet);
      owner.SetFilter();
      Close();
    }

    /// <summary>
    /// Collects the first two characters of each checked item in list order. For example, a checked
    /// "6D Read Memory" and "70 Wink" give ["6D", "70"]. With nothing checked the returned list is
    /// empty, not null.
    /// </summary>
    private static List<string> CheckedCodes(CheckedListBox list)
    {
      List<string> codes = new List<string>();
      foreach (string item in list.CheckedItems)
      {
        // Every entry starts with a two-character hex code followed by a space, so these two
        // characters are the whole code.
        codes.Add(item.Substring(0, 2));
      }
      return codes;
    }

    private void InitializeComponent()
    {
      this.lblMessages = new Label();
      this.lblLacNet = new Label();
      this.lstMessages = new CheckedListBox();
      this.lstLacNet = new CheckedListBox();
      this.btnOk = new Button();
      this.btnCancel = new Button();
      this.SuspendLayout();
      this.lblMessages.AutoSize = true;
      this.lblMessages.Location = new System.Drawing.Point(12, 9);
      this.lblMessages.Text = "Messages";
      this.lblLacNet.AutoSize = true;
      this.lblLacNet.Location = new System.Drawing.Point(262, 9);
      this.lblLacNet.Text = "LacNet commands";
      this.lstMessages.CheckOnClick = true;
      this.lstMessages.Location = new System.Drawing.Point(12, 28);
      this.lstMessages.Name = "lstMessages";
      this.lstMessages.Size = new System.Drawing.Size(240, 364);
      this.lstLacNet.CheckOnClick = true;
      this.lstLacNet.Location = new System.Drawing.Point(262, 28);
      this.lstLacNet.Name = "lstLacNet";
      this.lstLacNet.Size = new System.Drawing.Size(240, 364);
      this.btnOk.Location = new System.Drawing.Point(346, 402);
      this.btnOk.Name = "btnOk";
      this.btnOk.Size = new System.Drawing.Size(75, 23);
      this.btnOk.Text = "OK";
      this.btnOk.Click += new EventHandler(this.btnOk_Click);
      this.btnCancel.DialogResult = DialogResult.Cancel;
      this.btnCancel.Location = new System.Drawing.Point(427, 402);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new System.Drawing.Size(75, 23);
      this.btnCancel.Text = "Cancel";
      this.AcceptButton = this.btnOk;
      this.CancelButton = this.btnCancel;
      this.ClientSize = new System.Drawing.Size(514, 437);
      this.Controls.AddRange(new Control[] { this.lblMessages, this.lblLacNet, this.lstMessages, this.lstLacNet, this.btnOk, this.btnCancel });
      this.FormBorderStyle = FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "frmMessageFilter";
      this.ShowInTaskbar = false;
      this.StartPosition = FormStartPosition.CenterParent;
      this.Text = "Message filter";
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
