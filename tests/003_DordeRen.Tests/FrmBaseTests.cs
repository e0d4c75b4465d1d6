/*
 * Drives the main decoder form end to end. Each test writes a trace log to a temp file and passes
 * it through the form's private drop handler. It then reads the result grid, the device list, the
 * status bar and the dialogs that the menu handlers open. Private fields and handlers are reached
 * by reflection through Field and Call, so renaming them on the form breaks these tests at run
 * time, not at compile time. Dialogs are handled by WhileModal, because the handlers that show
 * them return only after the dialog closes.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DordeRen;
using Xunit;

/// <summary>
/// The decoder's jobs through frmBase as the program starts it, with trace logs the tests write.
/// </summary>
public class FrmBaseTests
{
  /// <summary>
  /// Each log line starts with this prefix plus the last seconds digit, so the stamps in Log run
  /// from 09:24:01.700 to 09:24:02.300.
  /// </summary>
  const string Head = "2014-03-05 09:24:0";
  /// <summary>
  /// The tests count on exactly these lines: two request/response pairs, a CMP line and one local
  /// MSG line. That gives four rows by default, a status span of 2.100 − 1.712 = 0.388 s, and a
  /// statistics span of 2.300 − 1.712 = 0.588 s.
  /// </summary>
  const string Log =
    Head + "1.700 ~38360144: nsp.csc.CommonServerCore Type = Automation Server\n" +
    Head + "1.701 ~38360144: nsp.csc.CommonServerCore Version = 1.9.1.95\n" +
    Head + "1.712 ~38360144: nsp.pin.lon.comm.Log [CRQ ->] [ND [7F] [T0000000000001 [01/023] 01 02 03 04 05 06 80 00 0C 01 02 03 04 05\n" +
    Head + "1.812 ~38360144: nsp.pin.lon.comm.Log [RSP <-] [ND [3F] [T0000000000001 [01/023] 01 02 03 04 05 06 80 00 0C 01 02 03 04 05\n" +
    Head + "2.000 ~38360144: nsp.pin.lon.comm.Log [CRQ ->] [ND [70] [T0000000000002 [02/005] 00\n" +
    Head + "2.100 ~38360144: nsp.pin.lon.comm.Log [RSP <-] [ND [10] [T0000000000002 [02/005] 00\n" +
    Head + "2.200 ~38360144: nsp.pin.lon.comm.Log [CMP <-] [ND [30] [T0000000000002 [02/005] 00\n" +
    Head + "2.300 ~38360144: nsp.pin.lon.comm.Log [MSG ->] [XIF 12] [T0000000000003  00 05 01 02\n";

  /// <summary>
  /// GetField returns null for an unknown name, so a renamed field shows up here as a
  /// NullReferenceException.
  /// </summary>
  static T Field<T>(object o, string name) =>
    (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);

  /// <summary>
  /// Any exception the invoked handler throws comes back wrapped in a TargetInvocationException.
  /// </summary>
  static void Call(object o, string name, params object[] args) =>
    o.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(o, args);

  /// <summary>Opens the main form and drops a log file written by the test onto the file box.</summary>
  static frmBase Open(string content)
  {
    // A new GUID name on each call keeps repeated or parallel tests from sharing a file.
    string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".log");
    File.WriteAllText(path, content);
    var f = new frmBase();
    f.Show();
    // FileDrop data holds a string array of paths, the same shape a drag from the shell carries.
    var data = new DataObject(DataFormats.FileDrop, new[] { path });
    // Calling the handler directly parses the file before Open returns, so callers can read the
    // grid at once.
    Call(f, "txtFile_DragDrop", f.txtFile, new DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
    return f;
  }

  /// <summary>
  /// Returns one column's values for every grid row in display order; a null cell would throw in
  /// ToString.
  /// </summary>
  static string[] Column(frmBase f, string name) =>
    f.dgvResult.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[name].Value.ToString()).ToArray();

  /// <summary>Runs act on the first open form of type T once the modal loop that show starts is running.</summary>
  static void WhileModal<T>(Action show, Action<T> act, string typeName = null) where T : Form
  {
    // An exception thrown inside the Tick handler would surface in the modal message loop, not in
    // the test. It is kept here and rethrown after show returns.
    Exception failure = null;
    // A Windows Forms timer ticks on the UI thread, so the handler can work on the dialog while
    // show is blocked in its modal loop.
    var timer = new Timer { Interval = 100 };
    timer.Tick += (s, e) =>
    {
      // Mono's file dialog first reports a missing Desktop folder in a message box: that is closed.
      Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(b => b.Visible && b.GetType().Name == "MessageBoxForm");
      // Returning here waits for a later tick, by which time the wanted dialog may be open.
      if (box != null) { box.Close(); return; }
      // typeName picks a dialog by its runtime class name when T alone matches too much, as with
      // Form for the save dialog.
      T dlg = Application.OpenForms.OfType<T>().FirstOrDefault(d => typeName == null || d.GetType().Name == typeName);
      if (dlg == null) return;
      // The timer stops before act runs, so a second tick cannot act on the same dialog.
      timer.Stop();
      try { act(dlg); } catch (Exception ex) { failure = ex; }
      // If act left the dialog open, closing it ends the modal loop so that show can return.
      if (dlg.Visible) dlg.Close();
    };
    timer.Start();
    show();
    timer.Dispose();
    if (failure != null) throw failure;
  }

  [Fact]
  public void DroppedLogFillsGridDevicesAndStatus()
  {
    // With default settings the CMP and local MSG lines give no rows, which leaves the four pair
    // rows.
    using (var f = Open(Log))
    {
      Assert.Equal(new[] { "Service PIN", "Service PIN", "Wink", "Wink" }, Column(f, "Message"));
      Assert.Equal("Neuron ID: 010203040506 - Program ID: 80:00:0C:01:02:03:04:05 - Honeywell International, Inc. (12)",
        f.dgvResult.Rows[0].Cells["Content"].Value);
      Assert.IsType<DataGridViewImageColumn>(f.dgvResult.Columns["Error"]);
      // The local MSG line adds [LocalNode] to the list even though it shows no row by default.
      Assert.Equal(new[] { "All", "[LocalNode]", "[001/023]", "[002/005]" },
        Field<ComboBox>(f, "cbxDevices").Items.Cast<object>().Select(o => o.ToString()));
      string status = Field<ToolStripStatusLabel>(f, "lblStatus").Text;
      Assert.StartsWith("Done - 4 rows - ", status);
      // The span runs from the first to the last shown row, 09:24:01.712 to 09:24:02.100. The
      // server name and version come from the two CommonServerCore lines.
      Assert.EndsWith("Time span: 00:00:00.3880000 - Server: Automation Server v1.9.1.95", status);
    }
  }

  [Fact]
  public void ShortOrUnusualLacNetTelegramsAndZeroPaddedAddressesDoNotStopTheParse()
  {
    // Nine short or unusual payloads; each must still give a row.
    string[] data = {
      "62 00 03 41 42 43", "62 00 80 01 02", "63 80 01 02", "65 80 01", "65 00 05",
      "A0 82 00 00 00 03 00 07 E8 03 05 8A 1E 00 0A", "B2 01 07 E8 03 05 8A 1E 00", "E0 00 01 00 00",
      "E1 0A" + string.Concat(Enumerable.Repeat(" 80 01 02 03 04 05", 10)) };
    // Index i fills both the millisecond digits and the transaction number, and entries 1, 4 and 7
    // are marked incoming. The two-digit subnet in [00/005] must come out padded as [000/005].
    string log = string.Concat(data.Select((d, i) => string.Format(
      Head + "3.{0:000} ~38360144: nsp.pin.lon.comm.Log [MSG {1}] [AP [23] [T0000000000{0:000} [00/005] {2}\n", i, i == 1 || i == 4 || i == 7 ? "<-" : "->", d)));
    // Any message box raised while the file is parsed is recorded here and closed, so parsing
    // cannot hang on it.
    string box = null;
    var timer = new Timer { Interval = 100 };
    timer.Tick += (s, e) =>
    {
      Form b = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x.Visible && x.GetType().Name == "MessageBoxForm");
      if (b != null) { box = b.Text; b.Close(); }
    };
    timer.Start();
    using (var f = Open(log))
    {
      // Parsing ran inside Open, so watching for boxes can stop here.
      timer.Dispose();
      Assert.Null(box);
      Assert.Equal(Enumerable.Repeat("[000/005]", data.Length), Column(f, "Device"));
      string[] content = Column(f, "Content");
      Assert.Equal("ABC", content[0]);
      Assert.EndsWith("Time: 2024-03-05 10:30:00 DST: 1 - Data: unknown", content[5]);
      // The count byte 0A, which is 10, matches the ten six-byte groups that follow it.
      Assert.StartsWith("Read 10 public signals: ", content[8]);
    }
  }

  [Fact]
  public void ProgramIdGivesManufacturerOrDeviceName()
  {
    // {0} sets the last digits of the device address and {1} the eight program ID bytes.
    string pin = Head + "1.712 ~38360144: nsp.pin.lon.comm.Log [CRQ ->] [ND [7F] [T0000000000001 [01/0{0}] 01 02 03 04 05 06 {1}\n";
    using (var f = Open(string.Format(pin, "21", "41 42 43 44 45 46 47 48") + string.Format(pin, "22", "81 00 0C 01 02 03 04 05")
      + string.Format(pin, "23", "90 00 FE 01 02 03 04 05")))
    {
      // Each cell is cut after the " - " that follows "Program ID". ASCII letters give a device
      // name; the other two IDs give an unknown manufacturer, or an unknown code repeated in colon
      // form.
      Assert.Equal(new[] { "ABCDEFGH", "Unknown manufacturer", "Unknown - Code: 90:00:FE:01:02:03:04:05" },
        Column(f, "Content").Select(c => c.Substring(c.IndexOf(" - ", c.IndexOf("Program ID")) + 3)));
    }
  }

  [Fact]
  public void SettingsRerenderTimesToggleColumnsAndLinkRows()
  {
    using (var f = Open(Log))
    {
      var zone = Field<ComboBox>(f, "cbxTimeZone");
      // Changing the zone re-renders rows already shown, moving 09:24:01.712 to 10:24:01.712.
      zone.SelectedItem = "+01:00";
      Assert.EndsWith("10:24:01.712", Column(f, "Time Stamp")[0]);

      Field<CheckBox>(f, "chkTelegramId").Checked = true;
      Field<CheckBox>(f, "chkPacketContent").Checked = true;
      Assert.True(f.dgvResult.Columns["ID"].Visible && f.dgvResult.Columns["LogLineNumber"].Visible && f.dgvResult.Columns["Data"].Visible);

      // With linking on, selecting row 2 highlights its transaction, rows 2 and 3, and leaves the
      // first pair plain.
      Field<CheckBox>(f, "chkLinked").Checked = true;
      f.dgvResult.Rows[2].Selected = true;
      Assert.Equal(new[] { false, false, true, true },
        f.dgvResult.Rows.Cast<DataGridViewRow>().Select(r => r.DefaultCellStyle.BackColor == SystemColors.GradientInactiveCaption));
    }
  }

  [Fact]
  public void FiltersByDeviceNvCompletionAndMessage()
  {
    using (var f = Open(Log))
    {
      var devices = Field<ComboBox>(f, "cbxDevices");
      // Index 3 is [002/005] in the list All, [LocalNode], [001/023], [002/005].
      devices.SelectedIndex = 3;
      Assert.Equal(new[] { "[002/005]", "[002/005]" }, Column(f, "Device"));
      Field<CheckBox>(f, "chkCmp").Checked = true;
      // Showing completions adds the CMP line to that device's two rows.
      Assert.Equal(new[] { "RSP", "CRQ", "RSP", "CMP" }.Skip(1), Column(f, "Type"));
      devices.SelectedIndex = 0;
      Field<CheckBox>(f, "chkNv").Checked = true;
      // The six rows are the four pair rows, the CMP line and the local MSG line.
      Assert.Equal(6, f.dgvResult.Rows.Count);

      WhileModal<frmMessageFilter>(() => Call(f, "btnMessage_Click", null, EventArgs.Empty), dlg =>
      {
        // Checking only the request code 7F still keeps its 3F response, as the next assertion
        // shows.
        dlg.lstMessages.SetItemChecked(dlg.lstMessages.Items.IndexOf("7F Service PIN"), true);
        dlg.btnOk.PerformClick();
      });
      Assert.Equal(new[] { "7F", "3F" }, Column(f, "Code"));
    }
  }

  [Fact]
  public void StatisticsShowEachDeviceAndTheSpan()
  {
    using (var f = Open(Log))
    {
      string[][] rows = null;
      string summary = null;
      WhileModal<frmStats>(() => Call(f, "communicationStatisticsToolStripMenuItem_Click", null, EventArgs.Empty), dlg =>
      {
        rows = dlg.lvwDevices.Items.Cast<ListViewItem>().Select(i => i.SubItems.Cast<ListViewItem.ListViewSubItem>().Take(4).Select(s => s.Text).ToArray()).ToArray();
        summary = dlg.lblSummary.Text;
      });
      // Only the first four columns are compared: the device name and three counts.
      Assert.Equal(new[] { new[] { "[001/023]", "1", "1", "0" }, new[] { "[002/005]", "1", "1", "1" }, new[] { "[LocalNode]", "1", "0", "0" } }, rows);
      // Unlike the status bar, this span reaches the local MSG line at 09:24:02.300, which is
      // 0.588 s after the first row.
      Assert.EndsWith("Time span: 00:00:00.5880000", summary);
    }
  }

  [Fact]
  public void ExportWritesTheGridAsCsv()
  {
    using (var f = Open(Log))
    {
      string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".csv");
      // Expected separators follow the current culture's list separator, so the test also holds
      // where that is a semicolon.
      string sep = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
      // Mono's save dialog is a Form of class DialogForm. Its file name combo box starts with the
      // default name, which is replaced by the target path before Save is clicked.
      WhileModal<Form>(() => Call(f, "exportResultToolStripMenuItem_Click", null, EventArgs.Empty), dlg =>
      {
        Controls(dlg).OfType<ComboBox>().First(c => c.Text == "EVBETIX Lon Decoder").Text = path;
        Controls(dlg).OfType<Button>().First(b => b.Text == "Save").PerformClick();
      }, "DialogForm");
      string[] lines = File.ReadAllLines(path);
      // One header line plus the four grid rows.
      Assert.Equal(5, lines.Length);
      Assert.StartsWith(string.Join(sep, "RowID", "Time Stamp", "Tx/Rx", "TransactionId"), lines[0]);
      // Column 2 holds the direction: --> for the sent CRQ lines and <-- for the RSP lines.
      Assert.Equal(new[] { "-->", "<--", "-->", "<--" }, lines.Skip(1).Select(l => l.Split(new[] { sep }, StringSplitOptions.None)[2]));
      Assert.Equal("X", lines[4].Split(new[] { sep }, StringSplitOptions.None)[9]);
    }
  }

  /// <summary>
  /// Flattens a control tree depth first, each parent before its children, so controls nested
  /// inside the dialog's panels are found.
  /// </summary>
  static System.Collections.Generic.IEnumerable<Control> Controls(Control c) =>
    c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Controls(x)));

  [Fact]
  public void AboutShowsTheVersion()
  {
    using (var f = new frmBase())
    {
      string text = null;
      WhileModal<boxAbout>(() => Call(f, "aboutToolStripMenuItem_Click", null, EventArgs.Empty), dlg => text = dlg.lblInfo.Text);
      // The dialog text must carry the decoder assembly's own version.
      Assert.Contains("Version " + typeof(frmBase).Assembly.GetName().Version, text);
    }
  }
}
