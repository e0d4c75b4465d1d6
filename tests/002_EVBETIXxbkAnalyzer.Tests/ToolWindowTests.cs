/*
 * Drives the analyzer's tool windows end to end: each test builds a backup with XbkFiles, opens it
 * in a shown frmMain, opens one tool by its index, and then reads or sets that window's non-public
 * controls through reflection. Loading runs in the background, so tests poll with XbkFiles.Pump
 * until a grid or text box reaches the expected state before asserting. Modal dialogs raised by
 * menu handlers are answered through WithModal, and helpers in HistoryWindowTests reuse it for the
 * filter, time zone and save dialogs. Temporary folders made during a test are deleted in Dispose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using EVBETIX_xbk_Analyzer;
using Xunit;

/// <summary>The five tool windows, each opened from the main window on a loaded backup.</summary>
public class ToolWindowTests : IDisposable
{
    /// <summary>
    /// xUnit makes a new instance for each test and disposes it afterwards, so folders from
    /// XbkFiles.NewDir are deleted after every test.
    /// </summary>
    public void Dispose()
    {
        XbkFiles.Cleanup();
    }

    /// <summary>
    /// Reads a field, public or not, from the object's runtime type and casts it to T. A wrong name
    /// gives null from GetField and then a NullReferenceException; a wrong T gives an
    /// InvalidCastException.
    /// </summary>
    internal static T Field<T>(object o, string name)
    {
        return (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);
    }

    /// <summary>
    /// Invokes a method by name on the runtime type; args must match its parameters. Exceptions
    /// thrown inside the target come back wrapped in a TargetInvocationException.
    /// </summary>
    internal static object Call(object o, string name, params object[] args)
    {
        return o.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(o, args);
    }

    /// <summary>
    /// The tool form is returned and the main form comes back through the out parameter; each test
    /// closes main when it is done.
    /// </summary>
    internal static Form Open(string xbkFile, int tool, out frmMain main)
    {
        main = new frmMain();
        main.Show();
        main.OpenXbk(xbkFile);
        return main.OpenTool(tool);
    }

    /// <summary>Runs action while a timer answers the first modal form of that type with answer.</summary>
    internal static void WithModal(string typeName, Action<Form> answer, Action action)
    {
        // A WinForms timer ticks on the UI thread; while action sits in a modal dialog's own
        // message loop that loop keeps dispatching ticks, which is how the dialog gets answered.
        Timer t = new Timer { Interval = 50 };
        bool done = false;
        t.Tick += (s, e) =>
        {
            // The match is a substring of the type name, and any already open form with a matching
            // name would be picked as well.
            Form f = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x.GetType().Name.Contains(typeName));
            // done makes the answer run once even if another tick is already queued.
            if (f != null && !done)
            {
                done = true;
                t.Stop();
                answer(f);
            }
        };
        t.Start();
        // action runs synchronously, so by the time it returns the modal dialog has been answered
        // and closed, or was never shown.
        action();
        t.Stop();
        Assert.True(done, typeName + " was not shown");
    }

    [Fact]
    public void Databases_CheckEachDatabase_AndAnErrorOpensItsDetail()
    {
        // The good backup is a tar and the bad one a zip whose local server path contains an en
        // dash (U+2013) in place of a hyphen.
        string dir = XbkFiles.NewDir();
        string good = XbkFiles.Tar(Path.Combine(dir, "good.xbk"), XbkFiles.Entries());
        string bad = XbkFiles.Zip(Path.Combine(dir, "bad.xbk"), XbkFiles.Entries("/ES1/Servers/AS\u20131"));
        frmMain main;
        Form frm = Open(good, 0, out main);
        TextBox cfg = Field<TextBox>(frm, "txtCnfg"), evt = Field<TextBox>(frm, "txtEvt"), trd = Field<TextBox>(frm, "txtTrend");
        // The configuration box is waited on until its text no longer contains "...", while the
        // other two boxes must start with OK.
        XbkFiles.Pump(() => trd.Text.StartsWith("OK") && evt.Text.StartsWith("OK") && !cfg.Text.Contains("..."));
        Assert.StartsWith("OK - Size: ", cfg.Text);
        // the database is read in its own journal mode, not switched to WAL
        ToolTip tip = Field<ToolTip>(frm, "ttInfo");
        // The tooltip is filled separately from the box text, so it needs its own wait.
        XbkFiles.Pump(() => tip.GetToolTip(cfg).Contains("Journal Mode"));
        Assert.Contains("Journal Mode: delete", tip.GetToolTip(cfg));
        main.Close();

        frm = Open(bad, 0, out main);
        cfg = Field<TextBox>(frm, "txtCnfg");
        // For the bad backup the configuration status begins with Warning; clicking the box opens
        // frmSqliteError, whose first control holds the detail text.
        XbkFiles.Pump(() => cfg.Text.StartsWith("Warning"));
        string detail = null;
        WithModal("frmSqliteError", f => { detail = f.Controls[0].Text; f.Close(); }, () => Call(frm, "txtCnfg_Click", cfg, EventArgs.Empty));
        Assert.Contains("QC#29497", detail);
        main.Close();
    }

    /// <summary>
    /// Convert.ToString turns a null cell value into an empty string.
    /// </summary>
    static string Cell(DataGridView g, int row, int col)
    {
        return Convert.ToString(g.Rows[row].Cells[col].Value);
    }

    [Fact]
    public void Servers_FromConfigurationFor1x_FromSystemFilesFor2x_F7F8ToggleColumns()
    {
        string dir = XbkFiles.NewDir();
        frmMain main;
        Form frm = Open(XbkFiles.Zip(Path.Combine(dir, "one.xbk"), XbkFiles.Entries()), 1, out main);
        DataGridView dgv = Field<DataGridView>(frm, "dgv");
        XbkFiles.Pump(() => dgv.Rows.Count > 0);
        // Columns 1 to 5 of the first row come from the ServerLink object in configuration.db:
        // name, address, protocol, port and name again.
        Assert.Equal("/ES1|10.1.2.3|tcp|4444|ES1", string.Join("|", Enumerable.Range(1, 5).Select(i => Cell(dgv, 0, i))));
        // Column 6 holds the ServerLink's GUID converted from Base64 to hex form.
        Assert.Equal(Functions.GuidB64ToGuidHex("RERERERERERERERERERERA"), Cell(dgv, 0, 6));
        bool model = dgv.Columns["colModel"].Visible, guid = dgv.Columns["colGUID"].Visible;
        // OnKeyDown is invoked directly, so the form's key routing does not matter; the assertions
        // compare against the visibility read before, not against a fixed default.
        Call(frm, "OnKeyDown", new KeyEventArgs(Keys.F7));
        Call(frm, "OnKeyDown", new KeyEventArgs(Keys.F8));
        Assert.NotEqual(model, dgv.Columns["colModel"].Visible);
        Assert.NotEqual(guid, dgv.Columns["colGUID"].Visible);
        main.Close();

        string me = "11111111-1111-1111-1111-111111111111", es = "22222222-2222-2222-2222-222222222222", dom = "33333333-3333-3333-3333-333333333333";
        Dictionary<string, byte[]> e = XbkFiles.Entries();
        // Swapping the revision marker from 1.9.2 to 2.0.1 is what makes the window read the
        // System files below instead of configuration.db.
        e.Remove("1.9.2.serverrevision");
        e["2.0.1.serverrevision"] = new byte[0];
        e["System/Names/me"] = Encoding.UTF8.GetBytes(me + "\n");
        e["System/Names/" + me] = Encoding.UTF8.GetBytes("AS1\n");
        e["System/Names/" + es] = Encoding.UTF8.GetBytes("ES1\n");
        e["System/Domains/default_gateway"] = Encoding.UTF8.GetBytes(es + "\n");
        // Each domain entry holds host, port and protocol lines for one server; the ES entry has
        // no port line, yet its expected row shows 4444.
        e["System/Domains/" + dom + "/" + me] = Encoding.UTF8.GetBytes("host=10.0.0.5\nport=443\nprotocol=https\n");
        e["System/Domains/" + dom + "/" + es] = Encoding.UTF8.GetBytes("host=10.0.0.1\nprotocol=http\n");
        e["System/Domains/" + dom + "/owned_by_me"] = new byte[0];
        frm = Open(XbkFiles.Zip(Path.Combine(dir, "two.xbk"), e), 1, out main);
        dgv = Field<DataGridView>(frm, "dgv");
        XbkFiles.Pump(() => dgv.Rows.Count > 1);
        Assert.Equal("/ES1|10.0.0.1|http|4444", string.Join("|", Enumerable.Range(1, 4).Select(i => Cell(dgv, 0, i))));
        // The local server's row gets the path /ES1/Servers/AS1, built from the gateway's name and
        // the name under System/Names/me.
        Assert.Equal("/ES1/Servers/AS1|10.0.0.5|https|443", string.Join("|", Enumerable.Range(1, 4).Select(i => Cell(dgv, 1, i))));
        main.Close();
    }

    [Fact]
    public void Extract_ListsUdtObjectsWithFilters_AndWritesTheChosenOnes()
    {
        string dir = XbkFiles.NewDir();
        frmMain main;
        Form frm = Open(XbkFiles.Zip(Path.Combine(dir, "one.xbk"), XbkFiles.Entries()), 2, out main);
        DataGridView dgv = Field<DataGridView>(frm, "dgv");
        XbkFiles.Pump(() => dgv.Rows.Count > 0);
        Assert.Equal("/ES1/Servers/AS1/Graphics/Graphic1", Cell(dgv, 0, 2));
        // A filter matching nothing leaves no rows once SetFilter runs.
        Field<TextBox>(frm, "txtFilter").Text = "nothing";
        Call(frm, "SetFilter");
        Assert.Equal(0, dgv.Rows.Count);
        Field<TextBox>(frm, "txtFilter").Text = "Graph";
        // Toggling chkTgml reapplies the filter with the current text at once, since no SetFilter
        // call follows; the graphic row shows only while it is checked.
        Field<CheckBox>(frm, "chkTgml").Checked = false;
        Assert.Equal(0, dgv.Rows.Count);
        Field<CheckBox>(frm, "chkTgml").Checked = true;
        Assert.Equal(1, dgv.Rows.Count);

        string outDir = Path.Combine(dir, "out");
        Directory.CreateDirectory(outDir);
        dgv.Rows[0].Selected = true;
        // Presetting the folder dialog's path and starting the worker directly skips the button
        // and the dialog.
        Field<FolderBrowserDialog>(frm, "dlgFolder").SelectedPath = outDir;
        AbortableBackgroundWorker w = Field<AbortableBackgroundWorker>(frm, "bgWorkUdt");
        w.RunWorkerAsync();
        // Waits until the worker is idle and the Extract button is enabled again before reading
        // the output.
        XbkFiles.Pump(() => !w.IsBusy && Field<Button>(frm, "btnExtract").Enabled);
        // The output name is the object path with its leading slash dropped, the other slashes
        // turned into "~", and .tgml added; the content is the text unzipped from the graphic's
        // cdata entry.
        Assert.Equal("<Tgml>g1</Tgml>", File.ReadAllText(Path.Combine(outDir, "ES1~Servers~AS1~Graphics~Graphic1.tgml")));
        main.Close();
    }
}

/// <summary>
/// Tests for the event viewer (tool 3) and the trend log viewer (tool 4), built on the helpers of
/// ToolWindowTests.
/// </summary>
public class HistoryWindowTests : IDisposable
{
    public void Dispose()
    {
        XbkFiles.Cleanup();
    }

    static DataGridView Grid(Form f, string name)
    {
        return ToolWindowTests.Field<DataGridView>(f, name);
    }

    /// <summary>Answers Mono's save dialog: the path goes into its file name box, then Save.</summary>
    internal static void SaveAs(string path, Action open)
    {
        ToolWindowTests.WithModal("DialogForm", f =>
        {
            // The exact type check skips controls derived from ComboBox; the last plain ComboBox
            // on the dialog is taken as the file name box.
            f.Controls.OfType<ComboBox>().Last(c => c.GetType() == typeof(ComboBox)).Text = path;
            f.Controls.OfType<Button>().First(b => b.Text == "Save").PerformClick();
        }, open);
    }

    /// <summary>
    /// Opens the host's filter dialog through its menu handler, lets set change the dialog's
    /// controls, then presses OK.
    /// </summary>
    internal static void Filter(Form host, Action<Form> set)
    {
        ToolWindowTests.WithModal("_Filter", f =>
        {
            set(f);
            ToolWindowTests.Field<Button>(f, "btnOk").PerformClick();
        }, () => ToolWindowTests.Call(host, "filterToolStripMenuItem_Click", null, EventArgs.Empty));
    }

    /// <summary>
    /// Picks the fixed offset option; offset must be one of the strings listed in cboOffset.
    /// </summary>
    internal static void TimeZone(Form host, string offset)
    {
        ToolWindowTests.WithModal("frmHist_TimeZone", f =>
        {
            ToolWindowTests.Field<RadioButton>(f, "optOffset").Checked = true;
            ToolWindowTests.Field<ComboBox>(f, "cboOffset").SelectedItem = offset;
            ToolWindowTests.Field<Button>(f, "btnOk").PerformClick();
        }, () => ToolWindowTests.Call(host, "timeToolStripMenuItem_Click", null, EventArgs.Empty));
    }

    /// <summary>
    /// One string per row for the named column, with null values as empty strings.
    /// </summary>
    static List<string> Column(DataGridView g, string col)
    {
        return g.Rows.Cast<DataGridViewRow>().Select(r => Convert.ToString(r.Cells[col].Value)).ToList();
    }

    [Fact]
    public void EventViewer_ShowsRecords_FilterTimeZoneColumnsAndExport()
    {
        string dir = XbkFiles.NewDir();
        frmMain main;
        Form frm;
        // the record limit comes from the registry
        string key = @"SOFTWARE\Zallanex Electric\EVBETIX xbk Analyzer";
        using (RegistryKey k = Registry.CurrentUser.CreateSubKey(key))
        {
            // The limit is written before the window opens and removed in finally, so it is
            // cleaned up even if opening throws.
            k.SetValue("frmHistEvents_QueryLimit", "2");
        }
        try
        {
            frm = ToolWindowTests.Open(XbkFiles.Zip(Path.Combine(dir, "one.xbk"), XbkFiles.Entries()), 3, out main);
        }
        finally
        {
            using (RegistryKey k = Registry.CurrentUser.OpenSubKey(key, true))
            {
                k.DeleteValue("frmHistEvents_QueryLimit");
            }
        }
        DataGridView dgv = Grid(frm, "dgv");
        // event.db has three records and the limit is 2, so two rows show: Alarm0 at Time and
        // Alarm1 an hour earlier, newest first.
        XbkFiles.Pump(() => dgv.Rows.Count == 2);
        Assert.Equal(new[] { "Alarm0", "Alarm1" }, Column(dgv, "SourceName"));
        // TYPEID 1 is shown by its name from ___lsm_recordtypes, and times are shown in machine
        // local time.
        Assert.Equal("AlarmRecord", Column(dgv, "TYPEID")[0]);
        Assert.Equal("Alarm", Column(dgv, "AlarmState")[0]);
        Assert.Equal(XbkFiles.Time.ToLocalTime().ToString(), Column(dgv, "TimeStamp")[0]);

        // Filter: a number of records, then a date range
        Filter(frm, f =>
        {
            ToolWindowTests.Field<RadioButton>(f, "optRecords").Checked = true;
            ToolWindowTests.Field<NumericUpDown>(f, "numRecords").Value = 1;
        });
        // Waits for the filter menu item to be enabled again before the next filter dialog is
        // opened.
        XbkFiles.Pump(() => dgv.Rows.Count == 1 && ToolWindowTests.Field<ToolStripMenuItem>(frm, "filterToolStripMenuItem").Enabled);
        Filter(frm, f =>
        {
            ToolWindowTests.Field<RadioButton>(f, "optRange").Checked = true;
            // The range covers Time minus 90 to minus 30 minutes: Alarm1 at minus 60 falls inside,
            // while Alarm0 at Time and Alarm2 at minus 120 do not.
            ToolWindowTests.Field<DateTimePicker>(f, "dtStart").Value = XbkFiles.Time.ToLocalTime().AddMinutes(-90);
            ToolWindowTests.Field<DateTimePicker>(f, "dtStop").Value = XbkFiles.Time.ToLocalTime().AddMinutes(-30);
        });
        XbkFiles.Pump(() => Column(dgv, "SourceName").SequenceEqual(new[] { "Alarm1" }) && ToolWindowTests.Field<ToolStripMenuItem>(frm, "filterToolStripMenuItem").Enabled);

        // Time zone: a fixed offset
        TimeZone(frm, "+05:00");
        // With a fixed +05:00 offset, Alarm1's UTC time plus five hours is shown whatever the
        // machine's own zone.
        XbkFiles.Pump(() => Column(dgv, "TimeStamp").FirstOrDefault() == XbkFiles.Time.AddMinutes(-60).AddHours(5).ToString());

        // Columns: only two stay visible
        ToolWindowTests.WithModal("frmHistEvents_Columns", f =>
        {
            CheckedListBox lst = ToolWindowTests.Field<CheckedListBox>(f, "lstColumns");
            for (int i = 0; i < lst.Items.Count; i++) lst.SetItemChecked(i, lst.Items[i].ToString() == "SourceName" || lst.Items[i].ToString() == "UserName");
            ToolWindowTests.Field<Button>(f, "btnOk").PerformClick();
        }, () => ToolWindowTests.Call(frm, "columnsToolStripMenuItem_Click", null, EventArgs.Empty));
        // OrderBy makes the check independent of column order.
        Assert.Equal(new[] { "SourceName", "UserName" }, dgv.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).Select(c => c.Name).OrderBy(n => n));

        // Export CSV through the save dialog
        string csv = Path.Combine(dir, "events.csv");
        SaveAs(csv, () => ToolWindowTests.Call(frm, "exportToolStripMenuItem_Click", null, EventArgs.Empty));
        string sep = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
        // The CSV uses the culture's list separator and holds only the visible columns: a header
        // line and the one filtered row, with newlines normalised to CRLF for the comparison.
        Assert.Equal("SourceName" + sep + "UserName\r\nAlarm1" + sep + "admin", File.ReadAllText(csv).Replace(Environment.NewLine, "\r\n"));
        main.Close();
    }

    [Fact]
    public void TrendLogViewer_SplitTrendDatabaseIsReportedNotRead()
    {
        Dictionary<string, byte[]> e = XbkFiles.Entries();
        // A trend.db.1 entry, here sixteen zero bytes, is enough for the window to report a split
        // database.
        e["db/trend.db.1"] = new byte[16];
        frmMain main;
        Form frm = ToolWindowTests.Open(XbkFiles.Zip(Path.Combine(XbkFiles.NewDir(), "split.xbk"), e), 4, out main);
        ToolStripStatusLabel status = ToolWindowTests.Field<ToolStripStatusLabel>(frm, "lblStatus");
        // Waits until the configuration worker is idle and the status reports the split.
        XbkFiles.Pump(() => !ToolWindowTests.Field<AbortableBackgroundWorker>(frm, "bgWorkCfg").IsBusy && status.Text.StartsWith("Db split in 2 files"));
        // the window is done with the list: it has none, and it went through to the end
        Assert.Equal(0, Grid(frm, "dgv").Rows.Count);
        Assert.False(ToolWindowTests.Field<bool>(frm, "working"));
        main.Close();
    }

    [Fact]
    public void TrendLogViewer_ListsLogs_ShowsSamples_FilterTimeZoneAndExport()
    {
        string dir = XbkFiles.NewDir();
        frmMain main;
        Form frm = ToolWindowTests.Open(XbkFiles.Tar(Path.Combine(dir, "one.xbk"), XbkFiles.Entries()), 4, out main);
        DataGridView dgv = Grid(frm, "dgv"), values = Grid(frm, "dgvValues");
        XbkFiles.Pump(() => dgv.Rows.Count == 2);
        string hex = Functions.GuidB64ToGuidHex(XbkFiles.LogGuid);
        // Each log row holds the path, the type name, the hex GUID and the table name derived from
        // that GUID.
        Assert.Equal("/ES1/Servers/AS1/Trends/Log1|TLog|" + hex + "|" + Functions.TrendGuidToTableName(hex),
            string.Join("|", dgv.Rows[0].Cells.Cast<DataGridViewCell>().Select(c => c.Value)));
        Assert.Equal("ManualTLog", dgv.Rows[1].Cells[1].Value);

        dgv.Rows[0].Selected = true;
        // Selecting the first log loads its four records, newest first: samples 20.5, 21.5 and
        // 22.5 at Time, minus 15 and minus 30 minutes, then the event record at minus 60, which
        // has no value.
        XbkFiles.Pump(() => values.Rows.Count == 4);
        Assert.Equal(new[] { "20.5", "21.5", "22.5", "" }, Column(values, "Value"));
        Assert.Equal(new[] { "Value", "Value", "Value", "Event" }, Column(values, "RecordType"));
        Assert.Equal("Log cleared", Column(values, "Information")[3]);
        Assert.Equal(XbkFiles.Time.ToLocalTime().ToString(), Column(values, "TimeStamp")[0]);

        Filter(frm, f =>
        {
            ToolWindowTests.Field<RadioButton>(f, "optRecords").Checked = true;
            ToolWindowTests.Field<NumericUpDown>(f, "numRecords").Value = 2;
        });
        XbkFiles.Pump(() => values.Rows.Count == 2);
        TimeZone(frm, "+05:00");
        // The first sample's UTC time plus five hours.
        XbkFiles.Pump(() => values.Rows.Count == 2 && Column(values, "TimeStamp")[0] == XbkFiles.Time.AddHours(5).ToString());

        string sep = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
        string csv = Path.Combine(dir, "log1.csv");
        SaveAs(csv, () => ToolWindowTests.Call(frm, "exportToolStripMenuItem_Click", null, EventArgs.Empty));
        Assert.StartsWith("TimeStamp" + sep + "Value" + sep + "RecordType" + sep + "Information", File.ReadAllText(csv));

        // several logs: one file per log, named by its path, in the chosen folder
        string outDir = Path.Combine(dir, "logs");
        Directory.CreateDirectory(outDir);
        // Row 0 stays selected, so two logs are now selected, which makes export ask for a folder
        // rather than a file.
        dgv.Rows[1].Selected = true;
        ToolWindowTests.Field<FolderBrowserDialog>(frm, "dlgExportFolder").SelectedPath = outDir;
        ToolWindowTests.WithModal("DialogForm", f => f.Controls.OfType<Button>().First(b => b.Text == "OK").PerformClick(),
            () => ToolWindowTests.Call(frm, "exportToolStripMenuItem_Click", null, EventArgs.Empty));
        XbkFiles.Pump(() => ToolWindowTests.Field<ToolStripMenuItem>(frm, "exportToolStripMenuItem").Enabled);
        // In this file name the leading "~" from the path is kept and no extension is added.
        string[] lines = File.ReadAllLines(Path.Combine(outDir, "~ES1~Servers~AS1~Trends~Log2"));
        // Three lines, read as a header plus two records, matching the two-record filter set
        // earlier.
        Assert.Equal(3, lines.Length);
        // This row's time is expected in machine local time, not in the +05:00 offset.
        Assert.StartsWith(XbkFiles.Time.ToLocalTime() + sep + "20.5" + sep, lines[1]);
        Assert.True(File.Exists(Path.Combine(outDir, "~ES1~Servers~AS1~Trends~Log1")));
        main.Close();
    }
}
