/*
 * Scans a folder of .xbk backup archives and builds one EvbetixServerInfo per archive, recording
 * the problems found in that archive. DoWork chooses the archives, either every archive in the
 * folder or the last sorted archive in each subfolder. For each archive it reads the header
 * metadata and extracts the archive to a work folder. It then compares the serial number and
 * version against lists held in the shared Global object, and checks the configuration, event and
 * trend databases and the XML, XIF and DRF files. Each failure appends text to ErrorReport and
 * clears ServerOk. HandleTrend turns the trend log counts into interval and size histograms, and
 * WriteReport serializes the finished list and stores it encrypted in Global.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Linq;
using System.Data.SQLite;
using System.IO;
using System.Threading;
using System.Xml.Serialization;
using System.Xml;
using System.Security.Cryptography;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Runs one check over a set of backup archives and builds one EvbetixServerInfo per archive; that
    /// list is what the report serializes. XmlInclude lets the serializer handle the nested report
    /// types.
    /// </summary>
    [Serializable]
    [XmlInclude(typeof(EvbetixTrendCountDb))]
    [XmlInclude(typeof(EvbetixPropertyCountDb))]
    [XmlInclude(typeof(EvbetixServerInfo))]
    class XbkAnalyzer
    {
        /// <summary>
        /// Shared Global object, set only through SetGlobal. It supplies the paths, the check mode,
        /// the lists of critical serials and versions, the debug log, the encryption key and the
        /// report slot.
        /// </summary>
        Global v;
        /// <summary>
        /// Holds one entry per processed archive, in processing order. DoWork replaces it on each
        /// run and ReadReport replaces it from XML.
        /// </summary>
        public List<EvbetixServerInfo> Servers;
        Functions f = new Functions();
        /// <summary>
        /// Set only by the two-argument SetGlobal. DoWork reports progress through it before the
        /// per-archive try, so a null worker makes the outer catch end the run with v.LastError.
        /// </summary>
        AbortableBackgroundWorker bgWork;
        /// <summary>
        /// Wall-clock times taken when DoWork starts and after the last archive has been handled.
        /// </summary>
        DateTime dtStart, dtStop;
        /// <summary>
        /// Both counters are reset at the start of every DoWork, so running the same instance again
        /// starts from zero.
        /// </summary>
        int xbkCount = 0;
        long xbkSize = 0;

        /// <summary>
        /// Sets only the Global object, which is enough for WriteReport and ReadReport because
        /// neither of them reports progress.
        /// </summary>
        public void SetGlobal(ref Global v_ref)
        {
            v = v_ref;
        }
        /// <summary>
        /// The overload DoWork needs, because every archive sends progress through the worker.
        /// </summary>
        public void SetGlobal(ref Global v_ref, ref AbortableBackgroundWorker bgWork_ref)
        {
            v = v_ref;
            bgWork = bgWork_ref;
        }
        /// <summary>
        /// Failures inside one archive are caught for that archive, and the run moves on to the
        /// next. Failures outside that scope stop the run and set v.LastError: listing folders,
        /// reporting progress, deleting the work folder or writing the report. In that case
        /// WriteReport is not reached and Servers holds only the archives finished so far.
        /// </summary>
        public void DoWork()
        {
            BgWorkReport bgReport = new BgWorkReport();
            
            try
            {
                dtStart = DateTime.Now;

                xbkCount = 0;
                xbkSize = 0;

                List<XbkBackup> xbks = new List<XbkBackup>();
                // A fresh list, so a report never mixes results from two runs.
                Servers = new List<EvbetixServerInfo>();

                v.WriteDebug(v.ErrorReportHeaderSplit);
                v.WriteDebug(@"New check");
                v.WriteDebug(v.ErrorReportHeaderSplit);
                // Custom mode takes every .xbk directly inside XbkPath, without searching
                // subfolders, and later names each server after its file.
                if (v.customCheck)
                {
                    v.WriteDebug(@"Custom check");
                    string[] filePaths = Directory.GetFiles(v.XbkPath, "*.xbk");
                    if (filePaths.Length > 0)
                    {
                        // Sorting gives a fixed processing order, since GetFiles does not promise
                        // any order.
                        Array.Sort(filePaths);
                        foreach (string xbkFile in filePaths)
                        {
                            xbks.Add(new XbkBackup(xbkFile));
                            v.WriteDebug(@"Adding file: " + xbkFile);
                        }
                    }
                }
                else
                {
                    // Default mode takes one archive per subfolder of XbkPath. Subfolders without
                    // an .xbk file are skipped, and .xbk files lying directly in XbkPath are
                    // ignored.
                    v.WriteDebug(@"Db check");
                    // fetch latest XBK from each backup subfolder
                    foreach (string directory in Directory.GetDirectories(v.XbkPath))
                    {
                        string[] filePaths = Directory.GetFiles(directory, "*.xbk");
                        if (filePaths.Length > 0)
                        {
                            Array.Sort(filePaths);
                            // Only the last file in sorted order is taken. A folder holding a.xbk
                            // and b.xbk contributes b.xbk alone.
                            xbks.Add(new XbkBackup(filePaths[filePaths.Count() - 1]));
                            v.WriteDebug(@"Adding file: " + filePaths[filePaths.Count() - 1]);
                        }
                    }
                }

                for (int cnt_xbk = 0; cnt_xbk < xbks.Count; cnt_xbk++)
                {
                    v.WriteDebug(@"xbk #" + cnt_xbk);
                    XbkBackup xbk = xbks[cnt_xbk];

                    EvbetixServerInfo serv = new EvbetixServerInfo();
                    string serverName = "";
                    // The server name comes from the file name in custom mode (SRV1.xbk gives
                    // SRV1) and otherwise from the parent folder (…\SRV1\x.xbk gives SRV1).
                    if (v.customCheck)
                    {
                        serverName = Path.GetFileNameWithoutExtension(xbk.XbkFileName);
                    }
                    else
                    {
                        serverName = Path.GetFileName(Path.GetDirectoryName(xbk.XbkFileName));
                    }
                    serv.ServerName = serverName;
                    serv.XbkName = Path.GetFileName(xbk.XbkFileName);
                    
                    // xbkSize is a running total over all archives, while each server's XbkSize
                    // is the size of its own file. Files of 10 MB and 5 MB give 10 MB,
                    // then 5 MB. The progress status shows the running total.
                    long fileSize = (new FileInfo(xbk.XbkFileName)).Length;
                    xbkSize += fileSize;
                    serv.XbkSize = fileSize;
                    xbkCount = xbkCount + 1;

                    // Current is 1-based, so the second of five archives reports 2 of 5.
                    bgReport.Servers = xbks.Count;
                    bgReport.Current = cnt_xbk + 1;
                    bgReport.Status = serverName + " - " + Functions.lenToFileSize(xbkSize);
                    // One bgReport instance is changed and sent again for every progress step. The
                    // first argument is a fixed value, and the real data travels in bgReport.
                    bgWork.ReportProgress(1, bgReport);

                    // Any exception from here up to the catch marks only this server as damaged,
                    // and the loop then continues with the next archive.
                    try
                    {
                        // The metadata below is copied from xbk only after ReadContent has run.
                        xbk.ReadContent();

                        serv.ServerVersion = xbk.ServerVersion;
                        serv.ServerVersionMajor = xbk.ServerVersionMajor;
                        serv.ServerVersionMinor = xbk.ServerVersionMinor;
                        serv.ServerVersionRevision = xbk.ServerVersionRevision;
                        serv.ServerType = xbk.ServerType;
                        serv.SerialNumber = xbk.ServerSerial;
                        serv.BackupTime = xbk.BackupTime;
                        serv.SizeConfiguration = xbk.SizeConfiguration;
                        serv.SizeEvent = xbk.SizeEvent;
                        serv.SizeTrend = xbk.SizeTrend;
                        serv.SizeUdt = xbk.SizeUdt;
                        serv.CountUdt = xbk.CountUdt;
                        serv.ServerPath = xbk.ServerName;

                        // Extraction runs only when the header read did not flag damage.
                        // ArchiveDamaged is tested again below, so if extraction sets it, all
                        // later checks are skipped.
                        if (!xbk.ArchiveDamaged)
                        {
                            xbk.ExtractAll();
                            v.WriteDebug(@"Extract result: " + xbk.ExtractResult);
                        }
                        
                        if (!xbk.ArchiveDamaged)
                        {
                            /*
                             * check critical serial number
                            */
                            if (v.SerialsCritical.Contains(serv.SerialNumber))
                            {
                                // The serial, version and release-candidate checks are
                                // independent, so one server can collect several of these
                                // messages.
                                serv.ErrorReport += @"*** server with potential hardware issue ***" + v.nl
                                  + @"The server with serial number " + serv.SerialNumber + @" has a potential hardware issue. Server should be replaced" + v.nl + v.nl;
                                serv.ServerOk = false;
                            }
                            /*
                             * check critical version
                            */
                            if (v.VersionsCritical.Contains(serv.ServerVersion) && serv.ServerType != "PCS")
                            {
                                // The critical-version check skips servers whose type is "PCS";
                                // the release-candidate check below applies to every type.
                                serv.ErrorReport += @"*** version with critical issue ***" + v.nl
                                  + @"Version " + (serv.ServerVersion).ToString() + @" has a critical issue and is not supported. Server must be upgraded" + v.nl + v.nl;
                                serv.ServerOk = false;
                            }
                            /*
                             * check Release Candidate version
                            */
                            if (v.VersionsCandidate.Contains(serv.ServerVersion))
                            {
                                serv.ErrorReport += @"*** release candidate ***" + v.nl
                                  + @"Version " + (serv.ServerVersion).ToString() + @" is a release candidate and is not supported. Server must be upgraded" + v.nl + v.nl;
                                serv.ServerOk = false;
                            }
                        }

                        if (!xbk.ArchiveDamaged)
                        {
                            if (xbk.HasConfiguration)
                            {
                                bgReport.Status = serverName + " - config";
                                bgWork.ReportProgress(1, bgReport);

                                // Only the first entry of PathConfiguration is opened, and it is
                                // joined to the work folder by plain concatenation. Unlike the
                                // event and trend databases, this one also receives the archive.
                                Sqlite sqlCfg = new Sqlite(xbk.XbkWorkFolder + xbk.PathConfiguration[0], ref xbk);

                                // If the integrity check fails, the content check, trend, binds,
                                // properties and upgrade-history queries are all skipped, and
                                // those fields keep their defaults.
                                serv.OkConfiguration = sqlCfg.DbCheck();
                                if (!sqlCfg.DbOk)
                                {
                                    serv.ErrorReport += sqlCfg.SqlError + v.nl2;
                                    serv.ServerOk = false;
                                }
                                else
                                {
                                    // A failed content check is reported, but the trend and other
                                    // queries below still run.
                                    sqlCfg.ConfigurationDbCheck(false);

                                    serv.OkConfigurationContent = sqlCfg.DbCfgOk;

                                    if (sqlCfg.DbCfgOk == false)
                                    {
                                        serv.ServerOk = false;
                                        serv.ErrorReport += sqlCfg.SqlError + v.nl2;
                                    }

                                    // Fills the trend counts and histograms on serv from the same
                                    // open configuration connection.
                                    HandleTrend(ref sqlCfg, ref serv);

                                    sqlCfg.QueryBindsCount();
                                    serv.BindsInternal = sqlCfg.BindsInternal;
                                    serv.BindsExternalOut = sqlCfg.BindsExternalOut;
                                    serv.BindsExternalIn = sqlCfg.BindsExternalIn;

                                    sqlCfg.QueryProperties(@"LocalServer");
                                    serv.LocalServer = sqlCfg.Properties;

                                    sqlCfg.QueryUpgradeHistory();
                                    serv.UpgradeHistory = sqlCfg.UpgradeHistory;
                                }
                                // dispose connection, in order to release file for file check
                                if (sqlCfg != null)
                                {
                                    // The database is released before the work folder is deleted
                                    // at the end of this loop pass.
                                    sqlCfg.Dispose();
                                    GC.Collect();
                                }
                            }
                        
                            if (xbk.HasEvent)
                            {
                                bgReport.Status = serverName + " - event";
                                bgWork.ReportProgress(1, bgReport);
                                
                                // Only an integrity check is run on the event database.
                                Sqlite sqlEvt = new Sqlite(xbk.XbkWorkFolder + xbk.PathEvent[0]);

                                serv.OkEvent = sqlEvt.DbCheck();
                                if (sqlEvt.DbOk == false)
                                {
                                    serv.ErrorReport += sqlEvt.SqlError + v.nl2;
                                    serv.ServerOk = false;
                                }
                            	// dispose connection, in order to release file for file check
                                if (sqlEvt != null)
                                {
                                    sqlEvt.Dispose();
                                    GC.Collect();
                                }
                            }

                            if (xbk.HasTrend)
                            {
                                bgReport.Status = serverName + " - trend";
                                bgWork.ReportProgress(1, bgReport);
                                
                                // Only an integrity check is run on the trend database; the trend
                                // statistics come from the configuration database.
                                Sqlite sqlTrd = new Sqlite(xbk.XbkWorkFolder + xbk.PathTrend[0]);

                                serv.OkTrend = sqlTrd.DbCheck();
                                if (sqlTrd.DbOk == false)
                                {
                                    serv.ErrorReport += sqlTrd.SqlError + v.nl2;
                                    serv.ServerOk = false;
                                }
                            	// dispose connection, in order to release file for file check
                                if (sqlTrd != null)
                                {
                                    sqlTrd.Dispose();
                                    GC.Collect();
                                }
                            }
                            
                            /*
                             * check UDT xml files
                            */
                            serv.OkUdt = true;
                            
                        	// check if files are duplicated in v2 and v3
                            if (xbk.FilesInBackupPublicx2.Count > 0)
                            {
                                // The duplicates are listed one per line under a single heading.
                                // This clears ServerOk but leaves OkUdt unchanged.
                                serv.ErrorReport += @"Duplicate files" + v.nl;
                                foreach (string duplicate in xbk.FilesInBackupPublicx2)
                                {
                                    serv.ErrorReport += @" - " + duplicate + v.nl;
                                }
                                serv.ServerOk = false;
                            }
                            
                            bgReport.Status = serverName + @" - udt";
                            bgWork.ReportProgress(1, bgReport);
                            // Every .xml file anywhere under the work folder is test-loaded,
                            // including the device template and DRF XML files checked below. The
                            // path is made relative by removing the work folder prefix.
                            foreach (string filePath in Directory.EnumerateFiles(xbk.XbkWorkFolder, "*.xml", SearchOption.AllDirectories))
                            {
                                UdtFile udt = new UdtFile(xbk.XbkWorkFolder, filePath.Replace(xbk.XbkWorkFolder, ""));

                                if (!udt.TestXml())
                                {
                                    // A blank line separates this error from earlier text.
                                    // udt.LastError is appended as it is.
                                    if (serv.ErrorReport != "")
                                    {
                                        serv.ErrorReport += v.nl;
                                    }
                                    serv.ErrorReport += @"Error loading file: " + udt.UdtFileName + v.nl;
                                    serv.ErrorReport += udt.LastError;
                                    serv.OkUdt = false;
                                    serv.ServerOk = false;
                                }
                            }

                            /*
                             * check XIF device template files
                             */
                            bgReport.Status = serverName + @" - xif";
                            bgWork.ReportProgress(0, bgReport);
                            // LonPath is placed between the work folder and "/devicetemplates" by
                            // string concatenation.
                            if (Directory.Exists(xbk.XbkWorkFolder + @xbk.LonPath + @"/devicetemplates"))
                            {
                                // first check existance of original source file
                                foreach (string filePath in Directory.EnumerateFiles(xbk.XbkWorkFolder + @xbk.LonPath + @"/devicetemplates", "pid*.xml", SearchOption.TopDirectoryOnly))
                                {
                                    // Each pid….xml needs a sibling with the same stem ending in
                                    // ___XIF.cdata. For example, pidX.xml needs pidX___XIF.cdata.
                                    if (!File.Exists(filePath.Replace(@".xml", @"___XIF.cdata")))
                                    {
                                        // The id is the file name without "pid" and ".xml", and it
                                        // is reported so the template can be found.
                                        string pid = Path.GetFileName(filePath).Replace("pid", "").Replace(".xml", "");
                                        serv.ErrorReport += @"Error in XIF file: Missing device template source file (EVBETIX: " + pid + @")" + v.nl;
                                        serv.OkUdt = false;
                                        serv.ServerOk = false;
                                    }
                                }
                                // Each XIF source is extracted to a temporary file, and its header
                                // decides whether it is parsed as text. An empty type result is
                                // the only case that reaches the text parsing.
                                foreach (string filePath in Directory.EnumerateFiles(xbk.XbkWorkFolder + @xbk.LonPath + @"/devicetemplates", "*___XIF.cdata", SearchOption.TopDirectoryOnly))
                                {
                                    UdtFile udt = new UdtFile(xbk.XbkWorkFolder, filePath.Replace(xbk.XbkWorkFolder, ""));
                                    udt.ExtractFile();
                                    string fileType = Functions.FileTypeFromReadFileHeader(Path.Combine(udt.UdtWorkFolder, udt.TempFileName));
                                    string pid = Path.GetFileName(filePath).Replace("pid", "").Replace(@"___XIF.cdata", "");
                                    // A valid id has 16 characters, which is eight two-character
                                    // groups with the colons removed. Any other length is reported
                                    // without parsing the file.
                                    if (pid.Length != 16)
                                    {
                                        serv.ErrorReport += @"Error handling XIF file: " + Path.GetFileName(filePath) + v.nl;
                                        serv.OkUdt = false;
                                        serv.ServerOk = false;                                        
                                    }
                                    else if (fileType != "")
                                    {
                                        // A result of four characters or fewer is reported as a
                                        // file type name; a longer result is reported as it
                                        // stands, as an error text.
                                        if (fileType.Length <= 4)
                                        {
                                            serv.ErrorReport += @"Error handling XIF file: XIF is not a txt file but a " + fileType + @" file (" + pid + ")" + v.nl;
                                        }
                                        else
                                        {
                                            serv.ErrorReport += @"Error handling XIF file: " + fileType + @" (" + pid + ")" + v.nl;
                                        }
                                        serv.OkUdt = false;
                                        serv.ServerOk = false;                                        
                                    }
                                    else
                                    {
                                        string temp = udt.TempFileName;
                                        // read file, skip the 4 first lines, take next line and use as program ID
                                        string devTempId = File.ReadLines(udt.UdtWorkFolder + temp).Skip(4).Take(1).First();
                                        // This id is rejected even when it matches the file name.
                                        if (devTempId == "80:00:13:52:00:06:04:00")
                                        {
                                            serv.ErrorReport += @"Error in XIF file: EmptyXenta device template (80:00:13:52:00:06:04:00) is a built in type" + v.nl;
                                            serv.OkUdt = false;
                                            serv.ServerOk = false;
                                        }
                                        else if (pid != devTempId.Replace(":", ""))
                                        {
                                            // The comparison removes the colons first, so
                                            // "AB:CD:…" becomes "ABCD…". A match that differs only
                                            // in case is written as a warning, but it still clears
                                            // OkUdt and ServerOk.
                                            if (pid.ToLower() == devTempId.Replace(":", "").ToLower())
                                            {
                                                serv.ErrorReport += @"Warning in XIF file: Upper/lower case mismatch in program ID (EVBETIX: " + pid + @" - XIF: " + devTempId + @")" + v.nl;
                                            }
                                            else
                                            {
                                                serv.ErrorReport += @"Error in XIF file: Mismatching program ID (EVBETIX: " + pid + @" - XIF: " + devTempId + @")" + v.nl;
                                            }
                                            serv.OkUdt = false;
                                            serv.ServerOk = false;
                                        }
                                    }
                                    // remove temporary files
                                    if (Directory.Exists(udt.UdtWorkFolder))
                                    {
                                        // The temporary folder is removed after every branch
                                        // above, including a rejected id length.
                                        Directory.Delete(udt.UdtWorkFolder, true);
                                    }
                                }
                            }
                            /*
                             * check DRF device resource files
                             */
                            bgReport.Status = serverName + @" - drf";
                            bgWork.ReportProgress(0, bgReport);
                            // Each subfolder of types is one type and must hold at least one
                            // drf_*.xml. Each of those XML files needs four sibling .cdata files
                            // with the suffixes ___ENU, ___FMT, ___FPT and ___TYP.
                            if (Directory.Exists(xbk.XbkWorkFolder + @xbk.LonPath + "/types"))
                            {
                                // first check existance of original source files, each type must have at least one xml file
                                foreach (string filePath in Directory.EnumerateDirectories(Path.Combine(xbk.XbkWorkFolder, xbk.LonPath, @"types"), "*", SearchOption.TopDirectoryOnly))
                                {
                                    if (Directory.EnumerateFiles(filePath, "drf_*.xml", SearchOption.TopDirectoryOnly).Count() == 0)
                                    {
                                        string type = Path.GetFileName((filePath));
                                        serv.ErrorReport += @"Error in DRF file: Missing resource file source file (EVBETIX: " + type + @")" + v.nl;
                                        serv.OkUdt = false;
                                        serv.ServerOk = false;
                                    }
                                    foreach (string filePath2 in Directory.EnumerateFiles(filePath, "drf_*.xml", SearchOption.TopDirectoryOnly))
                                    {
                                        // check existance of the ENU, FMT, FPT and TYP source files
                                        if (!File.Exists(filePath2.Replace(".xml", "___ENU.cdata")))
                                        {
                                            // The messages name the type folder, not the XML file,
                                            // so a type with two drf files that both lack ENU
                                            // gives two identical lines.
                                            string type = Path.GetFileName(filePath);
                                            serv.ErrorReport += @"Error in DRF file: Missing resource file ENU source file (EVBETIX: " + type + @")" + v.nl;
                                            serv.OkUdt = false;
                                            serv.ServerOk = false;
                                        }
                                        if (!File.Exists(filePath2.Replace(".xml", "___FMT.cdata")))
                                        {
                                            string type = Path.GetFileName(filePath);
                                            serv.ErrorReport += @"Error in DRF file: Missing resource file FMT source file (EVBETIX: " + type + @")" + v.nl;
                                            serv.OkUdt = false;
                                            serv.ServerOk = false;
                                        }
                                        if (!File.Exists(filePath2.Replace(".xml", "___FPT.cdata")))
                                        {
                                            string type = Path.GetFileName(filePath);
                                            serv.ErrorReport += @"Error in DRF file: Missing resource file FPT source file (EVBETIX: " + type + @")" + v.nl;
                                            serv.OkUdt = false;
                                            serv.ServerOk = false;
                                        }
                                        if (!File.Exists(filePath2.Replace(".xml", "___TYP.cdata")))
                                        {
                                            string type = Path.GetFileName(filePath);
                                            serv.ErrorReport += @"Error in DRF file: Missing resource file TYP source file (EVBETIX: " + type + @")" + v.nl;
                                            serv.OkUdt = false;
                                            serv.ServerOk = false;
                                        }
                                    }
                                }
                            }
                        }

                    // This is also reached when extraction flagged the damage. ExtractResult then
                    // explains the failure after a blank-line separator.
                    if (xbk.ArchiveDamaged)
                        {
                            v.WriteDebug(@"Archive damaged");
                            if (serv.ErrorReport != "")
                            {
                                serv.ErrorReport += v.nl;
                            }
                            serv.ErrorReport += xbk.ExtractResult + v.nl;
                            serv.Damaged = true;
                            serv.ServerOk = false;
                        }
                    }
                    catch (Exception e)
                    {
                        // Any exception counts as damage, including one raised by a file check
                        // after a successful extraction.
                        v.WriteDebug(@"Exception: " + e.Message);
                        if (serv.ErrorReport != "")
                        {
                            serv.ErrorReport += v.nl;
                        }
                        serv.ErrorReport += e.Message + v.nl;
                        serv.Damaged = true;
                        serv.ServerOk = false;
                    }

                    // cleanup
                    string XbkWorkFolder = xbk.XbkWorkFolder;
                    // XbkWorkFolder is read before Dispose so the folder can still be deleted
                    // afterwards. This cleanup runs after both success and failure.
                    if (xbk != null)
                    {
                        xbk.Dispose();
                        GC.Collect();
                    }
                    // This runs outside the per-archive try, so a file still held open makes the
                    // recursive delete throw and ends the whole run.
                    if (Directory.Exists(XbkWorkFolder))
                    {
                        Directory.Delete(XbkWorkFolder, true);
                    }
                    // Lone \n becomes \r\n, while existing \r\n stays as it is: "a\nb\r\nc"
                    // becomes "a\r\nb\r\nc". The text is then Base64-encoded, so the stored
                    // ErrorReport must be decoded before it is read.
                    serv.ErrorReport = f.Base64Encode(System.Text.RegularExpressions.Regex.Replace(serv.ErrorReport, @"(?<!\r)\n", "\r\n"));

                    // Added even for damaged or failed archives, so Servers has one entry per
                    // archive taken.
                    Servers.Add(serv);
                }

                dtStop = DateTime.Now;

                // Runs only after every archive is done; an exception that escapes the loop skips
                // it.
                WriteReport();
            }
            catch (ThreadAbortException iex)
            {
                // The runtime raises ThreadAbortException again at the end of this catch, so the
                // run still ends after the message is recorded.
                v.LastError = iex.Message.ToString();
            }
            catch (Exception ex)
            {
                v.LastError = ex.Message.ToString();
            }
        }

        /// <summary>
        /// The trend queries run in a fixed order, each only if the previous query succeeded. After
        /// a failure the later lists stay empty, but everything gathered so far is still written to
        /// serv. trendCount is taken even when the first query fails.
        /// </summary>
        private void HandleTrend(ref Sqlite sqlCfg, ref EvbetixServerInfo serv)
        {
        	bool WorkOk;
            EvbetixTrendCountDb trendCount = new EvbetixTrendCountDb();
            long trendMaster = 0;
            List<EvbetixPropertyCountDb> trendTxSizes = new List<EvbetixPropertyCountDb>();
            List<EvbetixPropertyCountDb> trendETSizes = new List<EvbetixPropertyCountDb>();
            List<EvbetixPropertyCountDb> trendBACnetSizes = new List<EvbetixPropertyCountDb>();
            List<EvbetixPropertyCountDb> trendIntervals = new List<EvbetixPropertyCountDb>();
            List<EvbetixPropertyCountDb> trendIntervalsBACnet = new List<EvbetixPropertyCountDb>();

            WorkOk = sqlCfg.QueryTrendLogCount();
            trendCount = sqlCfg.TrendCount;

            // Sums the five log kinds. For example, 10 + 2 + 3 + 0 + 5 gives 20 master logs, and
            // this total is used to pad the size histogram below.
            trendMaster = trendCount.TLog + trendCount.ManualTLog + trendCount.TLogChangeOfValue + trendCount.TLogMeter + trendCount.TLogSignalTriggered;

        	// trendintervals
            if (WorkOk)
            {
                WorkOk = sqlCfg.QueryTrendLogIntervals();
                trendIntervals = sqlCfg.TrendIntervals;

            	// trend logs without a sampling interval are counted at 900 secs (900000)
            	long templateIntervalCount = 0;
            	foreach (EvbetixPropertyCountDb t in trendIntervals)
            	{
            		templateIntervalCount = templateIntervalCount + t.Count;
            	}
            	// Padding uses TLog, not trendMaster. With TLog 50 and intervals of 30 at 60000
            	// and 10 at 900000, the sum is 40, so 10 is added to the 900000 bucket, which then
            	// holds 20.
            	if (templateIntervalCount < trendCount.TLog)
            	{
					bool intFound = false;
            		foreach (EvbetixPropertyCountDb t in trendIntervals)
            		{
            			if (t.PropertyInt == 900000)
            			{
            				t.Count = t.Count + (trendCount.TLog - templateIntervalCount);
            				intFound = true;
            				break;
            			}
            		}
            		if (intFound == false)
            		{
            			EvbetixPropertyCountDb t = new EvbetixPropertyCountDb();
            			t.Count = trendCount.TLog - templateIntervalCount;
            			t.PropertyInt = 900000;
            			trendIntervals.Add(t);
            		}
            	}
            }
            // trendintervals BACnet
            if (WorkOk)
            {
                // BACnet intervals are multiplied by ten in place, so the list stored in
                // tIntervalsBACnet also holds the scaled values (6000 becomes 60000). With 12
                // BACnet logs and 8 interval entries, BACnetInterval is 8 and BACnetCOV is 4.
                WorkOk = sqlCfg.QueryTrendLogIntervalsBACnet();
                trendIntervalsBACnet = sqlCfg.TrendIntervalsBACnet;

        		long templateIntervalBaCount = 0;
        		foreach (EvbetixPropertyCountDb t in trendIntervalsBACnet)
        		{
        			templateIntervalBaCount = templateIntervalBaCount + t.Count;
        			t.PropertyInt = t.PropertyInt * 10;
        		}
        		trendCount.BACnetInterval = templateIntervalBaCount;
        		trendCount.BACnetCOV = trendCount.BACnet - templateIntervalBaCount;
        		
        		// The scaled buckets are merged into trendIntervals. A matching value adds to that
        		// bucket's count, and a new value is appended as a copy.
        		foreach (EvbetixPropertyCountDb t in trendIntervalsBACnet)
        		{
        			bool intFound = false;
        			foreach (EvbetixPropertyCountDb t1 in trendIntervals)
        			{
        				if (t1.PropertyInt == t.PropertyInt)
        				{
        					t1.Count = t1.Count + t.Count;
        					intFound = true;
        					break;
        				}
        			}
        			if (intFound == false)
        			{
        				EvbetixPropertyCountDb t1 = new EvbetixPropertyCountDb();
        				t1.Count = t.Count;
        				t1.PropertyInt = t.PropertyInt;
        				trendIntervals.Add(t1);
        			}
        		}
            }
            
            // trendsizes master
            if (WorkOk)
            {
                WorkOk = sqlCfg.QueryTrendLogSizes("TLog");
                trendTxSizes = sqlCfg.TrendSizes;

            	long templateSizeCount = 0;
            	foreach (EvbetixPropertyCountDb t in trendTxSizes)
            	{
            		templateSizeCount = templateSizeCount + t.Count;
            	}
            	// Pads against all five master kinds. With 20 master logs and 15 sized ones, 5 are
            	// added to the 1412 bucket, which is created when it is missing.
            	if (templateSizeCount < trendMaster)
            	{
					bool intFound = false;
            		foreach (EvbetixPropertyCountDb t in trendTxSizes)
            		{
            			if (t.PropertyInt == 1412)
            			{
            				t.Count = t.Count + (trendMaster - templateSizeCount);
            				intFound = true;
            				break;
            			}
            		}
            		if (intFound == false)
            		{
            			EvbetixPropertyCountDb t = new EvbetixPropertyCountDb();
            			t.PropertyInt = 1412;
            			t.Count = trendMaster - templateSizeCount;
            			trendTxSizes.Add(t);
            		}
            	}
            }
            // trendsizes BACnet
            if (WorkOk)
            {
                // BACnet sizes are merged into trendTxSizes, so tTxSizes covers master and BACnet
                // logs while tTxCount counts master logs only.
                WorkOk = sqlCfg.QueryTrendLogSizes("BACnet");
                trendBACnetSizes = sqlCfg.TrendSizes;

            	long templateSizeCount = 0;
            	foreach (EvbetixPropertyCountDb t in trendBACnetSizes)
            	{
            		templateSizeCount = templateSizeCount + t.Count;
            	
            		bool intFound = false;
            		foreach (EvbetixPropertyCountDb t1 in trendTxSizes)
            		{
            			if (t1.PropertyInt == t.PropertyInt)
            			{
            				t1.Count = t1.Count + t.Count;
            				intFound = true;
            				break;
            			}
            		}
            		if (intFound == false)
            		{
            			EvbetixPropertyCountDb t1 = new EvbetixPropertyCountDb();
            			t1.PropertyInt = t.PropertyInt;
            			t1.Count = t.Count;
            			trendTxSizes.Add(t1);
            		}
            	}
            	// The unsized BACnet logs are added to the bucket of size 10 in trendTxSizes, not
            	// in trendBACnetSizes. For example, 12 BACnet logs with 9 sized adds 3.
            	if (templateSizeCount < trendCount.BACnet)
            	{
					bool intFound = false;
            		foreach (EvbetixPropertyCountDb t in trendTxSizes)
            		{
            			if (t.PropertyInt == 10)
            			{
            				t.Count = t.Count + (trendCount.BACnet - templateSizeCount);
            				intFound = true;
            				break;
            			}
            		}
            		if (intFound == false)
            		{
            			EvbetixPropertyCountDb t = new EvbetixPropertyCountDb();
            			t.PropertyInt = 10;
            			t.Count = trendCount.BACnet - templateSizeCount;
            			trendTxSizes.Add(t);
            		}
            	}
            }
            // trendsizes ET
            if (WorkOk)
            {
                // ET sizes stay in their own list, padded against ETLog into the 5000 bucket.
                WorkOk = sqlCfg.QueryTrendLogSizes("ETLog");
                trendETSizes = sqlCfg.TrendSizes;

            	long templateSizeCount = 0;
            	foreach (EvbetixPropertyCountDb t in trendETSizes)
            	{
            		templateSizeCount = templateSizeCount + t.Count;
            	}
            	if (templateSizeCount < trendCount.ETLog)
            	{
					bool intFound = false;
            		foreach (EvbetixPropertyCountDb t in trendETSizes)
            		{
            			if (t.PropertyInt == 5000)
            			{
            				t.Count = t.Count + (trendCount.ETLog - templateSizeCount);
            				intFound = true;
            				break;
            			}
            		}
            		if (intFound == false)
            		{
            			EvbetixPropertyCountDb t = new EvbetixPropertyCountDb();
            			t.PropertyInt = 5000;
            			t.Count = trendCount.ETLog - templateSizeCount;
            			trendETSizes.Add(t);
            		}
            	}
            }

            // Every result is written even when a query failed, leaving the later lists empty.
            serv.tCount = trendCount;
            serv.tTxCount = trendMaster;
            serv.tTxSizes = trendTxSizes;
            serv.tETSizes = trendETSizes;
            serv.tSizesBACnet = trendBACnetSizes;
            serv.tIntervals = trendIntervals;
            serv.tIntervalsBACnet = trendIntervalsBACnet;
        }

		/// <summary>
		/// Servers must not be null, because its runtime type selects the serializer. The XML is
		/// encrypted with v.EncryptionKey and kept only in v.LoadReport.
		/// </summary>
		public void WriteReport()
		{
			XmlSerializer xmls = new XmlSerializer(Servers.GetType());
	        StringWriter sw = new StringWriter();

			xmls.Serialize(sw, Servers);
			v.LoadReport = EncryptionHelper.Encrypt(sw.ToString(), v.EncryptionKey);
		}
		
		/// <summary>
		/// Servers must be non-null on entry for GetType. v.LoadReport is parsed directly as XML,
		/// without decryption, then serialized again and written to the console. After the call it
		/// holds the encrypted text.
		/// </summary>
		public void ReadReport()
		{
			XmlSerializer xmls = new XmlSerializer(Servers.GetType());
			// The new list is replaced by the result of deserialization just below.
			Servers = new List<EvbetixServerInfo>();

			using (XmlReader reader = XmlReader.Create(new StringReader(v.LoadReport)))
			{
			    Servers = (List<EvbetixServerInfo>)xmls.Deserialize(reader);
			}

			StringWriter sw = new StringWriter();
			xmls.Serialize(sw, Servers);
			System.Console.Write(sw);
			v.LoadReport = EncryptionHelper.Encrypt(sw.ToString(), v.EncryptionKey);
		}
    }
}
