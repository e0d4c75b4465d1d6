/*
 * Reads an engineering database through SQLite and copies its answers into fields of the shared
 * Sqlite object for later use: binding rows, binding counts, object-type counts, trend-log sizes
 * and intervals, the default domain path, and trend-log and meter lists. Each public method calls
 * OpenDb, runs its SQL on the db connection, and overwrites or refills its own result field. Each
 * returns true on success; on any exception it records the message through AddError, clears dbOk
 * and returns false. A field is only replaced once its query has run, so after a failure it may
 * still hold the result of an earlier call.
 */
using System;
using System.Data.SQLite;
using System.Collections.Generic;

namespace EVBETIX_xbk_Analyzer
{
    partial class Sqlite : IDisposable
    {
        /// <summary>
        /// Fills binds with binding entries that pass every given filter, joined by AND. An int
        /// filter below zero or a null list or string leaves that filter out. For example,
        /// SubjectId 5 with IncludeSystem false yields "WHERE  Subject NOT LIKE '~/System/%' AND
        /// Target NOT LIKE '~/System/%'  AND  SubjectId = 5 " before the ORDER BY clause.
        /// </summary>
        public bool QueryBinds 
        (int SubjectId = -1, int TargetId = -1, List<int> BindingIds = null, 
            Boolean IncludeSystem = false, string SubjectProperty = null, 
            List<int> SubjectIds = null, string TargetProperty = null, 
            List<int> TargetIds = null )
        {
            string searchString, query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            EvbetixBindDb sbd;

            try
            {
                // Conditions are built up in this string; each block adds " AND " first only if
                // something is already there, so the order of the blocks does not change which
                // rows match.
                searchString = "";

                if (IncludeSystem == false)
                {
                    if (searchString != "") { searchString += " AND "; }
                    // Subject and Target here are the path aliases computed by the subqueries in
                    // the SELECT list, so system bindings are filtered by their resolved object
                    // paths rather than by raw ids.
                    searchString += " Subject NOT LIKE '~/System/%' "
                                  + "AND Target NOT LIKE '~/System/%' ";
                }

                if (SubjectId >= 0)
                {
                    if (searchString != "") { searchString += " AND "; }
                    searchString += " SubjectId = " + SubjectId + " ";
                }

                if (TargetId >= 0)
                {
                    if (searchString != "") { searchString += " AND "; }
                    searchString += " TargetId = " + TargetId + " ";
                }

                if (BindingIds != null)
                {
                    if (searchString != "") { searchString += " AND "; }
                    searchString += " Id IN (";
                    // Each id is written followed by a comma, and the Trim below drops the
                    // trailing one: the list {3, 7} gives " Id IN (3,7," and then " Id IN (3,7) ".
                    // An empty list still adds the condition as " Id IN () ".
                    foreach (int i in BindingIds) { searchString += i.ToString() + ','; }
                    searchString = searchString.Trim(',');
                    searchString += ") ";
                }

                if (SubjectProperty != null)
                {
                    if (searchString != "") { searchString += " AND "; }
                    // The property name is passed as a bound parameter rather than pasted into the
                    // text; the matching AddWithValue below is added only when this condition was
                    // added.
                    searchString += " SubjectProperty = @SubjectProperty ";
                }

                if (SubjectIds != null)
                {
                    if (searchString != "") { searchString += " AND "; }
                    searchString += " SubjectId IN (";
                    // Same comma-then-trim pattern as for BindingIds, applied to subject ids.
                    foreach (int i in SubjectIds) { searchString += i.ToString() + ','; }
                    searchString = searchString.Trim(',');
                    searchString += ") ";
                }

                if (TargetProperty != null)
                {
                    if (searchString != "") { searchString += " AND "; }
                    searchString += " TargetProperty = @TargetProperty ";
                }

                if (TargetIds != null)
                {
                    if (searchString != "") { searchString += " AND "; }
                    searchString += " TargetId IN (";
                    // Same comma-then-trim pattern as for BindingIds, applied to target ids.
                    foreach (int i in TargetIds) { searchString += i.ToString() + ','; }
                    searchString = searchString.Trim(',');
                    searchString += ") ";
                }

                // The WHERE keyword is added only when at least one condition exists; every added
                // condition ends with a space, so "ORDER BY" can follow directly.
                if (searchString != "") { searchString = "WHERE " + searchString; }

                this.OpenDb();
                // Subject, SubjectProperty and Target are looked up from their id columns by
                // scalar subqueries, so each row carries readable paths and names instead of ids;
                // results are sorted by the subject path.
                query = "SELECT                  Id,                 (SELECT Path FROM ObjectInstancePath                  WHERE Id = SubjectId) AS Subject,                  (SELECT Name FROM PropertyInstance                  WHERE Id = SubjectPropertyId) AS SubjectProperty,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = TargetId) AS Target,                  TargetProperty,                  Locked,                  Disabled,                  ValidState,                  InvalidCode,                  TransferState,                  TransferRate,                  DeltaFilter,                  Retransmit,                  ForeignReference              FROM BindingEntry "
                    + searchString + "ORDER BY Subject ASC;";
                command = new SQLiteCommand(query, this.db);
                // Each parameter is added only when the WHERE clause contains its placeholder.
                if (SubjectProperty != null) { command.Parameters.AddWithValue("@SubjectProperty", SubjectProperty); }
                if (TargetProperty != null) { command.Parameters.AddWithValue("@TargetProperty", TargetProperty); }
                sqldr = command.ExecuteReader();

                // The list is cleared only after the query has started, so a failure while
                // building or opening leaves the previous results in place.
                this.binds.Clear();
                while (sqldr.Read())
                {
                    sbd = new EvbetixBindDb();
                    // A value whose boxed type does not match the cast (for example a NULL column,
                    // read as DBNull) becomes null and falls back to -1, or to null for the string
                    // fields and TransferRate.
                    sbd.Id = sqldr["Id"] as long? ?? -1;
                    sbd.Subject = sqldr["Subject"] as string ?? null;
                    sbd.SubjectProperty = sqldr["SubjectProperty"] as string ?? null;
                    sbd.Target = sqldr["Target"] as string ?? null;
                    sbd.TargetProperty = sqldr["TargetProperty"] as string ?? null;
                    sbd.Locked = sqldr["Locked"] as int? ?? -1;
                    sbd.Disabled = sqldr["Disabled"] as int? ?? -1;
                    sbd.ValidState = sqldr["ValidState"] as int? ?? -1;
                    sbd.InvalidCode = sqldr["InvalidCode"] as int? ?? -1;
                    sbd.TransferState = sqldr["TransferState"] as int? ?? -1;
                    sbd.TransferRate = sqldr["TransferRate"] as long? ?? null;
                    sbd.DeltaFilter = sqldr["DeltaFilter"] as double? ?? -1;
                    sbd.Retransmit = sqldr["Retransmit"] as int? ?? -1;
                    sbd.ForeignReference = sqldr["ForeignReference"] as string ?? null;

                    this.binds.Add(sbd);
                }
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryBinds ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryBinds ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Counts non-system bindings that have a TargetProperty in three groups by whether the
        /// subject and target paths start with '/': neither does (bindsInternal), only the target
        /// does (bindsExternalOut), only the subject does (bindsExternalIn). Bindings whose subject
        /// and target both start with '/' are in none of the three. Returns false without an error
        /// entry when db is null after OpenDb.
        /// </summary>
        public bool QueryBindsCount()
        {
            try
            {
                this.OpenDb();
                if (this.db != null) 
                {
                    string query;
                    // One command object is reused for all three queries; only its CommandText
                    // changes between them.
                    SQLiteCommand command = new SQLiteCommand("", this.db);
                    SQLiteDataReader sqldr;

                    command.Connection = this.db;
                    // The Subject and Target columns are selected so that the WHERE clause can
                    // filter on the resolved paths by their aliases; only the COUNT(*) column is
                    // read.
                    query = "SELECT                  COUNT(*) AS Amount,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = SubjectId) AS Subject,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = TargetId) AS Target              FROM BindingEntry              WHERE Subject NOT LIKE '~/System/%'              AND Target NOT LIKE '~/System/%'              AND Subject NOT LIKE '/%'              AND Target NOT LIKE '/%'              AND TargetProperty != ''";
                    command.CommandText = query;
                    sqldr = command.ExecuteReader();

                    while (sqldr.Read())
                    {
                        // COUNT(*) with no GROUP BY returns exactly one row, so the loop assigns
                        // once; a count of zero is stored as 0.
                        this.bindsInternal = sqldr.GetInt32(0);
                    }
                    // The reader is closed before the same command is executed again for the next
                    // count.
                    sqldr.Close();

                    query = "SELECT                  COUNT(*) AS Amount,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = SubjectId) AS Subject,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = TargetId) AS Target              FROM BindingEntry              WHERE Subject NOT LIKE '~/System/%'              AND Target NOT LIKE '~/System/%'              AND Subject NOT LIKE '/%'              AND Target LIKE '/%'              AND TargetProperty != ''";
                    command.CommandText = query;
                    sqldr = command.ExecuteReader();
                    while (sqldr.Read())
                    {
                        this.bindsExternalOut = sqldr.GetInt32(0);
                    }
                    sqldr.Close();

                    query = "SELECT                  COUNT(*) AS Amount,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = SubjectId) AS Subject,                  (SELECT Path FROM ObjectInstancePath                  WHERE Id = TargetId) AS Target              FROM BindingEntry              WHERE Subject NOT LIKE '~/System/%'              AND Target NOT LIKE '~/System/%'              AND Subject LIKE '/%'              AND Target NOT LIKE '/%'              AND TargetProperty != ''";
                    command.CommandText = query;
                    sqldr = command.ExecuteReader();
                    while (sqldr.Read())
                    {
                        this.bindsExternalIn = sqldr.GetInt32(0);
                    }
                    sqldr.Close();
                    return true;
                }
                else return false;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryBindsCount ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryBindsCount ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Counts object instances by type name in a single pass: trend logs, extended trend logs
        /// and several Modbus object kinds, stored in tLogCount, etLogCount and a new modbusCount.
        /// </summary>
        public bool QueryLimitations()
        {
            string query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            try
            {
                this.OpenDb();
                // In SQLite a comparison yields 1 or 0, so SUM over it counts matching rows. TLog
                // counts any type name starting with 'trend.TLog' plus ManualTLog and the BACnet
                // trend log; ModbusPoint counts type names starting with 'modbus.point.' and
                // ending in 'put'.
                query = "SELECT SUM(TypeName LIKE 'trend.TLog%' OR TypeName IN " +
                                       "('trend.ManualTLog','bacnet.TrendLog')) " +
                                        "AS TLog, " +
                               "SUM(TypeName = 'trend.ETLog') AS ETLog, " +
                               "SUM(TypeName LIKE 'modbus.point.%put') AS ModbusPoint, " +
                               "SUM(TypeName = 'modbus.network.MasterNetwork') ModbusRTUNetwork, " +
                               "SUM(TypeName = 'modbus.network.MasterDevice') ModbusRTUSlave, " +
                               "SUM(TypeName = 'modbus.network.TCPClientNetwork') ModbusTCPNetwork, " +
                               "SUM(TypeName = 'modbus.network.TCPDevice') ModbusTCPDevice, " +
                               "SUM(TypeName = 'modbus.network.GatewayNetwork') ModbusTCPGateway, " +
                               "SUM(TypeName = 'modbus.network.SlaveNetwork') ModbusRTUInterface, " +
                               "SUM(TypeName = 'modbus.network.TCPInterface') ModbusTCPInterface " +
                               "FROM ObjectInstance;";
                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                // The counters are reset and a fresh modbusCount is created before reading; the
                // single aggregate row then overwrites them.
                tLogCount = 0;
                etLogCount = 0;
                modbusCount = new EvbetixModbusCountDb();
                while (sqldr.Read())
                {
                    // On an empty ObjectInstance table SUM returns NULL, which reads as null here,
                    // so every count becomes -1 rather than 0.
                    this.tLogCount =   sqldr["TLog"] as long? ?? -1;
                    this.etLogCount =  sqldr["ETLog"] as long? ?? -1;
                    this.modbusCount.ModbusPoint =            sqldr["ModbusPoint"] as long? ?? -1;
                    this.modbusCount.ModbusRTUNetwork =       sqldr["ModbusRTUNetwork"] as long? ?? -1;
                    this.modbusCount.ModbusRTUSlave =         sqldr["ModbusRTUSlave"] as long? ?? -1;
                    this.modbusCount.ModbusTCPNetwork =       sqldr["ModbusTCPNetwork"] as long? ?? -1;
                    this.modbusCount.ModbusTCPDevice =        sqldr["ModbusTCPDevice"] as long? ?? -1;
                    this.modbusCount.ModbusTCPGateway =       sqldr["ModbusTCPGateway"] as long? ?? -1;
                    this.modbusCount.ModbusRTUInterface =     sqldr["ModbusRTUInterface"] as long? ?? -1;
                    this.modbusCount.ModbusTCPInterface =     sqldr["ModbusTCPInterface"] as long? ?? -1;

                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryLimitations ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryLimitations ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Looks up the path of the object targeted by a binding whose subject is an object that
        /// owns a property named DefaultDomain, and stores it in defaultDomain.
        /// </summary>
        public bool QueryDefaultDomain()
        {
            try
            {
                this.OpenDb();
                // The inner IN finds every object owning a DefaultDomain property; the TargetId
                // lookup is a scalar subquery, so SQLite uses its first row when several bindings
                // match.
                string query = "SELECT                  Path FROM ObjectInstancePath              WHERE Id =              (SELECT TargetId FROM BindingEntry                  WHERE SubjectId IN                  (SELECT ObjectInstanceId FROM PropertyInstance                  WHERE Name = 'DefaultDomain')                  );";
                SQLiteCommand command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                SQLiteDataReader sqldr = command.ExecuteReader();
                while (sqldr.Read())
                {
                    // If no binding matches, the query returns no row and defaultDomain keeps its
                    // earlier value; a NULL path is stored as an empty string.
                    this.defaultDomain = sqldr["Path"] as string ?? "";
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryDefaultDomain ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryDefaultDomain ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Counts object instances for each exact trend type name into a new trendCount; unlike
        /// QueryLimitations, each type gets its own total and no prefix match is used.
        /// </summary>
        public bool QueryTrendLogCount()
        {
            string query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            try
            {
                this.OpenDb();
                query = "SELECT                  SUM(TypeName = 'trend.TLog') AS TLog,                  SUM(TypeName = 'trend.TLogSignalTriggered') AS TLogSignalTriggered,                  SUM(TypeName = 'trend.TLogChangeOfValue') AS TLogChangeOfValue,                  SUM(TypeName = 'trend.TLogMeter') AS TLogMeter,                  SUM(TypeName = 'trend.ManualTLog') AS ManualTLog,                  SUM(TypeName = 'trend.ETLog') AS ETLog,                  SUM(TypeName = 'bacnet.TrendLog') AS BACnet              FROM ObjectInstance;";
                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                // A new trendCount replaces the old one before reading, so the old counts are gone
                // even if reading then fails.
                trendCount = new EvbetixTrendCountDb();
                while (sqldr.Read())
                {
                    // As with the other SUM queries, a table with no rows gives NULL for every
                    // column, stored as -1.
                    this.trendCount.TLog =                   sqldr["TLog"] as long? ?? -1;
                    this.trendCount.TLogChangeOfValue =      sqldr["TLogChangeOfValue"] as long? ?? -1;
                    this.trendCount.TLogMeter =              sqldr["TLogMeter"] as long? ?? -1;
                    this.trendCount.TLogSignalTriggered =    sqldr["TLogSignalTriggered"] as long? ?? -1;
                    this.trendCount.ManualTLog =             sqldr["ManualTLog"] as long? ?? -1;
                    this.trendCount.ETLog =                  sqldr["ETLog"] as long? ?? -1;
                    this.trendCount.BACnet =                 sqldr["BACnet"] as long? ?? -1;
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryTrendCount ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryTrendCount ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Builds a histogram of configured log sizes for one trend family into trendSizes, as one
        /// entry per distinct size with its number of logs. The argument only selects among the
        /// fixed type lists and property conditions in the switch; its own text never reaches the
        /// SQL.
        /// </summary>
        public bool QueryTrendLogSizes(string type)
        {
            string query, types, property;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            EvbetixPropertyCountDb pcntdb;

            try
            {
                this.OpenDb();
                types = "";
                property = "";
                // "TLog" covers the five standard trend types, "ETLog" the extended one and
                // "BACnet" the BACnet trend log; the BACnet size is found by property name, the
                // others by property type name.
                switch (type)
                {
                    case "TLog":
                        types = "'trend.TLog','trend.TLogSignalTriggered','trend.TLogChangeOfValue','trend.TLogMeter','trend.ManualTLog'";
                        property = "TypeName = 'trend.pt.CircularLogSize'";
                        break;
                    case "ETLog":
                        types = "'trend.ETLog'";
                        property = "TypeName = 'trend.pt.CircularETLogSize'";
                        break;
                    case "BACnet":
                        types = "'bacnet.TrendLog'";
                        property = "Name = 'Buffer_Size'";
                        break;
                    default:
                        // Any other argument throws before a query is built; the SQLiteException
                        // handler records it, and trendSizes keeps its previous contents.
                        throw new SQLiteException("Unknown trend type passed as parameter");
                }

                // Size properties owned by objects of the chosen types are grouped by IntValue.
                // For example, three logs of size 1000 and one of 5000 give the rows (1000, 3) and
                // (5000, 1), in ascending order.
                query = "SELECT IntValue AS LogSize, COUNT(*) AS Count" +
                    "       FROM PropertyInstance" +
                    "       WHERE " + property +
                    "       AND ObjectInstanceId IN (" +
                    "           SELECT Id" +
                    "           FROM ObjectInstance" +
                    "           WHERE TypeName IN (" + types + ")" +
                    "       ) GROUP BY LogSize ORDER BY LogSize ASC;";
                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                // A new list replaces trendSizes once the query has run, so sizes from a previous
                // type are discarded.
                trendSizes = new List<EvbetixPropertyCountDb>();
                while (sqldr.Read())
                {
                    pcntdb = new EvbetixPropertyCountDb();
                    pcntdb.PropertyInt = sqldr["LogSize"] as long? ?? -1;
                    pcntdb.Count = sqldr["Count"] as long? ?? -1;
                    trendSizes.Add(pcntdb);
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryTrendSizes ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryTrendSizes ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Builds a histogram of logging intervals into trendIntervals, as one entry per distinct
        /// interval value with its number of logs.
        /// </summary>
        public bool QueryTrendLogIntervals()
        {
            string query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            EvbetixPropertyCountDb db;

            try
            {
                this.OpenDb();
                // Only objects of the exact type 'trend.TLog' are included; the other TLog
                // variants and manual, extended and BACnet logs are not part of this grouping.
                query = "SELECT IntValue AS Interval, COUNT(*) AS Count" +
                    "       FROM PropertyInstance" +
                    "       WHERE TypeName = 'trend.pt.Interval'" +
                    "       AND ObjectInstanceId IN (" +
                    "           SELECT Id" +
                    "           FROM ObjectInstance" +
                    "           WHERE TypeName = 'trend.TLog'" +
                    "       ) GROUP BY Interval ORDER BY Interval ASC;";
                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                this.trendIntervals = new List<EvbetixPropertyCountDb>();
                while (sqldr.Read())
                {
                    db = new EvbetixPropertyCountDb();
                    // PropertyInt carries the interval value and Count the number of logs using
                    // it, in ascending interval order.
                    db.PropertyInt =    sqldr["Interval"] as long? ?? -1;
                    db.Count =          sqldr["Count"] as long? ?? -1;
                    this.trendIntervals.Add(db);
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryTrendIntervals ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryTrendIntervals ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Builds the interval histogram for BACnet trend logs into trendIntervalsBACnet, counting
        /// their properties of type 'system.pt.TimeSpanHundredths' by IntValue.
        /// </summary>
        public bool QueryTrendLogIntervalsBACnet()
        {
            string query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            EvbetixPropertyCountDb db;

            try
            {
                this.OpenDb();

                // Rows with IntValue 0 are excluded before grouping, so zero never appears as an
                // interval value in the result.
                query = "SELECT IntValue AS Interval, COUNT(*) AS Count" +
                        "       FROM PropertyInstance" +
                        "       WHERE TypeName = 'system.pt.TimeSpanHundredths'" +
                        "       AND ObjectInstanceId IN (" +
                        "           SELECT Id" +
                        "           FROM ObjectInstance" +
                        "           WHERE TypeName = 'bacnet.TrendLog'" +
                        "       )" +
                        "       AND IntValue != 0 GROUP BY Interval ORDER BY Interval ASC;";
                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                // The list is replaced on each call, so entries from an earlier call are
                // discarded.
                this.trendIntervalsBACnet = new List<EvbetixPropertyCountDb>();
                while (sqldr.Read())
                {
                    db = new EvbetixPropertyCountDb();
                    db.PropertyInt = sqldr["Interval"] as long? ?? -1;
                    db.Count = sqldr["Count"] as long? ?? -1;
                    this.trendIntervalsBACnet.Add(db);
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryBACnetTrendIntervals ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryBACnetTrendIntervals ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Lists every trend-log object, with its id, path, type name, base type and GUID, into
        /// trendLogs, sorted by path.
        /// </summary>
        public bool QueryTrendLogs()
        {
            string query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            EvbetixPropertyDb db;

            try
            {
                this.OpenDb();
                // The joins require a matching ObjectType row and a path row; an instance lacking
                // either is left out. The WHERE clause matches the same types that
                // QueryLimitations counts under TLog plus the extended trend log.
                query = "SELECT ObjectInstancePath.Id AS ObjectInstanceId,"
                    + "ObjectInstancePath.Path, ObjectType.Base,"
                    + "ObjectType.Name, ObjectInstance.GUID"
                    + " FROM ObjectType"
                    + " INNER JOIN "
                    + "     ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName"
                    + " INNER JOIN "
                    + "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id"
                    + " WHERE ObjectInstance.TypeName LIKE 'trend.TLog%'"
                    + " OR TypeName IN ('trend.ManualTLog','bacnet.TrendLog','trend.ETLog')"
                    + " ORDER BY ObjectInstancePath.Path ASC;";

                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                this.trendLogs = new List<EvbetixPropertyDb>();
                while (sqldr.Read())
                {
                    db = new EvbetixPropertyDb();
                    // ObjectInstanceId has no fallback, so it stays null when the id column does
                    // not read as a long.
                    db.ObjectInstanceId =  sqldr["ObjectInstanceId"] as long?;
                    db.GUID =              sqldr["GUID"] as string ?? null;
                    db.Name =              sqldr["Name"] as string ?? null;
                    db.Path =              sqldr["Path"] as string ?? null;
                    // Value holds the base type name of the object type, not a property value.
                    db.Value =             sqldr["Base"] as string ?? null;
                    this.trendLogs.Add(db);
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryTrendLogs ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryTrendLogs ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Lists every object whose type name starts with 'energy.meter.' into meters, using the
        /// same joins, columns and path ordering as QueryTrendLogs.
        /// </summary>
        public bool QueryMeters()
        {
            string query;
            SQLiteCommand command;
            SQLiteDataReader sqldr;
            EvbetixPropertyDb db;

            try
            {
                this.OpenDb();
                query = "SELECT ObjectInstancePath.Id AS ObjectInstanceId,"
                    + "ObjectInstancePath.Path, ObjectType.Base,"
                    + "ObjectType.Name, ObjectInstance.GUID"
                    + " FROM ObjectType"
                    + " INNER JOIN "
                    + "     ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName"
                    + " INNER JOIN "
                    + "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id"
                    + " WHERE ObjectInstance.TypeName LIKE 'energy.meter.%'"
                    + " ORDER BY ObjectInstancePath.Path ASC;";

                command = new SQLiteCommand(query, this.db);
                command.Connection = this.db;
                sqldr = command.ExecuteReader();

                this.meters = new List<EvbetixPropertyDb>();
                while (sqldr.Read())
                {
                    db = new EvbetixPropertyDb();
                    // Fields are filled exactly as in QueryTrendLogs, with Value again holding the
                    // base type name.
                    db.ObjectInstanceId =  sqldr["ObjectInstanceId"] as long?;
                    db.GUID =              sqldr["GUID"] as string ?? null;
                    db.Name =              sqldr["Name"] as string ?? null;
                    db.Path =              sqldr["Path"] as string ?? null;
                    db.Value =             sqldr["Base"] as string ?? null;
                    this.meters.Add(db);
                }
                sqldr.Close();
                return true;
            }
            catch (SQLiteException e)
            {
                this.AddError("*** QueryMeters ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
            catch (Exception e)
            {
                this.AddError("*** QueryMeters ***\n" + e.Message);
                this.dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Refreshes both trendLogs and meters; because &amp;&amp; stops at the first false, meters
        /// are not queried when the trend-log query fails, and true is returned only when both
        /// succeed.
        /// </summary>
        public bool QueryTrendLogsAndMeters()
        {
            if (this.QueryTrendLogs() && this.QueryMeters()) { return true; }
            else { return false; }
        }
    }
}
