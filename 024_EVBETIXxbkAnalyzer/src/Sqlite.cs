/*
 * Opens a SQLite database file by path and runs checks on it, keeping the results in private
 * fields that callers read through getter-only properties. Both constructors set the status
 * strings to "NA", dbOk to false and dbCfgOk to true, and create a subset of the result lists.
 * DbCheck runs SQLite's integrity check and sets dbOk. DbInfoCheck reads the page size, temp store
 * and journal mode. Both checks open the connection lazily through OpenDb and share it until
 * Dispose cancels, closes and disposes it.
 */
using System;
using Microsoft.Win32.SafeHandles;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Data;

namespace EVBETIX_xbk_Analyzer
{
    partial class Sqlite : IDisposable
    {
        bool disposed;
        /// <summary>
        /// Wraps IntPtr.Zero with ownsHandle set to true, and is released in Dispose(true) together
        /// with the connection.
        /// </summary>
        SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);
        /// <summary>
        /// Null when the one-argument constructor is used. Otherwise it holds the object the caller
        /// passed by reference at construction time.
        /// </summary>
        XbkBackup xbk;
        string dbName;
        bool dbOk;
        bool dbCfgOk;
        /// <summary>
        /// Stays "NA" until some code assigns a real value; DbInfoCheck fills dbPageSize, dbStore
        /// and dbJournal.
        /// </summary>
        string dbSize;
        string dbPageSize;
        string dbStore;
        string dbJournal;
        /// <summary>
        /// Neither constructor sets this or dbCount, so DbTableNames returns null and DbCount
        /// returns 0 until they are assigned.
        /// </summary>
        List<string> dbTableNames;
        long dbCount;
        string sqlError;
        SQLiteConnection db;
        List<EvbetixServerDb> servers;
        List<EvbetixPortDb> ports;
        List<EvbetixBindDb> binds;
        /// <summary>
        /// Neither constructor sets these counters or the fields below, apart from workspaces,
        /// properties, propertiesExtended, bacnettrend, udtfiles and upgradeHistory. Their
        /// properties return null, 0 or false until they are filled.
        /// </summary>
        long bindsInternal;
        long bindsExternalOut;
        long bindsExternalIn;
        EvbetixServerDb server;
        string defaultDomain;
        List<EvbetixWorkspaceDb> workspaces;
        List<EvbetixPropertyDb> properties;
        List<EvbetixPropertyExtendedDb> propertiesExtended;
        List<EvbetixPropertyDb> bacnettrend;
        List<EvbetixPropertyDb> udtfiles;
        long tLogCount;
        long etLogCount;
        List<EvbetixPropertyDb> trendLogs;
        List<EvbetixPropertyDb> meters;
        EvbetixTrendCountDb trendCount;
        List<EvbetixPropertyCountDb> trendSizes;
        List<EvbetixPropertyCountDb> trendIntervals;
        List<EvbetixPropertyCountDb> trendIntervalsBACnet;
        EvbetixModbusCountDb modbusCount;
        List<string> replacementCharUsed;
        List<string> micronetStatusBind;
        List<string> sigmaNetworkCommsBind;
        List<string> foreignAddressNull;
        List<string> xentaScheduleWrongType;
        List<string> remoteAsMissingInfo;
        List<EvbetixPropertyDb> hexStringValue;
        List<string> modbusRegister0;
        List<EvbetixPropertyDb> hexInetPoint;
        List<EvbetixPropertyDb> hexInetProperty;
        List<EvbetixPropertyDb> nullInetProperty;
        short topServersDefined;
        List<LonWorksDeviceDb> lonWorksDevices;
        List<EvbetixPropertyDb> hexBACnetDescription;
        List<EvbetixPropertyDb> hexBACnetName;
        List<EvbetixPropertyDb> hexBACnetProperty;
        List<EvbetixPropertyDb> hexAlarmMessage;
        bool serverGUIDMismatch;
        List<EvbetixPropertyDb> hexStateText;
        List<EvbetixPropertyDb> customEnumUpperCase;
        List<EvbetixPropertyDb> invalidDataType;
        List<UpgradeHistory> upgradeHistory;
        List<EvbetixPropertyDb> xentaGroupCount;
        List<EvbetixPropertyDb> xentaIOIndexCount;
        List<string> groupInvalidWorkspace;
        List<EvbetixPropertyDb> eventFilterText;
        DataSet events;
        List<EvbetixPropertyCountDb> eventTypes;
        DataSet trends;
        List<EvbetixPropertyCountDb> trendTypes;

