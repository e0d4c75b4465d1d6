/*
 * Plain result record for one server in a load check, with every field public and given a starting
 * value. Strings start as "" and lists as empty, so readers can use them without null checks:
 * frmMain builds a list row from the name, backup, version, type and serial fields plus Damaged
 * and ServerOk, and Functions.GetLocalServer searches LocalServer.
 */
using System;
using System.Collections.Generic;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// The load check's result for one server; XbkAnalyzer serialises a list of these into the load report.
    /// </summary>
    public class EvbetixServerInfo
    {
        public string ServerName = "";
        public string ServerPath = "";
        public string ServerType = "";
        public string ServerVersion = "";
        public int ServerVersionMajor;
        public int ServerVersionMinor;
        public int ServerVersionRevision;
        public string SerialNumber = "";
        public DateTime BackupTime;
        public string XbkName = "";
        public long XbkSize;
        public string ErrorReport = "";

        /// <summary>
        /// Starts true, so a server counts as OK until something clears it; frmMain colours its row
        /// green or red from this field alone, even for a damaged backup.
        /// </summary>
        public bool ServerOk = true;
        public bool Damaged;
        public bool OkConfiguration;
        public bool OkConfigurationContent;
        public bool OkEvent;
        public bool OkTrend;
        public bool OkUdt;
        public bool TrendOk = true;

        public long SizeConfiguration;
        public long SizeEvent;
        public long SizeTrend;
        public long SizeUdt;
        public long CountUdt;

        public long BindsInternal;
        public long BindsExternalOut;
        public long BindsExternalIn;

        /// <summary>
        /// Name/value properties searched by name in Functions.GetLocalServer; the first match
        /// wins.
        /// </summary>
        public List<EvbetixPropertyDb> LocalServer = new List<EvbetixPropertyDb>();
        public List<UpgradeHistory> UpgradeHistory = new List<UpgradeHistory>();

        public EvbetixTrendCountDb tCount = new EvbetixTrendCountDb();
        public long tTxCount;
        public List<EvbetixPropertyCountDb> tTxSizes = new List<EvbetixPropertyCountDb>();
        public List<EvbetixPropertyCountDb> tETSizes = new List<EvbetixPropertyCountDb>();
        public List<EvbetixPropertyCountDb> tSizesBACnet = new List<EvbetixPropertyCountDb>();
        public List<EvbetixPropertyCountDb> tIntervals = new List<EvbetixPropertyCountDb>();
        public List<EvbetixPropertyCountDb> tIntervalsBACnet = new List<EvbetixPropertyCountDb>();
    }
}
