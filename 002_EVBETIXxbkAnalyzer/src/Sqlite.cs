using Microsoft.Win32.SafeHandles;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Holds every query result as instance state: each Query method replaces or clears the field
    /// it owns, so a getter returns whatever the most recent call for that field stored. Several
    /// methods share the properties and binds lists, which makes call order matter. The caller owns
    /// the instance and must Dispose it to close the database connection.
    /// </summary>
    class Sqlite : IDisposable
    {


        // Track whether Dispose has been called.
        bool disposed = false;

        Global v = new Global();

        // Create a SafeHandle, as recommended. 
        SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);


        // Implement IDisposable.
        public void Dispose()
        {
            // Runs the managed cleanup path; the disposed flag turns any later call into a no-op,
            // so calling Dispose twice does not touch the connection again.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Standard dispose pattern: disposing is true when called from Dispose, and only that path
        /// releases managed objects such as the connection.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposed)
            {
                return;
            }
            
            // Managed objects are released only on the disposing path; with disposing false the
            // method just marks the instance as disposed.
            if (disposing)
            {
                // Cleanup managed objects by calling their
                // Dispose() methods.
                handle.Dispose();

                // Close database connection if it's open
                if (db != null)
                {
                    // Cancel is sent to any command still running on the connection before Close;
                    // a connection that is not in the Open state skips both calls and is only
                    // disposed.
                    if (db.State == System.Data.ConnectionState.Open)
                    {
                        db.Cancel();
                        db.Close();
                    }
                    db.Dispose();
                }
            }

            // Set after cleanup so that a second call returns at the guard above instead of
            // disposing the connection again.
            disposed = true;
        }


        #region Constants

        #endregion


        #region Variables

        /// <summary>
        /// Backup metadata (server type, version numbers and object limits) that
        /// ConfigurationDbCheck reads at many points without a null test. It stays null when the
        /// one-argument constructor is used, so only instances built with the XbkBackup constructor
        /// can run that check without a NullReferenceException.
        /// </summary>
        private XbkBackup xbk;

        /// <summary>
        /// File path placed verbatim after DataSource= in the connection string that OpenDb builds.
        /// </summary>
        private string dbName;

        /// <summary>
        /// Becomes true only when DbCheck sees a single integrity row reading "ok". Every query
        /// method's catch block sets it false, so a query that fails after a successful DbCheck
        /// reverses the earlier result.
        /// </summary>
        private bool dbOk;
        public bool DbOk
        {
            get { return dbOk; }
        }

        /// <summary>
        /// Starts true in both constructors and is only ever cleared, by findings in
        /// ConfigurationDbCheck. Nothing in this class sets it back to true, so running the check a
        /// second time keeps the first run's findings in effect.
        /// </summary>
        private bool dbCfgOk;
        public bool DbCfgOk
        {
            get { return dbCfgOk; }
        }

        private string dbSize;
        public string DbSize
        {
            get { return dbSize; }
        }

        private string dbPageSize;
        public string DbPageSize
        {
            get { return dbPageSize; }
        }

        private string dbStore;
        public string DbStore
        {
            get { return dbStore; }
        }

        private string dbJournal;
        public string DbJournal
        {
            get { return dbJournal; }
        }

        /// <summary>
        /// Created only by QueryTableNames, so the getter returns null before that call. A row
        /// whose name is not a string is stored as "NA".
        /// </summary>
        private List<string> dbTableNames;
        public List<string> DbTableNames
        {
            get { return this.dbTableNames; }
        }

        /// <summary>
        /// Number of ObjectInstancePath rows whose path starts with "~/", set by QueryDbCount and
        /// compared with the object limit in ConfigurationDbCheck.
        /// </summary>
        private long dbCount;
        public long DbCount
        {
            get { return this.dbCount; }
        }

        /// <summary>
        /// Accumulated diagnostic text. AddError appends each message after a blank line, query
        /// failures add their exception messages with a method tag, and DbCheck empties it before
        /// running the integrity check.
        /// </summary>
        private string sqlError;
        public string SqlError
        {
            get { return sqlError; }
        }

        /// <summary>
        /// The single connection every query uses. OpenDb creates it on first use and replaces it
        /// whenever it is not in the Open state; Dispose closes and disposes it.
        /// </summary>
        private SQLiteConnection db;

        /// <summary>
        /// ServerName path rows loaded by QueryServerPaths; only Id and ServerName are filled in
        /// each record.
        /// </summary>
        private List<EvbetixServerDb> servers;
        public List<EvbetixServerDb> Servers
        {
            get { return this.servers; }
        }

        /// <summary>
        /// HTTP port properties from QueryPorts, later checked for values of zero or below.
        /// </summary>
        private List<EvbetixPortDb> ports;
        public List<EvbetixPortDb> Ports
        {
            get { return this.ports; }
        }

        /// <summary>
        /// Shared result list. QueryBinds clears and refills it, and both
        /// QueryAlarmNotificationRemoteTrigger and QueryRS485Ports fill it through QueryBinds, so
        /// it holds the rows of the most recent QueryBinds call that got as far as executing its
        /// query.
        /// </summary>
        private List<EvbetixBindDb> binds;
        public List<EvbetixBindDb> Binds
        {
            get { return this.binds; }
        }

        /// <summary>
        /// One of three counts set by QueryBindsCount, split by whether the subject and target
        /// paths begin with "/". This one counts bindings where neither path does.
        /// </summary>
        private long bindsInternal;
        public long BindsInternal
        {
            get { return this.bindsInternal; }
        }

        /// <summary>
        /// Bindings whose subject path does not begin with "/" but whose target path does.
        /// </summary>
        private long bindsExternalOut;
        public long BindsExternalOut
        {
            get { return this.bindsExternalOut; }
        }

        /// <summary>
        /// Bindings whose subject path begins with "/" while the target path does not.
        /// </summary>
        private long bindsExternalIn;
        public long BindsExternalIn
        {
            get { return this.bindsExternalIn; }
        }

        /// <summary>
        /// Local server record built by ConfigurationDbCheck from the FullPath property of the
        /// object at path "~". It is null until that check runs with a successful property query.
        /// </summary>
        private EvbetixServerDb server;
        public EvbetixServerDb Server
        {
            get { return this.server; }
        }

        /// <summary>
        /// Path of the object bound to a DefaultDomain property, set by QueryDefaultDomain. It
        /// stays null when no row matches, and becomes "" when the matched path is not a string.
        /// </summary>
        private string defaultDomain;
        public string DefaultDomain
        {
            get { return this.defaultDomain; }
        }

        /// <summary>
        /// Workspace objects loaded by QueryWorkspaces; ConfigurationDbCheck tests each NAME for
        /// '&amp;'.
        /// </summary>
        private List<EvbetixWorkspaceDb> workspaces;
        public List<EvbetixWorkspaceDb> Workspaces
        {
            get { return this.workspaces; }
        }

        /// <summary>
        /// Shared scratch list filled by QueryProperties. ConfigurationDbCheck, QueryRS485Ports and
        /// QueryServerGUIDMismatch each reload it with a different object set and read it straight
        /// after, so its contents depend on the last obj argument passed.
        /// </summary>
        private List<EvbetixPropertyDb> properties;
        public List<EvbetixPropertyDb> Properties
        {
            get { return this.properties; }
        }

        /// <summary>
        /// Rows from QueryPropertiesExtended, one per property, carrying the owning object's type
        /// base, GUID, type name, path, name and description.
        /// </summary>
        private List<EvbetixPropertyExtendedDb> propertiesExtended;
        public List<EvbetixPropertyExtendedDb> PropertiesExtended
        {
            get { return this.propertiesExtended; }
        }

        /// <summary>
        /// BACnet trend log Buffer_Size rows. QueryBACnetTrend stores the object path in Name, not
        /// in Path.
        /// </summary>
        private List<EvbetixPropertyDb> bacnettrend;
        public List<EvbetixPropertyDb> BACnetTrend
        {
            get { return this.bacnettrend; }
        }

        /// <summary>
        /// Shared by QueryUdtFiles and QuerySharedUdtFiles; each clears it before adding its own
        /// rows, so it reflects only the last of the two to run.
        /// </summary>
        private List<EvbetixPropertyDb> udtfiles;
        public List<EvbetixPropertyDb> UDTFiles
        {
            get { return this.udtfiles; }
        }

        /// <summary>
        /// Trend log count from QueryLimitations, combining all TLog types, manual logs and BACnet
        /// trend logs; -1 when the SUM is NULL.
        /// </summary>
        private long tLogCount;
        public long TLogCount
        {
            get { return this.tLogCount; }
        }

        /// <summary>
        /// Extended trend log count from QueryLimitations, compared with xbk.LimitETLog.
        /// </summary>
        private long etLogCount;
        public long ETLogCount
        {
            get { return this.etLogCount; }
        }

        /// <summary>
        /// Trend log objects from QueryTrendLogs. In each record Name holds the type name and Value
        /// holds the ObjectType.Base.
        /// </summary>
        private List<EvbetixPropertyDb> trendLogs;
        public List<EvbetixPropertyDb> TrendLogs
        {
            get { return this.trendLogs; }
        }

        /// <summary>
        /// Meter objects from QueryMeters, stored the same way as trendLogs, with Value holding the
        /// type base.
        /// </summary>
        private List<EvbetixPropertyDb> meters;
        public List<EvbetixPropertyDb> Meters
        {
            get { return this.meters; }
        }

        /// <summary>
        /// Per-type trend log counts built by QueryTrendLogCount; each counter is -1 when its SUM
        /// is NULL.
        /// </summary>
        private EvbetixTrendCountDb trendCount;
        public EvbetixTrendCountDb TrendCount
        {
            get { return this.trendCount; }
        }

        /// <summary>
        /// Histogram of log sizes for one trend family from QueryTrendLogSizes: PropertyInt is a
        /// size and Count is how many logs use it.
        /// </summary>
        private List<EvbetixPropertyCountDb> trendSizes;
        public List<EvbetixPropertyCountDb> TrendSizes
        {
            get { return this.trendSizes; }
        }

        /// <summary>
        /// Histogram of Interval values, counted over trend.TLog objects only, from
        /// QueryTrendLogIntervals.
        /// </summary>
        private List<EvbetixPropertyCountDb> trendIntervals;
        public List<EvbetixPropertyCountDb> TrendIntervals
        {
            get { return this.trendIntervals; }
        }

        /// <summary>
        /// Histogram of non-zero TimeSpanHundredths values on BACnet trend logs, from
        /// QueryTrendLogIntervalsBACnet.
        /// </summary>
        private List<EvbetixPropertyCountDb> trendIntervalsBACnet;
        public List<EvbetixPropertyCountDb> TrendIntervalsBACnet
        {
            get { return this.trendIntervalsBACnet; }
        }

        /// <summary>
        /// Replaced by both QueryLimitations and QueryModbusCount. The first fills eight counters;
        /// ModbusValue and ModbusSlaveDevice are filled only by QueryModbusCount.
        /// </summary>
        private EvbetixModbusCountDb modbusCount;
        public EvbetixModbusCountDb ModbusCount
        {
            get { return this.modbusCount; }
        }

        /// <summary>
        /// Paths of objects whose path, name or description text contains the hex sequence EFBFBD,
        /// filled by QueryReplacementChar.
        /// </summary>
        private List<string> replacementCharUsed;
        public List<string> ReplacementCharUsed
        {
            get {  return this.replacementCharUsed; }
        }

        /// <summary>
        /// Target paths of bindings whose target property is Status on the interface or device
        /// types named in QueryMicroNetStatusBind. There is one entry per binding, so a target
        /// bound twice appears twice.
        /// </summary>
        private List<string> micronetStatusBind;
        public List<string> MicronetStatusBind
        {
            get { return this.micronetStatusBind; }
        }

        /// <summary>
        /// Target paths of every binding that targets a diagnostics communications object, one
        /// entry per binding.
        /// </summary>
        private List<string> sigmaNetworkCommsBind;
        public List<string> SigmaNetworkCommsBind
        {
            get { return this.sigmaNetworkCommsBind; }
        }

        /// <summary>
        /// Paths of schedule objects that have no ForeignAddress property row at all, from
        /// QueryForeignAddressNull.
        /// </summary>
        private List<string> foreignAddressNull;
        public List<string> ForeignAddressNull
        {
            get { return this.foreignAddressNull; }
        }

        /// <summary>
        /// Paths of objects whose type derives from the schedule base named in
        /// QueryXentaScheduleWrongType.
        /// </summary>
        private List<string> xentaScheduleWrongType;
        public List<string> XentaScheduleWrongType
        {
            get { return this.xentaScheduleWrongType; }
        }

        /// <summary>
        /// Remote server names that no configured ServerName path ends with, built by
        /// QueryRemoteAsMissingInfo.
        /// </summary>
        private List<string> remoteAsMissingInfo;
        public List<string> RemoteAsMissingInfo
        {
            get { return this.remoteAsMissingInfo; }
        }

        /// <summary>
        /// Configured variable values that fail XML character validation; Value holds the
        /// validator's exception message.
        /// </summary>
        private List<EvbetixPropertyDb> hexStringValue;
        public List<EvbetixPropertyDb> HexStringValue
        {
            get { return this.hexStringValue; }
        }

        /// <summary>
        /// Paths of Modbus register points numbered 0 that QueryModbusRegister0 judged invalid for
        /// the network they sit under.
        /// </summary>
        private List<string> modbusRegister0;
        public List<string> ModbusRegister0
        {
            get { return this.modbusRegister0; }
        }

        /// <summary>
        /// Objects of inet types whose path fails XML character validation.
        /// </summary>
        private List<EvbetixPropertyDb> hexInetPoint;
        public List<EvbetixPropertyDb> HexInetPoint
        {
            get { return this.hexInetPoint; }
        }

        /// <summary>
        /// Inet object properties whose string value fails XML character validation; Path is the
        /// object path plus "/" plus the property name.
        /// </summary>
        private List<EvbetixPropertyDb> hexInetProperty;
        public List<EvbetixPropertyDb> HexInetProperty
        {
            get { return this.hexInetProperty; }
        }

        /// <summary>
        /// Properties of type inet.pt.lim1_16 whose IntValue is NULL. Each record's Id is the
        /// property id.
        /// </summary>
        private List<EvbetixPropertyDb> nullInetProperty;
        public List<EvbetixPropertyDb> NullInetProperty
        {
            get { return this.nullInetProperty; }
        }

        /// <summary>
        /// Number of distinct model paths that carry a ServerName property, excluding member paths,
        /// from QueryTopServersDefined. It is read with GetInt16, hence the short type.
        /// </summary>
        private short topServersDefined;
        public short TopServersDefined
        {
            get { return this.topServersDefined; }
        }

        /// <summary>
        /// One record per object that carries subnet or node properties, merged row by row in
        /// QueryLonSubnetNode.
        /// </summary>
        private List<LonWorksDeviceDb> lonWorksDevices;
        public List<LonWorksDeviceDb> LonWorksDevices
        {
            get { return this.lonWorksDevices; }
        }

        /// <summary>
        /// BACnet objects whose description fails XML character validation.
        /// </summary>
        private List<EvbetixPropertyDb> hexBACnetDescription;
        public List<EvbetixPropertyDb> HexBACnetDescription
        {
            get { return this.hexBACnetDescription; }
        }

        /// <summary>
        /// BACnet objects whose name fails XML character validation.
        /// </summary>
        private List<EvbetixPropertyDb> hexBACnetName;
        public List<EvbetixPropertyDb> HexBACnetName
        {
            get { return this.hexBACnetName; }
        }

        /// <summary>
        /// BACnet object properties whose string value fails XML character validation.
        /// </summary>
        private List<EvbetixPropertyDb> hexBACnetProperty;
        public List<EvbetixPropertyDb> HexBACnetProperty
        {
            get { return this.hexBACnetProperty; }
        }

        /// <summary>
        /// Alarm and reset message properties whose text fails XML character validation.
        /// </summary>
        private List<EvbetixPropertyDb> hexAlarmMessage;
        public List<EvbetixPropertyDb> HexAlarmMessage
        {
            get { return this.hexAlarmMessage; }
        }

        /// <summary>
        /// Set by QueryServerGUIDMismatch and reset to false at the start of each call.
        /// </summary>
        private bool serverGUIDMismatch;
        public bool ServerGUIDMismatch
        {
            get { return this.serverGUIDMismatch; }
        }

        /// <summary>
        /// StateText string properties that fail XML validation. Here ObjectInstanceId holds the
        /// property id, not the object id.
        /// </summary>
        private List<EvbetixPropertyDb> hexStateText;
        public List<EvbetixPropertyDb> HexStateText
        {
            get { return this.hexStateText; }
        }

        /// <summary>
        /// Custom enumeration type definitions whose final name segment has an upper-case letter;
        /// Id and Name come from PropertyType.
        /// </summary>
        private List<EvbetixPropertyDb> customEnumUpperCase;
        public List<EvbetixPropertyDb> CustomEnumUpperCase
        {
            get { return this.customEnumUpperCase; }
        }

        /// <summary>
        /// Property definitions selected by their InitValueDataType, with the instance path and
        /// owning type name.
        /// </summary>
        private List<EvbetixPropertyDb> invalidDataType;
        public List<EvbetixPropertyDb> InvalidDataType
        {
            get { return this.invalidDataType; }
        }

        /// <summary>
        /// Upgrade events, one record per event GUID, rebuilt by QueryUpgradeHistory.
        /// </summary>
        private List<UpgradeHistory> upgradeHistory;
        public List<UpgradeHistory> UpgradeHistory
        {
            get { return this.upgradeHistory; }
        }

        /// <summary>
        /// Target paths listed more than twice as members of the group types named in
        /// QueryXentaGroupCount.
        /// </summary>
        private List<EvbetixPropertyDb> xentaGroupCount;
        public List<EvbetixPropertyDb> XentaGroupCount
        {
            get { return this.xentaGroupCount; }
        }

        /// <summary>
        /// IO module paths and index values where two or more modules under one parent share an
        /// index.
        /// </summary>
        private List<EvbetixPropertyDb> xentaIOIndexCount;
        public List<EvbetixPropertyDb> XentaIOIndexCount
        {
            get { return this.xentaIOIndexCount; }
        }

        /// <summary>
        /// Paths of local group accounts bound to network-server placeholder objects, from
        /// QueryGroupInvalidWorkspace.
        /// </summary>
        private List<string> groupInvalidWorkspace;
        public List<string> GroupInvalidWorkspace
        {
            get { return this.groupInvalidWorkspace; }
        }

        /// <summary>
        /// Event filter text values that equal ..\ exactly, with the owning object path.
        /// </summary>
        private List<EvbetixPropertyDb> eventFilterText;
        public List<EvbetixPropertyDb> EventFilterText
        {
            get { return this.eventFilterText; }
        }

        /// <summary>
        /// DataSet of event records filled by QueryEvents; timestamp and id columns are switched to
        /// string before the fill.
        /// </summary>
        private System.Data.DataSet events;
        public System.Data.DataSet Events
        {
            get { return this.events; }
        }

        /// <summary>
        /// Record type rows from QueryEventTypes: PropertyString holds TYPE and Count holds the
        /// ENUM number, not a tally.
        /// </summary>
        private List<EvbetixPropertyCountDb> eventTypes;
        public List<EvbetixPropertyCountDb> EventTypes
        {
            get { return this.eventTypes; }
        }

        /// <summary>
        /// DataSet of trend samples from QueryTrendSamples for whichever table name was passed
        /// last.
        /// </summary>
        private System.Data.DataSet trends;
        public System.Data.DataSet Trends
        {
            get { return this.trends; }
        }

        /// <summary>
        /// Record type rows from QueryTrendSampleTypes, mapped the same way as eventTypes.
        /// </summary>
        private List<EvbetixPropertyCountDb> trendTypes;
        public List<EvbetixPropertyCountDb> TrendTypes
        {
            get { return this.trendTypes; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Creates an instance without backup metadata. Nothing is opened here; the database file
        /// is first touched by the first query.
        /// </summary>
        public Sqlite(string dbName)
        {
            // A null xbk means ConfigurationDbCheck cannot be used on this instance, because that
            // method dereferences xbk unconditionally.
            this.xbk = null;
            this.dbName = dbName;

            this.dbOk = false;
            // Configuration starts as valid; only findings in ConfigurationDbCheck clear it.
            this.dbCfgOk = true;
            // These "NA" strings are what the getters return until DbInfoCheck replaces them.
            this.dbSize = "NA";
            this.dbPageSize = "NA";
            this.dbStore = "NA";
            this.dbJournal = "NA";
            this.sqlError = "";

            // The connection is created lazily by OpenDb, so construction never fails on a bad
            // path.
            this.db = null;

            // Only these nine lists exist after construction. The other result lists stay null
            // until the query that owns them runs, so their getters can return null.
            this.servers = new List<EvbetixServerDb>();
            this.ports = new List<EvbetixPortDb>();
            this.binds = new List<EvbetixBindDb>();
            this.workspaces = new List<EvbetixWorkspaceDb>();
            this.properties = new List<EvbetixPropertyDb>();
            this.propertiesExtended = new List<EvbetixPropertyExtendedDb>();
            this.bacnettrend = new List<EvbetixPropertyDb>();
            this.udtfiles = new List<EvbetixPropertyDb>();
            this.upgradeHistory = new List<UpgradeHistory>();
        }

        /// <summary>
        /// Same initial state as the other constructor, but keeps the backup metadata that
        /// ConfigurationDbCheck needs for server type, versions and limits.
        /// </summary>
        public Sqlite(string dbName, ref XbkBackup xbk)
        {
            this.xbk = xbk;
            this.dbName = dbName;

            this.dbOk = false;
            this.dbCfgOk = true;
            this.dbSize = "NA";
            this.dbPageSize = "NA";
            this.dbStore = "NA";
            this.dbJournal = "NA";
            this.sqlError = "";

            this.db = null;

            this.servers = new List<EvbetixServerDb>();
            this.ports = new List<EvbetixPortDb>();
            this.binds = new List<EvbetixBindDb>();
            this.workspaces = new List<EvbetixWorkspaceDb>();
            this.properties = new List<EvbetixPropertyDb>();
            this.propertiesExtended = new List<EvbetixPropertyExtendedDb>();
            this.bacnettrend = new List<EvbetixPropertyDb>();
            this.udtfiles = new List<EvbetixPropertyDb>();
            this.upgradeHistory = new List<UpgradeHistory>();
        }

        #endregion

        #region Functions

        // Open Database if closed
        private void OpenDb()
        {
            // A new connection is built whenever the current one is missing or not Open, so a
            // query after a close reconnects instead of failing on a closed connection.
            if (db == null || db.State != System.Data.ConnectionState.Open)
            {
                // FailIfMissing makes a wrong path throw instead of silently creating an empty
                // database that every check would then pass.
                db = new SQLiteConnection("DataSource=" + dbName + ";FailIfMissing=True");
                // Any failure here, such as a missing file, throws out of OpenDb into the calling
                // method's catch block, which records it through AddError and clears dbOk.
                db.Open();
            }
        }

        // Check that the database does not contain any errors
        public bool DbCheck()
        {
            try
            {
                // Opening inside the try means a missing or unreadable file is caught below and
                // reported as a failed integrity check.
                OpenDb();

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand("PRAGMA integrity_check;", db);
                sql.Connection = db;

                if (db != null)
                {
                    // Emptying sqlError first leaves it holding only the integrity rows after the
                    // loop, which the comparison below relies on; any earlier messages are
                    // discarded.
                    sqlError = "";
                    SQLiteDataReader sr = sql.ExecuteReader();

                    // integrity_check returns one row per problem found, or a single row reading
                    // "ok". Each row goes through AddError, so two problem rows p1 and p2 become
                    // "p1\n\np2".
                    while (sr.Read())
                    {
                        AddError(sr.GetString(0));
                    }

                    // Only a lone "ok" row leaves sqlError equal to "ok"; any problem row makes
                    // the text different and the check fails. On success the "ok" is removed so
                    // SqlError ends up empty.
                    if (sqlError == "ok")
                    {
                        sqlError = "";
                        dbOk = true;

                        return true;
                    }
                    else
                    {
                        dbOk = false;

                        return false;
                    }
                }
                else
                {
                    dbOk = false;

                    return dbOk;
                }
            }
            catch (SQLiteException e)
            {
                // SQLite errors, including a file that cannot be opened, are recorded and treated
                // as a failed check. Other exception types are not caught here and reach the
                // caller.
                AddError("*** Integrity Check ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Load database information
        public bool DbInfoCheck()
        {
            try
            {
                // Opened inside the try for the same reason as in DbCheck: open errors arrive as
                // SQLiteException and are reported below.
                OpenDb();

                if (db != null)
                {
                    // Create the SQL query
                    SQLiteCommand sql = new SQLiteCommand("", db);
                    sql.Connection = db;

                    sql.CommandText = "PRAGMA page_size";
                    SQLiteDataReader sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        // page_size returns one integer row, for example 4096, which is stored as
                        // "4096 B".
                        dbPageSize = sr.GetInt32(0) + " B";
                    }
                    sr.Close();


                    sql.CommandText = "PRAGMA temp_store";
                    sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        // temp_store returns 0, 1 or 2, mapped to default, file and memory; any
                        // other number falls through to "Default" with a capital D.
                        switch (sr.GetInt32(0))
                        {
                            case 0:
                                dbStore = "default";
                                break;
                            case 1:
                                dbStore = "file";
                                break;
                            case 2:
                                dbStore = "memory";
                                break;
                            default:
                                dbStore = "Default";
                                break;
                        }
                    }
                    sr.Close();


                    sql.CommandText = "PRAGMA journal_mode";
                    sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        // journal_mode returns text such as delete or wal, stored unchanged.
                        dbJournal = sr.GetString(0);
                    }
                    sr.Close();

                    // Returns true without touching dbOk, so a successful info read does not mark
                    // the database as checked.
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (SQLiteException e)
            {
                // Only SQLiteException is caught; the failure is appended to SqlError and clears
                // dbOk.
                AddError("*** Information Check ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Load database server information
        public bool ConfigurationDbCheck(bool fullCheck = true)
        {
            // Load server information
            if (QueryProperties("LocalServer"))
            {
                // A new server record is made each time the LocalServer query succeeds. If the
                // query fails, server keeps its previous value and the name checks in this block
                // are skipped.
                this.server = new EvbetixServerDb();

                // Scans the properties of the object at path "~". The first FullPath row sets
                // name, path and id, and the loop stops there.
                foreach (EvbetixPropertyDb p in this.properties)
                {
                    if (p.Name == "FullPath")
                    {
                        this.server.FullPath = p.StringValue;

                        // A path containing "/Servers/" takes its fourth slash-separated piece:
                        // "/ES/Servers/AS1" splits into "", "ES", "Servers", "AS1" and yields
                        // "AS1". Index 3 is used regardless of where "/Servers/" sits, and fewer
                        // than four pieces would throw.
                        if (p.StringValue.Contains("/Servers/"))
                        {
                            this.server.ServerName = p.StringValue.Split(new char[] { '/' })[3];
                        }
                        else
                        {
                            // Otherwise the whole path without leading and trailing slashes is the
                            // name, so "/AS1/" gives "AS1".
                            this.server.ServerName = p.StringValue.Trim(new char[] { '/' });
                        }

                        this.server.Id = p.Id;

                        break;
                    }
                }

                // With no FullPath row, ServerName stays null and every name check below is
                // skipped rather than failing.
                if (server.ServerName != null)
                {
                    // The en dash and em dash tests run for every server version. Each failed test
                    // adds its own message, so a name containing both dashes produces two entries.
                    if (server.ServerName.Contains('–'))
                    {
                        AddError("*** possible configuration issue *** (QC#29497)" +
                                 "\nInvalid ServerName definition - Id: " + server.Id + " :: Server: " + server.ServerName +
                                 "\nCause: ServerName must not contain – (En-Dash / long dash)");

                        dbCfgOk = false;
                    }
                    if (server.ServerName.Contains('—'))
                    {
                        AddError("*** possible configuration issue *** (QC#29497)" +
                                 "\nInvalid ServerName definition - Id: " + server.Id + " :: Server: " + server.ServerName +
                                 "\nCause: ServerName must not contain — (Em-Dash / long dash)");

                        dbCfgOk = false;
                    }
                    // The hyphen, hash and ampersand rules apply only when the backup's major
                    // version is 1; xbk must be non-null here.
                    if (xbk.ServerVersionMajor == 1)
                    {
                        if (server.ServerName.StartsWith("-"))
                        {
                            AddError("*** possible configuration issue *** (QC#30435)" +
                                     "\nInvalid ServerName definition - Id: " + server.Id + " :: Server: " + server.ServerName +
                                     "\nCause: ServerName must not start with a hyphen (-)");

                            dbCfgOk = false;
                        }
                        if (server.ServerName.Contains("#"))
                        {
                            AddError("*** possible configuration issue *** (QC#31006)" +
                                     "\nInvalid ServerName definition - Id: " + server.Id + " :: Server: " + server.ServerName +
                                     "\nCause: ServerName must not contain a hash tag (#)");

                            dbCfgOk = false;
                        }
                        if (server.ServerName.Contains("&"))
                        {
                            AddError("*** possible configuration issue *** (QC#26113)" +
                                     "\nInvalid ServerName definition - Id: " + server.Id + " :: Server: " + server.ServerName +
                                     "\nCause: ServerName must not contain ampersand (&)");

                            dbCfgOk = false;
                        }
                    }
                }
            }

            // Check server name spelling
            if (QueryServerPaths())
            {
                // Each ServerName path row from QueryServerPaths is checked on its own; if that
                // query fails, both tests are skipped and the failure is already in SqlError.
                foreach (EvbetixServerDb s in this.Servers)
                {
                    // Paths must be absolute: "ES/AS1" is reported, while "/ES/AS1" passes.
                    if (!s.ServerName.StartsWith("/"))
                    {
                        AddError("*** configuration issue *** (QC#29095)" +
                                 "\nInvalid ServerName definition - Id: " + s.Id + " :: Server: " + s.ServerName +
                                 "\nCause: ServerName needs to start with a /");

                        dbCfgOk = false;
                    }

                    // A path is reported when any slash-separated segment repeats, e.g.
                    // "/A/Servers/A" has four segments but only three distinct ones. The leading
                    // empty segment also counts, so another empty segment, as in "/A//B", is
                    // reported too.
                    if (s.ServerName.Split(new char[] { '/' }).Length != s.ServerName.Split(new char[] { '/' }).Distinct().Count())
                    {
                        AddError("*** configuration issue *** (QC#39913)" +
                                 "\nDuplicate ServerName definition - Id: " + s.Id + " :: Server: " + s.ServerName +
                                 "\nCause: ServerNames must be unique throughout the system for a successful upgrade to EBO 2.0 and above.");

                        dbCfgOk = false;
                    }
                }
            }

            // Check for Zero ports
            if (QueryPorts())
            {
                foreach (EvbetixPortDb p in this.Ports)
                {
                    // A port value of zero or below is reported; positive values pass whatever
                    // their size.
                    if (p.IntValue <= 0)
                    {
                        AddError("*** configuration issue ***\nInvalid port definition - Id: " + p.Id + " :: Port type: " + p.Name + " :: Port: " + p.IntValue.ToString() +
                                 "\nCause: Active certificate needs to be deleted");

                        dbCfgOk = false;
                    }
                }
            }

            // Check for invalid workbench names
            if (QueryWorkspaces())
            {
                foreach (EvbetixWorkspaceDb ws in this.Workspaces)
                {
                    // Only the workspace NAME is tested for '&'; the path appears in the message
                    // to help locate the object.
                    if (ws.NAME.Contains("&"))
                    {
                        AddError("*** possible configuration issue *** (QC#29170)" +
                                 "\nInvalid workspace definition - Id: " + ws.Id + " :: Name: " + ws.NAME +
                                 "\nPath: " + ws.Path +
                                 "\nCause: Workspace must not contain the character '&'");

                        dbCfgOk = false;
                    }
                }
            }

            // Check for invalid BACnet trend log buffer size
            if (QueryBACnetTrend())
            {
                foreach (EvbetixPropertyDb t in this.BACnetTrend)
                {
                    // A Log Trend tables buffer have to be between 1 and 1000
                    if (t.IntValue > 1000 && xbk.ServerType.Contains("AS"))
                    {
                        AddError("*** configuration issue *** (QC#30081)" +
                                 "\nInvalid BACnet trend definition - Id: " + t.Id +
                                 "\nPath: " + t.Name +
                                 "\nCause: Buffer size is set to " + t.IntValue + " and maximum allowed is 1000");

                        dbCfgOk = false;
                    }
                }
            }

            // Check for invalid Modbus network configuration
            if (QueryProperties("ModbusNetworks"))
            {
                foreach (EvbetixPropertyDb p in this.Properties)
                {
                    if (p.TypeName == "modbus.pt.ReceiveTimeout")
                    {
                        // A receive timeout below 150 is reported, e.g. 100 fails and 150 passes;
                        // p.Value shows the concatenated value text in the message.
                        if (p.IntValue < 150)
                        {
                            AddError("*** configuration issue *** (QC#26487)" +
                                     "\nInvalid Modbus network definition" +
                                     "\nId: " + p.Id + " :: Path: " + p.Path +
                                     "\nCause: Receive timeout too low: " + p.Value);

                            dbCfgOk = false;
                        }
                    }
                }
            }

            // Checking trend limitations
            if (xbk.ServerType != "NA")
            {
                if (QueryLimitations())
                {
                    // The comparison is strict, so a count equal to the limit passes. A NULL SUM
                    // becomes -1, which never exceeds a non-negative limit.
                    if (tLogCount > xbk.LimitTLog)
                    {
                        AddError("*** configuration issue ***" +
                                 "\nToo many trend logs (both EVBETIX and BACnet) defined (Defined " + tLogCount + " and max is " + xbk.LimitTLog + ")");

                        dbCfgOk = false;
                    }

                    if (etLogCount > xbk.LimitETLog)
                    {
                        AddError("*** configuration issue ***" +
                                 "\nToo many extended trend logs defined (Defined " + etLogCount + " and max is " + xbk.LimitETLog + ")");

                        dbCfgOk = false;
                    }
                }
            }

            // Checking database objects count
            if (QueryDbCount())
            {
                // Two tiers apply to server types starting with "AS": above LimitObjects is an
                // error, above 90% of it a warning. With a limit of 10000, 9500 objects warns and
                // 10001 errors; both tiers clear dbCfgOk.
                if (xbk.ServerType.StartsWith("AS") && dbCount > xbk.LimitObjects)
                {
                    AddError("*** upgrade issue *** (QC#30600)" +
                             "\nIssue: Too many objects in the database" +
                             "\nCause: There is " + dbCount + " objects in the database, and only " + xbk.LimitObjects + " is allowed" +
                             "\nFix: Delete objects in the database or contact technical support.");

                    dbCfgOk = false;
                }
                else if (xbk.ServerType.StartsWith("AS") && dbCount > xbk.LimitObjects * 0.9)
                {
                    AddError("*** possible upgrade issue *** (QC#30600)" +
                             "\nIssue: There are many objects in the database" +
                             "\nCause: There is " + dbCount + " objects in the database, and " + xbk.LimitObjects + " is allowed" +
                             "\nFix: Delete objects in the database or contact technical support.");

                    dbCfgOk = false;
                }
            }

            // Check for replacement character
            if (QueryReplacementChar())
            {
                // Count is read only after the query returned true, by which point the query has
                // created the list.
                if (replacementCharUsed.Count() > 0)
                {
                    string rs = "";

                    foreach (string s in replacementCharUsed)
                    {

                        rs = rs + "\n" + s;
                    }
                    AddError("*** possible configuration issue ***" +
                             "\nReplacement character (hex EFBFBD) used in path, name or description of the following objects:" +
                             rs);

                    dbCfgOk = false;
                }
            }


            // Check for invalid status bindings - MicroNet - Sigma
            if (xbk.ServerVersionMajor == 1 && xbk.ServerVersionMinor <= 7)
            {
                if (QueryMicroNetStatusBind())
                {
                    if (micronetStatusBind.Count() > 0)
                    {
                        string mn = "";

                        foreach (string s in micronetStatusBind)
                        {
                            mn = mn + "\n" + s;
                        }
                        AddError("*** possible configuration issue *** (QC#30936,QC#31437)" +
                                 "\nBindings made to the \"Status\" property of following MicroNet interface(s) or device(s):" +
                                 mn);

                        dbCfgOk = false;
                    }
                }
            }

            // Same version pattern, this time for minor 8 or lower.
            if (xbk.ServerVersionMajor == 1 && xbk.ServerVersionMinor <= 8)
            {
                if (QuerySigmaNetworkCommsBind())
                {
                    if (sigmaNetworkCommsBind.Count() > 0)
                    {
                        string sn = "";

                        foreach (string s in sigmaNetworkCommsBind)
                        {
                            sn = sn + "\n" + s;

                        }
                        AddError("*** possible configuration issue *** (QC#31669)" +
                                 "\nTrend logs configured to log properties of the following \"Network Communication Statistics\" object(s):" +
                                 sn);

                        dbCfgOk = false;
                    }
                }
            }


            // Checking SMTP servers passwords
            if (QueryProperties("SmtpPassword"))
            {
                foreach (EvbetixPropertyDb p in this.Properties)
                {
                    // Only rows of the base Password type whose StringValue is NULL are reported;
                    // an empty string is not NULL and passes.
                    if (p.TypeName == "system.pt.base.Password" && p.StringValue == null)
                    {
                        AddError("*** configuration issue *** (QC#31509)" +
                                 "\nIssue: The Automation Server can not be renamed" +
                                 "\nCause: The Automation Server has been cloned and the SMTP server " + p.Name + " is set to null" +
                                 "\nFix: Define the " + p.Name + " for the SMTP server");

                        dbCfgOk = false;
                    }
                }
            }


            // Check for invalid scheduler schedule
            if (QueryForeignAddressNull())
            {
                // The advice text comes first and each schedule path is appended on its own line
                // after it.
                if (foreignAddressNull.Count() > 0)
                {
                    string s = "";

                    foreach (string l in foreignAddressNull)
                    {
                        s = s + "\n" + l;
                    }
                    AddError("*** possible configuration issue *** (QC#30926)" +
                             "\nIssue: Schedules not operating correctly" +
                             "\nCause: There is an issue with the following schedule(s)" +
                             "\nFix: Export the schedule, delete it, warmstart the server and import the schedule again." +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid Xenta scheduler
            if (xbk.LonVersion > 1)
            {
                if (QueryXentaScheduleWrongType())
                {
                    if (xentaScheduleWrongType.Count() > 0)
                    {
                        string s = "";

                        foreach (string l in xentaScheduleWrongType)
                        {
                            s = s + "\n" + l;
                        }

                        AddError("*** configuration issue *** (QC#32098)" +
                                 "\nIssue: Xenta Central Time Schedule can't be edited" +
                                 "\nCause: There is an issue with the following schedule(s)" +
                                 "\nFix: Export the schedule, delete it, edit the export changing \"lon.menta.xenta.schedule2\" to \"lon2.menta.xenta.schedule2\" and import the schedule again." +
                                 s);

                        dbCfgOk = false;
                    }
                }
            }


            // Check for missing remote AS info
            if (QueryRemoteAsMissingInfo())
            {
                // Each unmatched remote server name is listed on its own line below the cause.
                if (remoteAsMissingInfo.Count() > 0)
                {
                    string s = "";

                    foreach (string l in remoteAsMissingInfo)
                    {
                        s = s + "\n" + l;
                    }

                    AddError("*** configuration issue *** (QC#32341)" +
                             "\nIssue: Communication failure or Enterprise Server crash after or during upgrade" +
                             "\nCause: Communication information is missing for the following server(s):" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid hexadecimal values in properties (EW-345)
            if (QueryHexStringValue())
            {
                // Each flagged value adds its object id to a comma list and its path plus the
                // validator message to the detail text.
                if (hexStringValue.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexStringValue)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    // The trailing separator is stripped: "12,15," becomes "12,15". Trim also
                    // removes '*' and '.' from either end.
                    s2 = "\nIds: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid value configured in the following object(s) or property:" +
                           s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for Modbus register 0
            if (QueryModbusRegister0())
            {
                // Each register path from QueryModbusRegister0 is listed on its own line.
                if (modbusRegister0.Count() > 0)
                {
                    string s = "";

                    foreach (string l in modbusRegister0)
                    {
                        s = s + "\n" + l;
                    }

                    AddError("*** configuration issue *** (QC#32603)" +
                             "\nIssue: Modbus communication unstable" +
                             "\nCause: Invalid register address (Register 0 can only be used with Jbus) for the following register(s):" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid attribute on an INET object
            if (QueryHexInetPoint())
            {
                // Same layout as the hex string report: an id list first, then each path with its
                // validator message.
                if (hexInetPoint.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexInetPoint)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nIds: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid object or property name in the following INET object(s):" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid property value of an INET object
            if (QueryHexInetProperty())
            {
                // The id list here comes from ObjectInstanceId, and each path includes the
                // property name appended by the query method.
                if (hexInetProperty.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexInetProperty)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nObject Ids: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid property value (XML invalid) in the following INET object(s):" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid property value (null) of an INET object
            if (xbk.ServerVersionMajor < 2 && QueryNullInetProperty())
            {
                if (nullInetProperty.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in nullInetProperty)
                    {
                        // Property ids are listed here rather than object ids, because
                        // QueryNullInetProperty fills only Id.
                        s2 = s2 + p.Id + ",";

                        s = s + "\nPath: " + p.Path;
                    }

                    s2 = "\nProperty Ids: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue *** (QC#33533,QC#34705)" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid property value (null) in the following INET object(s):" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }

            // Check for more than one TopServer defined
            if (xbk.ServerVersionMajor < 2 && QueryTopServersDefined())
            {
                if (topServersDefined > 1)
                {
                    AddError("*** configuration issue *** (QC#33155)" +
                             "\nIssue: Server restarting frequently" +
                             "\nCause: More than one top server configured in the system (" + topServersDefined + " defined)" +
                             "\nFix: Contact technical support to get the database fixed");

                    dbCfgOk = false;
                }
            }


            // Check for an alarm triggered notification with a trigger variable on a remote server
            if (xbk.ServerVersionMajor < 2 && xbk.ServerType != "PCS")
            {
                if (QueryAlarmNotificationRemoteTrigger())
                {
                    // binds holds the result of the most recent QueryBinds call; the trigger query
                    // refreshes it only when it finds matching binding entries.
                    if (binds.Count > 0)
                    {
                        string s = "";
                        string s2 = "";

                        foreach (EvbetixBindDb b in binds)
                        {
                            s2 = s2 + b.Id + ",";

                            s = s + "\nNotification: " + b.Subject + " - Trigger: " + b.Target;
                        }

                        s2 = "\nBinding entry ids: " + s2.Trim(new char[] { ',', '*', '.' });

                        AddError("*** possible configuration issue *** (QC#33357)" +
                                 "\nIssue: Server fails to start" +
                                 "\nCause: Alarm triggered notification with a trigger variable on a remote server:" +
                                 s2 +
                                 s);

                        dbCfgOk = false;
                    }
                }
            }


            // Check for LonWorks device nuber out of range (0-255 / 0-127)
            if (QueryLonSubnetNode())
            {
                if (lonWorksDevices.Count > 0)
                {
                    string s = "";
                    bool found = false;

                    foreach (LonWorksDeviceDb d in lonWorksDevices)
                    {
                        // && binds tighter than ||, so a device is flagged when its subnet is set
                        // and outside 1..255, or its node is set and outside 1..127. Subnet 0 with
                        // node 5 is flagged; a missing subnet or node is ignored.
                        if (d.Subnet != null && (d.Subnet < 1 || d.Subnet > 255) ||
                            d.Node != null && (d.Node < 1 || d.Node > 127))
                        {
                            // Paths ending in /DomainTableEntry_1 are exempt even when their
                            // numbers are out of range.
                            if (!d.Path.EndsWith("/DomainTableEntry_1"))
                            {
                                s = s + "\nDevice: " + d.Path;
                                s = s + "\n  - Subnet: " + d.Subnet;
                                s = s + "\n  - Node: " + d.Node;

                                found = true;
                            }
                        }
                    }

                    // found guards the message because the list can be non-empty while every
                    // device is in range or exempt.
                    if (found == true)
                    {
                        AddError("*** possible configuration issue *** (QC#33319)" +
                                 "\nIssue: Server fails to start" +
                                 "\nCause: LonWorks configured with invalid Subnet and/or Node address" +
                                 "\nInformation: Valid range is 1-255 for subnets and 1-127 nodes" +
                                 s);

                        dbCfgOk = false;
                    }
                }
            }


            // Check for BACnet objects with hex description - Not valid
            if (QueryHexBACnetDescription())
            {
                // Same layout as the other XML-validation reports, listing object ids and each
                // description's validator message.
                if (hexBACnetDescription.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexBACnetDescription)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nIds: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid description in the following BACnet object(s):" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for BACnet objects with hex name - Not valid
            if (QueryHexBACnetName())
            {
                // Name failures are listed by object id and path; the extra line in the message
                // says the name also affects path and BACnet name.
                if (hexBACnetName.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexBACnetName)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nIds: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid name in the following BACnet object(s):" +
                             "\n(Affects EVBETIX Name, EVBETIX Path and BACnet name)" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid property value of an BACnet object
            if (QueryHexBACnetProperty())
            {
                // Property failures are listed by object id, with each path already carrying the
                // property name.
                if (hexBACnetProperty.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexBACnetProperty)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nObject Ids: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid property value (XML invalid) in the following BACnet object(s):" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }

            // Multiple bindings to RS485 ports
            if (QueryRS485Ports())
            {
                // Groups subject paths by target path. binds was filled by QueryRS485Ports, so
                // each target is a port; two subjects bound to one port form a group of two.
                var dupports = from i in binds group i.Subject by i.Target into g select g;

                var count = 0;

                foreach (var g in dupports)
                {
                    // Ports with a single bound object pass; each port with two or more produces
                    // its own message.
                    if (g.Count() > 1)
                    {

                        string s = "";
                        foreach (var k in g)
                        {
                            // The first object line has no leading newline so that the list starts
                            // directly below the Port line.
                            if (s == "")
                            {
                                s = "    - Object: " + k.ToString();
                            }
                            else
                            {
                                s = s + "\n    - Object: " + k.ToString();
                            }
                        }

                        AddError("*** configuration issue *** (QC#31280)" +
                                 "\nIssue: Upgrade failure or WorkStation crash" +
                                 "\nCause: The same RS485 port is configured for more than one object:" +
                                 "\n  - Port: " + g.Key +
                                 "\n" + s);

                        dbCfgOk = false;
                    }
                }

            }

            // Check for hex option in alarm messages and description (EW-6627)
            if (QueryHexAlarmMessage())
            {
                // Same id-list and detail layout as the other XML-validation reports, over alarm
                // and reset messages.
                if (hexAlarmMessage.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexAlarmMessage)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nIds: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid value in the following alarm message(s):" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid value of StateText (XML) (EW-7244)
            if (QueryHexStateText())
            {
                // The ids here are property ids, because QueryHexStateText stores the property id
                // in ObjectInstanceId.
                if (hexStateText.Count() > 0)
                {
                    string s = "";
                    string s2 = "";

                    foreach (EvbetixPropertyDb p in hexStateText)
                    {
                        s2 = s2 + p.ObjectInstanceId + ",";

                        s = s + "\nPath: " + p.Path;
                        s = s + "\n  - Error: " + p.Value;
                    }

                    s2 = "\nProperty Ids: " + s2.Trim(new char[] { ',', '*', '.' });

                    AddError("*** configuration issue ***" +
                             "\nIssue: Upgrade failure or WorkStation crash" +
                             "\nCause: Invalid property value (XML invalid) in the following object(s)" +
                             s2 +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for Custom Enumerations in AS 2.0 containing upper case letter (EW-7144)
            if (xbk.ServerVersionMajor >= 2)
            {
                if (QueryCustomEnumUpperCase())
                {
                    // Each reported property is listed by id in a comma list and then by full type
                    // name.
                    if (CustomEnumUpperCase.Count() > 0)
                    {
                        string s = "";
                        string s2 = "";

                        foreach (EvbetixPropertyDb p in CustomEnumUpperCase)
                        {
                            s2 = s2 + p.Id + ",";

                            s = s + "\nName: " + p.Name;
                        }

                        s2 = "\nProperty Ids: " + s2.Trim(new char[] { ',', '*', '.' });

                        AddError("*** configuration issue *** (QC#36003,QC#37816,QC#38023)" +
                                 "\nIssue: Possible upgrade failure" +
                                 "\nCause: Custom enumerations containing upper case letters in the following properties" +
                                 s2 +
                                 s);

                        dbCfgOk = false;
                    }
                }
            }


            // Check for invalid datatypes (QC#39217)
            if (QueryInvalidDataType())
            {
                if (InvalidDataType.Count() > 0)
                {
                    string s = "";

                    foreach (EvbetixPropertyDb p in InvalidDataType)
                    {
                        // Each entry shows the property path, the owning object type name and the
                        // property id.
                        s = s + "\nName: " + p.Path +
                                "\n - Object type: " + p.TypeName +
                                "\n - Property id: " + p.Id;
                    }

                    AddError("*** configuration issue *** (QC#39217)" +
                             "\nIssue: Possible upgrade or restore failure" +
                             "\nCause: Invalid datatype defined in the following properties" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for Xenta devices used more than once in Xenta groups
            if (QueryXentaGroupCount())
            {
                // Each duplicated member path is listed on its own line.
                if (XentaGroupCount.Count() > 0)
                {
                    string s = "";

                    foreach (EvbetixPropertyDb p in XentaGroupCount)
                    {
                        s = s + "\n" + p.Path;
                    }

                    AddError("*** configuration issue ***" +
                             "\nIssue: Xenta commissioning error, and Xenta group editor crash" +
                             "\nCause: The following Xenta(s) defined more than once in the Xenta groups" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for Xenta devices in same group having same IO module index
            if (QueryXentaIOIndexCount())
            {
                if (XentaIOIndexCount.Count() > 0)
                {
                    string s = "";

                    foreach (EvbetixPropertyDb p in XentaIOIndexCount)
                    {
                        // Reports the grandparent of the module path. GetDirectoryName is applied
                        // twice and returns backslash separators on Windows, which are turned back
                        // into slashes: "~/A/Dev/IO/Mod1" gives "~/A/Dev".
                        var path = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(p.Path)).ToString().Replace("\\", "/");

                        s = s + "\n" + path +
                            "\n - IO module index " + p.IntValue;
                    }

                    AddError("*** configuration issue *** (QC#41619)" +
                             "\nIssue: Xenta commissioning error, and WorkStation crash" +
                             "\nCause: The following Xenta(s) has the same IO module index used more than once" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid workspace references in groups
            if (QueryGroupInvalidWorkspace())
            {
                // Each local group account path is listed on its own line.
                if (GroupInvalidWorkspace.Count() > 0)
                {
                    string s = "";

                    foreach (String l in GroupInvalidWorkspace)
                    {
                        s = s + "\n" + l;
                    }

                    AddError("*** configuration issue *** (QC#41791)" +
                             "\nIssue: Login error with 'Service Not Supported' message" +
                             "\nCause: The following group(s) have invalid workspace references" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check for invalid strings in alarm filters
            if (QueryEventFilterText())
            {
                // Each entry shows the filter object's path and the flagged value.
                if (EventFilterText.Count() > 0)
                {
                    string s = "";

                    foreach (EvbetixPropertyDb p in EventFilterText)
                    {
                        s = s + "\n" + p.Path + " - Filter: " + p.StringValue;
                    }

                    AddError("*** configuration issue *** (QC#44106)" +
                             "\nIssue: Server crash following upgrade to EBO 2.0 or later" +
                             "\nCause: The following alarm filters are invalid" +
                             s);

                    dbCfgOk = false;
                }
            }


            // Check server GUID mismatch (QC#35585)
            if (fullCheck && xbk.ServerType.StartsWith("AS"))
            {
                if (QueryServerGUIDMismatch())
                {
                    // serverGUIDMismatch is reset at the start of QueryServerGUIDMismatch, so only
                    // the current run's result is tested.
                    if (serverGUIDMismatch)
                    {
                        AddError("*** possible configuration issue ***" +
                                 "\nIssue: Servers may go offline or detach by themselves" +
                                 "\nCause: Mismatch between server GUID known to the ES and the actual server GUID. The server has been restored with new ID's but with the same name and IP address" +
                                 "\nFix: Detach the server, and attach it again with the same name");

                        dbCfgOk = false;
                    }
                }
            }


            // Return result of check
            return dbOk;
        }


        // Add error to the error list
        public void AddError(string err)
        {
            // Comparing through the getter to "" stores the first message as is and joins later
            // ones after a blank line: "a" then "b" gives "a\n\nb".
            if (this.SqlError == "")
            {
                this.sqlError = err;
            }
            else
            {
                this.sqlError = this.sqlError + "\n\n" + err;
            }
        }

        /// <summary>
        /// Turns a 22-character unpadded base64 GUID into the standard hyphenated form. Appending
        /// "==" restores the padding so the text decodes to 16 bytes, the exact length the Guid
        /// constructor requires; any other length throws.
        /// </summary>
        internal static string GuidDb2Guid(string shortGuid)
        {
            byte[] base64EncodedBytes = Convert.FromBase64String(shortGuid + "==");

            // Swapping to change GUID from ES format to 'Active Directory domain controller' format
            Array.Reverse(base64EncodedBytes, 0, 4);
            // The first field is reversed as 4 bytes and the next two as 2 bytes each because
            // Guid(byte[]) reads those three fields little-endian; the last 8 bytes are used in
            // order.
            Array.Reverse(base64EncodedBytes, 4, 2);
            Array.Reverse(base64EncodedBytes, 6, 2);

            Guid guid = new Guid(base64EncodedBytes);

            // Every call writes the GUID to the console as a side effect.
            Console.WriteLine("GUID: " + guid);

            // The "D" format gives 32 hex digits grouped 8-4-4-4-12 and separated by hyphens.
            return guid.ToString("D");
        }

        /// <summary>
        /// Parses a decimal long, drops its low 8 bits, and reads the rest as microseconds since
        /// 1970-01-01 UTC, truncated to whole milliseconds. For example, 256000 is 1000 after
        /// dropping 8 bits, which gives 1 ms after the epoch. long.Parse throws on non-numeric
        /// input.
        /// </summary>
        internal static DateTime DateTimeDb2DateTime(string EvbetixTime)
        {
            // Convert microseconds value to binary
            string m0 = Convert.ToString(long.Parse(EvbetixTime), 2);

            // Remove 8 bits from the end
            m0 = m0.Substring(0, m0.Length - 8);

            // Remove the first bit if string is 56 bits
            if (m0.Length == 56)
            {
                // Only a 64-digit string, which Convert.ToString returns for a negative long, is
                // 56 digits long at this point. Dropping its first digit clears the sign bit so
                // the remainder converts as positive; positive inputs have at most 63 digits and
                // skip this.
                m0 = m0.Substring(1, 55);
            }

            // Get microseconds in DateTime
            long microseconds = Convert.ToInt64(m0, 2);

            // Set start date to 1970-01-01 00:00:00
            DateTime date = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

            // Add milliseconds for time accuracy
            date = date.AddMilliseconds(microseconds / 1000);

            // Every call writes the resulting date to the console.
            Console.WriteLine(date);

            // The result has Kind Utc, inherited from the epoch value it was built from.
            return date;
        }

        #region Server queries - CheckDatabase()

        /// <summary>
        /// Function to fetch server paths
        /// </summary>
        private bool QueryServerPaths()
        {
            try
            {
                this.OpenDb();

                // Selects every property named ServerName of the Path type; the path text is
                // column 3.
                SQLiteCommand sql = new SQLiteCommand("SELECT Id, Name, TypeName, StringValue FROM PropertyInstance WHERE Name = 'ServerName' AND TypeName = 'system.pt.base.Path';", db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Cleared only after the query executed, so a query that fails keeps the previous
                // list.
                this.servers.Clear();

                while (sr.Read())
                {
                    EvbetixServerDb s = new EvbetixServerDb();
                    s.Id = sr.GetInt64(0);
                    s.ServerName = sr.GetString(3);

                    this.servers.Add(s);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                // Database errors and any other exception are handled alike: logged with the
                // method tag, dbOk cleared and false returned.
                AddError("*** QueryServerPaths ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryServerPaths ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        /// <summary>
        /// Function to fetch ports
        /// </summary>
        private bool QueryPorts()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand("SELECT Id, Name, TypeName, IntValue FROM PropertyInstance WHERE Name LIKE '%Port' AND TypeName LIKE 'system.net.HTTP%';", db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Rows are properties whose name ends in "Port" on types starting with
                // system.net.HTTP; the list is cleared only after execution succeeded.
                this.ports.Clear();

                while (sr.Read())
                {
                    EvbetixPortDb p = new EvbetixPortDb();
                    p.Id = sr.GetInt64(0);
                    p.Name = sr.GetString(1);
                    p.TypeName = sr.GetString(2);
                    p.IntValue = sr.GetInt64(3);

                    this.ports.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryPorts ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryPorts ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Workspace object query
        private bool QueryWorkspaces()
        {
            try
            {
                this.OpenDb();

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand("SELECT ObjectInstancePath.Id, ObjectInstance.TypeName, ObjectInstance.NAME, ObjectInstancePath.Path FROM ObjectInstancePath INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id WHERE ObjectInstance.TypeName = 'client.Workspace';", db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Workspace rows join each object's path with its type and NAME; the list is
                // cleared after the query executed.
                this.workspaces.Clear();

                while (sr.Read())
                {
                    EvbetixWorkspaceDb ws = new EvbetixWorkspaceDb();
                    ws.Id = sr.GetInt64(0);
                    ws.TypeName = sr.GetString(1);
                    ws.NAME = sr.GetString(2);
                    ws.Path = sr.GetString(3);

                    this.workspaces.Add(ws);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryWorkspaces ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryWorkspaces ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // BACnet Trend Buffer Size query
        private bool QueryBACnetTrend()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand("SELECT " +
                                                      "    PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.IntValue " +
                                                      " ".Replace(Environment.NewLine, " ") +
                                                      "FROM " +
                                                      "    ObjectInstance " +
                                                      "INNER JOIN " +
                                                      "    ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                                      "INNER JOIN " +
                                                      "    PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId " +
                                                      "WHERE " +
                                                      "    (ObjectInstance.TypeName = 'bacnet.TrendLog' AND PropertyInstance.Name = 'Buffer_Size') " +
                                                      "ORDER BY ObjectInstancePath.Path;", db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Cleared before reading, so the list holds only this call's rows.
                this.bacnettrend.Clear();

                while (sr.Read())
                {
                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    // The as casts give null for DBNull or a different stored type, so missing
                    // values reach the record as null instead of throwing.
                    p.Id = sr["Id"] as long? ?? null;
                    p.ObjectInstanceId = sr["ObjectInstanceId"] as long? ?? null;
                    // The object path goes into Name, which ConfigurationDbCheck prints as the
                    // path in its message.
                    p.Name = sr["Path"] as string ?? null;
                    p.IntValue = p.IntValue = sr["IntValue"] as long? ?? null;

                    bacnettrend.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** BACnet Trend ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** BACnet Trend ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Function querying properties
        public bool QueryProperties(string obj)
        {
            try
            {
                // Open Db
                this.OpenDb();

                string select = "";

                // obj chooses one of the fixed SELECT texts below. Each branch is written to
                // expose the column names the shared loop reads (Id, ObjectInstanceId, GUID, Path,
                // Name, TypeName, IntValue, RealValue, StringValue), using aliases or constants
                // where a table lacks them.
                if (obj == "LocalServer")
                {
                    // Properties of the single object whose path is "~".
                    select =
                    "SELECT "
                    + "PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, PropertyInstance.IntValue, PropertyInstance.RealValue, PropertyInstance.StringValue "
                    + "FROM "
                    + "  ObjectInstance "
                    + "INNER JOIN "
                    + "       ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                    + "INNER JOIN "
                    + "       PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId "
                    + "WHERE "
                    + " ObjectInstancePath.Path = '~';";
                }
                else if (obj == "UpgradeHistory")
                {
                    select =
                    "SELECT "
                    + "PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, PropertyInstance.IntValue, PropertyInstance.RealValue, PropertyInstance.StringValue "
                    + "FROM "
                    + "  ObjectInstance "
                    + "INNER JOIN "
                    + "       ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                    + "INNER JOIN "
                    + "       PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId "
                    + "WHERE "
                    + " ObjectInstance.TypeName = 'server.history.UpgradeEvent';";
                }
                else if (obj == "LocalServerAndUpgradeHistory")
                {
                    // Combines the two previous sets in one result.
                    select =
                    "SELECT "
                    + "PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, PropertyInstance.IntValue, PropertyInstance.RealValue, PropertyInstance.StringValue "
                    + "FROM "
                    + "  ObjectInstance "
                    + "INNER JOIN "
                    + "       ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                    + "INNER JOIN "
                    + "       PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId "
                    + "WHERE "
                    + " ObjectInstancePath.Path = '~' OR ObjectInstance.TypeName = 'server.history.UpgradeEvent';";
                }
                else if (obj == "Servers")
                {
                    // Communication objects other than access points, limited to host address,
                    // port, protocol and path properties, ordered by object id so one object's
                    // rows are adjacent.
                    select = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, IntValue, RealValue, stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "WHERE ObjectInstance.TypeName LIKE 'server.communication.%'"
                       + "    AND ObjectInstance.TypeName != 'server.communication.ServerAccessPoint'"
                       + "    AND PropertyInstance.TypeName IN('system.net.HostAddress','system.net.CommunicationPort','system.net.CommunicationProtocol','system.pt.base.Path') ORDER BY PropertyInstance.ObjectInstanceId;";
                }
                else if (obj == "ModbusNetworks")
                {
                    // All properties of the listed Modbus network and device types, ordered by
                    // object id.
                    select = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, IntValue, RealValue, stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "WHERE ObjectInstance.TypeName IN('modbus.network.SlaveDevice','modbus.network.TCPInterface','modbus.network.TCPClientNetwork','modbus.network.MasterNetwork','modbus.network.GatewayNetwork') ORDER BY PropertyInstance.ObjectInstanceId;";
                }
                else if (obj == "SmtpPassword")
                {
                    select = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, IntValue, RealValue, stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "WHERE PropertyInstance.TypeName IN('system.pt.base.Password')"
                       + "    AND PropertyInstance.Name IN('PrimaryPassword','SecondaryPassword') ORDER BY PropertyInstance.ObjectInstanceId;";
                }
                else if (obj == "CIO")
                {
                    // For CIO the TypeName column comes from the object type rather than the
                    // property type.
                    select = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, ObjectInstance.TypeName, IntValue, RealValue, stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "WHERE PropertyInstance.TypeName LIKE 'io.%'"
                       + "    AND PropertyInstance.Name = 'ModuleID' ORDER BY PropertyInstance.ObjectInstanceId;";
                }
                else if (obj == "BACnetObjectTypes")
                {
                    // Enumeration items have no instance data, so constants fill the other columns
                    // and IntValue carries the enum value, sorted by name.
                    select = "SELECT EnumItem.Name Name, EnumItem.Value IntValue, -1 Id, -1 ObjectInstanceId, '' GUID, '' Path, '' TypeName, -1 RealValue, '' StringValue FROM EnumItem "
                       + "    INNER JOIN PropertyType ON EnumItem.PropertyTypeId = PropertyType.Id WHERE PropertyType.Name = 'bacnet.pt.ObjectTypesSupported' ORDER BY Name ASC;";
                }
                else if (obj == "BACnetServices")
                {
                    select = "SELECT EnumItem.Name Name, EnumItem.Value IntValue, -1 Id, -1 ObjectInstanceId, '' GUID, '' Path, '' TypeName, -1 RealValue, '' StringValue FROM EnumItem "
                       + "    INNER JOIN PropertyType ON EnumItem.PropertyTypeId = PropertyType.Id WHERE PropertyType.Name = 'bacnet.pt.BACnetServicesSupported' ORDER BY Name ASC;";
                }
                else if (obj == "RS485Ports")
                {
                    select = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, ObjectInstance.TypeName, IntValue, RealValue, stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "WHERE ObjectInstance.TypeName = 'server.ports.RS485Port' ORDER BY PropertyInstance.ObjectInstanceId;";
                }
                else if (obj == "FileName")
                {
                    select = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, ObjectInstance.TypeName, IntValue, RealValue, stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name "
                       + "WHERE ObjectType.Base = 'document.document' AND PropertyInstance.Name = 'FileName';";
                }
                else if (obj == "FileName2")
                {
                    // Reads the FileName default from the Property definition table rather than
                    // instance values, aliasing columns to the names the loop reads and returning
                    // NULL for the rest.
                    select = "SELECT Property.ObjectTypeId AS ObjectId, ObjectInstance.Id AS ObjectInstanceId, Property.Id AS Id, ObjectType.Name AS TypeName, ObjectInstancePath.Path AS Path, Property.InitValue AS StringValue, null AS GUID, null AS Name, null AS RealValue, null as IntValue FROM Property "
                       + "    INNER JOIN ObjectType ON Property.ObjectTypeId = ObjectType.Id "
                       + "    INNER JOIN ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "WHERE ObjectType.Base = 'document.document' AND Property.Name = 'FileName';";
                }

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand(select, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Cleared only after execution succeeded, so a failing query keeps the previous
                // contents.
                properties.Clear();

                while (sr.Read())
                {
                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    // sr["..."] as T? yields null for DBNull or a different stored type; the ??
                    // null adds nothing beyond that.
                    p.Id = sr["Id"] as long? ?? null;
                    p.ObjectInstanceId = sr["ObjectInstanceId"] as long? ?? null;
                    p.GUID = sr["GUID"] as string ?? null;
                    p.Name = sr["Name"] as string ?? null;
                    p.Path = sr["Path"] as string ?? null;
                    p.TypeName = sr["TypeName"] as string ?? null;
                    p.IntValue = p.IntValue = sr["IntValue"] as long? ?? null;
                    p.RealValue = p.RealValue = sr["RealValue"] as double? ?? null;
                    p.StringValue = p.StringValue = sr["StringValue"] as string ?? null;

                    // Nulls concatenate as empty text, so Value shows whichever of the three
                    // values is set: IntValue 150 alone gives "150" and a string "abc" alone gives
                    // "abc".
                    p.Value = p.IntValue + "" + p.RealValue + "" + p.StringValue;

                    properties.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                // The obj name appears in the message so the failing variant can be identified.
                AddError("*** QueryProperties (" + obj + ") ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryProperties (" + obj + ") ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }

        // Function querying properties with Object base type
        public bool QueryPropertiesExtended(string obj)
        {
            try
            {
                //Open Db
                this.OpenDb();

                string select = "";

                // Each variant returns the same aliased columns; WHERE and ORDER BY refer to the
                // aliases ObjectInstance_TypeName and ObjectInstance_Path, which SQLite resolves.
                if (obj == "BACnet")
                {
                    select = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE ObjectInstance_TypeName IN('bacnet.IPDataLink','bacnet.MSTPDataLink','bacnet.BBMDBDTEntry','bacnet.DeviceProxy','bacnet.b3.Device','bacnet.Device','bacnet.ESDevice','bacnet.iaseries.DeviceProxy') "
                       + "    OR ObjectInstance_TypeName LIKE 'bacnet.iaseries.MNB%DeviceProxy' ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "BACnet+MPX")
                {
                    // Adds objects whose type base is itself derived from the two listed proxy
                    // bases, which covers one further level of type inheritance.
                    select = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE ObjectInstance_TypeName IN('bacnet.IPDataLink','bacnet.MSTPDataLink','bacnet.BBMDBDTEntry','bacnet.DeviceProxy','bacnet.b3.Device','bacnet.Device','bacnet.ESDevice','bacnet.iaseries.DeviceProxy') "
                       + "    OR ObjectInstance_TypeName LIKE 'bacnet.iaseries.MNB%DeviceProxy' "
                       + "    OR ObjectType.Base IN (SELECT Name FROM ObjectType WHERE Base IN ('bacnet.mpx.DeviceProxy','bacnet.mpx.DeviceProxyExtended')) ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "Infinet")
                {
                    // Properties of the three listed controller, data link and device types,
                    // ordered by path.
                    select = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE ObjectInstance_TypeName IN('infinity.InfinityController','infinity.InfinetDataLink','infinity.infinet.Device') ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "LonWorks")
                {
                    // Selects by type base from a fixed list, plus type-name patterns for
                    // templates, IO modules, networks and local nodes.
                    select = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + " INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE "
                       + " ObjectType.Base IN "
                       + "("
                       + "     'lon.devicetemplates.EmptyXenta',"
                       + "     'lon.iaseries.DeviceTemplate',"
                       + "     'lon.iaseries.DeviceTemplateFB',"
                       + "     'lon2.devicetemplates.EmptyXenta',"
                       + "     'lon2.iaseries.DeviceTemplate',"
                       + "     'lon2.iaseries.DeviceTemplateFB',"
                       + "     'lon.network.DeviceTemplate',"
                       + "     'lon2.network.DeviceTemplate',"
                       + "     'lon2.network.SlavespeakIOTemplate'"
                       + " )"
                       + " OR ObjectInstance.TypeName LIKE 'public.lon%.devicetemplates.pid%'"
                       + " OR ObjectInstance.TypeName LIKE 'lon%.iomodule.XentaIOModule'"
                       + " OR ObjectInstance.TypeName LIKE 'lon%.network.Network'"
                       + " OR ObjectInstance.TypeName LIKE 'lon%.network.LocalNode'"
                       + " ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "Modbus")
                {
                    select = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + " INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE ObjectInstance_TypeName IN('modbus.network.MasterNetwork','modbus.network.MasterDevice','modbus.network.TCPClientNetwork','modbus.network.TCPDevice','modbus.network.GatewayNetwork','modbus.network.SlaveNetwork','modbus.network.TCPInterface','modbus.network.SlaveDevice') ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "CIO")
                {
                    // Objects carrying a ModuleID property of the module number type, their direct
                    // children, and the children of onboard IO modules.
                    select = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue FROM PropertyInstance "
                       + "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id "
                       + "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                       + "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE "
                       + "ObjectInstance.Id IN (SELECT ObjectInstanceId FROM PropertyInstance WHERE PropertyInstance.Name = 'ModuleID' AND PropertyInstance.TypeName = 'io.pt.ModuleNumber') "
                       + "    OR ObjectInstance.ParentId IN (SELECT ObjectInstanceId FROM PropertyInstance WHERE PropertyInstance.Name = 'ModuleID' AND PropertyInstance.TypeName = 'io.pt.ModuleNumber') "
                       + "    OR ObjectInstance.ParentId IN (SELECT ObjectInstance.Id FROM ObjectInstance WHERE ObjectInstance.TypeName LIKE 'io.AS-B-%OnboardIOModule') ORDER BY ObjectInstance_Path ASC;";
                }

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand(select, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Cleared after execution succeeded; each row then becomes one record.
                propertiesExtended.Clear();

                while (sr.Read())
                {
                    EvbetixPropertyExtendedDb p = new EvbetixPropertyExtendedDb();
                    p.ObjectType_Base = sr["ObjectType_Base"] as string ?? null;
                    p.ObjectInstance_Id = sr["ObjectInstance_Id"] as long? ?? null;
                    p.ObjectInstance_GUID = sr["ObjectInstance_GUID"] as string ?? null;
                    p.ObjectInstance_TypeName = sr["ObjectInstance_TypeName"] as string ?? null;
                    p.ObjectInstance_Path = sr["ObjectInstance_Path"] as string ?? null;
                    p.ObjectInstance_Name = sr["ObjectInstance_Name"] as string ?? null;
                    p.ObjectInstance_DESCR = sr["ObjectInstance_DESCR"] as string ?? null;
                    p.PropertyInstance_Id = sr["PropertyInstance_Id"] as long? ?? null;
                    p.PropertyInstance_TypeName = sr["PropertyInstance_TypeName"] as string ?? null;
                    p.PropertyInstance_Name = sr["PropertyInstance_Name"] as string ?? null;
                    p.PropertyInstance_IntValue = sr["PropertyInstance_IntValue"] as long? ?? null;
                    p.PropertyInstance_RealValue = sr["PropertyInstance_RealValue"] as double? ?? null;
                    p.PropertyInstance_StringValue = sr["PropertyInstance_StringValue"] as string ?? null;

                    // Same concatenation as in QueryProperties: null parts become empty text.
                    p.PropertyInstance_Value = p.PropertyInstance_IntValue + "" + p.PropertyInstance_RealValue + "" + p.PropertyInstance_StringValue;

                    propertiesExtended.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryPropertiesExtended (" + obj + ") ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryPropertiesExtended (" + obj + ") ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }

        // Function querying upgrade history
        public bool QueryUpgradeHistory()
        {
            try
            {
                // Open Db
                this.OpenDb();

                // Same query as the UpgradeHistory variant of QueryProperties, read into a local
                // cache so the shared properties list is left untouched.
                string select =
                "SELECT "
                + "PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, PropertyInstance.IntValue, PropertyInstance.RealValue, PropertyInstance.StringValue "
                + "FROM "
                + "  ObjectInstance "
                + "INNER JOIN "
                + "       ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                + "INNER JOIN "
                + "       PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId "
                + "WHERE "
                + " ObjectInstance.TypeName = 'server.history.UpgradeEvent';";

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand(select, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Cleared after execution, so each call rebuilds the whole history.
                this.upgradeHistory.Clear();

                List<EvbetixPropertyDb> cache = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.Id = sr["Id"] as long? ?? null;
                    p.ObjectInstanceId = sr["ObjectInstanceId"] as long? ?? null;
                    p.GUID = sr["GUID"] as string ?? null;
                    p.Name = sr["Name"] as string ?? null;
                    p.Path = sr["Path"] as string ?? null;
                    p.TypeName = sr["TypeName"] as string ?? null;
                    p.IntValue = p.IntValue = sr["IntValue"] as long? ?? null;
                    p.RealValue = p.RealValue = sr["RealValue"] as double? ?? null;
                    p.StringValue = p.StringValue = sr["StringValue"] as string ?? null;

                    p.Value = p.IntValue + "" + p.RealValue + "" + p.StringValue;

                    cache.Add(p);
                }

                UpgradeHistory u = new UpgradeHistory();

                string tg = "";

                // Consecutive rows with the same GUID form one UpgradeHistory; a change of GUID
                // stores the current record and starts another. The query has no ORDER BY, so
                // grouping depends on an event's rows arriving together: GUIDs A, A, B give two
                // records, A, B, A give three.
                for (int i = 0; i < cache.Count(); i++)
                {
                    // The first row seeds tg so the initial empty record is not stored on the
                    // first comparison.
                    if (i == 0)
                    {
                        tg = cache[i].GUID;
                    }

                    if (cache[i].GUID != tg)
                    {
                        upgradeHistory.Add(u);

                        u = new UpgradeHistory();

                        tg = cache[i].GUID;
                    }

                    if (cache[i].Name == "FromVersion")
                    {
                        u.FromVersion = cache[i].StringValue;
                    }

                    if (cache[i].Name == "ToVersion")
                    {
                        u.ToVersion = cache[i].StringValue;
                    }

                    if (cache[i].Name == "TimeOfUpgrade")
                    {
                        // IntValue + "" turns the nullable long into text, empty when null, before
                        // the conversion.
                        u.TimeOfUpgrade = Functions.DateTimeEvbetixToDateTime(cache[i].IntValue + "");
                    }
                }

                // The last group is stored after the loop; with no rows nothing is added and the
                // list stays empty.
                if (cache.Count > 0)
                {
                    this.upgradeHistory.Add(u);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryUpgradeHistory ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryUpgradeHistory ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Function for finding UDT files
        public bool QueryUdtFiles(string tb1, string tb2, string tn1, string tn2, string tn3)
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand("SELECT " +
                                                      "    ObjectInstancePath.Id, " +
                                                      "    ObjectInstancePath.Path, " +
                                                      "    ObjectType.Base, " +
                                                      "    ObjectType.Name " +
                                                      " ".Replace(Environment.NewLine, " ") +
                                                      "FROM ObjectType " +
                                                      "INNER JOIN      ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName " +
                                                      "INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                                      "WHERE " +
                                                      "    (ObjectType.Base IN(" + tb1 + ") OR ObjectType.Base LIKE " + tb2 + ") " +
                                                      "    AND (ObjectType.Name LIKE " + tn1 + " OR ObjectType.Name LIKE " + tn2 + " OR ObjectType.Name LIKE " + tn3 + ") " +
                                                      "ORDER BY ObjectInstancePath.Path ASC;", db);
                // tb1 goes inside IN( ) and tb2, tn1, tn2 and tn3 after LIKE exactly as given, so
                // callers pass quoted SQL literals such as 'abc%' including the quotes.
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.udtfiles.Clear();

                while (sr.Read())
                {
                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.ObjectInstanceId = sr["Id"] as long? ?? null;
                    p.Path = sr["Path"] as string ?? null;
                    p.Base = sr["Base"] as string ?? null;
                    p.TypeName = sr["Name"] as string ?? null;

                    // Bases starting with either of the two prefixes are shortened to that prefix
                    // without its trailing dot, so every subtype under it shares one Base value.
                    if (p.Base.StartsWith("iaseries.lon."))
                    {
                        p.Base = "iaseries.lon";
                    }
                    else if (p.Base.StartsWith("iaseries.bacnet."))
                    {
                        p.Base = "iaseries.bacnet";
                    }

                    this.udtfiles.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** Listing UDT ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** Listing UDT ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        /// <summary>
        /// Lists instances whose type name matches tn and occurs more than once among objects with
        /// ParentId 0 or above. type goes into IN( ) and tn after LIKE as raw SQL, so both must be
        /// quoted literals.
        /// </summary>
        public bool QuerySharedUdtFiles(string type, string tn, bool skipTypeFilter = false)
        {
            try
            {
                /*
                 Need to fetch one copy of UDTs having more than one object of the same type name (shared objects)
                 */

                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "";

                // With skipTypeFilter the base-type restriction is dropped and only the shared
                // type-name test remains.
                if (skipTypeFilter == false)
                {
                    query = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType " +
                           "    INNER JOIN      ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName " +
                           "    INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                           "    WHERE ObjectType.Base IN(" + type + ") " +
                           "    AND (ObjectType.Name IN (SELECT TypeName FROM ObjectInstance WHERE ParentId >= 0 GROUP BY TypeName HAVING TypeName LIKE " + tn + " AND COUNT(TypeName) > 1)) ORDER BY ObjectInstancePath.Path ASC;";
                }
                else
                {
                    query = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType " +
                           "    INNER JOIN      ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName " +
                           "    INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                           "    WHERE (ObjectType.Name IN (SELECT TypeName FROM ObjectInstance WHERE ParentId >= 0 GROUP BY TypeName HAVING TypeName LIKE " + tn + " AND COUNT(TypeName) > 1)) ORDER BY ObjectInstancePath.Path ASC;";
                }

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Clears the list it shares with QueryUdtFiles, so only this call's rows remain.
                this.udtfiles.Clear();

                while (sr.Read())
                {
                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.ObjectInstanceId = sr["Id"] as long? ?? null;
                    p.Path = sr["Path"] as string ?? null;
                    p.Base = sr["Base"] as string ?? null;
                    p.TypeName = sr["Name"] as string ?? null;

                    this.udtfiles.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** Listing UDT ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** Listing UDT ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Binding query
        public bool QueryBinds(int SubjectId = -1,
                               int TargetId = -1,
                               List<int> BindingIds = null,
                               bool IncludeSystem = false,
                               string SubjectProperty = null,
                               List<int> SubjectIds = null,
                               string TargetProperty = null,
                               List<int> TargetIds = null)
        {
            try
            {
                // The WHERE clause is assembled from whichever filters are supplied; each
                // condition is joined with AND once text already exists.
                string where = "";

                // By default bindings whose subject or target path starts with "~/System/" are
                // excluded; IncludeSystem true keeps them.
                if (IncludeSystem == false)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " Subject NOT LIKE '~/System/%' AND Target NOT LIKE '~/System/%' ";
                }

                // Negative ids, including the default -1, turn this filter off.
                if (SubjectId >= 0)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " SubjectId = " + SubjectId + " ";
                }

                if (TargetId >= 0)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " TargetId = " + TargetId + " ";
                }

                // Ids are joined with commas and the trailing comma trimmed, so [3, 7] produces "
                // Id IN (3,7) ".
                if (BindingIds != null)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " Id IN (";

                    foreach (int s in BindingIds)
                    {
                        where = where + s + ",";
                    }
                    where = where.Trim(new char[] { ',' });

                    where = where + ") ";
                }

                // Property names are passed as parameters rather than concatenated; an empty
                // string is a real filter that matches empty values, while null disables it.
                if (SubjectProperty != null)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " SubjectProperty = @SubjectProperty ";
                }

                // Same comma-joined list as for BindingIds, restricting the subject object ids.
                if (SubjectIds != null)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " SubjectId IN (";

                    foreach (int s in SubjectIds)
                    {
                        where = where + s + ",";
                    }
                    where = where.Trim(new char[] { ',' });

                    where = where + ") ";
                }

                if (TargetProperty != null)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " TargetProperty = @TargetProperty ";
                }

                // Same comma-joined list, restricting target object ids; QueryRS485Ports uses this
                // with the port ids.
                if (TargetIds != null)
                {
                    if (where != "")
                    {
                        where = where + " AND ";
                    }

                    where = where + " TargetId IN (";

                    foreach (int s in TargetIds)
                    {
                        where = where + s + ",";
                    }
                    where = where.Trim(new char[] { ',' });

                    where = where + ") ";
                }

                // WHERE is added only when at least one filter produced text; otherwise every
                // binding is returned.
                if (where != "")
                {
                    where = "WHERE " + where;
                }

                //Open Db
                this.OpenDb();

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand("SELECT Id, (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, (SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, (SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target, TargetProperty, Locked, Disabled, ValidState, InvalidCode, TransferState, TransferRate, DeltaFilter, Retransmit, ForeignReference FROM BindingEntry " + where + "ORDER BY Subject ASC;", db);
                sql.Connection = db;

                // Parameters are added only for the placeholders that are present in the WHERE
                // text.
                if (SubjectProperty != null)
                {
                    sql.Parameters.AddWithValue("@SubjectProperty", SubjectProperty);
                }

                if (TargetProperty != null)
                {
                    sql.Parameters.AddWithValue("@TargetProperty", TargetProperty);
                }

                SQLiteDataReader sr = sql.ExecuteReader();

                // Cleared after execution succeeded; the list is shared with other callers of this
                // method.
                this.binds.Clear();

                while (sr.Read())
                {
                    EvbetixBindDb b = new EvbetixBindDb();
                    // Missing or differently typed values become -1 for the numeric fields and
                    // null for text and TransferRate.
                    b.Id = sr["Id"] as long? ?? -1;
                    b.Subject = sr["Subject"] as string ?? null;
                    b.SubjectProperty = sr["SubjectProperty"] as string ?? null;
                    b.Target = sr["Target"] as string ?? null;
                    b.TargetProperty = sr["TargetProperty"] as string ?? null;
                    b.Locked = sr["Locked"] as int? ?? -1;
                    b.Disabled = sr["Disabled"] as int? ?? -1;
                    b.ValidState = sr["ValidState"] as int? ?? -1;
                    b.InvalidCode = sr["InvalidCode"] as int? ?? -1;
                    b.TransferState = sr["TransferState"] as int? ?? -1;
                    b.TransferRate = b.TransferRate = sr["TransferRate"] as long? ?? null;
                    b.DeltaFilter = sr["DeltaFilter"] as double? ?? -1;
                    b.Retransmit = sr["Retransmit"] as int? ?? -1;
                    b.ForeignReference = sr["ForeignReference"] as string ?? null;

                    binds.Add(b);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryBinds ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryBinds ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Binding count query
        public bool QueryBindsCount()
        {
            try
            {
                //Open Db
                this.OpenDb();

                if (db != null)
                {
                    // Create the SQL query
                    SQLiteCommand sql = new SQLiteCommand("", db);
                    sql.Connection = db;

                    // All three counts exclude system paths and bindings with an empty target
                    // property; they differ only in which side's path starts with "/".
                    sql.CommandText =
                    "SELECT "
                    + "COUNT(*) AS Amount, "
                    + "(SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, "
                    + "(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target "
                    + "FROM BindingEntry "
                    + "WHERE "
                    + "Subject NOT LIKE '~/System/%' AND "
                    + "Target NOT LIKE '~/System/%' AND "
                    + "Subject NOT LIKE '/%' AND "
                    + "Target NOT LIKE '/%' AND "
                    + "TargetProperty != ''";

                    SQLiteDataReader sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        // COUNT yields one row, read as Int32 and stored in the long field.
                        bindsInternal = sr.GetInt32(0);
                    }
                    // Each reader is closed before the command is reused with new text.
                    sr.Close();


                    sql.CommandText =
                    "SELECT "
                    + "COUNT(*) AS Amount, "
                    + "(SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, "
                    + "(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target "
                    + "FROM BindingEntry "
                    + "WHERE "
                    + "Subject NOT LIKE '~/System/%' AND "
                    + "Target NOT LIKE '~/System/%' AND "
                    + "Subject NOT LIKE '/%' AND "
                    + "Target LIKE '/%' AND "
                    + "TargetProperty != ''";

                    sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        bindsExternalOut = sr.GetInt32(0);
                    }
                    sr.Close();


                    sql.CommandText =
                    "SELECT "
                    + "COUNT(*) AS Amount, "
                    + "(SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, "
                    + "(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target "
                    + "FROM BindingEntry "
                    + "WHERE "
                    + "Subject NOT LIKE '~/System/%' AND "
                    + "Target NOT LIKE '~/System/%' AND "
                    + "Subject LIKE '/%' AND "
                    + "Target NOT LIKE '/%' AND "
                    + "TargetProperty != ''";

                    sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        bindsExternalIn = sr.GetInt32(0);
                    }
                    sr.Close();

                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryBindsCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryBindsCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query EVBETIX boundaries
        public bool QueryLimitations()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT "
                             + "SUM(TypeName LIKE 'trend.TLog%' OR TypeName IN ('trend.ManualTLog','bacnet.TrendLog')) AS TLog, "
                             + "SUM(TypeName = 'trend.ETLog') AS ETLog, "
                             + "SUM(TypeName LIKE 'modbus.point.%put') AS ModbusPoint, "
                             + "SUM(TypeName = 'modbus.network.MasterNetwork') ModbusRTUNetwork, "
                             + "SUM(TypeName = 'modbus.network.MasterDevice') ModbusRTUSlave, "
                             + "SUM(TypeName = 'modbus.network.TCPClientNetwork') ModbusTCPNetwork, "
                             + "SUM(TypeName = 'modbus.network.TCPDevice') ModbusTCPDevice, "
                             + "SUM(TypeName = 'modbus.network.GatewayNetwork') ModbusTCPGateway, "
                             + "SUM(TypeName = 'modbus.network.SlaveNetwork') ModbusRTUInterface, "
                             + "SUM(TypeName = 'modbus.network.TCPInterface') ModbusTCPInterface "
                             + "FROM ObjectInstance;";

                // Each SUM adds up a 0 or 1 comparison per ObjectInstance row, giving a count per
                // category in a single pass; on an empty table SUM is NULL.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Counters are reset first, so a query that returns no row leaves them at 0 rather
                // than a previous result.
                this.tLogCount = 0;
                this.etLogCount = 0;

                this.modbusCount = new EvbetixModbusCountDb();

                while (sr.Read())
                {
                    // A NULL sum becomes -1, which ConfigurationDbCheck's greater-than tests never
                    // flag.
                    this.tLogCount = sr["TLog"] as long? ?? -1;
                    this.etLogCount = sr["ETLog"] as long? ?? -1;

                    this.modbusCount.ModbusPoint = sr["ModbusPoint"] as long? ?? -1;
                    this.modbusCount.ModbusRTUNetwork = sr["ModbusRTUNetwork"] as long? ?? -1;
                    this.modbusCount.ModbusRTUSlave = sr["ModbusRTUSlave"] as long? ?? -1;
                    this.modbusCount.ModbusTCPNetwork = sr["ModbusTCPNetwork"] as long? ?? -1;
                    this.modbusCount.ModbusTCPDevice = sr["ModbusTCPDevice"] as long? ?? -1;
                    this.modbusCount.ModbusTCPGateway = sr["ModbusTCPGateway"] as long? ?? -1;
                    this.modbusCount.ModbusRTUInterface = sr["ModbusRTUInterface"] as long? ?? -1;
                    this.modbusCount.ModbusTCPInterface = sr["ModbusTCPInterface"] as long? ?? -1;
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryLimitations ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryLimitations ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query default domain
        public bool QueryDefaultDomain()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT Path FROM ObjectInstancePath WHERE Id = (SELECT TargetId FROM BindingEntry WHERE SubjectId IN" +
                               "(SELECT ObjectInstanceId FROM PropertyInstance WHERE Name = 'DefaultDomain')" +
                               ");";

                // The innermost subquery finds objects with a DefaultDomain property, the middle
                // one takes a binding target from them, and used with = it yields only the first
                // such target, so at most one path comes back.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                while (sr.Read())
                {
                    // A non-string path becomes ""; with no row the field keeps its earlier value.
                    this.defaultDomain = sr["Path"] as string ?? "";
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryDefaultDomain ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryDefaultDomain ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query trend log count
        public bool QueryTrendLogCount()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT "
                             + "SUM(TypeName = 'trend.TLog') AS TLog, "
                             + "SUM(TypeName = 'trend.TLogSignalTriggered') AS TLogSignalTriggered, "
                             + "SUM(TypeName = 'trend.TLogChangeOfValue') AS TLogChangeOfValue, "
                             + "SUM(TypeName = 'trend.TLogMeter') AS TLogMeter, "
                             + "SUM(TypeName = 'trend.ManualTLog') AS ManualTLog, "
                             + "SUM(TypeName = 'trend.ETLog') AS ETLog, "
                             + "SUM(TypeName = 'bacnet.TrendLog') AS BACnet "
                             + "FROM ObjectInstance;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A fresh count object replaces the previous one before reading the single result
                // row.
                this.trendCount = new EvbetixTrendCountDb();

                while (sr.Read())
                {
                    this.trendCount.TLog = sr["TLog"] as long? ?? -1;
                    this.trendCount.TLogChangeOfValue = sr["TLogChangeOfValue"] as long? ?? -1;
                    this.trendCount.TLogMeter = sr["TLogMeter"] as long? ?? -1;
                    this.trendCount.TLogSignalTriggered = sr["TLogSignalTriggered"] as long? ?? -1;
                    this.trendCount.ManualTLog = sr["ManualTLog"] as long? ?? -1;
                    this.trendCount.ETLog = sr["ETLog"] as long? ?? -1;
                    this.trendCount.BACnet = sr["BACnet"] as long? ?? -1;
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTrendCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTrendCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query trend sizes
        public bool QueryTrendLogSizes(string type)
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string t = "";
                string p = "";

                // type selects the object types in t and the property filter in p: "BACnet" counts
                // Buffer_Size values of bacnet.TrendLog objects.
                switch (type)
                {
                    case "TLog":
                        t = "'trend.TLog','trend.TLogSignalTriggered','trend.TLogChangeOfValue','trend.TLogMeter','trend.ManualTLog'";
                        p = "TypeName = 'trend.pt.CircularLogSize'";
                        break;
                    case "ETLog":
                        t = "'trend.ETLog'";
                        p = "TypeName = 'trend.pt.CircularETLogSize'";
                        break;
                    case "BACnet":
                        t = "'bacnet.TrendLog'";
                        p = "Name = 'Buffer_Size'";
                        break;
                    default:
                        // An unknown type throws inside the try and reaches the SQLiteException
                        // catch below, so it is reported and false returned.
                        throw new SQLiteException("Unknown trend type passed as parameter");
                }

                // Groups the size property by value: two logs of size 1000 and one of 5000 give
                // rows (1000, 2) and (5000, 1) in ascending order.
                string query = "SELECT IntValue AS LogSize, COUNT(*) AS Count FROM PropertyInstance WHERE " + p + "       AND ObjectInstanceId IN (           SELECT Id           FROM ObjectInstance           WHERE TypeName IN (" + t + ")       ) GROUP BY LogSize ORDER BY LogSize ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list is assigned on each call, replacing the results for the previous
                // type.
                this.trendSizes = new List<EvbetixPropertyCountDb>();

                while (sr.Read())
                {
                    EvbetixPropertyCountDb c = new EvbetixPropertyCountDb();
                    c.PropertyInt = sr["LogSize"] as long? ?? -1;
                    c.Count = sr["Count"] as long? ?? -1;

                    this.trendSizes.Add(c);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTrendSizes ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTrendSizes ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query trend intervals
        public bool QueryTrendLogIntervals()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT IntValue AS Interval, COUNT(*) AS Count FROM PropertyInstance WHERE TypeName = 'trend.pt.Interval'       AND ObjectInstanceId IN (           SELECT Id           FROM ObjectInstance           WHERE TypeName = 'trend.TLog'       ) GROUP BY Interval ORDER BY Interval ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Only trend.TLog objects are counted here, not the other TLog variants; results
                // are ordered by interval.
                this.trendIntervals = new List<EvbetixPropertyCountDb>();

                while (sr.Read())
                {
                    EvbetixPropertyCountDb c = new EvbetixPropertyCountDb();
                    c.PropertyInt = sr["Interval"] as long? ?? -1;
                    c.Count = sr["Count"] as long? ?? -1;

                    this.trendIntervals.Add(c);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTrendIntervals ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTrendIntervals ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query trend intervals of BACnet trend logs
        public bool QueryTrendLogIntervalsBACnet()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT IntValue AS Interval, COUNT(*) AS Count FROM PropertyInstance WHERE TypeName = 'system.pt.TimeSpanHundredths'       AND ObjectInstanceId IN (           SELECT Id           FROM ObjectInstance           WHERE TypeName = 'bacnet.TrendLog'       )       AND IntValue != 0 GROUP BY Interval ORDER BY Interval ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Zero intervals are excluded by the query, so only non-zero periods appear.
                this.trendIntervalsBACnet = new List<EvbetixPropertyCountDb>();

                while (sr.Read())
                {
                    EvbetixPropertyCountDb c = new EvbetixPropertyCountDb();
                    c.PropertyInt = sr["Interval"] as long? ?? -1;
                    c.Count = sr["Count"] as long? ?? -1;

                    this.trendIntervalsBACnet.Add(c);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryBACnetTrendIntervals ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryBACnetTrendIntervals ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query trend logs
        public bool QueryTrendLogs()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT "
                             + "ObjectInstancePath.Id AS ObjectInstanceId, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name, ObjectInstance.GUID FROM ObjectType "
                             + "INNER JOIN      ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName "
                             + "INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                             + "WHERE ObjectInstance.TypeName LIKE 'trend.TLog%' OR TypeName IN ('trend.ManualTLog','bacnet.TrendLog','trend.ETLog') ORDER BY ObjectInstancePath.Path ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list replaces any previous result before reading.
                this.trendLogs = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    EvbetixPropertyDb c = new EvbetixPropertyDb();
                    c.ObjectInstanceId = sr["ObjectInstanceId"] as long? ?? null;
                    c.GUID = sr["GUID"] as string ?? null;
                    c.Name = sr["Name"] as string ?? null;
                    c.Path = sr["Path"] as string ?? null;
                    // The type base is kept in Value, and the type name in Name.
                    c.Value = sr["Base"] as string ?? null;

                    this.trendLogs.Add(c);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTrendLogs ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTrendLogs ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query meters
        public bool QueryMeters()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT "
                             + "ObjectInstancePath.Id AS ObjectInstanceId, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name, ObjectInstance.GUID FROM ObjectType "
                             + "INNER JOIN      ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName "
                             + "INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                             + "WHERE ObjectInstance.TypeName LIKE 'energy.meter.%' ORDER BY ObjectInstancePath.Path ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list replaces any previous result; meters are types whose name starts with
                // energy.meter.
                this.meters = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    EvbetixPropertyDb c = new EvbetixPropertyDb();
                    c.ObjectInstanceId = sr["ObjectInstanceId"] as long? ?? null;
                    c.GUID = sr["GUID"] as string ?? null;
                    c.Name = sr["Name"] as string ?? null;
                    c.Path = sr["Path"] as string ?? null;
                    c.Value = sr["Base"] as string ?? null;

                    this.meters.Add(c);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryMeters ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryMeters ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query both trendlogs and meters
        public bool QueryTrendLogsAndMeters()
        {
            // && stops after the first failure, so meters is not queried when trend logs fail;
            // each failure is already recorded in SqlError.
            if (QueryTrendLogs() && QueryMeters())
            {
                return true;
            }
            else
            {
                return false;
            }
        }


        // Query modbus points count
        public bool QueryModbusCount()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT "
                             + "SUM(TypeName LIKE 'modbus.point.%put') AS ModbusPoint, "
                             + "SUM(TypeName LIKE 'modbus.point.%lue') AS ModbusValue, "
                             + "SUM(TypeName = 'modbus.network.MasterNetwork') ModbusRTUNetwork, "
                             + "SUM(TypeName = 'modbus.network.MasterDevice') ModbusRTUSlave, "
                             + "SUM(TypeName = 'modbus.network.TCPClientNetwork') ModbusTCPNetwork, "
                             + "SUM(TypeName = 'modbus.network.TCPDevice') ModbusTCPDevice, "
                             + "SUM(TypeName = 'modbus.network.GatewayNetwork') ModbusTCPGateway, "
                             + "SUM(TypeName = 'modbus.network.SlaveDevice') ModbusSlaveDevice, "
                             + "SUM(TypeName = 'modbus.network.SlaveNetwork') ModbusRTUInterface, "
                             + "SUM(TypeName = 'modbus.network.TCPInterface') ModbusTCPInterface "
                             + "FROM ObjectInstance;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Replaces any counts from QueryLimitations, this time including ModbusValue and
                // ModbusSlaveDevice.
                this.modbusCount = new EvbetixModbusCountDb();

                while (sr.Read())
                {
                    this.modbusCount.ModbusPoint = sr["ModbusPoint"] as long? ?? -1;
                    this.modbusCount.ModbusValue = sr["ModbusValue"] as long? ?? -1;
                    this.modbusCount.ModbusRTUNetwork = sr["ModbusRTUNetwork"] as long? ?? -1;
                    this.modbusCount.ModbusRTUSlave = sr["ModbusRTUSlave"] as long? ?? -1;
                    this.modbusCount.ModbusTCPNetwork = sr["ModbusTCPNetwork"] as long? ?? -1;
                    this.modbusCount.ModbusTCPDevice = sr["ModbusTCPDevice"] as long? ?? -1;
                    this.modbusCount.ModbusTCPGateway = sr["ModbusTCPGateway"] as long? ?? -1;
                    this.modbusCount.ModbusSlaveDevice = sr["ModbusSlaveDevice"] as long? ?? -1;
                    this.modbusCount.ModbusRTUInterface = sr["ModbusRTUInterface"] as long? ?? -1;
                    this.modbusCount.ModbusTCPInterface = sr["ModbusTCPInterface"] as long? ?? -1;
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryModbusCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryModbusCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Qurery replacement character
        public bool QueryReplacementChar()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT "
                             + "ObjectInstancePath.Path, ObjectInstance.Name, ObjectInstance.DESCR "
                             + "FROM "
                             + "ObjectInstance "
                             + "INNER JOIN "
                             + "ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id "
                             + "WHERE "
                             + "(HEX(ObjectInstancePath.Path) || HEX(ObjectInstance.Name) || HEX(ObjectInstance.DESCR)) LIKE '%EFBFBD%';";

                // The hex text of path, name and description are joined and searched for EFBFBD,
                // the UTF-8 bytes of U+FFFD; only the path is kept.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list replaces the previous one; a non-string path is added as null.
                this.replacementCharUsed = new List<string>();

                while (sr.Read())
                {
                    string s = sr["Path"] as string ?? null;

                    this.replacementCharUsed.Add(s);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryReplacementChar ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryReplacementChar ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query MicroNet Status bindings
        public bool QueryMicroNetStatusBind()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, " +
                               "	(SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, " +
                               "	(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target, " +
                               "	TargetProperty " +
                               "FROM BindingEntry " +
                               "WHERE TargetId IN(SELECT Id FROM ObjectInstance WHERE TypeName = 'micronet.network.Interface' " +
                               "OR TypeName = 'micronet.Device')" +
                               "    AND TargetProperty = 'Status' " +
                               "ORDER BY Target ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list replaces the previous one; only the target path of each binding is
                // kept.
                this.micronetStatusBind = new List<string>();

                while (sr.Read())
                {
                    string s = sr["Target"] as string ?? null;

                    this.micronetStatusBind.Add(s);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryMicroNetStatusBind ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryMicroNetStatusBind ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query Sigma Network Communication bindings
        public bool QuerySigmaNetworkCommsBind()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, " +
                               "	(SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, " +
                               "	(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target, " +
                               "	TargetProperty " +
                               "FROM BindingEntry " +
                               "WHERE TargetId IN(SELECT Id FROM ObjectInstance WHERE TypeName = 'sigma.diagnostics.Comms') " +
                               "ORDER BY Target ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list replaces the previous one; every binding to the selected type is
                // listed regardless of property.
                this.sigmaNetworkCommsBind = new List<string>();

                while (sr.Read())
                {
                    string s = sr["Target"] as string ?? null;

                    this.sigmaNetworkCommsBind.Add(s);

                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QuerySigmaNetworkCommsBind ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QuerySigmaNetworkCommsBind ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query table names
        public bool QueryTableNames()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT name FROM sqlite_master WHERE type='table';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // sqlite_master lists schema objects; only rows of type 'table' are read.
                this.dbTableNames = new List<string>();

                while (sr.Read())
                {
                    this.dbTableNames.Add(sr["name"] as string ?? "NA");

                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTableNames ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTableNames ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query Scheduler schedule
        private bool QueryForeignAddressNull()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Schedules are matched by the type-name prefix "schedule." and kept only when no
                // PropertyInstance row named ForeignAddress belongs to them; a row with a NULL
                // value still counts as present.
                string query = "SELECT ObjectInstancePath.Path FROM ObjectInstancePath INNER JOIN ObjectInstance ON ObjectInstance.Id = ObjectInstancePath.Id WHERE ObjectInstance.TypeName LIKE 'schedule.%' AND ObjectInstancePath.Id NOT IN (SELECT ObjectInstanceId FROM PropertyInstance WHERE Name = 'ForeignAddress');";

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.foreignAddressNull = new List<string>();

                while (sr.Read())
                {
                    this.foreignAddressNull.Add(sr["Path"] as string ?? null);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryForeignAdrress Null ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryForeignAdrress Null ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Xenta scheduler wrong type
        private bool QueryXentaScheduleWrongType()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType " +
                                   "INNER JOIN      ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName " +
                                   "INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                   "WHERE ObjectType.Base = 'lon.menta.xenta.schedule2.XentaSchedule' ORDER BY ObjectInstancePath.Path ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // Objects are selected by their type base, ordered by path; only the path is kept.
                this.xentaScheduleWrongType = new List<string>();

                while (sr.Read())
                {
                    this.xentaScheduleWrongType.Add(sr["Path"] as string ?? null);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** XentaScheduleWrongType ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** XentaScheduleWrongType ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query database count
        private bool QueryDbCount()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT COUNT(*) AS cnt FROM ObjectInstancePath WHERE Path LIKE '~/%';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                while (sr.Read())
                {
                    // The COUNT is read as Int32 and stored in the long field.
                    this.dbCount = sr.GetInt32(0);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryDbCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryDbCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query RemoteAS missing data
        public bool QueryRemoteAsMissingInfo()
        {
            try
            {
                // Open Db
                this.OpenDb();

                if (db != null)
                {
                    // Created before the queries so the list exists, possibly empty, whenever true
                    // is returned.
                    this.remoteAsMissingInfo = new List<string>();

                    List<string> las = new List<string>();
                    List<string> rs = new List<string>();


                    // Create the SQL query
                    SQLiteCommand sql = new SQLiteCommand("", db);
                    sql.Connection = db;

                    // Get list of configured server names
                    sql.CommandText = "SELECT StringValue FROM PropertyInstance " +
                        "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id WHERE ObjectInstance.TypeName = 'server.communication.ServerAccess' AND PropertyInstance.Name = 'ServerName' ORDER BY PropertyInstance.StringValue ASC;";

                    SQLiteDataReader sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        las.Add(sr.GetString(0));
                    }

                    sr.Close();


                    // Get list of configured remote server names
                    sql.CommandText = "SELECT NAME FROM ObjectInstance WHERE TypeName = 'server.RemoteAS' ORDER BY NAME ASC;";

                    sr = sql.ExecuteReader();

                    while (sr.Read())
                    {
                        rs.Add(sr.GetString(0));
                    }

                    sr.Close();


                    // For each remote server name, any configured ServerName ending in "/Servers/"
                    // plus that name counts as a match, and unmatched names are collected. Paths
                    // ["/ES/Servers/AS1"] with names ["AS1", "AS2"] give ["AS2"].
                    for (int r = 0; r < rs.Count(); r++)
                    {
                        string name = rs[r];

                        for (int i = 0; i < las.Count(); i++)
                        {
                            if (las[i].EndsWith("/Servers/" + rs[r]))
                            {
                                // Blanking name marks the match; a remote name that is itself
                                // empty is therefore never reported.
                                name = "";
                                break;
                            }
                        }

                        if (name != "")
                        {
                            remoteAsMissingInfo.Add(name);
                        }
                    }

                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryRemoteAsMissingInfo ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryRemoteAsMissingInfo ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values of property values (QC#34413 / EW-345)
        public bool QueryHexStringValue()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstanceId, Path, StringValue, HEX(StringValue) AS HexStringValue FROM ConfiguredVariableValue " +
                               "OUTER LEFT JOIN ObjectInstancePath ON ConfiguredVariableValue.ObjectInstanceId = ObjectInstancePath.Id " +
                               "WHERE HexStringValue LIKE '%0%' OR HexStringValue LIKE '%1%' " +
                               "ORDER BY Path ASC;";

                // The SQL filter only narrows rows by their hex text; the actual test is
                // XmlConvert.VerifyXmlChars below.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexStringValue = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? objid = sr["ObjectInstanceId"] as long? ?? null;
                    string opath = sr["Path"] as string ?? null;
                    string svalue = sr["StringValue"] as string ?? null;
                    string hvalue = sr["HexStringValue"] as string ?? null;

                    try
                    {
                        // VerifyXmlChars throws XmlException when the text holds a character not
                        // allowed in XML, and ArgumentNullException for null; in either case the
                        // row is recorded with the exception message.
                        System.Xml.XmlConvert.VerifyXmlChars(svalue);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = objid;
                        p.Path = opath;
                        p.StringValue = svalue;
                        p.Value = e.Message;

                        hexStringValue.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexStringValue ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexStringValue ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Check for Modbus register 0
        public bool QueryModbusRegister0()
        {
            /*
            Register 0 (Slave to Master) can only be used with Jbus
            */
            try
            {
                // regList holds paths of points with register 0, deviceList the raw property rows
                // of network objects, and cleanList one merged record per network object.
                List<string> regList = new List<string>();
                List<EvbetixPropertyDb> deviceList = new List<EvbetixPropertyDb>();
                List<EvbetixPropertyDb> cleanList = new List<EvbetixPropertyDb>();

                // Created up front so the list exists, even empty, when the method returns true
                // early.
                this.modbusRegister0 = new List<string>();

                //Open Db
                this.OpenDb();


                SQLiteCommand sql = new SQLiteCommand();
                sql.Connection = db;

                string query = "SELECT ObjectInstancePath.Path FROM PropertyInstance " +
                    "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                    "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id WHERE ObjectInstance.TypeName LIKE 'modbus.point.%' " +
                    "   AND PropertyInstance.Name = 'RegisterNumber' " +
                "	AND IntValue = 0 ORDER BY ObjectInstancePath.Path ASC;";

                sql.CommandText = query;

                SQLiteDataReader sr = sql.ExecuteReader();

                while (sr.Read())
                {
                    string p = sr["Path"] as string ?? null;

                    regList.Add(p);
                }

                sr.Close();

                // If there is no register 0, then this check is not needed
                if (regList.Count() == 0)
                {
                    // No register-0 points means nothing to classify, so the network query is
                    // skipped.
                    return true;
                }


                // Every property of each listed network or interface object, ordered by path so
                // one object's rows are adjacent.
                query = "SELECT ObjectInstancePath.Path, ObjectInstance.TypeName, PropertyInstance.Name, PropertyInstance.IntValue FROM PropertyInstance " +
                    "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                    "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id WHERE ObjectInstance.TypeName IN('modbus.network.SlaveDevice','modbus.network.TCPInterface','modbus.network.SlaveNetwork','modbus.network.TCPClientNetwork','modbus.network.MasterNetwork','modbus.network.GatewayNetwork') ORDER BY ObjectInstancePath.Path ASC;";

                sql.CommandText = query;

                sr = sql.ExecuteReader();

                while (sr.Read())
                {
                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.Path = sr["Path"] as string ?? null;
                    p.TypeName = sr["TypeName"] as string ?? null;
                    p.Name = sr["Name"] as string ?? null;
                    p.IntValue = sr["IntValue"] as long? ?? null;

                    deviceList.Add(p);
                }

                sr.Close();


                if (deviceList.Count > 0)
                {
                    // Rows are folded into one record per path: tp is the current path and pp the
                    // previous one, and a path change stores the finished record.
                    string tp = null;

                    string pp = null;

                    EvbetixPropertyDb dl = new EvbetixPropertyDb();
                    dl.Name = "Jbus";
                    // The flag defaults to 0 for an object that has no flag property row.
                    dl.IntValue = 0;

                    foreach (EvbetixPropertyDb d in deviceList)
                    {
                        tp = d.Path;

                        if (pp != null && tp != pp)
                        {
                            // dl.Path is null only for a fresh record before its first row, so
                            // empty records are never stored.
                            if (dl.Path != null)
                            {
                                cleanList.Add(dl);
                            }

                            dl = new EvbetixPropertyDb();
                            dl.Name = "Jbus";
                            dl.IntValue = 0;
                        }

                        dl.Path = d.Path;
                        dl.TypeName = d.TypeName;

                        // When the row is the flag property its IntValue becomes the record's
                        // flag: rows (P1, flag 1), (P1, other), (P2, other) give P1 with 1 and P2
                        // with 0.
                        if (d.Name == "Jbus")
                        {
                            dl.Name = "Jbus";
                            dl.IntValue = d.IntValue;
                        }

                        pp = tp;
                    }

                    // Stores the record for the last path.
                    if (dl.Path != null)
                    {
                        cleanList.Add(dl);
                    }
                }


                // For each register-0 point, the first network record whose path is a prefix
                // decides; paths are sorted, so an ancestor comes before its descendants.
                foreach (string r in regList)
                {
                    bool write = false;

                    foreach (EvbetixPropertyDb d in cleanList)
                    {
                        if (r.StartsWith(d.Path + "/"))
                        {
                            // Contains tests the type name as a substring of the joined list; for
                            // these network types the point is reported unless the flag is 1.
                            if ("modbus.network.TCPClientNetwork;modbus.network.MasterNetwork;modbus.network.GatewayNetwork".Contains(d.TypeName))
                            {
                                if (d.IntValue == 1)
                                {
                                    break;
                                }
                                else
                                {
                                    write = true;

                                    break;
                                }
                            }

                            // For a slave device, every interface or slave network in cleanList is
                            // examined, not only ancestors; any one with a flag other than 1 marks
                            // the point.
                            if (d.TypeName == "modbus.network.SlaveDevice")
                            {
                                foreach (EvbetixPropertyDb dw in cleanList)
                                {
                                    if ("modbus.network.TCPInterface;modbus.network.SlaveNetwork".Contains(dw.TypeName))
                                    {
                                        if (dw.IntValue != 1)
                                        {
                                            write = true;

                                            break;
                                        }
                                    }
                                }
                            }

                            // Only the first matching record is considered; the loop ends after it
                            // either way.
                            break;
                        }
                    }

                    if (write)
                    {
                        modbusRegister0.Add(r);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryModbusRegister0 ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryModbusRegister0 ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in path or descr in inet points
        public bool QueryHexInetPoint()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstancePath.Id AS oipid, ObjectInstancePath.Path as oip, ObjectInstance.DESCR as descr, HEX(ObjectInstancePath.Path) AS hp FROM ObjectInstance " +
                               "INNER JOIN      ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                               "WHERE ObjectInstance.TypeName LIKE 'inet.%' " +
                               "    AND (hp LIKE '%0%' OR hp LIKE '%1%') ORDER BY ObjectInstancePath.Id ASC;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexInetPoint = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? oid = sr["oipid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string descr = sr["descr"] as string ?? null;

                    string ns = sr["hp"] as string ?? null;

                    try
                    {
                        // Only the path is validated here; the description is carried along for
                        // display.
                        System.Xml.XmlConvert.VerifyXmlChars(oipath);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = oid;
                        p.Path = oipath;
                        p.StringValue = descr;
                        p.Value = e.Message;

                        this.hexInetPoint.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexInetPoint ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexInetPoint ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in inet point properties
        public bool QueryHexInetProperty()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstancePath.Id as oipid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                               "    INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId WHERE ObjectInstance.TypeName LIKE 'inet.%' " +
                               "    AND sv IS NOT NULL " +
                               "    AND sv != '';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexInetProperty = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? oid = sr["oipid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string pname = sr["pin"] as string ?? null;

                    string psValue = sr["sv"] as string ?? null;

                    try
                    {
                        System.Xml.XmlConvert.VerifyXmlChars(psValue);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = oid;
                        // The property name is appended to the object path so the report points at
                        // the property.
                        p.Path = oipath + "/" + pname;
                        p.StringValue = psValue;
                        p.Value = e.Message;

                        this.hexInetProperty.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexInetProperty ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexInetProperty ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query values (null) in inet point properties
        public bool QueryNullInetProperty()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT PropertyInstance.Id as piid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.IntValue as iv, PropertyInstance.StringValue as sv FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                               "    INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId WHERE PropertyInstance.TypeName = 'inet.pt.lim1_16' " +
                               "    AND IntValue IS NULL;";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.nullInetProperty = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? pid = sr["piid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string pname = sr["pin"] as string ?? null;

                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.Id = pid;
                    // No value is stored; Path combines the object path and property name for the
                    // report.
                    p.Path = oipath + "/" + pname;

                    this.nullInetProperty.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryNullInetProperty ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryNullInetProperty ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query check if more than one top server has been defined
        public bool QueryTopServersDefined()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT COUNT(DISTINCT Path) AS Cnt FROM PropertyInstance as pin JOIN ObjectInstancePath as oip ON pin.ObjectInstanceId = oip.Id WHERE Path like '~/System/Server Communication/Models/%' " +
                               "    AND pin.Name='ServerName' " +
                               "    AND Path NOT LIKE '%/Members/%';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexInetProperty = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    // COUNT returns one row, read as a 16-bit integer.
                    this.topServersDefined = sr.GetInt16(0);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTopServersDefined ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTopServersDefined ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query alarm triggered notification that has a trigger on a remote server
        public bool QueryAlarmNotificationRemoteTrigger()
        {
            try
            {
                // Binding entry ids collected from the query below, passed on to QueryBinds.
                List<int> bids = new List<int>();

                //Open Db
                this.OpenDb();

                string query =
                "select be.id BindingEntryId, be.SubjectId, pi.Id PropertyInstanceId, be.TargetId from ObjectInstance OI " +
                "    join PropertyInstance pi on pi.[ObjectInstanceId] = oi.[Id] and pi.[Name] = 'Schedule' " +
                "    join BindingEntry be on be.[SubjectPropertyId] = pi.[Id] " +
                "    join ObjectInstance roi on roi.[Id] = be.[TargetId] and roi.[TypeName] in ('system.placeholder.NetworkServer', 'system.placeholder.NetworkObject', 'system.placeholder.Mounted') where OI.[TypeName] = 'notification.AlarmTriggeredNotification'; ";

                SQLiteCommand sql = new SQLiteCommand();
                sql.Connection = db;

                sql.CommandText = query;

                SQLiteDataReader sr = sql.ExecuteReader();

                while (sr.Read())
                {
                    // Column 0 is the binding entry id, read as Int32 to match QueryBinds' int
                    // list.
                    int bid = sr.GetInt32(0);
                    bids.Add(bid);
                }
                sr.Close();

                // With no matches QueryBinds is not run, so binds keeps its earlier contents.
                if (bids.Count() == 0)
                {
                    return true;
                }

                // The result of QueryBinds is not tested; if it fails, its own catch records the
                // error and clears dbOk, while this method still returns true.
                QueryBinds(BindingIds: bids);

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryAlarmNotificationRemoteTrigger ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryAlarmNotificationRemoteTrigger ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query LonWorks Subnet and Node Numbers
        public bool QueryLonSubnetNode()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT " +
                               "  PropertyInstance.Id, PropertyInstance.ObjectInstanceId oid, ObjectInstancePath.Path oip, PropertyInstance.Name pin, PropertyInstance.TypeName, PropertyInstance.IntValue val " +
                               "FROM " +
                               "    ObjectInstance " +
                               "INNER JOIN " +
                               "         ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                               "INNER JOIN " +
                               "         PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId " +
                               "WHERE " +
                               "   PropertyInstance.TypeName IN ('lon.pt.Subnet','lon.pt.NodeAddress','lon2.pt.Subnet','lon2.pt.NodeAddress')";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                // A new list replaces the previous one; rows for the same object are merged into
                // one record.
                this.lonWorksDevices = new List<LonWorksDeviceDb>();

                while (sr.Read())
                {
                    long? oid = sr["oid"] as long? ?? null;
                    string path = sr["oip"] as string ?? null;
                    string name = sr["pin"] as string ?? null;
                    long? value = sr["val"] as long? ?? null;

                    bool found = false;

                    // Finds an existing record for this object by a linear search over the records
                    // so far.
                    foreach (LonWorksDeviceDb d in lonWorksDevices)
                    {
                        if (d.ObjectInstanceId == oid)
                        {
                            // The property's Name selects the field, matched exactly against
                            // "Subnet" or "Node"; any other name still creates or marks the record
                            // but sets neither field.
                            if (name == "Subnet")
                            {
                                d.Subnet = value;
                            }
                            else if (name == "Node")
                            {
                                d.Node = value;
                            }

                            found = true;
                        }
                    }

                    if (found == false)
                    {
                        // First row for this object: a new record with its path, holding whichever
                        // value this row carries.
                        LonWorksDeviceDb db = new LonWorksDeviceDb();
                        db.ObjectInstanceId = oid;
                        db.Path = path;

                        if (name == "Subnet")
                        {
                            db.Subnet = value;
                        }
                        else if (name == "Node")
                        {
                            db.Node = value;
                        }

                        this.lonWorksDevices.Add(db);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryLonSubnetNode ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryLonSubnetNode ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in BACnet descriptions
        public bool QueryHexBACnetDescription()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstance.Id as oiid, ObjectInstancePath.Path as oip, ObjectInstance.Name oin, ObjectInstance.DESCR as descr FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id WHERE ObjectInstance.TypeName LIKE 'bacnet.%' " +
                               "    AND descr IS NOT NULL " +
                               "    AND descr != '';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexBACnetDescription = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? oid = sr["oiid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string oiname = sr["oin"] as string ?? null;
                    string descr = sr["descr"] as string ?? null;

                    try
                    {
                        // The description text is validated; failures keep the object id, path,
                        // text and validator message.
                        System.Xml.XmlConvert.VerifyXmlChars(descr);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = oid;
                        p.Path = oipath;
                        p.StringValue = descr;
                        p.Value = e.Message;

                        this.hexBACnetDescription.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexBACnetDescription ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexBACnetDescription ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in BACnet names
        public bool QueryHexBACnetName()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstance.Id as oiid, ObjectInstancePath.Path as oip, ObjectInstance.Name oin FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id WHERE ObjectInstance.TypeName LIKE 'bacnet.%' " +
                               "    AND oin IS NOT NULL " +
                               "    AND oin != '';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexBACnetName = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? oid = sr["oiid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string oiname = sr["oin"] as string ?? null;


                    try
                    {
                        // The object name is validated; the failure record keeps the id, path and
                        // message but not the name.
                        System.Xml.XmlConvert.VerifyXmlChars(oiname);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = oid;
                        p.Path = oipath;
                        p.Value = e.Message;

                        this.hexBACnetName.Add(p);
                    }

                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexBACnetName ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexBACnetName ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in BACnet properties
        public bool QueryHexBACnetProperty()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstancePath.Id as oipid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                               "    INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId WHERE ObjectInstance.TypeName LIKE 'bacnet.%' " +
                               "    AND sv IS NOT NULL " +
                               "    AND sv != '';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexBACnetProperty = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? oid = sr["oipid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string pname = sr["pin"] as string ?? null;

                    string psValue = sr["sv"] as string ?? null;

                    try
                    {
                        System.Xml.XmlConvert.VerifyXmlChars(psValue);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = oid;
                        // The property name is appended to the object path so the report points at
                        // the property.
                        p.Path = oipath + "/" + pname;
                        p.StringValue = psValue;
                        p.Value = e.Message;

                        this.hexBACnetProperty.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexBACnetProperty ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexBACnetProperty ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query RS485 ports
        public bool QueryRS485Ports()
        {
            try
            {
                //Query RS485 ports
                this.QueryProperties("RS485Ports");

                List<int> sids = new List<int>();

                // Create list of ids and query count
                foreach (EvbetixPropertyDb p in this.Properties)
                {
                    // The explicit cast from long? to int throws when ObjectInstanceId is null,
                    // which the general catch reports.
                    sids.Add((int)p.ObjectInstanceId);
                }

                // IncludeSystem keeps port paths under system folders, and an empty TargetProperty
                // restricts to bindings whose target property name is empty.
                this.QueryBinds(IncludeSystem: true, TargetProperty: "", TargetIds: sids);

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryRS485Ports ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryRS485Ports ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in alarm messages and description
        public bool QueryHexAlarmMessage()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT ObjectInstancePath.Id as oipid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                               "    INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId WHERE ObjectInstance.TypeName LIKE 'alarm.%' AND pin IN ('AlarmMessage','ResetMessage') " +
                               "    AND sv IS NOT NULL " +
                               "    AND sv != '';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexAlarmMessage = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? oid = sr["oipid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string pname = sr["pin"] as string ?? null;

                    string psValue = sr["sv"] as string ?? null;

                    try
                    {
                        System.Xml.XmlConvert.VerifyXmlChars(psValue);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.ObjectInstanceId = oid;
                        // The property name is appended so AlarmMessage and ResetMessage of one
                        // object are reported separately.
                        p.Path = oipath + "/" + pname;
                        p.StringValue = psValue;
                        p.Value = e.Message;

                        this.hexAlarmMessage.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexAlarmMessage ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexAlarmMessage ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query Server GUID mismatch (QC#35585)
        public bool QueryServerGUIDMismatch()
        {
            try
            {
                // Reset first so a result from an earlier call cannot carry over.
                this.serverGUIDMismatch = false;


                //Extract server names and guids from full path in server configuration
                this.QueryProperties("Servers");

                List<string> id = new List<string>();
                List<EvbetixServerDb> sd = new List<EvbetixServerDb>();

                // For each communication property row, ModbusFromFullPath is not used;
                // Functions.ModelFromFullPath turns the row's path into the key stored as guid,
                // and the first ServerName row per key becomes a name and GUID pair.
                for (int i = 0; i < properties.Count; i++)
                {
                    var guid = Functions.ModelFromFullPath(properties[i].Path);

                    if (!id.Contains(guid) && properties[i].Name == "ServerName")
                    {
                        EvbetixServerDb s = new EvbetixServerDb();
                        // Value is the concatenated value text, which for a string property is
                        // just its StringValue.
                        s.ServerName = properties[i].Value;
                        s.GUID = guid;

                        sd.Add(s);
                        id.Add(guid);
                    }
                }

                // No configured servers means nothing to compare, so the method returns success.
                if (sd.Count == 0)
                {
                    return true;
                }


                // Extract server name and guid from own server object
                this.QueryProperties("LocalServer");

                // The LocalServer reload replaced the properties list; an empty result also ends
                // the check with success.
                if (properties.Count == 0)
                {
                    return true;
                }

                for (int i = 0; i < properties.Count; i++)
                {
                    if (properties[i].Name == "FullPath")
                    {
                        for (int x = 0; x < sd.Count; x++)
                        {
                            // A mismatch is flagged when the local FullPath equals a known server
                            // name but the local object's GUID, converted by
                            // Functions.GuidB64ToGuidHex, differs from that name's recorded GUID.
                            if (properties[i].Value == sd[x].ServerName && Functions.GuidB64ToGuidHex(properties[i].GUID) != sd[x].GUID)
                            {
                                this.serverGUIDMismatch = true;
                            }
                        }
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryServerGUIDMismatch ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryServerGUIDMismatch ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query hex values in StateText (QC#36975 / EW-7244)
        public bool QueryHexStateText()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT PropertyInstance.Id as piid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv FROM ObjectInstancePath " +
                               "    INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                               "    INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId WHERE PropertyInstance.TypeName LIKE 'system.pt.String' AND pin IN ('StateText') " +
                               "    AND sv IS NOT NULL " +
                               "    AND sv != '';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.hexStateText = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? piid = sr["piid"] as long? ?? null;
                    string oipath = sr["oip"] as string ?? null;
                    string pname = sr["pin"] as string ?? null;

                    string psValue = sr["sv"] as string ?? null;

                    try
                    {
                        System.Xml.XmlConvert.VerifyXmlChars(psValue);
                    }
                    catch (Exception e)
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        // The property id is stored in ObjectInstanceId, which
                        // ConfigurationDbCheck labels as property ids.
                        p.ObjectInstanceId = piid;
                        p.Path = oipath + "/" + pname;
                        p.StringValue = psValue;
                        p.Value = e.Message;

                        this.hexStateText.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryHexStateText ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryHexStateText ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }

        // Query Custom Enumurations containing upper case letters
        public bool QueryCustomEnumUpperCase()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT Id, Name FROM PropertyType WHERE Name LIKE 'udt.enum.%';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.customEnumUpperCase = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    string name = sr["Name"] as string ?? null;
                    long? id = sr["Id"] as long? ?? null;

                    // Only the last dot-separated segment is tested for an ASCII capital:
                    // "udt.enum.myEnum" is listed because of 'E', while "udt.enum.abc" is not.
                    if (System.Text.RegularExpressions.Regex.IsMatch(name.Split('.').Last(), "[A-Z]"))
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.Id = id;
                        p.Name = name;

                        this.customEnumUpperCase.Add(p);
                    }
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryCustomEnumUpperCase ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryCustomEnumUpperCase ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query invalid data types of properties (QC#39217)
        public bool QueryInvalidDataType()
        {
            try
            {
                // Open Db
                this.OpenDb();


                // Create the SQL query
                string query = "SELECT oip.Path AS ObjectInstancePath_Path, p.Name AS Property_Name, ot.Id AS ObjectType_Id, ot.Name AS ObjectType_Name, oi.Id AS ObjectInstance_Id, p.Id AS Property_Id, p.InitValueDataType AS Property_InitValueDataType FROM Property AS p " +
                               "    LEFT JOIN ObjectType AS ot ON p.ObjectTypeId = ot.Id " +
                               "    LEFT JOIN ObjectInstance AS oi ON ot.Name = oi.TypeName " +
                               "    LEFT JOIN ObjectInstancePath AS oip on oi.Id = oip.Id " +
                               "    WHERE p.InitValueDataType >= 16";


                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                // Definitions with InitValueDataType of 16 or more are selected, one row per
                // instance of the owning type. LEFT JOINs keep definitions whose type has no
                // instances; their path is null and becomes "/" plus the property name, e.g.
                // "/Foo".
                SQLiteDataReader sr = sql.ExecuteReader();

                this.invalidDataType = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? instid = sr["ObjectInstance_Id"] as long? ?? null;
                    string path = sr["ObjectInstancePath_Path"] as string ?? null;
                    string pname = sr["Property_Name"] as string ?? null;
                    long? propid = sr["Property_Id"] as long? ?? null;
                    string ptype = sr["ObjectType_Name"] as string ?? null;


                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.ObjectInstanceId = instid;
                    p.Path = path + "/" + pname;
                    p.Id = propid;
                    p.TypeName = ptype;

                    this.invalidDataType.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryInvalidDataType ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryInvalidDataType ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query Xenta devices used more than once in Xenta groups
        public bool QueryXentaGroupCount()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT Id, SubjectId, (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, " +
                               "	(SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, " +
                               "	TargetId, (SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target FROM BindingEntry GROUP BY SubjectProperty, Target HAVING SubjectProperty = 'Members' " +
                               "    AND SubjectId IN (SELECT Id FROM ObjectInstance WHERE TypeName IN ('lon.groups.ArchiveGroup','lon2.groups.ArchiveGroup','lon.groups.XentaGroup','lon2.groups.XentaGroup')) " +
                               "    AND COUNT(*) > 2;";

                // Groups binding entries by subject property and target path, keeping groups where
                // the property is Members, the subject is one of the listed group types, and there
                // are more than two entries.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.xentaGroupCount = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    string path = sr["Target"] as string ?? null;

                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.Path = path;

                    this.xentaGroupCount.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryXentaGroupCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryXentaGroupCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query xenta devices with same io module index
        public bool QueryXentaIOIndexCount()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT COUNT(*) AS cnt, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.IntValue PropertyInstance_IntValue FROM PropertyInstance " +
                               "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                               "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                               "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name WHERE " +
                               "    ObjectInstance.TypeName LIKE 'lon%.iomodule.XentaIOModule' " +
                               "    AND PropertyInstance.Name = 'Index' GROUP BY ObjectInstance.ParentId, PropertyInstance.IntValue HAVING cnt > 1;";

                // Counts modules per parent and Index value; a group with cnt above 1 means two
                // modules under one parent share an index, and one module's path is reported for
                // it.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.xentaIOIndexCount = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    long? xindex = sr["PropertyInstance_IntValue"] as long? ?? null;
                    string xpath = sr["ObjectInstance_Path"] as string ?? null;

                    EvbetixPropertyDb p = new EvbetixPropertyDb();
                    p.Path = xpath;
                    p.IntValue = xindex;

                    this.xentaIOIndexCount.Add(p);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryXentaIOIndexCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryXentaIOIndexCount ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query invalid workspace references in LocalGroupAccount - RC#42142
        public bool QueryGroupInvalidWorkspace()
        {
            try
            {
                //Open Db
                this.OpenDb();


                string query = "SELECT Path FROM ObjectInstancePath " +
                               "   INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                               "   WHERE ObjectInstance.TypeName = 'account.LocalGroupAccount' " +
                               "  AND ObjectInstance.Id IN (SELECT SubjectId FROM BindingEntry INNER JOIN ObjectInstance ON BindingEntry.TargetId = ObjectInstance.Id WHERE ObjectInstance.TypeName = 'system.placeholder.NetworkServer');";

                // Local group accounts are listed when they are the subject of a binding whose
                // target is a network-server placeholder object.
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();

                this.groupInvalidWorkspace = new List<string>();

                while (sr.Read())
                {
                    string sPath = sr.GetString(0);
                    groupInvalidWorkspace.Add(sPath);
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryGroupInvalidWorkspace ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryGroupInvalidWorkspace ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Query Event Filter Text - as a result of QU-370
        public bool QueryEventFilterText()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path AS oip, PropertyInstance.Name, ObjectInstance.TypeName, IntValue, RealValue, StringValue AS sv FROM PropertyInstance " +
                                "    INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                "    INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                "    INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                " WHERE ObjectType.Base = 'event.filter.FilterObject' AND ObjectInstance.TypeName = 'event.filter.expression.TextValue';";

                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();


                this.eventFilterText = new List<EvbetixPropertyDb>();

                while (sr.Read())
                {
                    string path = sr["oip"] as string ?? null;
                    string sVal = sr["sv"] as string ?? null;

                    // Only a value exactly equal to ..\ is flagged; other text filter values pass.
                    if (sVal == @"..\")
                    {
                        EvbetixPropertyDb p = new EvbetixPropertyDb();
                        p.Path = path;
                        p.StringValue = sVal;

                        this.eventFilterText.Add(p);
                    }
                }

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryEventFilterText ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryEventFilterText ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Event Log Query
        public bool QueryEvents(long limit = 0, DateTime start = new DateTime(), DateTime stop = new DateTime())
        {
            try
            {
                string q1 = "";
                string q2 = "";

                // limit takes precedence: with a limit above 0 the date range is ignored.
                if (limit > 0)
                {
                    q1 = "LIMIT " + limit;
                }
                else if (start.Year != 1 && stop.Year != 1)
                {
                    // A range applies only when both bounds are set, since a default DateTime has
                    // Year 1. Both bounds are inclusive and go through
                    // Functions.DateTimeToDateTimeEvbetix before being quoted.
                    q2 = "WHERE TimeStamp >= \"" + Functions.DateTimeToDateTimeEvbetix(start) + "\" AND TimeStamp <= \"" + Functions.DateTimeToDateTimeEvbetix(stop) + "\"";
                }

                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT * FROM t_7E_2FSystem_2FEvents_2FEventLog_2FEventRecords " + q2 + " ORDER BY TimeStamp DESC " + q1 + " ;";

                SQLiteDataAdapter sqlda = new SQLiteDataAdapter(query, db);
                System.Data.DataSet dataset = new System.Data.DataSet();

                // Create datatable structure
                sqlda.FillSchema(dataset, System.Data.SchemaType.Source);

                // The schema is loaded first so these columns can be switched to string before
                // Fill, making their values load as text rather than the declared type.
                dataset.Tables[0].Columns["TimeStamp"].DataType = typeof(string);
                dataset.Tables[0].Columns["TriggeredTimestamp"].DataType = typeof(string);
                dataset.Tables[0].Columns["AcknowledgeTime"].DataType = typeof(string);
                dataset.Tables[0].Columns["TYPEID"].DataType = typeof(string);
                dataset.Tables[0].Columns["SystemEventId"].DataType = typeof(string);
                dataset.Tables[0].Columns["SystemAlarmId"].DataType = typeof(string);
                dataset.Tables[0].Columns["AlarmState"].DataType = typeof(string);
                dataset.Tables[0].Columns["PreviousAlarmState"].DataType = typeof(string);
                sqlda.Fill(dataset);

                // A new DataSet replaces the previous one only after a successful fill.
                this.events = dataset;

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryEvents ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryEvents ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Event Types Query
        public bool QueryEventTypes()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT * FROM ___lsm_recordtypes ORDER BY ENUM ASC;";

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();


                this.eventTypes = new List<EvbetixPropertyCountDb>();

                while (sr.Read())
                {
                    EvbetixPropertyCountDb p = new EvbetixPropertyCountDb();
                    // TYPE becomes the label and ENUM the number, stored in Count.
                    p.PropertyString = sr["TYPE"] as string ?? null;
                    p.Count = sr["ENUM"] as long? ?? -1;

                    this.eventTypes.Add(p);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryEventTypes ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryEventTypes ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Trend Sample Query
        public bool QueryTrendSamples(string tableName, long limit = 0, DateTime start = new DateTime(), DateTime stop = new DateTime())
        {
            try
            {
                string q1 = "";
                string q2 = "";

                if (limit > 0)
                {
                    q1 = "LIMIT " + limit;
                }
                else if (start.Year != 1 && stop.Year != 1)
                {
                    // Same range rules as QueryEvents: both bounds must be set and both are
                    // inclusive.
                    q2 = "WHERE TimeStamp >= \"" + Functions.DateTimeToDateTimeEvbetix(start) + "\" AND TimeStamp <= \"" + Functions.DateTimeToDateTimeEvbetix(stop) + "\"";
                }

                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT *, '' AS RecordType, '' AS Information FROM " + tableName + " " + q2 + " ORDER BY TimeStamp DESC " + q1 + " ;";

                // tableName is concatenated unquoted into the FROM clause, so it must be a valid
                // table identifier; the query also adds empty RecordType and Information columns.
                SQLiteDataAdapter sqlda = new SQLiteDataAdapter(query, db);
                System.Data.DataSet dataset = new System.Data.DataSet();

                // Create datatable structure
                sqlda.FillSchema(dataset, System.Data.SchemaType.Source);

                // Only TimeStamp is retyped to string before the fill; other columns keep their
                // schema types.
                dataset.Tables[0].Columns["TimeStamp"].DataType = typeof(string);
                sqlda.Fill(dataset);

                this.trends = dataset;

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTrendSamples ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTrendSamples ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }


        // Trend Sample Types Query
        public bool QueryTrendSampleTypes()
        {
            try
            {
                //Open Db
                this.OpenDb();

                // Create the SQL query
                string query = "SELECT * FROM ___lsm_recordtypes ORDER BY ENUM ASC;";

                // Create the SQL query
                SQLiteCommand sql = new SQLiteCommand(query, db);
                sql.Connection = db;

                SQLiteDataReader sr = sql.ExecuteReader();


                // Same table and mapping as QueryEventTypes, stored in a separate list.
                this.trendTypes = new List<EvbetixPropertyCountDb>();

                while (sr.Read())
                {
                    EvbetixPropertyCountDb p = new EvbetixPropertyCountDb();
                    p.PropertyString = sr["TYPE"] as string ?? null;
                    p.Count = sr["ENUM"] as long? ?? -1;

                    this.trendTypes.Add(p);
                }

                sr.Close();

                return true;
            }
            catch (SQLiteException e)
            {
                AddError("*** QueryTrendSampleTypes ***\n" + e.Message);
                dbOk = false;

                return false;
            }
            catch (Exception e)
            {
                AddError("*** QueryTrendSampleTypes ***\n" + e.Message);
                dbOk = false;

                return false;
            }
        }

        #endregion
    }

    #endregion
}