        public void Dispose()
        {
            // Releases managed resources first, then stops the runtime from also finalizing this
            // object.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose (bool disposing)
        {
            // A second Dispose call returns here, so the handle and connection are never disposed
            // twice.
            if (disposed)
                return;

            // The handle and the connection are managed objects, so they are touched only when
            // called through Dispose().
            if (disposing)
            {
                handle.Dispose();
                if (db != null)
                {
                    if (db.State == ConnectionState.Open)
                    {
                        // Cancel is called before Close so that any command still running on the
                        // open connection is stopped first.
                        db.Cancel();
                        db.Close();
                    }
                    // Runs even when the connection is not open, so a connection that was created
                    // but later closed is still disposed.
                    db.Dispose();
                }
            }
            disposed = true;
        }

        public Sqlite(string dbName)
        {
            // Sets the same defaults as the second constructor, apart from xbk, which is left null
            // here.
            xbk = null;
            this.dbName = dbName;
            dbOk = false;
            dbCfgOk = true;
            dbSize = "NA";
            dbPageSize = "NA";
            dbStore = "NA";
            dbJournal = "NA";
            sqlError = "";
            db = null;
            servers = new List<EvbetixServerDb>();
            ports = new List<EvbetixPortDb>();
            binds = new List<EvbetixBindDb>();
            workspaces = new List<EvbetixWorkspaceDb>();
            properties = new List<EvbetixPropertyDb>();
            propertiesExtended = new List<EvbetixPropertyExtendedDb>();
            bacnettrend = new List<EvbetixPropertyDb>();
            udtfiles = new List<EvbetixPropertyDb>();
            upgradeHistory = new List<UpgradeHistory>();
        }

        public Sqlite(string dbName, ref XbkBackup xbk)
        {
            // Keeps the current value of the caller's variable. Later reassignment of that
            // variable is not seen through this field.
            this.xbk = xbk;
            this.dbName = dbName;
            dbOk = false;
            dbCfgOk = true;
            dbSize = "NA";
            dbPageSize = "NA";
            dbStore = "NA";
            dbJournal = "NA";
            sqlError = "";
            db = null;
            servers = new List<EvbetixServerDb>();
            ports = new List<EvbetixPortDb>();
            binds = new List<EvbetixBindDb>();
            workspaces = new List<EvbetixWorkspaceDb>();
            properties = new List<EvbetixPropertyDb>();
            propertiesExtended = new List<EvbetixPropertyExtendedDb>();
            bacnettrend = new List<EvbetixPropertyDb>();
            udtfiles = new List<EvbetixPropertyDb>();
            upgradeHistory = new List<UpgradeHistory>();
        }

        #region Properties
        /// <summary>
        /// Each getter returns the field itself, so callers receive the same list and DataSet
        /// instances this object holds, not copies.
        /// </summary>
        public bool DbOk { get { return dbOk; } }
        public bool DbCfgOk { get { return dbCfgOk; } }
        public string DbSize { get { return dbSize; } }
        public string DbPageSize { get { return dbPageSize; } }
        public string DbStore { get { return dbStore; } }
        public string DbJournal { get { return dbJournal; } }
        public List<string> DbTableNames { get { return dbTableNames; } }
        public long DbCount { get { return dbCount; } }
        public string SqlError { get { return sqlError; } }

        public List<EvbetixServerDb> Servers { get { return servers; } }
        public List<EvbetixPortDb> Ports { get { return ports; } }
        public List<EvbetixBindDb> Binds { get { return binds; } }
        public long BindsInternal { get { return bindsInternal; } }
        public long BindsExternalOut { get { return bindsExternalOut; } }
        public long BindsExternalIn { get { return bindsExternalIn; } }
        public EvbetixServerDb Server { get { return server; } }
        public string DefaultDomain { get { return defaultDomain; } }
        public List<EvbetixWorkspaceDb> Workspaces { get { return workspaces; } }
        public List<EvbetixPropertyDb> Properties { get { return properties; } }
        public List<EvbetixPropertyExtendedDb> PropertiesExtended { get { return propertiesExtended; } }
        public List<EvbetixPropertyDb> BACnetTrend { get { return bacnettrend; } }
        public List<EvbetixPropertyDb> UDTFiles { get { return udtfiles; } }
        public long TLogCount { get { return tLogCount; } }
        public long ETLogCount { get { return etLogCount; } }
        public List<EvbetixPropertyDb> TrendLogs { get { return trendLogs; } }
        public List<EvbetixPropertyDb> Meters { get { return meters; } }
        public EvbetixTrendCountDb TrendCount { get { return trendCount; } }
        public List<EvbetixPropertyCountDb> TrendSizes { get { return trendSizes; } }
        public List<EvbetixPropertyCountDb> TrendIntervals { get { return trendIntervals; } }
        public List<EvbetixPropertyCountDb> TrendIntervalsBACnet { get { return trendIntervalsBACnet; } }
        public EvbetixModbusCountDb ModbusCount { get { return modbusCount; } }
        public List<string> ReplacementCharUsed { get { return replacementCharUsed; } }
        public List<string> MicronetStatusBind { get { return micronetStatusBind; } }
        public List<string> SigmaNetworkCommsBind { get { return sigmaNetworkCommsBind; } }
        public List<string> ForeignAddressNull { get { return foreignAddressNull; } }
        public List<string> XentaScheduleWrongType { get { return xentaScheduleWrongType; } }
        public List<string> RemoteAsMissingInfo { get { return remoteAsMissingInfo; } }
        public List<EvbetixPropertyDb> HexStringValue { get { return hexStringValue; } }
        public List<string> ModbusRegister0 { get { return modbusRegister0; } }
        public List<EvbetixPropertyDb> HexInetPoint { get { return hexInetPoint; } }
        public List<EvbetixPropertyDb> HexInetProperty { get { return hexInetProperty; } }
        public List<EvbetixPropertyDb> NullInetProperty { get { return nullInetProperty; } }
        public short TopServersDefined { get { return topServersDefined; } }
        public List<LonWorksDeviceDb> LonWorksDevices { get { return lonWorksDevices; } }
        public List<EvbetixPropertyDb> HexBACnetDescription { get { return hexBACnetDescription; } }
        public List<EvbetixPropertyDb> HexBACnetName { get { return hexBACnetName; } }
        public List<EvbetixPropertyDb> HexBACnetProperty { get { return hexBACnetProperty; } }
        public List<EvbetixPropertyDb> HexAlarmMessage { get { return hexAlarmMessage; } }
        public bool ServerGUIDMismatch { get { return serverGUIDMismatch; } }
        public List<EvbetixPropertyDb> HexStateText { get { return hexStateText; } }
        public List<EvbetixPropertyDb> CustomEnumUpperCase { get { return customEnumUpperCase; } }
        public List<EvbetixPropertyDb> InvalidDataType { get { return invalidDataType; } }
        public List<UpgradeHistory> UpgradeHistory { get { return upgradeHistory; } }
        public List<EvbetixPropertyDb> XentaGroupCount { get { return xentaGroupCount; } }
        public List<EvbetixPropertyDb> XentaIOIndexCount { get { return xentaIOIndexCount; } }
        public List<string> GroupInvalidWorkspace { get { return groupInvalidWorkspace; } }
        public List<EvbetixPropertyDb> EventFilterText { get { return eventFilterText; } }
        public DataSet Events { get { return events; } }
        public List<EvbetixPropertyCountDb> EventTypes { get { return eventTypes; } }
        public DataSet Trends { get { return trends; } }
        public List<EvbetixPropertyCountDb> TrendTypes { get { return trendTypes; } }
        #endregion

        Global v = new Global();
        void OpenDb()
        {
            // Reuses a connection that is already open. A new connection is created only when
            // there is none yet or the previous one is not in the Open state.
            if (db == null || db.State != ConnectionState.Open)
            {
                // FailIfMissing=True makes Open throw a SQLiteException for a missing file instead
                // of creating an empty database. The callers' catch blocks turn that into an error
                // entry.
                db = new SQLiteConnection("DataSource=" + dbName + ";FailIfMissing=True");
                db.Open();
            }
        }

        public bool DbCheck()
        {
            try
            {
                OpenDb();
                // This runs the check on the connection that OpenDb just opened or reused.
                SQLiteCommand command = new SQLiteCommand("PRAGMA integrity_check;", db);
                command.Connection = db;

                if (db != null)
                {
                    // The message is cleared first, so the comparison below sees only the rows
                    // from this check.
                    sqlError = "";

                    // An intact database returns a single row reading "ok". A damaged one returns
                    // one row per problem found, and each row is passed to AddError.
                    SQLiteDataReader reader = command.ExecuteReader();
                    while (reader.Read())
                        AddError(reader.GetString(0));

                    // The check passes only when sqlError is exactly "ok". For example, two
                    // problem rows leave a different text, so dbOk becomes false and that text
                    // stays in sqlError for the caller.
                    if (sqlError == "ok")
                    {
                        // The "ok" marker is removed on success, so SqlError is empty for a
                        // healthy database.
                        sqlError = "";
                        dbOk = true;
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
            catch (SQLiteException err)
            {
                AddError("*** Integrity Check ***\n" + err.Message);
                dbOk = false;
                return false;
            }
            return true;
        }

        public bool DbInfoCheck()
        {
            try
            {
                OpenDb();
                if (db != null)
                {
                    SQLiteCommand command = new SQLiteCommand("", db);
                    command.Connection = db;

                    command.CommandText = "PRAGMA page_size";
                    SQLiteDataReader reader = command.ExecuteReader();
                    // page_size returns one integer row. For example, 4096 is stored as "4096 B".
                    while (reader.Read())
                        dbPageSize = reader.GetInt32(0).ToString() + " B";
                    reader.Close();

                    command.CommandText = "PRAGMA temp_store";
                    reader = command.ExecuteReader();
                    // temp_store returns 0, 1 or 2, which map to "default", "file" and "memory".
                    // Any other value falls back to "Default" with a capital letter.
                    while (reader.Read())
                        switch (reader.GetInt32(0))
                        {
                            case 0: dbStore = "default"; break;
                            case 1: dbStore = "file"; break;
                            case 2: dbStore = "memory"; break;
                            default: dbStore = "Default"; break;
                        }
                    reader.Close();

                    command.CommandText = "PRAGMA journal_mode";
                    reader = command.ExecuteReader();
                    // journal_mode returns the mode name as text, for example "delete" or "wal",
                    // and it is stored unchanged.
                    while (reader.Read())
                        dbJournal = reader.GetString(0);
                    reader.Close();
                    // This returns true whatever values were read; only an exception leads to
                    // false.
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (SQLiteException err)
            {
                AddError("*** Information Check ***\n" + err.Message);
                // A failure here also sets dbOk to false, so a database that passed DbCheck
                // earlier is then reported as not ok.
                dbOk = false;
                return false;
            }
        }
    }
}
