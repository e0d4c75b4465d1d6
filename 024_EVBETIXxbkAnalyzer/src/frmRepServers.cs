/*
 * Lists the servers recorded in a backup in a read-only grid, doing the file and database work on
 * a background worker. Load starts the worker. DoWork fills the shared servers list in one of two
 * ways: from property rows in one SQLite configuration database when the major version is below 2,
 * or from small key=value text files under System/Domains, System/Names and System/MountPoints in
 * the extracted work folder for version 2 and later. Status text reaches the label through
 * progress reports with percentage 1. When the worker completes, the list is sorted by name and
 * one grid row is added per server, with an icon chosen from the server type.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Linq;
using EVBETIX_xbk_Analyzer.Properties;

namespace EVBETIX_xbk_Analyzer
{
    public partial class frmRepServers : Form
    {
        #region properties
        /// <summary>
        /// Icons are static, so every instance of the form shares them; GetImageFromType returns
        /// one of these instead of loading a new image per row.
        /// </summary>
        private static Image imgAs = Resources.AutomationServer;
        private static Image imgEs = Resources.EnterpriseServer;
        private static Image imgEc = Resources.EnterpriseCentral;
        private static Image imgMissing = Resources.ValueMissing;
        private static Image imgEmpty = new Bitmap(16, 16);
        /// <summary>
        /// Opened only on the version-1 path in DoWork and disposed by cleanUp(1) once the worker
        /// has finished.
        /// </summary>
        private Sqlite sqlCfg;
        private AbortableBackgroundWorker bgWorkCfg;
        private XbkBackup xbk;
        /// <summary>
        /// Written only on the worker thread in DoWork and read on the UI thread in
        /// RunWorkerCompleted, which runs after DoWork has returned, so the two never touch it at
        /// the same time.
        /// </summary>
        private List<EvbetixServerDb> servers = new List<EvbetixServerDb>();
        private List<EvbetixPropertyDb> p = new List<EvbetixPropertyDb>();
        #endregion

        /// <summary>
        /// The backup is kept by reference; DoWork reads its paths and flags and may extract files
        /// through it.
        /// </summary>
        public frmRepServers(ref XbkBackup value)
        {
            InitializeComponent();
            xbk = value;
            // The size is fixed as the minimum here and again after Load, so the window can grow
            // but not shrink below its designed size.
            MinimumSize = Size;
            this.KeyDown += new KeyEventHandler(frmRepServers_KeyDown);
        }

        /// <summary>
        /// KeyPreview is set on the form, so these keys arrive here even while the grid has focus.
        /// F7 and F8 each toggle one of the two columns that start hidden.
        /// </summary>
        private void frmRepServers_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F7)
            {
                dgv.Columns["colModel"].Visible = !dgv.Columns["colModel"].Visible;
            }
            if (e.KeyCode == Keys.F8)
            {
                dgv.Columns["colGUID"].Visible = !dgv.Columns["colGUID"].Visible;
            }
        }

        /// <summary>
        /// Starting the report from Load means the grid is filled asynchronously after the form is
        /// shown.
        /// </summary>
        private void frmRepLocalServer_Load(object sender, EventArgs e)
        {
            GenerateReport();
            MinimumSize = Size;
        }

        #region background

        /// <summary>
        /// Redraws the gradient background only when the client size has changed; on an equal size
        /// it returns early and keeps the current bitmap.
        /// </summary>
        protected override void OnLayout(LayoutEventArgs e)
        {
            try
            {
                base.OnLayout(e);
                if (BackgroundImage != null)
                {
                    if (BackgroundImage.Size.Equals(ClientSize))
                        // If the background image is already the correct size, nothing to do
                        return;

                    // We have to make a new one, free the old one
                    BackgroundImage.Dispose();
                    BackgroundImage = null;
                }
                // Paint this puppy with a gradient brush
                Rectangle rc = new Rectangle(new Point(0, 0), ClientSize);
                // The bitmap matches the client area exactly, e.g. 839 x 530 at the designed size,
                // so the size check above succeeds on the next layout pass.
                Bitmap bmp = new Bitmap(ClientSize.Width, ClientSize.Height);
                Graphics gr = Graphics.FromImage(bmp);
                LinearGradientBrush br = new LinearGradientBrush(rc, ControlPaint.LightLight(BackColor), BackColor, LinearGradientMode.Horizontal);
                // With focus 0 the blend puts BackColor at the left edge and fades towards the
                // lighter colour at the right.
                br.SetBlendTriangularShape(0.0f);
                gr.FillRectangle(br, rc);
                gr.Dispose();
                br.Dispose();
                BackgroundImage = bmp;
            }
            catch (Exception ex) { Console.WriteLine(ex.Message); }
        }

        /// <summary>
        /// Index 1 releases the SQLite object; any other index only forces a garbage collection.
        /// </summary>
        private void cleanUp(int idx)
        {
            switch (idx)
            {
                case 1:
                    if (sqlCfg != null) sqlCfg.Dispose();
                    break;
            }
            GC.Collect();
        }

        #endregion

        /// <summary>
        /// RunWorkerAsync throws if the worker is already running, so this must not be called again
        /// before the previous run completes.
        /// </summary>
        private void GenerateReport()
        {
            bgWorkCfg.RunWorkerAsync();
        }

        #region background thread

        /// <summary>
        /// Exceptions are caught and written to the console here, so RunWorkerCompleted does not
        /// receive them in e.Error; it then shows whatever servers were collected before the
        /// failure. A version below 2 without a configuration produces no entries and no status
        /// message.
        /// </summary>
        private void bgWorkCfg_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if (xbk.ServerVersionMajor < 2 && xbk.HasConfiguration)
                {
                    BgWorkReport result = new BgWorkReport();
                    #region 1.3

                    // A configuration split across several files is not read; only the message is
                    // reported and the list stays empty.
                    if (xbk.PathConfiguration.Count > 1)
                    {
                        result.Message = "Db split in " + xbk.PathConfiguration.Count + " files - can't check - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                    }
                    else
                    {
                        result.Message = "Extracting file - Size: " + Functions.lenToFileSize(xbk.SizeConfiguration);
                        bgWorkCfg.ReportProgress(1, result);

                        // Extraction is skipped when an earlier step has already extracted the
                        // file, and the flag is checked again afterwards because the extraction
                        // itself can fail.
                        if (!xbk.IsExtractedConfiguration)
                            xbk.ExtractFiles(xbk.PathConfiguration);

                        result.Message = "Reading from database...";
                        bgWorkCfg.ReportProgress(1, result);
                        if (xbk.IsExtractedConfiguration)
                        {
                            // The database path is built by plain concatenation, so XbkWorkFolder
                            // has to end with a separator for this to point inside the work
                            // folder.
                            sqlCfg = new Sqlite(xbk.XbkWorkFolder + xbk.PathConfiguration[0]);
                            bool flag = sqlCfg.QueryProperties("Servers");
                            if (!flag)
                            {
                                result.Message = "Error reading database...";
                                result.Cursor = Cursors.Help;
                                result.IsWorking = false;
                                result.IsOk = false;
                            }
                            else
                            {
                                result.Message = "Properties read";
                                result.Cursor = Cursors.Default;
                                result.IsWorking = false;
                                result.IsOk = true;
                                p = sqlCfg.Properties;

                                // Property rows are grouped into servers by ObjectInstanceId: a
                                // new server starts whenever the id differs from the previous row.
                                // For ids 5,5,5,7,7 this makes two servers. The rows therefore
                                // have to arrive grouped by id, or one object would be split into
                                // several entries.
                                long? prevObj = null;
                                long? curObjId = null;
                                EvbetixServerDb server = new EvbetixServerDb();
                                foreach (EvbetixPropertyDb pp in p)
                                {
                                    curObjId = pp.ObjectInstanceId;
                                    if (prevObj != null && curObjId != prevObj)
                                    {
                                        // end of server - store
                                        if (server.ServerName != null) servers.Add(server);
                                        // new server
                                        server = new EvbetixServerDb();
                                    }

                                    // GUID and FullPath are overwritten on every row, so each
                                    // server keeps the values from the last row of its group.
                                    server.GUID = pp.GUID;
                                    server.FullPath = pp.Path;
                                    switch (pp.Name)
                                    {
                                        case "Address":
                                            server.Address = pp.Value;
                                            break;
                                        case "Port":
                                            server.Port = pp.Value;
                                            break;
                                        case "Protocol":
                                            server.Protocol = pp.Value;
                                            break;
                                        case "ServerName":
                                            server.ServerName = pp.Value;
                                            break;
                                    }

                                    prevObj = curObjId;
                                }
                                if (server.ServerName == null || server.ServerName == "" ||
                                    server.Address == null || server.Address == "")
                                    Console.WriteLine("test");
                                // Stores the final group, which the loop never closes itself; with
                                // no rows at all the server has no name and nothing is added.
                                if (server.ServerName != null) servers.Add(server);
                            }
                        }
                        else
                        {
                            result.Message = xbk.ExtractResult;
                            result.Cursor = Cursors.Help;
                            result.IsWorking = false;
                            result.IsOk = false;
                        }
                    }

                    bgWorkCfg.ReportProgress(1, result);

                    #endregion 1.3
                }
                else if (xbk.ServerVersionMajor >= 2)
                {
                    #region 2.x
                    BgWorkReport result = new BgWorkReport();
                    result.Message = "Extracting files...";
                    bgWorkCfg.ReportProgress(1, result);
                    // Version 2 reads plain files, so the whole system file set is extracted
                    // first.
                    xbk.ExtractFiles(xbk.FilesInBackupSystem);

                    result.Message = "Reading from database...";
                    bgWorkCfg.ReportProgress(1, result);

                    // me is the backup's own server GUID and defaultGatewayGuid the gateway's
                    // GUID, each taken from a one-line file. The gateway name becomes "/" plus its
                    // name, or "" when no gateway file exists.
                    string me = GetMe(); string defaultGatewayGuid = GetDefaultGateway(); string defaultGatewayName = GetDefaultGatewayName(defaultGatewayGuid);
                    // Holds the GUID file names already turned into entries, so a server listed in
                    // several domains is added once, from the first domain that lists it.
                    List<string> done = new List<string>();

                    // no domains - should not be possible
                    if (!Directory.Exists(Path.Combine(xbk.XbkWorkFolder, "System/Domains")))
                    {
                        EvbetixServerDb s = new EvbetixServerDb();
                        s.Address = "";
                        s.Port = "";
                        s.Protocol = "-1";
                        s.ServerName = xbk.ServerName;
                        s.FullPath = me;
                        s.Type = xbk.ServerType;
                        if (s.ServerName == null || s.ServerName == "" || 
                            s.Address == null || s.Address == "")
                            Console.WriteLine("test");
                        if (s.ServerName != null) servers.Add(s);
                    }
                    else 
                    {
                        string[] domains = Directory.GetDirectories(Path.Combine(xbk.XbkWorkFolder, "System/Domains"));
                        foreach (string domain in domains)
                        {
                            string dir = Path.GetFileName(domain);
                            bool isOwnedByMe = File.Exists(Path.Combine(xbk.XbkWorkFolder, "System/Domains", dir, "owned_by_me"));
                            // When the own GUID is unknown, a placeholder for the backup's own
                            // server is added once per domain directory, using its configured name
                            // and type.
                            if (me == "")
                            {
                                // I relationship is primary unit of domain
                                EvbetixServerDb s = new EvbetixServerDb();
                                s.Address = "";
                                s.Port = "";
                                s.Protocol = "-1";
                                s.ServerName = xbk.ServerName;
                                s.FullPath = me;
                                s.Type = xbk.ServerType;
                                if (s.ServerName == null || s.ServerName == "" ||
                                    s.Address == null || s.Address == "")
                                    Console.WriteLine("Could not find me");
                                if (s.ServerName != null) servers.Add(s);
                            }
                            string[] f = Directory.GetFiles(domain);
                            foreach (string file in f)
                            {
                                string server = Path.GetFileName(file);
                                if (!done.Contains(server))
                                {
                                    // Only files named by a GUID describe servers; marker files
                                    // such as owned_by_me and default_gateway are skipped by this
                                    // test.
                                    if (Functions.isGuid(server))
                                    {
                                        EvbetixServerDb s = new EvbetixServerDb();
                                        s.Address = GetAddress(dir, server);
                                        s.Port = GetPort(dir, server);
                                        s.Protocol = GetProtocol(dir, server);
                                        s.FullPath = server;
                                        s.Type = GetType(server, server == me, server == defaultGatewayGuid);
                                        // ServerName holds the path built by GetFullPath rather
                                        // than the plain name, and that path is what the grid
                                        // shows and sorts on.
                                        s.ServerName = GetFullPath(server, GetServerName(server), server == me, server == defaultGatewayGuid, defaultGatewayName, isOwnedByMe, s.Type);
                                        if (s.ServerName == null || s.ServerName == "" || s.Address == null || s.Address == "")
                                            Console.WriteLine("Could not find name or address");
                                        // When a built path equals the backup's own name and has
                                        // an address, earlier entries with that name, such as the
                                        // placeholders added above, are removed in favour of this
                                        // one.
                                        if (s.ServerName == xbk.ServerName && s.Address != null && s.Address != "")
                                        {
                                            // remove previous - prefer ower_by_me with address set
                                            servers.RemoveAll(x => x.ServerName == xbk.ServerName);
                                            Console.WriteLine("Found myself - remove previous");
                                        }
                                        if (s.ServerName != null) servers.Add(s);
                                        done.Add(server);
                                    }
                                }
                            }
                        }
                    }

                    // The final report is sent even when no domain files matched, so the label
                    // always ends on this message for version 2.
                    result.Message = "Properties read";
                    result.Cursor = Cursors.Default;
                    result.IsWorking = false;
                    result.IsOk = true;

                    bgWorkCfg.ReportProgress(1, result);

                    #endregion 2.x
                }
            }
            catch (Exception ex) { Console.WriteLine(ex.Message); }
        }

        /// <summary>
        /// Only reports with percentage 1 carry a BgWorkReport; any other percentage is ignored, so
        /// the cast is not attempted on another UserState.
        /// </summary>
        private void bgWork_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (e.ProgressPercentage == 1)
            {
                BgWorkReport result = (BgWorkReport)e.UserState;
                lblStatus.Text = result.Message;
            }
        }

        /// <summary>
        /// e.Error is set only by an exception that escapes DoWork. On success the SQLite object is
        /// released before the grid is filled.
        /// </summary>
        private void bgWorkCfg_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else if (e.Cancelled)
            {
            }
            else
            {
                cleanUp(1);
                

                // With an empty list the grid stays empty and the label keeps the last progress
                // message.
                if (servers.Count > 0)
                {
                    // Every stored entry has a non-null ServerName, because each Add in DoWork is
                    // guarded by that test, so CompareTo is never called on null here.
                    servers.Sort(delegate(EvbetixServerDb x, EvbetixServerDb y)
                    {
                        return x.ServerName.CompareTo(y.ServerName);
                    }
                    );
                    foreach (EvbetixServerDb s in servers)
                    {
                        // Cell values follow the designer column order: icon, path, address,
                        // protocol text, port, model, GUID.
                        dgv.Rows.Add(GetImageFromType(s, xbk),
                            s.ServerName,
                            s.Address,
                            Functions.EnumNetCommunicationPort(s.Protocol),
                            s.Port,
                            ModelFromFullPath(s.FullPath),
                            Functions.GuidB64ToGuidHex(s.GUID)
                        );
                    }
                    dgv.ClearSelection();
                    lblStatus.Text = "Report generated - " + dgv.Rows.Count + " servers listed";
                }
            }
        }

        /// <summary>
        /// Returns the last segment of a slash path of a known depth. A leading "/" gives an empty
        /// first element, so "/Site/Servers/Server/Model1" splits into 5 parts and returns
        /// "Model1", and a path with one more server level splits into 7. A value with no slash,
        /// such as the GUID stored by the version-2 path, is returned unchanged; any other depth
        /// gives "".
        /// </summary>
        internal static string ModelFromFullPath(string FullPath)
        {
            string[] path = FullPath.Split(new char[] { '/' });
            if (path.Length == 5) // /Site/Servers/Server/Model1
                return path[4];
            else if (path.Length == 7) // /Site/Servers/Server/Servers/Server/Model1
                return path[6];
            else if (path.Length == 1) // no separator - value as is
                return path[0];
            return "";
        }

        /// <summary>
        /// An explicit Type wins: its last dot-separated segment is used, e.g. "X.Y.RemoteAS-P"
        /// gives "RemoteAS-P". Without one, the type is guessed from the names: a name containing
        /// "/Servers/" counts as AS, otherwise ES. If neither the explicit nor the guessed type
        /// matches a case, the missing-value icon is returned.
        /// </summary>
        private static Image GetImageFromType(EvbetixServerDb s, XbkBackup xbk = null)
        {
            string type = "";
            if (s.Type == null)
            {
                // default
                if (xbk.ServerType == "ES")
                {
                    if (s.ServerName.Contains("/Servers/"))
                        type = "AS";
                    else
                        type = "ES";
                }
                else if (xbk.ServerType.StartsWith("AS") && xbk.ServerName.Contains("/Servers/"))
                {
                    if (s.ServerName.Contains("/Servers/"))
                        type = "AS";
                    else
                        type = "ES";
                }
                else if (xbk.ServerType.StartsWith("AS") && !xbk.ServerName.Contains("/Servers/"))
                {
                    type = "AS";
                }
            }
            else
                type = s.Type.Split(new char[] { '.' }).Last();
            // Folds every "AS-B-" variant into "AS-B", e.g. "AS-B-24" becomes "AS-B", so one case
            // covers all of them.
            if (type.StartsWith("AS-B-")) type = "AS-B";
            switch (type)
            {
                case "AS":
                    return imgAs;
                case "RemoteAS":
                    return imgAs;
                case "AS-P":
                    return imgAs;
                case "RemoteAS-P":
                    return imgAs;
                case "AS-B":
                    return imgAs;
                case "RemoteAS-B":
                    return imgAs;
                case "ES":
                    return imgEs;
                case "RemoteES":
                    return imgEs;
                case "EC":
                    return imgEc;
            }
            return imgMissing;
        }

        /// <summary>
        /// The last line of System/Names/me wins; a missing file or a read error gives "", which
        /// DoWork treats as an unknown own server.
        /// </summary>
        private string GetMe()
        {
            string me = "";
            try
            {
                if (File.Exists(Path.Combine(xbk.XbkWorkFolder, "System/Names/me")))
                {
                    using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Names/me")))
                    {
                        // Read the stream to a string, and write the string to the console.
                        while (sr.Peek() >= 0)
                        {
                            string line = sr.ReadLine();
                            Console.WriteLine(line);

                            me = line;
                        }
                    }
                }
            }
            catch (Exception ex) { Console.WriteLine(ex.Message); }
            return me;
        }

        /// <summary>
        /// Same last-line rule as GetMe, but without a try block, so a read error propagates to the
        /// catch in DoWork and ends the report early.
        /// </summary>
        private string GetDefaultGateway()
        {
            string d = "";
            if (File.Exists(Path.Combine(xbk.XbkWorkFolder, "System/Domains/default_gateway")))
            {
                using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Domains/default_gateway")))
                {
                    // Read the stream to a string, and write the string to the console.
                    while (sr.Peek() >= 0)
                    {
                        string line = sr.ReadLine();
                        Console.WriteLine(line);

                        d = line;
                    }
                }
            }
            return d;
        }

        /// <summary>
        /// An empty GUID yields "", which GetFullPath relies on to mean that there is no gateway.
        /// </summary>
        private string GetDefaultGatewayName(string serverGuid)
        {
            string d = "";
            if (serverGuid != "")
                d = "/" + GetServerName(serverGuid);
            return d;
        }

        /// <summary>
        /// Takes the text after the first "=" on the first "host=" line; anything after a second
        /// "=" is dropped. A file with no such line gives "".
        /// </summary>
        private string GetAddress(string domainGuid, string serverGuid)
        {
            string s = "";
            // StreamReader throws when the domain file is missing, but DoWork only calls this for
            // files it has just enumerated.
            using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Domains", domainGuid, serverGuid)))
            {
                while (sr.Peek() >= 0)
                {
                    string line = sr.ReadLine();
                    if (line.StartsWith("host="))
                    {
                        Console.WriteLine(line);
                        s = line.Split(new char[] { '=' })[1];
                        break;
                    }
                }
            }
            return s;
        }

        private string GetPort(string domainGuid, string serverGuid)
        {
            // A port of 4444 is returned when the file has no "port=" line.
            string s = "4444";
            using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Domains", domainGuid, serverGuid)))
            {
                while (sr.Peek() >= 0)
                {
                    string line = sr.ReadLine();
                    if (line.StartsWith("port="))
                    {
                        Console.WriteLine(line);
                        s = line.Split(new char[] { '=' })[1];
                        break;
                    }
                }
            }
            return s;
        }

        private string GetProtocol(string domainGuid, string serverGuid)
        {
            // With no "protocol=" line the code is "2", the same as tcp; http maps to 0, https to
            // 1 and any other value to -1. These codes are what EnumNetCommunicationPort receives
            // for the grid.
            string s = "2";
            using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Domains", domainGuid, serverGuid)))
            {
                while (sr.Peek() >= 0)
                {
                    string line = sr.ReadLine();
                    if (line.StartsWith("protocol="))
                    {
                        Console.WriteLine(line);
                        s = line.Split(new char[] { '=' })[1];
                        switch (s)
                        {
                            case "http":
                                s = "0";
                                break;
                            case "https":
                                s = "1";
                                break;
                            case "tcp":
                                s = "2";
                                break;
                            default:
                                s = "-1";
                                break;
                        }
                        break;
                    }
                }
            }
            return s;
        }

        /// <summary>
        /// Returns the last line of System/Names/&lt;guid&gt;. A missing names file makes
        /// StreamReader throw, which ends the whole report loop through the catch in DoWork.
        /// </summary>
        private string GetServerName(string serverGuid)
        {
            string s = "";
            using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Names", serverGuid)))
            {
                // Read the stream to a string, and write the string to the console.
                while (sr.Peek() >= 0)
                {
                    string line = sr.ReadLine();
                    Console.WriteLine(line);
                    s = line;
                }
            }
            return s;
        }

        /// <summary>
        /// Precedence is own server, then default gateway, then a mount point file, then the
        /// backup's own type. A gateway is taken to be one level above the backup: ES above an AS
        /// type, EC above ES, and "" for any other type.
        /// </summary>
        private string GetType(string serverGuid, bool isMe = false, bool isDefaultGateway = false)
        {
            string s = "";

            if (isMe)
                s = xbk.ServerType;
            else if (isDefaultGateway)
            {
                if (xbk.ServerType.StartsWith("AS"))
                    s= "ES";
                else if (xbk.ServerType == "ES")
                    s = "EC";
            }
            else if (File.Exists(Path.Combine(xbk.XbkWorkFolder, "System/MountPoints", serverGuid)))
            {
                using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/MountPoints", serverGuid)))
                {
                    while (sr.Peek() >= 0)
                    {
                        string line = sr.ReadLine();
                        // Only the first "type=" line counts; a mount point file without one
                        // leaves the type "", which gives the missing-value icon.
                        if (line.StartsWith("type="))
                        {
                            Console.WriteLine(line);
                            s = line.Split(new char[] { '=' })[1];
                            break;
                        }
                    }
                }
            }
            else
                s = xbk.ServerType;
            return s;
        }

        /// <summary>
        /// Builds the display path from the gateway name. With gateway "/ES1", the own server "AS1"
        /// gives "/ES1/Servers/AS1"; without a gateway it gives "/AS1". The gateway itself shows
        /// just its gateway name.
        /// </summary>
        private string GetFullPath(string serverGuid, string serverName, bool isMe = false, bool isDefaultGateway = false, string defaultGatewayName = "", bool ownedByMe = false, string serverType = "")
        {
            string s = "";
            if (isDefaultGateway)
                s = defaultGatewayName;
            else if (isMe)
            {
                if (defaultGatewayName != "")
                    s = defaultGatewayName + "/Servers/" + serverName;
                else
                    s = "/" + serverName;
            }
            else
            {
                if (defaultGatewayName != "")
                {
                    // An AS listed by an AS backup sits directly under the gateway. Other servers
                    // are nested under the backup's own server: with gateway "/EC" and backup name
                    // "/ES1", server "AS2" gives "/EC/Servers/ES1/Servers/AS2", which relies on
                    // the backup name starting with "/".
                    if (xbk.ServerType.StartsWith("AS") && serverType.StartsWith("AS"))
                        s = defaultGatewayName + "/Servers/" + serverName;
                    else
                        s = defaultGatewayName + "/Servers" + xbk.ServerName + "/Servers/" + serverName;
                }
                else
                    s = xbk.ServerName + "/Servers/" + serverName;
            }
            return s;
        }

        /// <summary>
        /// Returns the last line of System/Versions/&lt;guid&gt;, or "" for an empty file; a
        /// missing file makes StreamReader throw.
        /// </summary>
        private string GetServerVersion(string serverGuid)
        {
            string s = "";
            using (StreamReader sr = new StreamReader(Path.Combine(xbk.XbkWorkFolder, "System/Versions", serverGuid)))
            {
                // Read the stream to a string, and write the string to the console.
                while (sr.Peek() >= 0)
                {
                    string line = sr.ReadLine();
                    Console.WriteLine(line);
                    s = line;
                }
            }
            return s;
        }
        #endregion
    }
}
