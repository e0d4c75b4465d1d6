/*
 * Runs read-only SQL checks against the shared SQLite connection db and stores each result in a
 * field of the class. The fields hold Modbus type counts, table names, lists of object paths, or
 * lists of EvbetixPropertyDb records. Each method calls OpenDb before querying and returns only a
 * success flag, so callers read the results from the fields afterwards. When a call throws, the
 * method records a message with AddError, sets dbOk to false and returns false. Several checks
 * flag text that XmlConvert.VerifyXmlChars rejects, or that contains the UTF-8 bytes of the
 * replacement character. The Modbus register check joins two result sets in memory by path prefix.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
//My using starts here  
using System.IO;
using System.Text;
using System.Data;
using System.Data.SQLite;
using System.Xml;
using System.Xml.Serialization;
using System.Linq;

using Chilkat;


namespace EVBETIX_xbk_Analyzer
{
    partial class Sqlite : IDisposable
    {
        #region Methods
        /// <summary>
        /// Counts Modbus object instances by type in one pass over ObjectInstance and stores the
        /// ten counts in modbusCount.
        /// </summary>
        public bool QueryModbusCount()
        {
            try
            {
                OpenDb();
                // In SQLite a comparison evaluates to 1 or 0, so each SUM counts the matching
                // rows. LIKE ignores ASCII case and % matches any run of characters, so the first
                // two columns count every modbus.point. type ending in "put" or in "lue".
                string sql = "SELECT " +
                    "SUM(TypeName LIKE 'modbus.point.%put') AS ModbusPoint, " +
                    "SUM(TypeName LIKE 'modbus.point.%lue') AS ModbusValue, " +
                    "SUM(TypeName = 'modbus.network.MasterNetwork') ModbusRTUNetwork, " +
                    "SUM(TypeName = 'modbus.network.MasterDevice') ModbusRTUSlave, " +
                    "SUM(TypeName = 'modbus.network.TCPClientNetwork') ModbusTCPNetwork, " +
                    "SUM(TypeName = 'modbus.network.TCPDevice') ModbusTCPDevice, " +
                    "SUM(TypeName = 'modbus.network.GatewayNetwork') ModbusTCPGateway, " +
                    "SUM(TypeName = 'modbus.network.SlaveDevice') ModbusSlaveDevice, " +
                    "SUM(TypeName = 'modbus.network.SlaveNetwork') ModbusRTUInterface, " +
                    "SUM(TypeName = 'modbus.network.TCPInterface') ModbusTCPInterface " +
                    "FROM ObjectInstance;";
                SQLiteCommand sql_cmd = new SQLiteCommand(sql, db);
                sql_cmd.Connection = db;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                // A new object is created on each call, replacing the counts from the previous
                // call.
                modbusCount = new EvbetixModbusCountDb();
                // An aggregate query without GROUP BY always yields exactly one row, so this loop
                // body runs once.
                while (reader.Read())
                {
                    // SUM over an empty table returns NULL, which arrives as DBNull. The as-cast
                    // then gives null, so the count is stored as -1 rather than 0.
                    modbusCount.ModbusPoint = reader["ModbusPoint"] as long? ?? -1;
                    modbusCount.ModbusValue = reader["ModbusValue"] as long? ?? -1;
                    modbusCount.ModbusRTUNetwork = reader["ModbusRTUNetwork"] as long? ?? -1;
                    modbusCount.ModbusRTUSlave = reader["ModbusRTUSlave"] as long? ?? -1;
                    modbusCount.ModbusTCPNetwork = reader["ModbusTCPNetwork"] as long? ?? -1;
                    modbusCount.ModbusTCPDevice = reader["ModbusTCPDevice"] as long? ?? -1;
                    modbusCount.ModbusTCPGateway = reader["ModbusTCPGateway"] as long? ?? -1;
                    modbusCount.ModbusSlaveDevice = reader["ModbusSlaveDevice"] as long? ?? -1;
                    modbusCount.ModbusRTUInterface = reader["ModbusRTUInterface"] as long? ?? -1;
                    modbusCount.ModbusTCPInterface = reader["ModbusTCPInterface"] as long? ?? -1;
                }
                reader.Close();
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryModbusCount ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryModbusCount ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Lists into replacementCharUsed the paths of instances whose path, name or description
        /// contains the bytes EF BF BD, the UTF-8 encoding of the Unicode replacement character
        /// U+FFFD.
        /// </summary>
        public bool QueryReplacementChar()
        {
            try
            {
                OpenDb();
                // HEX turns each value into uppercase hex digits so the byte sequence can be found
                // with LIKE. If any of the three columns is NULL, the concatenation is NULL and
                // that row is not returned.
                string sql = "SELECT ObjectInstancePath.Path, ObjectInstance.Name, ObjectInstance.DESCR FROM " +
                    "ObjectInstance INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE (HEX(ObjectInstancePath.Path) || HEX(ObjectInstance.Name) || HEX(ObjectInstance.DESCR)) LIKE '%EFBFBD%';";
                SQLiteCommand sql_cmd = new SQLiteCommand(sql, db);
                sql_cmd.Connection = db;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                replacementCharUsed = new List<string>();
                while (reader.Read())
                {
                    // A NULL Path arrives as DBNull, so the cast yields null and a null entry is
                    // added to the list.
                    string value = reader["Path"] as string ?? null;
                    replacementCharUsed.Add(value);
                }
                reader.Close();
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryReplacementChar ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryReplacementChar ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Collects into micronetStatusBind the target path of every binding that writes the Status
        /// property of a micronet.network.Interface or micronet.Device instance, ordered by that
        /// path. A target bound more than once appears once per binding.
        /// </summary>
        public bool QueryMicroNetStatusBind()
        {
            try
            {
                OpenDb();
                // The scalar subqueries turn the binding's ids into readable paths and a property
                // name; only the Target column is read below.
                string sql = "SELECT (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, " +
                    "(SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, " +
                    "(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target, " +
                    "TargetProperty FROM BindingEntry " +
                    "WHERE TargetId IN(SELECT Id FROM ObjectInstance WHERE TypeName = 'micronet.network.Interface' " +
                    "OR TypeName = 'micronet.Device') " +
                    "AND TargetProperty = 'Status' ORDER BY Target ASC;";
                SQLiteCommand sql_cmd = new SQLiteCommand(sql, db);
                sql_cmd.Connection = db;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                micronetStatusBind = new List<string>();
                while (reader.Read())
                {
                    string value = reader["Target"] as string ?? null;
                    micronetStatusBind.Add(value);
                }
                reader.Close();
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryMicroNetStatusBind ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryMicroNetStatusBind ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Does the same binding lookup as QueryMicroNetStatusBind, but for targets of type
        /// sigma.diagnostics.Comms and for any target property; the sorted target paths go to
        /// sigmaNetworkCommsBind.
        /// </summary>
        public bool QuerySigmaNetworkCommsBind()
        {
            try
            {
                OpenDb();
                string sql = "SELECT (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, " +
                    "(SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, " +
                    "(SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target, " +
                    "TargetProperty FROM BindingEntry " +
                    "WHERE TargetId IN(SELECT Id FROM ObjectInstance WHERE TypeName = 'sigma.diagnostics.Comms') ORDER BY Target ASC;";
                SQLiteCommand sql_cmd = new SQLiteCommand(sql, db);
                sql_cmd.Connection = db;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                sigmaNetworkCommsBind = new List<string>();
                while (reader.Read())
                {
                    string value = reader["Target"] as string ?? null;
                    sigmaNetworkCommsBind.Add(value);
                }
                reader.Close();
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QuerySigmaNetworkCommsBind ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QuerySigmaNetworkCommsBind ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Reads the names of all tables from the sqlite_master catalog into dbTableNames, storing
        /// "NA" where a name does not come back as a string.
        /// </summary>
        public bool QueryTableNames()
        {
            try
            {
                OpenDb();
                string sql = "SELECT name FROM sqlite_master WHERE type='table';";
                SQLiteCommand sql_cmd = new SQLiteCommand(sql, db);
                sql_cmd.Connection = db;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                dbTableNames = new List<string>();
                while (reader.Read())
                {
                    dbTableNames.Add(reader["name"] as string ?? "NA");
                }
                reader.Close();
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryTableNames ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryTableNames ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Fills foreignAddressNull with one path per row returned by the query below, replacing
        /// any earlier list.
        /// </summary>
        private bool QueryForeignAddressNull()
        {
            try
            {
                OpenDb();
                // This specific search will find if a schedule has no property ForeignAddress defined.
                string sql = "SELECT ObjectInstancePath.Path FROM ObjectInstancePath " +
                    "INNER JOIN ObjectInstance ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE ObjectInstance.TypeName LIKE 'schedule.%' " +
                    "AND ObjectInstancePath.Id NOT IN (SELECT ObjectInstanceId FROM PropertyInstance WHERE Name = 'ForeignAddress');";
                // Under SQL NOT IN rules, a NULL ObjectInstanceId among the ForeignAddress rows
                // would make the test unknown for every schedule, and no path would be returned.
                SQLiteDataReader reader = new SQLiteCommand(sql, db) { Connection = db }.ExecuteReader();
                foreignAddressNull = new List<string>();
                while (reader.Read())
                {
                    string value = reader["Path"] as string ?? null;
                    foreignAddressNull.Add(value);
                }
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryForeignAdrress Null ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryForeignAdrress Null ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Lists into xentaScheduleWrongType, sorted by path, the paths of instances whose type is
        /// registered in ObjectType with Base lon.menta.xenta.schedule2.XentaSchedule. The join
        /// goes from the type table to its instances by type name, so an instance whose TypeName
        /// has no ObjectType row is not listed.
        /// </summary>
        private bool QueryXentaScheduleWrongType()
        {
            try
            {
                OpenDb();
                string sql = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType " +
                    "INNER JOIN " +
                    "     ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName " +
                    "INNER JOIN " +
                    "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE ObjectType.Base = 'lon.menta.xenta.schedule2.XentaSchedule' " +
                    "ORDER BY ObjectInstancePath.Path ASC;";
                SQLiteDataReader reader = new SQLiteCommand(sql, db) { Connection = db }.ExecuteReader();
                xentaScheduleWrongType = new List<string>();
                while (reader.Read())
                {
                    string value = reader["Path"] as string ?? null;
                    xentaScheduleWrongType.Add(value);
                }
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** XentaScheduleWrongType ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** XentaScheduleWrongType ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Counts the paths that begin with "~/" and stores the result in dbCount. The tilde is not
        /// a LIKE wildcard, so it is matched literally.
        /// </summary>
        private bool QueryDbCount()
        {
            try
            {
                OpenDb();
                string sql = "SELECT COUNT(*) AS cnt FROM ObjectInstancePath WHERE Path LIKE '~/%';";
                SQLiteCommand sql_cmd = new SQLiteCommand(sql, db);
                sql_cmd.Connection = db;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                // COUNT always returns one row, so dbCount is always set when the query succeeds;
                // GetInt32 reads the count as an int.
                while (reader.Read())
                {
                    dbCount = reader.GetInt32(0);
                }
                reader.Close();
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryDbCount ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryDbCount ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Puts into remoteAsMissingInfo the names of server.RemoteAS instances that no
        /// server.communication.ServerAccess instance names through its ServerName property.
        /// </summary>
        public bool QueryRemoteAsMissingInfo()
        {
            try
            {
                OpenDb();
                // If OpenDb leaves db null, the method returns false without calling AddError or
                // changing dbOk.
                if (db != null)
                {
                    remoteAsMissingInfo = new List<string>();
                    List<string> remoteAsPath = new List<string>();
                    List<string> serverAccessPath = new List<string>();
                    // One command object serves both queries; each reader is closed before
                    // CommandText is replaced.
                    SQLiteCommand sql_cmd = new SQLiteCommand("", db);
                    sql_cmd.Connection = db;
                    sql_cmd.CommandText = "SELECT StringValue FROM PropertyInstance " +
                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                        "WHERE ObjectInstance.TypeName = 'server.communication.ServerAccess' AND PropertyInstance.Name = 'ServerName' " +
                        "ORDER BY PropertyInstance.StringValue ASC;";
                    SQLiteDataReader reader = sql_cmd.ExecuteReader();
                    // GetString throws on a NULL value, which ends the method through the catch
                    // blocks below.
                    while (reader.Read()) { serverAccessPath.Add(reader.GetString(0)); }
                    reader.Close();
                    sql_cmd.CommandText = "SELECT NAME FROM ObjectInstance WHERE TypeName = 'server.RemoteAS' ORDER BY NAME ASC;";
                    reader = sql_cmd.ExecuteReader();
                    while (reader.Read()) { remoteAsPath.Add(reader.GetString(0)); }
                    reader.Close();
                    for (int i = 0; i < remoteAsPath.Count(); i++)
                    {
                        string str = remoteAsPath[i];
                        for (int j = 0; j < serverAccessPath.Count(); j++)
                        {
                            // This is a suffix test. For a RemoteAS named AS1, a ServerName of
                            // ~/Servers/AS1 matches and AS1 is not reported. A ServerName of
                            // ~/Servers/AS10 does not match, because it ends in AS10.
                            if (serverAccessPath[j].EndsWith("/Servers/" + remoteAsPath[i]))
                            {
                                // The empty string marks a name as found, so a RemoteAS whose name
                                // is empty is never reported.
                                str = "";
                                break;
                            }
                        }
                        if (str != "") { remoteAsMissingInfo.Add(str); }
                    }
                    return true;
                }
                return false;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryRemoteAsMissingInfo ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryRemoteAsMissingInfo ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Finds configured variable values that XmlConvert.VerifyXmlChars rejects. It stores one
        /// EvbetixPropertyDb per rejected value in hexStringValue, with the id, the path, the
        /// original text and the rejection message in Value.
        /// </summary>
        public bool QueryHexStringValue()
        {
            try
            {
                OpenDb();
                // The filter keeps values whose hex form contains a 0 or 1 digit anywhere. This
                // includes every value holding a byte below 0x20, because such a byte is written
                // as 0x or 1x. A NULL StringValue gives empty hex and is dropped. The left join
                // keeps values that have no path row, leaving Path null.
                string sql = "SELECT ObjectInstanceId, Path, StringValue, HEX(StringValue) AS HexStringValue FROM " +
                "ConfiguredVariableValue " +
                "OUTER LEFT JOIN " +
                "ObjectInstancePath " +
                "ON ConfiguredVariableValue.ObjectInstanceId = ObjectInstancePath.Id " +
                "WHERE HexStringValue LIKE '%0%' OR HexStringValue LIKE '%1%' " +
                "ORDER BY Path ASC;";
                SQLiteDataReader reader = new SQLiteCommand(sql, db) { Connection = db }.ExecuteReader();
                hexStringValue = new List<EvbetixPropertyDb>();
                while (reader.Read())
                {
                    long? id = reader["ObjectInstanceId"] as long? ?? null;
                    string str = reader["Path"] as string ?? null;
                    string chi = reader["StringValue"] as string ?? null;
                    var hst = reader["HexStringValue"];
                    // VerifyXmlChars throws when the text holds a character not allowed in XML;
                    // values that pass are skipped. For example, "A\tB" has hex 410942 and passes
                    // the filter, but a tab is allowed in XML, so nothing is recorded.
                    try { XmlConvert.VerifyXmlChars(chi); }
                    catch (Exception ex)
                    {
                        var spd = new EvbetixPropertyDb();
                        spd.ObjectInstanceId = id;
                        spd.Path = str;
                        spd.StringValue = chi;
                        spd.Value = ex.Message;
                        hexStringValue.Add(spd);
                    }
                }
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryHexStringValue ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryHexStringValue ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Lists into modbusRegister0 the paths of Modbus points whose RegisterNumber is 0 and
        /// whose enclosing network, device or interface does not have Jbus set to 1.
        /// </summary>
        public bool QueryModbusRegister0()
        {
            try
            {
                // point0 holds the register-0 point paths, allNetworks holds one row per property
                // of each network object, and netOrder holds one collapsed record per network
                // object.
                List<string> point0 = new List<string>();
                List<EvbetixPropertyDb> allNetworks = new List<EvbetixPropertyDb>();
                List<EvbetixPropertyDb> netOrder = new List<EvbetixPropertyDb>();
                modbusRegister0 = new List<string>();
                OpenDb();
                SQLiteCommand sql_cmd = new SQLiteCommand();
                sql_cmd.Connection = db;
                string sql;
                // List all Modbus RTU/TCP points and values wich have register 0
                sql = "SELECT ObjectInstancePath.Path FROM PropertyInstance " +
                    "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                    "INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE ObjectInstance.TypeName LIKE 'modbus.point.%' " +
                    "AND PropertyInstance.Name = 'RegisterNumber' " +
                    "AND IntValue = 0 ORDER BY ObjectInstancePath.Path ASC;";
                sql_cmd.CommandText = sql;
                SQLiteDataReader reader = sql_cmd.ExecuteReader();
                while (reader.Read())
                {
                    string v1 = reader["Path"] as string ?? null;
                    string str = v1;
                    point0.Add(str);
                }
                reader.Close();
                // modbusRegister0 was already reset above, so returning here leaves it empty.
                if (point0.Count() == 0) { return true; } // No point with register 0, nothing more to check
                // List all Modbus RTU/TCP networks
                sql = "SELECT ObjectInstancePath.Path, ObjectInstance.TypeName, PropertyInstance.Name, PropertyInstance.IntValue FROM PropertyInstance " +
                    "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                    "INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE ObjectInstance.TypeName IN('modbus.network.SlaveDevice','modbus.network.TCPInterface','modbus.network.SlaveNetwork'," +
                    "'modbus.network.TCPClientNetwork','modbus.network.MasterNetwork','modbus.network.GatewayNetwork') " +
                    "ORDER BY ObjectInstancePath.Path ASC;";
                // Returns one row per property of each object of the six network types. The rows
                // are ordered by path, so all rows of one object are adjacent.
                sql_cmd.CommandText = sql;
                reader = sql_cmd.ExecuteReader();
                while (reader.Read())
                {
                    var spd = new EvbetixPropertyDb();
                    spd.Path = reader["Path"] as string ?? null;
                    spd.TypeName = reader["TypeName"] as string ?? null;
                    spd.Name = reader["Name"] as string ?? null;
                    spd.IntValue = reader["IntValue"] as long? ?? null;
                    allNetworks.Add(spd);
                }
                reader.Close();
                if (allNetworks.Count > 0)
                {   // Sort allNetworks with remain only the one that need to have a value = 0 of register
                    // The loop folds adjacent rows with the same path into one netOrder record.
                    // That record's IntValue is the object's Jbus value, or 0 when the object has
                    // no Jbus property. For example, rows (~/A, Jbus, 1), (~/A, X, 5), (~/B, X, 2)
                    // give ~/A with 1 and ~/B with 0.
                    string prevString = null;
                    string actString = null;
                    var sortdB = new EvbetixPropertyDb();
                    sortdB.Name = "Jbus";
                    sortdB.IntValue = 0; // just set register to False
                    foreach (EvbetixPropertyDb each in allNetworks)
                    {
                        // New row so lets write sortdB if changes to the next network device/interface 
                        actString = each.Path;
                        // A change of path closes the record being built; on the first row
                        // prevString is still null, so nothing is flushed.
                        if (prevString != null && actString != prevString)
                        {
                            if (sortdB.Path != null) { netOrder.Add(sortdB); }
                            sortdB = new EvbetixPropertyDb();
                            sortdB.Name = "Jbus";
                            sortdB.IntValue = 0;
                        }
                        // add values of each ..
                        sortdB.Path = each.Path;
                        sortdB.TypeName = each.TypeName;
                        if (each.Name == "Jbus")
                        { // If property is "Jbus" add its value to sortdB
                            sortdB.Name = "Jbus";
                            sortdB.IntValue = each.IntValue;
                        }
                        prevString = actString;
                    }
                    // The last object has no following row to trigger the flush inside the loop,
                    // so it is added here.
                    if (sortdB.Path != null) { netOrder.Add(sortdB); }
                }
                // List the point if the research is matching the "network" strings
                foreach (var pPoint in point0)
                {
                    bool addpPoint = false;
                    // netOrder is sorted by path, and a path sorts before its own extensions. The
                    // first entry whose path plus "/" prefixes the point is therefore its
                    // outermost listed ancestor, and the break below makes that entry alone
                    // decide.
                    foreach (var pNetwork in netOrder)
                    {
                        if (pPoint.StartsWith(pNetwork.Path + "/"))
                        {
                            // Contains tests the type name as a substring of this
                            // semicolon-separated text, which matches each of the three listed
                            // names.
                            if ("modbus.network.TCPClientNetwork;modbus.network.MasterNetwork;modbus.network.GatewayNetwork".Contains(pNetwork.TypeName))
                            {
                                // A null IntValue also counts as not 1, so a missing or unset Jbus
                                // value flags the point.
                                if (pNetwork.IntValue != 1 || pNetwork.IntValue == null) { addpPoint = true; }
                            }
                            else if (pNetwork.TypeName == "modbus.network.SlaveDevice")
                            {
                                // For a slave device, the loop checks every TCPInterface or
                                // SlaveNetwork entry in netOrder, not only one on the point's
                                // path. It flags the point if any of them has a Jbus value other
                                // than 1.
                                foreach (var pParent in netOrder)
                                {
                                    if ("modbus.network.TCPInterface;modbus.network.SlaveNetwork".Contains(pParent.TypeName))
                                    {
                                        if (pParent.IntValue != 1 || pParent.IntValue == null) { addpPoint = true; break; }
                                    }
                                }
                            }
                            // An ancestor of any other listed type, such as a TCPInterface, still
                            // ends the search without flagging the point.
                            break;
                        }
                    }
                    if (addpPoint == true) { modbusRegister0.Add(pPoint); }
                }
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryModbusRegister0 ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryModbusRegister0 ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Finds inet.* instances whose path fails XmlConvert.VerifyXmlChars. It records them in
        /// hexInetPoint with the description in StringValue and the rejection message in Value.
        /// </summary>
        public bool QueryHexInetPoint()
        {
            try
            {
                OpenDb();
                // Applies the same 0-or-1 hex prefilter as QueryHexStringValue, here to the path;
                // rows come back in Id order.
                string sql = "SELECT ObjectInstancePath.Id AS oipid, ObjectInstancePath.Path as oip, ObjectInstance.DESCR as descr, HEX(ObjectInstancePath.Path) AS hp " +
                    "FROM ObjectInstance " +
                    "INNER JOIN " +
                    "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE ObjectInstance.TypeName LIKE 'inet.%' " +
                    "     AND (hp LIKE '%0%' OR hp LIKE '%1%') " +
                    "ORDER BY ObjectInstancePath.Id ASC;";
                SQLiteDataReader reader = new SQLiteCommand(sql, db) { Connection = db }.ExecuteReader();
                hexInetPoint = new List<EvbetixPropertyDb>();
                while (reader.Read())
                {
                    long? id = reader["oipid"] as long? ?? null;
                    string str = reader["oip"] as string ?? null;
                    string chi = reader["descr"] as string ?? null;
                    var hst = reader["hp"];
                    // Only the path is checked; the description is carried into the record without
                    // being verified.
                    try { XmlConvert.VerifyXmlChars(str); }
                    catch (Exception ex)
                    {
                        var spd = new EvbetixPropertyDb();
                        spd.ObjectInstanceId = id;
                        spd.Path = str;
                        spd.StringValue = chi;
                        spd.Value = ex.Message;
                        hexInetPoint.Add(spd);
                    }
                }
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryHexInetPoint ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryHexInetPoint ***\n{ex.Message}"); dbOk = false; return false; }
        }
        /// <summary>
        /// Checks every non-empty string property of inet.* instances with
        /// XmlConvert.VerifyXmlChars and records each failure in hexInetProperty.
        /// </summary>
        public bool QueryHexInetProperty()
        {
            try
            {
                OpenDb();
                // Unlike QueryHexInetPoint, this query has no hex prefilter, so every non-empty
                // property value is checked.
                string sql = "SELECT ObjectInstancePath.Id as oipid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv FROM ObjectInstancePath " +
                    "     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
                    "     INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId " +
                    "WHERE ObjectInstance.TypeName LIKE 'inet.%' " +
                    "     AND sv IS NOT NULL " +
                    "     AND sv != '';";
                SQLiteDataReader reader = new SQLiteCommand(sql, db) { Connection = db }.ExecuteReader();
                hexInetProperty = new List<EvbetixPropertyDb>();
                while (reader.Read())
                {
                    long? id = reader["oipid"] as long? ?? null;
                    string objec = reader["oip"] as string ?? null;
                    string propy = reader["pin"] as string ?? null;
                    string value = reader["sv"] as string ?? null;
                    try { XmlConvert.VerifyXmlChars(value); }
                    catch (Exception ex)
                    {
                        var spd = new EvbetixPropertyDb();
                        spd.ObjectInstanceId = id;
                        // The record's path names the property by appending its name to the object
                        // path; for example, ~/Net/Dev and Name give ~/Net/Dev/Name.
                        spd.Path = objec + "/" + propy;
                        spd.StringValue = value;
                        spd.Value = ex.Message;
                        hexInetProperty.Add(spd);
                    }
                }
                return true;
            }
            catch (SQLiteException sqlitex) { AddError($"*** QueryHexInetProperty ***\n{sqlitex.Message}"); dbOk = false; return false; }
            catch (Exception ex) { AddError($"*** QueryHexInetProperty ***\n{ex.Message}"); dbOk = false; return false; }
        }
        #endregion
    }
}
