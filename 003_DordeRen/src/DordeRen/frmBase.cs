/*
 * Loads a trace log chosen by browsing or by dropping a file, parses it, and shows every telegram
 * as one row of a filterable grid. SetFileInfo hands the path to Analyze, which reads the log,
 * builds the device list and calls RenderResult; RenderResult fills one DataTable and binds its
 * default view through a BindingSource. Later settings changes call either SetFilter, which
 * rewrites the BindingSource filter, or RenderResult, which rebuilds all rows. The shared working
 * flag makes event handlers skip their work while controls are changed from code. EnblDsbl locks
 * and unlocks the inputs around each step.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using EVBETIX;

using DordeRen.Properties;
namespace DordeRen
{
  /// <summary>
  /// Form of Base
  /// </summary>
  public class frmBase : Form
  {
    /// <summary>
    /// Handels trace logfile
    /// </summary>
    TraceLogReader tlr;
    /// <summary>
    /// Handle Lon Works devices
    /// </summary>
    LonWorks lw;
    /// <summary>
    /// Holds currently selected device
    /// </summary>
    LonWorks.LonWorksDevice lwdf;
    /// <summary>
    /// Holds instance of frmMessageFilter
    /// </summary>
    frmMessageFilter frmmf;
    /// <summary>
    /// Holds message filter list
    /// </summary>
    List<string> messageFilter;
    /// <summary>
    /// Holds lacnet message filter list
    /// </summary>
    List<string> lacNetFilter;

    /// <summary>
    /// Exposes the list that SetFilter matches against the Code and ReplyTo columns. ResetFilter
    /// clears whatever list is held here, so a list assigned through the setter is the one emptied
    /// on the next analysis.
    /// </summary>
    public List<string> MessageFilter
    {
      get
      {
        return messageFilter;
      }
      set
      {
        messageFilter = value;
      }
    }
    /// <summary>
    /// All LACNET filter items
    /// </summary>
    public List<string> LacNetFilter
    {
      // Read by SetFilter to match the LacNet column; ResetFilter clears it before each analysis.
      get
      {
        return lacNetFilter;
      }
      set
      {
        lacNetFilter = value;
      }
    }
    /// <summary>
    /// Carries server info
    /// </summary>
    string serverInfo;
    /// <summary>
    /// data table which will contain the decoded logs
    /// </summary>
    DataTable dt;
    /// <summary>
    /// Controls the databindings 
    /// </summary>
    BindingSource bs;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col00;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col01;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col02;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col03;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col04;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col05;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col06;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col07;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col08;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col09;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col10;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col11;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col12;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col13;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col14;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col15;
    /// <summary>
    /// Column width cache
    /// </summary>
    int col16;
    /// <summary>
    /// Carry background image
    /// </summary>
    Image tx;
    /// <summary>
    /// Carry background image
    /// </summary>
    Image rx;
    /// <summary>
    /// Carry background image
    /// </summary>
    Image err;
    /// <summary>
    /// Carry background image
    /// </summary>
    Image xx;
    /// <summary>
    /// Bytes of images
    /// </summary>
    byte[] txByte;
    /// <summary>
    /// Bytes of images
    /// </summary>
    byte[] rxByte;
    /// <summary>
    /// Bytes of images
    /// </summary>
    byte[] errByte;
    /// <summary>
    /// Bytes of images
    /// </summary>
    byte[] xxByte;
    /// <summary>
    /// Flag indicating that one process is running
    /// </summary>
    bool working;
    /// <summary>
    /// Flag holding the current enabled state of the controls
    /// </summary>
    bool enblCurrent;
    /// <summary>
    /// Flag indicating that device selection is enabled
    /// </summary>
    bool enblDevices;
    /// <summary>
    /// Hold csv delimiter
    /// </summary>
    string csvDelim;
    /// <summary>
    /// Holds current selected dgv row
    /// </summary>
    int selIdx = -1;

    private System.ComponentModel.IContainer components;
    internal System.Windows.Forms.GroupBox grpFile;
    internal System.Windows.Forms.Button btnBrowse;
    internal System.Windows.Forms.Label Label1;
    internal System.Windows.Forms.TextBox txtFile;
    private System.Windows.Forms.MenuStrip menuStrip1;
    private System.Windows.Forms.StatusStrip statusStrip1;
    private System.Windows.Forms.ToolStripStatusLabel lblStatus;
    internal System.Windows.Forms.GroupBox GroupBox1;
    internal System.Windows.Forms.DataGridView dgvResult;
    private System.Windows.Forms.OpenFileDialog dlgOpenFile;
    private System.Windows.Forms.GroupBox grpSettings;
    private System.Windows.Forms.GroupBox grpFilter;
    private System.Windows.Forms.ComboBox cbxTimeZone;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.CheckBox chkPacketContent;
    private System.Windows.Forms.CheckBox chkTelegramId;
    private System.Windows.Forms.Label lblDevice;
    private System.Windows.Forms.ComboBox cbxDevices;
    private System.Windows.Forms.ToolStripMenuItem communicationStatisticsToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem exportResultToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem aboutToolStripMenuItem;
    private System.Windows.Forms.SaveFileDialog dlgExport;
    private System.Windows.Forms.Button btnMessage;
    private System.Windows.Forms.CheckBox chkLinked;
    private System.Windows.Forms.CheckBox chkCmp;
    private System.Windows.Forms.CheckBox chkNv;

    /// <summary>
    ///  Constructor
    /// </summary>
    public frmBase()
    {
      InitializeComponent();
      // The size set by InitializeComponent becomes the smallest size the user can shrink the form
      // to.
      MinimumSize = Size;
      Text = Text + " - " + String.Format("Version {0}", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString());
      SetCsvDelim();
      GetTimeZones();

      // The four resource images are kept as Image objects and also saved once as PNG byte arrays
      // below.
      tx = Resources.tx;
      rx = Resources.rx;
      err = Resources.err;
      xx = Resources.xx;

      // Each byte array is made once and reused as the cell value for every row's Tx/Rx and Error
      // columns. ByteToString later tells them apart by reference, so these fields must not be
      // rebuilt after rows are filled.
      MemoryStream ms = new MemoryStream();
      tx.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
      txByte = ms.ToArray();

      ms = new MemoryStream();
      rx.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
      rxByte = ms.ToArray();

      ms = new MemoryStream();
      err.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
      errByte = ms.ToArray();

      ms = new MemoryStream();
      xx.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
      xxByte = ms.ToArray();

      // enblCurrent starts true so that the first EnblDsbl(false) call really disables the
      // controls instead of returning early.
      enblCurrent = true;
      // Both lists are created here so ResetFilter can clear them without a null check.
      messageFilter = new List<string>();
      lacNetFilter = new List<string>();
    }
    /// <summary>
    /// Draws background
    /// </summary>
    /// <param name="e"></param>
    protected override void OnLayout(LayoutEventArgs e)
    {
      try
      {
        base.OnLayout(e);

        // The gradient is rebuilt only when the client size has changed; a bitmap of equal size is
        // kept and the method returns.
        if (BackgroundImage != null)
        {

          if ((BackgroundImage.Size.Equals(ClientSize)))
          {
            return;
          }

          // The old bitmap is disposed before it is replaced, so each resize does not leave an
          // undisposed bitmap behind.
          BackgroundImage.Dispose();
          BackgroundImage = null;
        }

        Rectangle gradientRectangle = new Rectangle(new Point(0, 0), ClientSize);
        // The bitmap covers exactly the client area, so the next layout at the same size hits the
        // early return above.
        Bitmap bm = new Bitmap(ClientSize.Width, ClientSize.Height);

        using (Graphics gfx = Graphics.FromImage(bm))
        {
          using (LinearGradientBrush linearGradientBrush = new LinearGradientBrush(
                    gradientRectangle, ControlPaint.LightLight(BackColor), BackColor, LinearGradientMode.Horizontal))
          {
            // A triangular blend with focus 0.0 puts the peak of the blend at the left edge, so
            // the colour runs one way across the full width instead of going out and back.
            linearGradientBrush.SetBlendTriangularShape(0.0f);
            gfx.FillRectangle(linearGradientBrush, gradientRectangle);
          }
        }
        BackgroundImage = bm;
      }
      catch (Exception err)
      {
        // Any failure while drawing is only written to the console; the form then keeps whatever
        // background it has.
        System.Console.Write(err.Message);
      }
    }
    /// <summary>
    /// Handles selectionchanged - Highlights rows, if linked selection is enabled
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dgvResult_SelectionChanged(object sender, EventArgs e)
    {
      // Skipped while rows are being rebuilt or filtered, and when linked highlighting is off.
      if (working || !chkLinked.Checked)
      {
        return;
      }

      string trans;

      // With exactly one row selected, its TransactionId is the key to match. With no selection or
      // several, the key is the empty string, so only rows whose TransactionId is empty get the
      // highlight.
      if (dgvResult.SelectedRows.Count == 1)
      {
        trans = dgvResult.SelectedRows[0].Cells["TransactionId"].Value.ToString();

      }
      else
      {
        trans = "";
      }

      // Every row is repainted, so a row highlighted for an earlier selection goes back to the
      // window colour when it no longer matches.
      foreach (DataGridViewRow row in dgvResult.Rows)
      {

        if (row.Cells["TransactionId"].Value.ToString() == trans)
        {
          row.DefaultCellStyle.BackColor = SystemColors.GradientInactiveCaption;
        }
        else
        {
          row.DefaultCellStyle.BackColor = SystemColors.Window;
        }
      }
    }
    /// <summary>
    /// Handels chkLinked checkedchanged
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void chkLinked_CheckedChanged(object sender, EventArgs e)
    {
      // Turning linking off clears all highlights at once; turning it on changes nothing until the
      // selection next changes.
      if (!chkLinked.Checked)
      {
        foreach (DataGridViewRow row in dgvResult.Rows)
        {
          row.DefaultCellStyle.BackColor = SystemColors.Window;
        }
      }
    }
    /// <summary>
    /// Resets filter for new analyze
    /// </summary>
    private void ResetFilter()
    {
      // Clears the old view's filter so the reused DataTable does not carry the previous file's
      // filter.
      if (dt != null)
      {
        dt.DefaultView.RowFilter = "";
      }

      // A fresh BindingSource drops the old filter and data binding; RenderResult binds it again
      // to the table view.
      bs = null;
      bs = new BindingSource();
      messageFilter.Clear();
      lacNetFilter.Clear();
      // These assignments raise the CheckedChanged handlers, but Analyze has already set working,
      // so the handlers skip SetFilter here.
      chkNv.Checked = false;
      chkCmp.Checked = false;
      lwdf = null;
      // The filter dialog is rebuilt for each analysis and handed this form.
      frmmf = new frmMessageFilter(this);
    }
    /// <summary>
    /// Creates the data table which will hold the results
    /// </summary>
    private void CreateDataTable()
    {
      // The schema and default widths are made only on the first run. Later runs keep the schema
      // and only remove rows, so the widths saved by SaveDataGridSizes survive.
      if (dt == null)
      {
        dt = new DataTable();
        // Column order matters: RenderResult adds row values in this exact order,
        // SaveDataGridSizes reads widths by index 0 to 16, and GetSummary reads the ID from cell
        // 0.
        dt.Columns.Add("ID", System.Type.GetType("System.Int32"));
        dt.Columns.Add("Time Stamp", System.Type.GetType("System.String"));
        dt.Columns.Add("Tx/Rx", System.Type.GetType("System.Byte[]"));
        dt.Columns.Add("TransactionId", System.Type.GetType("System.String"));
        dt.Columns.Add("Device", System.Type.GetType("System.String"));
        dt.Columns.Add("Subnet", System.Type.GetType("System.Int32"));
        dt.Columns.Add("Node", System.Type.GetType("System.Int32"));
        dt.Columns.Add("Type", System.Type.GetType("System.String"));
        dt.Columns.Add("Service", System.Type.GetType("System.String"));
        dt.Columns.Add("Error", System.Type.GetType("System.Byte[]"));
        dt.Columns.Add("Code", System.Type.GetType("System.String"));
        dt.Columns.Add("ReplyTo", System.Type.GetType("System.String"));
        dt.Columns.Add("LacNet", System.Type.GetType("System.String"));
        dt.Columns.Add("Message", System.Type.GetType("System.String"));
        dt.Columns.Add("Content", System.Type.GetType("System.String"));
        dt.Columns.Add("Data", System.Type.GetType("System.String"));
        dt.Columns.Add("LogLineNumber", System.Type.GetType("System.Int32"));

        // Default widths in table order; col00 goes with ID, col16 with LogLineNumber.
        col00 = 40;
        col01 = 150;
        col02 = 45;
        col03 = 90;
        col04 = 90;
        col05 = 50;
        col06 = 50;
        col07 = 50;
        col08 = 50;
        col09 = 50;
        col10 = 50;
        col11 = 50;
        col12 = 50;
        col13 = 200;
        col14 = 300;
        col15 = 400;
        col16 = 100;
      }
      else
      {
        // Rows are removed but the columns stay, so the grid later rebinds to the same schema.
        dt.Rows.Clear();
      }

    }
    /// <summary>
    /// Saves column width in cache
    /// </summary>
    private void SaveDataGridSizes()
    {
      // Widths are read by position, so once the grid has any columns it must have all 17 in table
      // order. Analyze calls this before it clears the columns, so the user's widths are kept.
      if (dgvResult.Columns.Count > 0)
      {
        col00 = dgvResult.Columns[0].Width;
        col01 = dgvResult.Columns[1].Width;
        col02 = dgvResult.Columns[2].Width;
        col03 = dgvResult.Columns[3].Width;
        col04 = dgvResult.Columns[4].Width;
        col05 = dgvResult.Columns[5].Width;
        col06 = dgvResult.Columns[6].Width;
        col07 = dgvResult.Columns[7].Width;
        col08 = dgvResult.Columns[8].Width;
        col09 = dgvResult.Columns[9].Width;
        col10 = dgvResult.Columns[10].Width;
        col11 = dgvResult.Columns[11].Width;
        col12 = dgvResult.Columns[12].Width;
        col13 = dgvResult.Columns[13].Width;
        col14 = dgvResult.Columns[14].Width;
        col15 = dgvResult.Columns[15].Width;
        col16 = dgvResult.Columns[16].Width;
      }
    }

    /// <summary>
    /// Sets column width to cached columns
    /// </summary>
    private void ResizeDataGrid()
    {
      // Programmatic sort mode means clicking a header does not reorder rows, so the view keeps
      // table order. GetSummary depends on that when it takes the first and last rows as the
      // earliest and latest telegrams.
      DataGridViewColumnSortMode sort = DataGridViewColumnSortMode.Programmatic;
      DataGridViewTriState resize = DataGridViewTriState.True;
      DataGridViewContentAlignment left = DataGridViewContentAlignment.MiddleLeft;
      DataGridViewContentAlignment middle = DataGridViewContentAlignment.MiddleCenter;
      DataGridViewContentAlignment right = DataGridViewContentAlignment.MiddleRight;

      SetColumn("ID", sort, resize, col00, right, chkTelegramId.Checked);
      SetColumn("Time Stamp", sort, resize, col01, left, true);
      SetColumn("Tx/Rx", sort, resize, col02, middle, true);
      // TransactionId, ReplyTo and LacNet stay hidden; their values are still used for linked
      // highlighting and for SetFilter.
      SetColumn("TransactionId", sort, resize, col03, left, false);
      // Either the Device column or the Subnet and Node pair is shown, chosen by whether the
      // parsed log reports subnet and node addresses.
      SetColumn("Device", sort, resize, col04, left, !lw.ContainsSubnetNode);
      SetColumn("Subnet", sort, resize, col05, right, lw.ContainsSubnetNode);
      SetColumn("Node", sort, resize, col06, right, lw.ContainsSubnetNode);
      SetColumn("Type", sort, resize, col07, left, true);
      SetColumn("Service", sort, resize, col08, left, true);
      SetColumn("Error", sort, resize, col09, middle, true);
      SetColumn("Code", sort, resize, col10, right, true);
      SetColumn("ReplyTo", sort, resize, col11, right, false);
      SetColumn("LacNet", sort, resize, col12, right, false);
      SetColumn("Message", sort, resize, col13, left, true);
      SetColumn("Content", sort, resize, col14, left, true);
      // ID, LogLineNumber and Data take their visibility from the checkboxes, so a rebuilt grid
      // matches what the checkboxes show.
      SetColumn("Data", sort, resize, col15, left, chkPacketContent.Checked);
      SetColumn("LogLineNumber", sort, resize, col16, right, chkTelegramId.Checked);
    }
    /// <summary>
    /// Sets column style
    /// </summary>
    /// <param name="Column">Sets Column</param>
    /// <param name="SortMode">Sets sort mode</param>
    /// <param name="Resizable">Sets resizable boolean</param>
    /// <param name="Width">Sets column width</param>
    /// <param name="Alignment">Sets column alignment</param>
    /// <param name="Visible">Sets column visibility</param>
    private void SetColumn(string Column, DataGridViewColumnSortMode SortMode, DataGridViewTriState Resizable, int Width, DataGridViewContentAlignment Alignment, bool Visible)
    {
      DataGridViewColumn col;
      // Columns are looked up by name, so this works no matter where the user has dragged a
      // column.
      col = dgvResult.Columns[Column];
      col.SortMode = SortMode;
      col.Resizable = Resizable;
      col.Width = Width;
      col.DefaultCellStyle.Alignment = Alignment;
      col.Visible = Visible;
    }
    /// <summary>
    /// Gets and sets csv delimiter from CurrentCulture
    /// </summary>
    private void SetCsvDelim()
    {

      // The current culture's list separator is used, e.g. "," under en-US and ";" under de-DE.
      csvDelim = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
    }
    /// <summary>
    /// Exports a datagrid as csv file
    /// </summary>
    /// <param name="gridIn"></param>
    /// <param name="dlg"></param>
    private void ExportToCsv(DataGridView gridIn, SaveFileDialog dlg)
    {
      // A cancelled dialog writes nothing, and so does a grid with no rows.
      if (dlg.ShowDialog() == DialogResult.OK)
      {
        string filename = dlg.FileName;


        if (gridIn.RowCount > 0)
        {
          string strValue = "";
          DataGridViewRow dr = new DataGridViewRow();
          StreamWriter sw = new StreamWriter(filename);

          for (int Colinc = 0; Colinc <= gridIn.Columns.Count - 1; Colinc++)
          {

            // Headers are written in column index order, not the order the user sees after
            // dragging columns, and hidden columns are included.
            if (Colinc > 0)
            {
              sw.Write(csvDelim);
            }

            string str = gridIn.Columns[Colinc].HeaderText;

            // The header "ID" is written as "RowID"; all other headers are written unchanged.
            if (str == "ID")
            {
              str = "RowID";
            }
            sw.Write(str);
          }

          sw.WriteLine();

          // Rows come from the grid, so only rows that pass the current filter are exported. The
          // line break is written before each row after the first, so the file does not end with
          // an empty line.
          for (int rCount = 0; rCount <= gridIn.Rows.Count - 1; rCount++)
          {

            if (rCount > 0)
            {
              sw.WriteLine();
            }

            dr = gridIn.Rows[rCount];

            for (int cCount = 0; cCount <= gridIn.Columns.Count - 1; cCount++)
            {

              if (cCount > 0)
              {
                sw.Write(csvDelim);
              }

              // Byte array cells hold the status images and are written as the text marks from
              // ByteToString.
              if (dr.Cells[cCount].Value.GetType().Name == "Byte[]")
              {
                strValue = ByteToString((byte[])dr.Cells[cCount].Value);
              }
              else
              {
                strValue = dr.Cells[cCount].Value.ToString();
                // Double quotes are removed first, so wrapping a value that contains the delimiter
                // in quotes cannot produce an unbalanced quote.
                strValue = strValue.Replace("\"", "");

                if (strValue.Contains(csvDelim))
                {
                  strValue = "\"" + strValue + "\"";
                }

                // Line breaks inside a value become a single "\n", so a value that was multi-line
                // still sits inside its quoted field or row.
                strValue = strValue.Replace(System.Environment.NewLine, "\n");
              }

              sw.Write(strValue);
            }
          }

          sw.Close();
        }
      }

      // Put back to the same default file name set in InitializeComponent, whether or not anything
      // was saved.
      dlg.FileName = "EVBETIX Lon Decoder";
    }
    /// <summary>
    /// Gets time zones in hh:mm fomat
    /// </summary>
    private void GetTimeZones()
    {
      // The working flag stops cbxTimeZone_SelectedIndexChanged from re-rendering while the list
      // is filled and the first item is selected.
      working = true;
      ReadOnlyCollection<TimeZoneInfo> tzc = TimeZoneInfo.GetSystemTimeZones();
      // Index 0 is UTC and index 1 is Local; GetTimeStamp relies on these two positions, and every
      // fixed offset follows from index 2 on.
      cbxTimeZone.Items.Add("UTC");
      cbxTimeZone.Items.Add("Local");

      foreach (TimeZoneInfo name in tzc)
      {
        string zone = name.BaseUtcOffset.ToString();
        // Cuts off the seconds: "05:30:00" becomes "05:30" and "-03:00:00" becomes "-03:00".
        zone = zone.Substring(0, zone.LastIndexOf(":"));

        // Offsets that are all zeros, such as "00:00", are skipped because UTC is already in the
        // list.
        if (string.IsNullOrEmpty(zone.Replace(":", "").Replace("0", "").Replace(" ", "")))
        {
          continue;
        }
        else
        {
          // Positive offsets get a leading "+", e.g. "05:30" becomes "+05:30"; negative ones
          // already start with "-".
          if (!zone.Contains("-"))
          {
            zone = "+" + zone;
          }

          // Many system zones share an offset, so each offset string appears only once, in the
          // order the system lists zones.
          if (!cbxTimeZone.Items.Contains(zone))
          {
            cbxTimeZone.Items.Add(zone);
          }
        }
      }
      // Local is the starting choice.
      cbxTimeZone.SelectedIndex = 1;
      working = false;
    }
    /// <summary>
    /// Returns timestap according to CurrentCUlture and selected zone
    /// </summary>
    /// <param name="ts">Input DateTime holding local time</param>
    /// <returns></returns>
    private string GetTimeStamp(DateTime ts)
    {
      // Index 0 (UTC) leaves the value as it is; index 1 converts it with ToLocalTime; any higher
      // index adds the listed fixed offset.
      if (cbxTimeZone.SelectedIndex == 1)//Local
      {
        ts = ts.ToLocalTime();
      }
      else if (cbxTimeZone.SelectedIndex > 1)
      {
        int hour;
        int min;
        string zone = cbxTimeZone.SelectedItem.ToString();

        // Hours keep their sign from the string, while minutes are parsed without it. For
        // "-03:30", hour is -3 and min is 30, which the next step makes -30.
        hour = Convert.ToInt32(zone.Replace("+", "").Split(':')[0]);
        min = Convert.ToInt32(zone.Replace("+", "").Split(':')[1]);

        // A negative zone subtracts the minutes too: "-03:30" shifts by -3 h -30 min, and "+05:45"
        // shifts by +5 h +45 min.
        if (zone.StartsWith("-"))
        {
          min = -min;
        }

        ts = ts.AddHours(hour);
        ts = ts.AddMinutes(min);
      }

      System.Globalization.DateTimeFormatInfo dt = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat;
      // Milliseconds are added to the culture's long time pattern; under en-US this gives
      // "M/d/yyyy h:mm:ss.fff tt".
      string fmt = dt.ShortDatePattern + " " + dt.LongTimePattern.Replace("ss", "ss.fff");
      return ts.ToString(fmt);
    }

    /// <summary>
    /// Builds the status bar text from the rows now visible. It takes the ID in cell 0 of the first
    /// and last rows and looks up those telegrams' time stamps in the parsed list. For visible IDs
    /// 12 to 40, the span is the time of telegram 40 minus that of telegram 12.
    /// </summary>
    private string GetSummary()
    {
      if (dgvResult.Rows.Count > 0)
      {
        int start = (int)dgvResult.Rows[0].Cells[0].Value;
        int end = (int)dgvResult.Rows[dgvResult.Rows.Count - 1].Cells[0].Value;

        DateTime firstTime = new DateTime();
        DateTime lastTime = new DateTime();

        // The search stops as soon as the last visible ID is found, since the first ID comes
        // earlier in the list.
        List<LonWorks.LonWorksTelegram> lw = this.lw.LonWorksTelegrams;

        for (int i = 0; i <= lw.Count(); i++)
        {

          if (lw[i].TelegramId == start)
          {
            firstTime = lw[i].TimeStamp;
          }

          if (lw[i].TelegramId == end)
          {
            lastTime = lw[i].TimeStamp;
            break;
          }
        }

        // The time span is taken from the raw time stamps; only the printed First and Last values
        // pass through the selected zone.
        TimeSpan diff = lastTime - firstTime;

        return "Done - " + dgvResult.Rows.Count.ToString() + " rows - " +
                           "First: " + this.GetTimeStamp(firstTime) + " - " +
                           "Last: " + this.GetTimeStamp(lastTime) + " - " +
                           "Time span: " + diff.ToString() + this.serverInfo;
      }
      else
      {
        // serverInfo is added in both branches, so the server type shows even when no rows are
        // left.
        return "Done - no parsable data found" + serverInfo;
      }
    }

    /// <summary>
    /// Unlike GetSummary, uses the first and last parsed telegrams regardless of any filter, for
    /// the statistics dialog. Returns an empty string when the table has no rows.
    /// </summary>
    private string GetSummaryAll()
    {
      if (dt.Rows.Count > 0)
      {
        DateTime firstTime = new DateTime();
        DateTime lastTime = new DateTime();

        List<LonWorks.LonWorksTelegram> lw = this.lw.LonWorksTelegrams;

        firstTime = lw[0].TimeStamp;
        lastTime = lw[lw.Count - 1].TimeStamp;

        TimeSpan diff = lastTime - firstTime;

        return "First: " + this.GetTimeStamp(firstTime) + " - " +
        "Last: " + this.GetTimeStamp(lastTime) + " - " +
        "Time span: " + diff.ToString();
      }
      else
      {
        return "";
      }

    }


    /// <summary>
    /// Returns one of the shared arrays made in the constructor, chosen by the exact strings "Tx"
    /// and "Rx"; any other direction gets xxByte.
    /// </summary>
    private byte[] TxRxToBytes(LonWorks.LonWorksTelegram lwt)
    {
      if (lwt.Direction == "Tx")
      {
        return txByte;
      }
      else if (lwt.Direction == "Rx")
      {
        return rxByte;
      }
      else
      {
        return xxByte;
      }
    }
    /// <summary>
    /// Rows with an error get errByte; all others share xxByte, which ByteToString turns into an
    /// empty string.
    /// </summary>
    private byte[] ErrorToBytes(LonWorks.LonWorksTelegram lwt)
    {
      if (lwt.Error)
      {
        return errByte;
      }
      else
      {
        return xxByte;
      }
    }
    /// <summary>
    /// Converts the constants back
    /// </summary>
    /// <param name="img"></param>
    /// <returns></returns>
    private string ByteToString(byte[] img)
    {
      // The comparisons are by reference, so a match needs the cell to hold the same array
      // instance as one of the fields. An array with equal bytes but a different instance falls to
      // the last branch and gives an empty string.
      if (img == txByte)
      {
        return "-->";
      }
      else if (img == rxByte)
      {
        return "<--";
      }
      else if (img == xxByte)
      {
        return "";
      }
      else if (img == errByte)
      {
        return "X";
      }
      else
      {
        return "";
      }
    }

    /// <summary>
    /// The drag is accepted only for exactly one file ending in .log or .txt, in any letter case;
    /// anything else shows the no-drop cursor.
    /// </summary>
    private void txtFile_DragEnter(object sender, DragEventArgs e)
    {
      if (e.Data.GetDataPresent(DataFormats.FileDrop))
      {
        string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);

        if (files.Length != 1)
        {
          e.Effect = DragDropEffects.None;
        }
        else
        {
          if (files[0].ToLower().EndsWith(".log") || files[0].ToLower().EndsWith(".txt"))
          {
            e.Effect = DragDropEffects.Copy;
          }
          else
          {
            e.Effect = DragDropEffects.None;
          }

        }
      }
      else
      {
        e.Effect = DragDropEffects.None;
      }
    }

    /// <summary>
    /// Repeats the DragEnter check on every move so the cursor effect stays consistent while
    /// dragging.
    /// </summary>
    private void txtFile_DragOver(object sender, DragEventArgs e)
    {
      if (e.Data.GetDataPresent(DataFormats.FileDrop))
      {
        string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);

        if (files.Length != 1)
        {
          e.Effect = DragDropEffects.None;
        }
        else
        {
          if (files[0].ToLower().EndsWith(".log") || files[0].ToLower().EndsWith(".txt"))
          {
            e.Effect = DragDropEffects.Copy;
          }
          else
          {
            e.Effect = DragDropEffects.None;
          }

        }
      }
      else
      {
        e.Effect = DragDropEffects.None;
      }
    }

    private void txtFile_DragDrop(object sender, DragEventArgs e)
    {
      string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);

      // Each dropped file with a matching extension starts a full analysis; DragEnter and DragOver
      // allow only one file, so normally this runs once.
      foreach (string file in files)
      {
        if (file.ToLower().EndsWith(".log") || file.ToLower().EndsWith(".txt"))
        {
          SetFileInfo(file);
        }
      }
    }

    private void btnBrowse_Click(object sender, EventArgs e)
    {
      // Clearing the name stops the dialog from preselecting the previous file.
      dlgOpenFile.FileName = "";

      if (dlgOpenFile.ShowDialog() == DialogResult.OK)
      {
        SetFileInfo(dlgOpenFile.FileName);
      }
    }

    private void SetFileInfo(string path)
    {
      txtFile.Text = path;
      // A new reader is made for each file, so nothing carries over from the last file read.
      tlr = new TraceLogReader(path);
      this.Analyze();
    }

    private void Analyze()
    {
      // working stays set for the whole run so the handlers raised by ResetFilter and SetDevices
      // do not filter or re-render halfway through.
      working = true;
      try
      {
        this.EnblDsbl(false);
        // Widths must be saved before the columns are cleared below, or the user's widths would be
        // lost.
        this.SaveDataGridSizes();
        this.ResetFilter();
        this.dgvResult.DataSource = null;
        // Drops the image columns that RenderResult adds under Mono, so they are made again in place.
        this.dgvResult.Columns.Clear();
        this.selIdx = -1;

        lblStatus.Text = "Parsing file...";
        this.Refresh();

        // A failed read or parse throws, so the catch shows the reader's or parser's LastError
        // under a marker naming the step.
        if (!tlr.ReadTraceLog("nsp.pin.lon.comm.Log"))
        {
          throw new Exception("#ReadTraceLog#\n\n" + tlr.LastError);
        }

        // Server details are added to the status text only when the log gave a server type.
        if (tlr.ServerType != "")
        {
          this.serverInfo = " - Server: " + tlr.ServerType + " " + tlr.ServerVersion;
        }

        // The parser reads from the same reader that has just loaded the file.
        lw = new LonWorks(tlr);

        if (!lw.ParseLonWorksLines())
        {
          throw new Exception("#ParseLines#\n\n" + lw.LastError);
        }

        // Devices are listed before RenderResult, so SetFilter already sees the combo box state
        // when the table is bound.
        this.SetDevices();

        this.RenderResult();
      }
      catch (Exception err)
      {
        // On failure the controls are unlocked here, since RenderResult, which would otherwise
        // unlock them, did not run.
        MessageBox.Show(err.Message, "Error processing file", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        this.EnblDsbl(true);
      }
      working = false;
    }
    /// <summary>
    /// Enables and disables used controls
    /// </summary>
    /// <param name="enbl"></param>
    private void EnblDsbl(bool enbl)
    {
      //Do nothing if already enabled/disabled
      if (enblCurrent == enbl)
      {
        // Repeated calls with the same state return at once, so the many paired calls across the
        // handlers cost little.
        return;
      }

      enblCurrent = enbl;

      grpFile.Enabled = enbl;
      grpSettings.Enabled = enbl;
      grpFilter.Enabled = enbl;

      if (enbl)
      {
        // The device box is unlocked only when SetDevices found more than one device.
        cbxDevices.Enabled = enblDevices;
        cbxDevices.Refresh();
      }
      else
      {
        cbxDevices.Enabled = enbl;
        cbxDevices.Refresh();

      }

      chkNv.Enabled = enbl;
      chkCmp.Enabled = enbl;
      btnMessage.Enabled = enbl;

      // While a parsed log has no telegrams, statistics and export stay disabled even when
      // everything else is unlocked.
      if (lw == null || lw.LonWorksTelegrams.Count > 0)
      {
        communicationStatisticsToolStripMenuItem.Enabled = enbl;
      }
      else
      {
        communicationStatisticsToolStripMenuItem.Enabled = false;
      }

      if (lw == null || lw.LonWorksTelegrams.Count > 0)
      {
        exportResultToolStripMenuItem.Enabled = enbl;
      }
      else
      {
        exportResultToolStripMenuItem.Enabled = false;
      }
      this.Refresh();
    }
    /// <summary>
    /// Create data table and bind to datagrid, requires device and stats lists to work
    /// </summary>
    private void RenderResult()
    {
      this.EnblDsbl(false);

      // When a table is already shown, such as after a time zone change, the top visible row is
      // kept so the view can scroll back to it.
      if (dgvResult.DataSource != null && dgvResult.Rows.Count > 0)
      {
        this.selIdx = dgvResult.FirstDisplayedScrollingRowIndex;
      }

      // The BindingSource is detached while rows are added and bound again to the table view
      // below.
      bs.DataSource = null;

      lblStatus.Text = "Building table...";
      // Creates the table on first use, or clears its rows while keeping the columns.
      CreateDataTable();

      foreach (LonWorks.LonWorksTelegram t in lw.LonWorksTelegrams)
      {
        // Time stamps are stored as formatted strings in the selected zone, so a zone change needs
        // this full rebuild rather than a filter.
        dt.Rows.Add(new object[] {t.TelegramId,
                                        GetTimeStamp(t.TimeStamp),
                                        TxRxToBytes(t),
                                        t.TransactionId,
                                        t.DeviceAddressToString(),
                                        t.Subnet,
                                        t.Node,
                                        t.MessageType,
                                        t.ServiceType,
                                        ErrorToBytes(t),
                                        t.Code,
                                        t.ReplyToMessage,
                                        t.LacNetCommand,
                                        t.Information,
                                        t.Content,
                                        t.Data,
                                        t.LineNumber});

      }

      lblStatus.Text = "Rendering result...";
      this.Refresh();

      System.Data.DataView dv = dt.DefaultView;
      // The binding goes through the table's default view, so the filter set next is applied to
      // that view.
      bs.DataSource = dv;

      // The filter is applied before the grid is bound, so the grid is filled only once with the
      // filtered rows.
      SetFilter();
      dgvResult.DataSource = bs;

      // Mono's grid makes no columns for the Byte[] fields, so they are added as image columns in
      // their table places.
      foreach (string c in new string[] { "Tx/Rx", "Error" })
      {
        if (!dgvResult.Columns.Contains(c))
        {
          dgvResult.Columns.Insert(dt.Columns[c].Ordinal, new DataGridViewImageColumn() { Name = c, HeaderText = c, DataPropertyName = c });
        }
      }

      // Runs after the image columns exist, because SetColumn looks up "Tx/Rx" and "Error" by
      // name.
      ResizeDataGrid();
      dgvResult.ClearSelection();
      lblStatus.Text = GetSummary();

      // Scrolls back to the top row remembered above.
      if (dgvResult.DataSource != null && dgvResult.Rows.Count > 0 && this.selIdx > -1)
      {
        dgvResult.FirstDisplayedScrollingRowIndex = this.selIdx;
      }

      // Unlocks the controls and clears working for both Analyze and the time zone handler.
      EnblDsbl(true);
      working = false;
    }
    /// <summary>
    /// Put devices in selectionbox
    /// </summary>
    private void SetDevices()
    {
      // working stays set so that setting SelectedIndex here does not run
      // cbxDevices_SelectedIndexChanged; Analyze clears it afterwards.
      working = true;
      enblDevices = false;
      cbxDevices.Items.Clear();

      // A copy is sorted, so the parser's own device list keeps its order for the statistics
      // dialog.
      List<LonWorks.LonWorksDevice> lwd = new List<LonWorks.LonWorksDevice>(lw.LonWorksDevices);

      if (lwd.Count() < 0)
      {
        cbxDevices.Items.Add("");
        cbxDevices.SelectedIndex = -1;
        return;
      }
      else if (lwd.Count() == 1)
      {
        // A single device is shown and selected, but enblDevices stays false, so the box remains
        // locked and no device filter is set.
        cbxDevices.Items.Add(lwd[0]);
        cbxDevices.SelectedIndex = 0;
        return;
      }
      else
      {
        // Sorts by subnet, then node, then device address: (1,5) comes before (1,12), which comes
        // before (2,1).
        lwd.Sort(delegate (LonWorks.LonWorksDevice x, LonWorks.LonWorksDevice y)
        {
          int res = x.Subnet.CompareTo(y.Subnet);
          if (res != 0)
          {
            return res;
          }
          res = x.Node.CompareTo(y.Node);

          if (res != 0)
          {
            return res;
          }

          return x.DeviceAddress.CompareTo(y.DeviceAddress);
        });

        // "All" sits at index 0, which cbxDevices_SelectedIndexChanged reads as no device filter.
        cbxDevices.Items.Add("All");

        foreach (LonWorks.LonWorksDevice ldw in lwd)
        {

          cbxDevices.Items.Add(ldw);
        }

        cbxDevices.SelectedIndex = 0;
        enblDevices = true;
      }
    }

   

    /// <summary>
    /// Handles timezone selection
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cbxTimeZone_SelectedIndexChanged(object sender, EventArgs e)
    {
      // Time stamps are baked into the rows, so a zone change rebuilds the table; this is skipped
      // during setup and when no rows are shown.
      if (!working && dgvResult.DataSource != null && dgvResult.Rows.Count > 0)
      {
        this.RenderResult();
      }
    }
    /// <summary>
    /// Handles ID selection
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void chkTelegramId_CheckedChanged(object sender, EventArgs e)
    {
      if (dgvResult.Rows.Count > 0)
      {
        // Toggles instead of copying Checked, so it relies on the columns already matching the
        // checkbox. ResizeDataGrid sets them from the checkbox on each rebuild, and with no rows
        // nothing changes here.
        dgvResult.Columns["ID"].Visible = !dgvResult.Columns["ID"].Visible;
        dgvResult.Columns["LogLineNumber"].Visible = !dgvResult.Columns["LogLineNumber"].Visible;
      }
    }
    /// <summary>
    /// Handles Packet Content selection
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void chkPacketContent_CheckedChanged(object sender, EventArgs e)
    {
      if (dgvResult.Rows.Count > 0)
      {
        // Same toggle as for ID: the Data column flips and stays in step with the checkbox set by
        // ResizeDataGrid.
        dgvResult.Columns["Data"].Visible = !dgvResult.Columns["Data"].Visible;
      }
    }
    /// <summary>
    /// Handles device selection
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void cbxDevices_SelectedIndexChanged(object sender, EventArgs e)
    {
      if (!working)
      {
        this.EnblDsbl(false);

        // Index 0 is "All" and clears the device filter; any higher index holds a device object
        // from SetDevices.
        if (cbxDevices.SelectedIndex > 0)
        {
          lwdf = (LonWorks.LonWorksDevice)cbxDevices.SelectedItem;
        }
        else
        {
          lwdf = null;
        }

        this.SetFilter();
      }
    }
    /// <summary>
    /// Handles message button click
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void btnMessage_Click(object sender, EventArgs e)
    {
      // Shows the dialog made by ResetFilter for the current file.
      frmmf.ShowDialog();
    }
    /// <summary>
    /// Handles NV selection
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void chkNv_CheckedChanged(object sender, EventArgs e)
    {
      // Ignored while working, e.g. when ResetFilter unchecks the box during Analyze.
      if (!working)
      {
        this.EnblDsbl(false);
        this.SetFilter();

      }
    }
    /// <summary>
    /// Handles CMP selection
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void chkCmp_CheckedChanged(object sender, EventArgs e)
    {

      if (!working)
      {

        this.EnblDsbl(false);

        this.SetFilter();

      }
    }

    /// <summary>
    /// Sets a filter, depending on selections
    /// </summary>
    public void SetFilter()
    {
      // Builds a DataView row filter from the device box, the two checkboxes and both filter
      // lists, joining each part with "and". With no device, both boxes unchecked and
      // messageFilter {"00","12"}, the result is "(Service not = 'NV') and (Type not = 'CMP') and
      // ((Code in ('00','12') or ReplyTo in ('00','12')) or (Message = 'Application Message'))".
      // An empty string removes all filtering.
      working = true;
      // Before the first analysis there is no BindingSource; the controls are only unlocked.
      if (bs == null)
      {
        EnblDsbl(true);
        working = false;
        return;
      }
      string filterString = "";
      //Check for device
      if (lwdf != null)
      {
        if (filterString != "")
        {
          filterString += " and ";
        }
        // The device's text form must equal the Device column text; single quotes are doubled so
        // the literal stays valid.
        filterString += "(" + "Device = '" + lwdf?.ToString().Replace("'", "''") + "')";
      }
      //Check NVs
      if (!chkNv.Checked)
      {
        if (filterString != "")
        {
          filterString += " and ";
        }
        // Rows whose Service is NV are hidden unless the NV checkbox is ticked; the CMP check
        // below works the same way on the Type column.
        filterString += "(Service not = 'NV')";
      }
      //Check CMPs
      if (!chkCmp.Checked)
      {
        if (filterString != "")
        {
          filterString += " and ";
        }
        filterString += "(Type not = 'CMP')";

      }
      //check filter selections
      if (messageFilter.Count > 0 && lacNetFilter.Count > 0)
      {
        if (filterString != "")
        {
          filterString += " and ";
        }

        // With both lists filled, a row passes if its Code or ReplyTo is in the message list, or
        // its LacNet is in the LacNet list.
        filterString += "((Code in ('" + string.Join("','", messageFilter.ToArray()) + "') or ReplyTo in ('" + string.Join("','", messageFilter.ToArray()) + "') or LacNet in ('" + string.Join("','", lacNetFilter.ToArray()) + "'))";

        // Rows whose Message text equals the shown phrase also pass when "00" is in the list, and
        // likewise for "80" below; both clauses are added inside the outer parentheses.
        if (messageFilter.Contains("00"))
        {
          filterString += " or (Message = 'Application Message')" ;
        }

        if (messageFilter.Contains("80"))
        {
          filterString += " or (Message = 'Network Variable Message')";
        }

        filterString += ")";
      }
      else if (messageFilter.Count > 0)
      {
        if (filterString != "")
        {
          filterString += " and ";
        }

        // With only the message list filled, only Code and ReplyTo are matched, plus the same two
        // Message clauses.
        filterString += "((Code in ('" + string.Join("','", messageFilter.ToArray()) + "') or ReplyTo in ('" + string.Join("','", messageFilter.ToArray()) + "'))";

        if (messageFilter.Contains("00"))
        {
          filterString += " or (Message = 'Application Message')";
        }

        if (messageFilter.Contains("80"))
        {
          filterString += " or (Message = 'Network Variable Message')";
        }

        filterString += ")";
      }
      else if (lacNetFilter.Count > 0)
      {

        if (filterString != "")
        {
          filterString += " and ";
        }

        // With only the LacNet list filled, rows are matched on LacNet alone.
        filterString += "(LacNet in ('" + string.Join("','", lacNetFilter.ToArray()) + "'))";
      }

      // The status line is recomputed after filtering because its first and last rows and its row
      // count depend on the filter.
      bs.Filter = filterString;
      lblStatus.Text = GetSummary();

      this.EnblDsbl(true);
      working = false;
    }
    /// <summary>
    /// Exports datagrid to csv file
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void exportResultToolStripMenuItem_Click(object sender, EventArgs e)
    {
       // Exports what the grid shows now, so the active filter limits the rows written.
       ExportToCsv(dgvResult, dlgExport);
    }
    /// <summary>
    /// Shows communications statistic form
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void communicationStatisticsToolStripMenuItem_Click(object sender, EventArgs e)
    {
      // The statistics dialog gets the parser's device list and the span of the whole log, not of
      // the filtered view.
      frmStats stats = new frmStats();
      stats.LonWorksDevices = lw.LonWorksDevices;
      stats.Summary = GetSummaryAll();
      stats.ShowDialog();
    }

    private void aboutToolStripMenuItem_Click(object sender, EventArgs e)
    {
      boxAbout about = new boxAbout();
      about.ShowDialog();
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      // Only designer components are disposed here; the cached images and the DataTable are not
      // released by this method.
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Required method for Designer support
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBase));
      this.grpFile = new System.Windows.Forms.GroupBox();
      this.btnBrowse = new System.Windows.Forms.Button();
      this.Label1 = new System.Windows.Forms.Label();
      this.txtFile = new System.Windows.Forms.TextBox();
      this.menuStrip1 = new System.Windows.Forms.MenuStrip();
      this.communicationStatisticsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
      this.exportResultToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
      this.aboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
      this.statusStrip1 = new System.Windows.Forms.StatusStrip();
      this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
      this.GroupBox1 = new System.Windows.Forms.GroupBox();
      this.dgvResult = new System.Windows.Forms.DataGridView();
      this.dlgOpenFile = new System.Windows.Forms.OpenFileDialog();
      this.grpSettings = new System.Windows.Forms.GroupBox();
      this.chkLinked = new System.Windows.Forms.CheckBox();
      this.cbxTimeZone = new System.Windows.Forms.ComboBox();
      this.label2 = new System.Windows.Forms.Label();
      this.chkPacketContent = new System.Windows.Forms.CheckBox();
      this.chkTelegramId = new System.Windows.Forms.CheckBox();
      this.grpFilter = new System.Windows.Forms.GroupBox();
      this.btnMessage = new System.Windows.Forms.Button();
      this.lblDevice = new System.Windows.Forms.Label();
      this.cbxDevices = new System.Windows.Forms.ComboBox();
      this.dlgExport = new System.Windows.Forms.SaveFileDialog();
      this.chkNv = new System.Windows.Forms.CheckBox();
      this.chkCmp = new System.Windows.Forms.CheckBox();
      this.grpFile.SuspendLayout();
      this.menuStrip1.SuspendLayout();
      this.statusStrip1.SuspendLayout();
      this.GroupBox1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.dgvResult)).BeginInit();
      this.grpSettings.SuspendLayout();
      this.grpFilter.SuspendLayout();
      this.SuspendLayout();
      // 
      // grpFile
      // 
      this.grpFile.BackColor = System.Drawing.Color.Transparent;
      this.grpFile.Controls.Add(this.btnBrowse);
      this.grpFile.Controls.Add(this.Label1);
      this.grpFile.Controls.Add(this.txtFile);
      this.grpFile.Location = new System.Drawing.Point(12, 27);
      this.grpFile.Name = "grpFile";
      this.grpFile.Size = new System.Drawing.Size(927, 50);
      this.grpFile.TabIndex = 4;
      this.grpFile.TabStop = false;
      this.grpFile.Text = "File selector";
      // 
      // btnBrowse
      // 
      this.btnBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.btnBrowse.Location = new System.Drawing.Point(897, 18);
      this.btnBrowse.Name = "btnBrowse";
      this.btnBrowse.Size = new System.Drawing.Size(24, 21);
      this.btnBrowse.TabIndex = 4;
      this.btnBrowse.Text = "...";
      this.btnBrowse.UseVisualStyleBackColor = true;
      this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
      // 
      // Label1
      // 
      this.Label1.AutoSize = true;
      this.Label1.Location = new System.Drawing.Point(6, 22);
      this.Label1.Name = "Label1";
      this.Label1.Size = new System.Drawing.Size(25, 13);
      this.Label1.TabIndex = 6;
      this.Label1.Text = "File";
      // 
      // txtFile
      // 
      this.txtFile.AllowDrop = true;
      this.txtFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
      this.txtFile.Location = new System.Drawing.Point(35, 19);
      this.txtFile.Name = "txtFile";
      this.txtFile.ReadOnly = true;
      this.txtFile.Size = new System.Drawing.Size(856, 22);
      this.txtFile.TabIndex = 5;
      this.txtFile.TabStop = false;
      this.txtFile.DragDrop += new System.Windows.Forms.DragEventHandler(this.txtFile_DragDrop);
      this.txtFile.DragEnter += new System.Windows.Forms.DragEventHandler(this.txtFile_DragEnter);
      this.txtFile.DragOver += new System.Windows.Forms.DragEventHandler(this.txtFile_DragOver);
      // 
      // menuStrip1
      // 
      this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.communicationStatisticsToolStripMenuItem,
            this.exportResultToolStripMenuItem,
            this.aboutToolStripMenuItem});
      this.menuStrip1.Location = new System.Drawing.Point(0, 0);
      this.menuStrip1.Name = "menuStrip1";
      this.menuStrip1.Size = new System.Drawing.Size(951, 24);
      this.menuStrip1.TabIndex = 5;
      this.menuStrip1.Text = "menuStrip1";
      // 
      // communicationStatisticsToolStripMenuItem
      // 
      this.communicationStatisticsToolStripMenuItem.Enabled = false;
      this.communicationStatisticsToolStripMenuItem.Name = "communicationStatisticsToolStripMenuItem";
      this.communicationStatisticsToolStripMenuItem.Size = new System.Drawing.Size(155, 20);
      this.communicationStatisticsToolStripMenuItem.Text = "Communication Statistics";
      this.communicationStatisticsToolStripMenuItem.Click += new System.EventHandler(this.communicationStatisticsToolStripMenuItem_Click);
      // 
      // exportResultToolStripMenuItem
      // 
      this.exportResultToolStripMenuItem.Enabled = false;
      this.exportResultToolStripMenuItem.Name = "exportResultToolStripMenuItem";
      this.exportResultToolStripMenuItem.Size = new System.Drawing.Size(87, 20);
      this.exportResultToolStripMenuItem.Text = "Export Result";
      this.exportResultToolStripMenuItem.Click += new System.EventHandler(this.exportResultToolStripMenuItem_Click);
      // 
      // aboutToolStripMenuItem
      // 
      this.aboutToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
      this.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem";
      this.aboutToolStripMenuItem.Size = new System.Drawing.Size(52, 20);
      this.aboutToolStripMenuItem.Text = "About";
      this.aboutToolStripMenuItem.Click += new System.EventHandler(this.aboutToolStripMenuItem_Click);
      // 
      // statusStrip1
      // 
      this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lblStatus});
      this.statusStrip1.Location = new System.Drawing.Point(0, 550);
      this.statusStrip1.Name = "statusStrip1";
      this.statusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
      this.statusStrip1.Size = new System.Drawing.Size(951, 22);
      this.statusStrip1.TabIndex = 6;
      this.statusStrip1.Text = "statusStrip1";
      // 
      // lblStatus
      // 
      this.lblStatus.Name = "lblStatus";
      this.lblStatus.Size = new System.Drawing.Size(0, 17);
      // 
      // GroupBox1
      // 
      this.GroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
      this.GroupBox1.BackColor = System.Drawing.Color.Transparent;
      this.GroupBox1.Controls.Add(this.dgvResult);
      this.GroupBox1.Location = new System.Drawing.Point(12, 145);
      this.GroupBox1.Name = "GroupBox1";
      this.GroupBox1.Size = new System.Drawing.Size(927, 402);
      this.GroupBox1.TabIndex = 7;
      this.GroupBox1.TabStop = false;
      this.GroupBox1.Text = "Result";
      // 
      // dgvResult
      // 
      this.dgvResult.AllowUserToAddRows = false;
      this.dgvResult.AllowUserToDeleteRows = false;
      this.dgvResult.AllowUserToOrderColumns = true;
      this.dgvResult.AllowUserToResizeRows = false;
      this.dgvResult.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
      this.dgvResult.BackgroundColor = System.Drawing.SystemColors.Window;
      this.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.dgvResult.GridColor = System.Drawing.SystemColors.Window;
      this.dgvResult.Location = new System.Drawing.Point(6, 19);
      this.dgvResult.Name = "dgvResult";
      this.dgvResult.ReadOnly = true;
      this.dgvResult.RowHeadersVisible = false;
      this.dgvResult.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
      this.dgvResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
      this.dgvResult.Size = new System.Drawing.Size(915, 377);
      this.dgvResult.TabIndex = 0;
      this.dgvResult.SelectionChanged += new System.EventHandler(this.dgvResult_SelectionChanged);
      // 
      // dlgOpenFile
      // 
      this.dlgOpenFile.Filter = "log file|*.log|txt file|*.txt|All files|*.*";
      this.dlgOpenFile.Title = "Select the log file";
      // 
      // grpSettings
      // 
      this.grpSettings.BackColor = System.Drawing.Color.Transparent;
      this.grpSettings.Controls.Add(this.chkLinked);
      this.grpSettings.Controls.Add(this.cbxTimeZone);
      this.grpSettings.Controls.Add(this.label2);
      this.grpSettings.Controls.Add(this.chkPacketContent);
      this.grpSettings.Controls.Add(this.chkTelegramId);
      this.grpSettings.Location = new System.Drawing.Point(12, 83);
      this.grpSettings.Name = "grpSettings";
      this.grpSettings.Size = new System.Drawing.Size(365, 56);
      this.grpSettings.TabIndex = 8;
      this.grpSettings.TabStop = false;
      this.grpSettings.Text = "Settings";
      // 
      // chkLinked
      // 
      this.chkLinked.AutoSize = true;
      this.chkLinked.Location = new System.Drawing.Point(268, 23);
      this.chkLinked.Name = "chkLinked";
      this.chkLinked.Size = new System.Drawing.Size(91, 17);
      this.chkLinked.TabIndex = 14;
      this.chkLinked.Text = "Linked Rows";
      this.chkLinked.UseVisualStyleBackColor = true;
      this.chkLinked.CheckedChanged += new System.EventHandler(this.chkLinked_CheckedChanged);
      // 
      // cbxTimeZone
      // 
      this.cbxTimeZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cbxTimeZone.FormattingEnabled = true;
      this.cbxTimeZone.Location = new System.Drawing.Point(42, 21);
      this.cbxTimeZone.Name = "cbxTimeZone";
      this.cbxTimeZone.Size = new System.Drawing.Size(61, 21);
      this.cbxTimeZone.TabIndex = 10;
      this.cbxTimeZone.SelectedIndexChanged += new System.EventHandler(this.cbxTimeZone_SelectedIndexChanged);
      // 
      // label2
      // 
      this.label2.AutoSize = true;
      this.label2.Location = new System.Drawing.Point(6, 24);
      this.label2.Name = "label2";
      this.label2.Size = new System.Drawing.Size(30, 13);
      this.label2.TabIndex = 13;
      this.label2.Text = "Time";
      // 
      // chkPacketContent
      // 
      this.chkPacketContent.AutoSize = true;
      this.chkPacketContent.Location = new System.Drawing.Point(158, 23);
      this.chkPacketContent.Name = "chkPacketContent";
      this.chkPacketContent.Size = new System.Drawing.Size(104, 17);
      this.chkPacketContent.TabIndex = 12;
      this.chkPacketContent.Text = "Packet Content";
      this.chkPacketContent.UseVisualStyleBackColor = true;
      this.chkPacketContent.CheckedChanged += new System.EventHandler(this.chkPacketContent_CheckedChanged);
      // 
      // chkTelegramId
      // 
      this.chkTelegramId.AutoSize = true;
      this.chkTelegramId.Location = new System.Drawing.Point(115, 23);
      this.chkTelegramId.Name = "chkTelegramId";
      this.chkTelegramId.Size = new System.Drawing.Size(37, 17);
      this.chkTelegramId.TabIndex = 11;
      this.chkTelegramId.Text = "ID";
      this.chkTelegramId.UseVisualStyleBackColor = true;
      this.chkTelegramId.CheckedChanged += new System.EventHandler(this.chkTelegramId_CheckedChanged);
      // 
      // grpFilter
      // 
      this.grpFilter.BackColor = System.Drawing.Color.Transparent;
      this.grpFilter.Controls.Add(this.chkCmp);
      this.grpFilter.Controls.Add(this.chkNv);
      this.grpFilter.Controls.Add(this.btnMessage);
      this.grpFilter.Controls.Add(this.lblDevice);
      this.grpFilter.Controls.Add(this.cbxDevices);
      this.grpFilter.Location = new System.Drawing.Point(383, 83);
      this.grpFilter.Name = "grpFilter";
      this.grpFilter.Size = new System.Drawing.Size(556, 56);
      this.grpFilter.TabIndex = 9;
      this.grpFilter.TabStop = false;
      this.grpFilter.Text = "Filter";
      // 
      // btnMessage
      // 
      this.btnMessage.Enabled = false;
      this.btnMessage.Location = new System.Drawing.Point(208, 19);
      this.btnMessage.Name = "btnMessage";
      this.btnMessage.Size = new System.Drawing.Size(125, 23);
      this.btnMessage.TabIndex = 12;
      this.btnMessage.Text = "Message";
      this.btnMessage.UseVisualStyleBackColor = true;
      this.btnMessage.Click += new System.EventHandler(this.btnMessage_Click);
      // 
      // lblDevice
      // 
      this.lblDevice.AutoSize = true;
      this.lblDevice.Location = new System.Drawing.Point(6, 23);
      this.lblDevice.Name = "lblDevice";
      this.lblDevice.Size = new System.Drawing.Size(40, 13);
      this.lblDevice.TabIndex = 11;
      this.lblDevice.Text = "Device";
      // 
      // cbxDevices
      // 
      this.cbxDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cbxDevices.Enabled = false;
      this.cbxDevices.FormattingEnabled = true;
      this.cbxDevices.Location = new System.Drawing.Point(52, 20);
      this.cbxDevices.Name = "cbxDevices";
      this.cbxDevices.Size = new System.Drawing.Size(150, 21);
      this.cbxDevices.TabIndex = 10;
      this.cbxDevices.SelectedIndexChanged += new System.EventHandler(this.cbxDevices_SelectedIndexChanged);
      // 
      // dlgExport
      // 
      this.dlgExport.DefaultExt = "csv";
      this.dlgExport.FileName = "EVBETIX Lon Decoder";
      this.dlgExport.Filter = "CSV file|*.csv";
      this.dlgExport.Title = "Save decoded result as CSV file";
      // 
      // chkNv
      // 
      this.chkNv.AutoSize = true;
      this.chkNv.Enabled = false;
      this.chkNv.Location = new System.Drawing.Point(343, 22);
      this.chkNv.Name = "chkNv";
      this.chkNv.Size = new System.Drawing.Size(82, 17);
      this.chkNv.TabIndex = 13;
      this.chkNv.Text = "NV Update";
      this.chkNv.UseVisualStyleBackColor = true;
      this.chkNv.CheckedChanged += new System.EventHandler(this.chkNv_CheckedChanged);
      // 
      // chkCmp
      // 
      this.chkCmp.AutoSize = true;
      this.chkCmp.Enabled = false;
      this.chkCmp.Location = new System.Drawing.Point(431, 22);
      this.chkCmp.Name = "chkCmp";
      this.chkCmp.Size = new System.Drawing.Size(117, 17);
      this.chkCmp.TabIndex = 13;
      this.chkCmp.Text = "Completion Event";
      this.chkCmp.UseVisualStyleBackColor = true;
      this.chkCmp.CheckedChanged += new System.EventHandler(this.chkCmp_CheckedChanged);
      // 
      // frmBase
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(951, 572);
      this.Controls.Add(this.grpFilter);
      this.Controls.Add(this.grpSettings);
      this.Controls.Add(this.GroupBox1);
      this.Controls.Add(this.statusStrip1);
      this.Controls.Add(this.grpFile);
      this.Controls.Add(this.menuStrip1);
      this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MainMenuStrip = this.menuStrip1;
      this.Name = "frmBase";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "EVBETIX Lon Decoder";
      this.grpFile.ResumeLayout(false);
      this.grpFile.PerformLayout();
      this.menuStrip1.ResumeLayout(false);
      this.menuStrip1.PerformLayout();
      this.statusStrip1.ResumeLayout(false);
      this.statusStrip1.PerformLayout();
      this.GroupBox1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.dgvResult)).EndInit();
      this.grpSettings.ResumeLayout(false);
      this.grpSettings.PerformLayout();
      this.grpFilter.ResumeLayout(false);
      this.grpFilter.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
