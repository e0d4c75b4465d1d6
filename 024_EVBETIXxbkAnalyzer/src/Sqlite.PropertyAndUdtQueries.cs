/*
 * Runs SELECT queries over the object, property and type tables through the shared db connection
 * and turns the rows into the class's in-memory lists: propertiesExtended, upgradeHistory and
 * udtfiles. Each public method follows the same path: it calls OpenDb, builds one SQL string, runs
 * it, clears its target list and maps each row into a new object using nullable 'as' casts.
 * QueryUdtFiles and QuerySharedUdtFiles both fill udtfiles, so whichever runs last decides its
 * contents. On any exception, each method passes the message to AddError, sets dbOk to false and
 * returns false.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;

namespace EVBETIX_xbk_Analyzer
{
    partial class Sqlite : IDisposable
    {
        /// <summary>
        /// Fills propertiesExtended with one entry per property of the objects picked by obj, which
        /// is one of five keys. All five queries share the same column aliases and joins and differ
        /// only in their WHERE filter. Each sorts rows by the object's path.
        /// </summary>
        public bool QueryPropertiesExtended(string obj)
        {
            try
            {
                // Runs at the start of every query here, inside the try, so an exception it throws
                // goes to the same catch blocks as a query error.
                OpenDb();

                var SqliteCmdText = "";

                // BACnet key: a fixed list of datalink and device type names, plus any name
                // matching the MNB...DeviceProxy pattern, where % stands for any run of
                // characters. WHERE refers to SELECT aliases such as ObjectInstance_TypeName,
                // which SQLite accepts.
                if (obj == "BACnet")
                {
                    SqliteCmdText = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue " +
                                        "FROM PropertyInstance " +
                                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                        "INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                        "WHERE ObjectInstance_TypeName IN('bacnet.IPDataLink','bacnet.MSTPDataLink','bacnet.BBMDBDTEntry','bacnet.DeviceProxy','bacnet.b3.Device','bacnet.Device','bacnet.ESDevice','bacnet.iaseries.DeviceProxy') " +
                                       "OR ObjectInstance_TypeName LIKE 'bacnet.iaseries.MNB%DeviceProxy' ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "BACnet+MPX")
                {
                    // Same filter as the BACnet key, plus a nested lookup. An object also matches
                    // when its type's Base is a type whose own Base is one of the two mpx proxy
                    // types. That puts its type two derivation steps below them. A type that
                    // derives directly from bacnet.mpx.DeviceProxy does not match through this
                    // clause.
                    SqliteCmdText = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue " +
                                        "FROM PropertyInstance " +
                                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                        "INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                        "WHERE ObjectInstance_TypeName IN('bacnet.IPDataLink','bacnet.MSTPDataLink','bacnet.BBMDBDTEntry','bacnet.DeviceProxy','bacnet.b3.Device','bacnet.Device','bacnet.ESDevice','bacnet.iaseries.DeviceProxy') " +
                                        "OR ObjectInstance_TypeName LIKE 'bacnet.iaseries.MNB%DeviceProxy' " +
                                        "OR ObjectType.Base IN (SELECT Name FROM ObjectType WHERE Base IN ('bacnet.mpx.DeviceProxy','bacnet.mpx.DeviceProxyExtended')) ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "Infinet")
                {
                    // Infinet key: exact matches on three type names only, with no patterns.
                    SqliteCmdText = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue " +
                                        "FROM PropertyInstance " +
                                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                        "INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                        "WHERE ObjectInstance_TypeName IN('infinity.InfinityController','infinity.InfinetDataLink','infinity.infinet.Device') ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "LonWorks")
                {
                    // For the template list, LonWorks tests ObjectType.Base rather than the
                    // instance's own type name. So an instance matches when its type derives
                    // directly from one of those templates. The LIKE clauses then catch names
                    // whose version segment varies; for example, 'lon%.network.Network' matches
                    // both lon.network.Network and lon2.network.Network.
                    SqliteCmdText = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue " +
                                        "FROM PropertyInstance " +
                                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                        " INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                        "WHERE " +
                                        " ObjectType.Base IN " +
                                        " (" +
                                        "     'lon.devicetemplates.EmptyXenta'," +
                                        "     'lon.iaseries.DeviceTemplate'," +
                                        "     'lon.iaseries.DeviceTemplateFB'," +
                                        "     'lon2.devicetemplates.EmptyXenta'," +
                                        "     'lon2.iaseries.DeviceTemplate'," +
                                        "     'lon2.iaseries.DeviceTemplateFB'," +
                                        "     'lon.network.DeviceTemplate'," +
                                        "     'lon2.network.DeviceTemplate'," +
                                        "     'lon2.network.SlavespeakIOTemplate'" +
                                        " )" +
                                        " OR ObjectInstance.TypeName LIKE 'public.lon%.devicetemplates.pid%'" +
                                        " OR ObjectInstance.TypeName LIKE 'lon%.iomodule.XentaIOModule'" +
                                        " OR ObjectInstance.TypeName LIKE 'lon%.network.Network'" +
                                        " OR ObjectInstance.TypeName LIKE 'lon%.network.LocalNode' ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "Modbus")
                {
                    // Modbus key: eight exact type names, covering master, TCP client, gateway and
                    // slave networks and their devices.
                    SqliteCmdText = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue " +
                                        "FROM PropertyInstance " +
                                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                        " INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                        "WHERE ObjectInstance_TypeName IN('modbus.network.MasterNetwork','modbus.network.MasterDevice','modbus.network.TCPClientNetwork','modbus.network.TCPDevice','modbus.network.GatewayNetwork','modbus.network.SlaveNetwork','modbus.network.TCPInterface','modbus.network.SlaveDevice') ORDER BY ObjectInstance_Path ASC;";
                }
                else if (obj == "CIO")
                {
                    // CIO key selects three groups. These are objects that own a ModuleID property
                    // of type io.pt.ModuleNumber, the direct children of such objects, and the
                    // direct children of any object whose type matches the AS-B onboard IO module
                    // pattern. Only ParentId is checked, so grandchildren are not reached.
                    SqliteCmdText = "SELECT ObjectType.Base ObjectType_Base, ObjectInstance.Id ObjectInstance_Id, ObjectInstance.[GUID] ObjectInstance_GUID, ObjectInstance.TypeName ObjectInstance_TypeName, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.Id PropertyInstance_Id, PropertyInstance.TypeName PropertyInstance_TypeName, PropertyInstance.Name PropertyInstance_Name, PropertyInstance.IntValue PropertyInstance_IntValue, PropertyInstance.RealValue PropertyInstance_RealValue, PropertyInstance.stringValue PropertyInstance_stringValue " +
                                        "FROM PropertyInstance " +
                                        "INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id " +
                                        "INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name " +
                                        "WHERE ObjectInstance.Id IN (SELECT ObjectInstanceId FROM PropertyInstance WHERE PropertyInstance.Name = 'ModuleID' AND PropertyInstance.TypeName = 'io.pt.ModuleNumber') " +
                                        "OR ObjectInstance.ParentId IN (SELECT ObjectInstanceId FROM PropertyInstance WHERE PropertyInstance.Name = 'ModuleID' AND PropertyInstance.TypeName = 'io.pt.ModuleNumber') " +
                                        "OR ObjectInstance.ParentId IN (SELECT ObjectInstance.Id FROM ObjectInstance WHERE ObjectInstance.TypeName LIKE 'io.AS-B-%OnboardIOModule') ORDER BY ObjectInstance_Path ASC;";
                }

                var cmd = new SQLiteCommand(SqliteCmdText, db) { Connection = db };
                // The query runs before the list is cleared, so a statement that fails here leaves
                // the earlier propertiesExtended contents as they were.
                var reader = cmd.ExecuteReader();

                propertiesExtended.Clear();

                while (reader.Read())
                {
                    // The 'as' casts give null rather than throwing when a column holds DBNull or
                    // a value of another CLR type. So a property with no integer or real value
                    // just has a null field.
                    var prop = new EvbetixPropertyExtendedDb();

                    prop.ObjectType_Base = (reader["ObjectType_Base"] as String);
                    prop.ObjectInstance_Id = (reader["ObjectInstance_Id"] as Int64?);
                    prop.ObjectInstance_GUID = (reader["ObjectInstance_GUID"] as String);
                    prop.ObjectInstance_TypeName = (reader["ObjectInstance_TypeName"] as String);
                    prop.ObjectInstance_Path = (reader["ObjectInstance_Path"] as String);
                    prop.ObjectInstance_Name = (reader["ObjectInstance_Name"] as String);
                    prop.ObjectInstance_DESCR = (reader["ObjectInstance_DESCR"] as String);
                    prop.PropertyInstance_Id = (reader["PropertyInstance_Id"] as Int64?);
                    prop.PropertyInstance_TypeName = (reader["PropertyInstance_TypeName"] as String);
                    prop.PropertyInstance_Name = (reader["PropertyInstance_Name"] as String);
                    prop.PropertyInstance_IntValue = (reader["PropertyInstance_IntValue"] as Int64?);
                    prop.PropertyInstance_RealValue = (reader["PropertyInstance_RealValue"] as Double?);
                    prop.PropertyInstance_StringValue = (reader["PropertyInstance_StringValue"] as String);
                    // Value joins all three columns as text, and a null Nullable's ToString and a
                    // null string both add nothing. For example, IntValue 5 with RealValue and
                    // StringValue null gives "5". A row with only StringValue "abc" gives "abc",
                    // and a row with all three null gives "".
                    prop.PropertyInstance_Value = prop.PropertyInstance_IntValue.ToString() + prop.PropertyInstance_RealValue.ToString()
                                                  +
                                                  prop.PropertyInstance_StringValue;

                    propertiesExtended.Add(prop);
                }

                return true;
            }
            catch (SQLiteException ex)
            {
                // The header carries the method name and the obj key, e.g. '***
                // QueryPropertiesExtended (Modbus) ***', with the exception text on the next line.
                AddError("*** " + "QueryPropertiesExtended" + " (" + obj + ") ***" + "\n" + ex.Message);
                // dbOk is class state shared with the other queries; nothing in this file sets it
                // back to true.
                dbOk = false;
                return false;
            }
            catch (Exception ex)
            {
                // Handles every non-SQLite exception, including one raised while building an
                // entry, with the same message and result as the SQLite case. Rows added before
                // the failure stay in propertiesExtended.
                AddError("*** " + "QueryPropertiesExtended" + " (" + obj + ") ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Builds upgradeHistory from the properties of objects of type
        /// server.history.UpgradeEvent. Rows are first copied into propList, then a second pass
        /// groups consecutive rows by GUID into UpgradeHistory entries.
        /// </summary>
        public bool QueryUpgradeHistory()
        {
            try
            {
                OpenDb();

                // There is no ORDER BY, so the grouping below depends on SQLite returning the rows
                // of one event next to each other.
                var SqliteCmdText =
                    "SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path, PropertyInstance.Name, PropertyInstance.TypeName, PropertyInstance.IntValue, PropertyInstance.RealValue, PropertyInstance.StringValue " +
                    "FROM   ObjectInstance INNER JOIN " +
                    "        ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id INNER JOIN " +
                    "        PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId " +
                    "WHERE  ObjectInstance.TypeName = 'server.history.UpgradeEvent';";

                var cmd = new SQLiteCommand(SqliteCmdText, db) { Connection = db };
                var reader = cmd.ExecuteReader();
                // Cleared only after the query succeeds, as in QueryPropertiesExtended.
                upgradeHistory.Clear();
                var propList = new List<EvbetixPropertyDb>();

                while (reader.Read())
                {
                    var prop = new EvbetixPropertyDb();

                    // The reader keys are bare column names because this SELECT uses no aliases;
                    // ObjectInstance.[GUID] is read back as "GUID".
                    prop.Id = (reader["Id"] as Int64?);
                    prop.ObjectInstanceId = (reader["ObjectInstanceId"] as Int64?);
                    prop.GUID = (reader["GUID"] as String);
                    prop.Name = (reader["Name"] as String);
                    prop.Path = (reader["Path"] as String);
                    prop.TypeName = (reader["TypeName"] as String);
                    prop.IntValue = (reader["IntValue"] as Int64?);
                    prop.RealValue = (reader["RealValue"] as Double?);
                    prop.StringValue = (reader["StringValue"] as String);
                    prop.Value = prop.IntValue.ToString() + prop.RealValue.ToString() + prop.StringValue;

                    propList.Add(prop);
                }

                // upg is the entry currently being filled. It is added to the list only when the
                // GUID changes or after the loop.
                var upg = new UpgradeHistory();
                String oldGuid = "";

                // Trace for GUIDs A,A,A,B,B. At i=0, oldGuid becomes A and rows 0–2 fill the first
                // upg. At i=3, B differs, so that upg is added, a fresh one starts and oldGuid
                // becomes B. Rows 3–4 fill it, and the check after the loop adds it. If A came
                // back after B, it would start a third entry.
                for (int i = 0; i < propList.Count(); i++)
                {
                    // Seeding oldGuid from the first row stops that row from counting as a GUID
                    // change. Otherwise, since oldGuid starts as "", an empty upg would be added
                    // before any data.
                    if (i == 0)
                        oldGuid = propList[i].GUID;

                    if (propList[i].GUID != oldGuid)
                    {
                        upgradeHistory.Add(upg);
                        upg = new UpgradeHistory();
                        oldGuid = propList[i].GUID;
                    }

                    // Property names other than these three are ignored. If a name repeats within
                    // one GUID group, the later row overwrites the earlier value.
                    if (propList[i].Name == "FromVersion")
                        upg.FromVersion = propList[i].StringValue;

                    if (propList[i].Name == "ToVersion")
                        upg.ToVersion = propList[i].StringValue;

                    // IntValue is nullable, so a null becomes the empty string before conversion;
                    // what DateTimeEvbetixToDateTime returns for that is decided inside that function.
                    if (propList[i].Name == "TimeOfUpgrade")
                        upg.TimeOfUpgrade = Functions.DateTimeEvbetixToDateTime(propList[i].IntValue.ToString());
                }

                // With no rows this adds nothing, so upgradeHistory stays empty rather than
                // holding one blank entry.
                if (propList.Count > 0)
                    upgradeHistory.Add(upg);

                return true;
            }
            catch (SQLiteException ex)
            {
                AddError("*** " + "QueryUpgradeHistory" + " ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
            catch (Exception ex)
            {
                AddError("*** " + "QueryUpgradeHistory" + " ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Fills udtfiles with every instance whose type passes two filters. Its Base must be in
        /// the tb1 list or match tb2, and its Name must match tn1, tn2 or tn3. All five arguments
        /// are pasted into the SQL unchanged, so each must already be SQL text: tb1 a
        /// comma-separated list of quoted strings, and the others quoted LIKE patterns such as
        /// '%x%'. Text that does not form valid SQL ends in the catch blocks.
        /// </summary>
        public bool QueryUdtFiles(string tb1, string tb2, string tn1, string tn2, string tn3)
        {
            try
            {
                OpenDb();

                var SqliteCmdText = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType INNER JOIN " +
                                    "     ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName INNER JOIN " +
                                    "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                                        "WHERE (ObjectType.Base IN(" + tb1 + ") OR ObjectType.Base LIKE " + tb2 + ") " +
                                    "AND (ObjectType.Name LIKE " + tn1 + " OR ObjectType.Name LIKE " + tn2 + " OR ObjectType.Name LIKE " + tn3 + ") " +
                                        "ORDER BY ObjectInstancePath.Path ASC;";

                var cmd = new SQLiteCommand(SqliteCmdText, db) { Connection = db };
                var reader = cmd.ExecuteReader();

                udtfiles.Clear();
                while (reader.Read())
                {
                    var prop = new EvbetixPropertyDb();

                    // This Id comes from ObjectInstancePath, which the join ties to
                    // ObjectInstance.Id, so it is the instance id.
                    prop.ObjectInstanceId = (reader["Id"] as Int64?);
                    prop.Path = (reader["Path"] as String);
                    prop.Base = (reader["Base"] as String);
                    prop.TypeName = (reader["Name"] as String);

                    // Bases under iaseries.lon. or iaseries.bacnet. are reduced to their family
                    // name; for example, 'iaseries.lon.X' becomes 'iaseries.lon'. Other bases are
                    // kept as read. A null Base throws at StartsWith, and the general catch then
                    // returns false with the rows read so far still in udtfiles.
                    if (prop.Base.StartsWith("iaseries.lon."))
                        prop.Base = "iaseries.lon";

                    else if (prop.Base.StartsWith("iaseries.bacnet."))
                        prop.Base = "iaseries.bacnet";

                    udtfiles.Add(prop);
                }

                return true;
            }
            catch (SQLiteException ex)
            {
                // QuerySharedUdtFiles uses the same 'Listing UDT' header, so the error text alone
                // does not show which of the two methods failed.
                AddError("*** " + "Listing UDT" + " ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
            catch (Exception ex)
            {
                AddError("*** " + "Listing UDT" + " ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
        }

        /// <summary>
        /// Lists the instances of shared types, meaning types whose name matches tn and that have
        /// more than one instance with ParentId &gt;= 0. When skipTypeFilter is false, the type's
        /// Base must also be in the type list; when true, any base is accepted. As in
        /// QueryUdtFiles, type and tn are inserted as raw SQL, and the results replace udtfiles.
        /// </summary>
        public bool QuerySharedUdtFiles(string type, string tn, bool skipTypeFilter = false)
        {
            try
            {
                OpenDb();

                string SqliteCmdText = "";

                if (skipTypeFilter)
                {
                    // The subquery groups instances by TypeName and keeps a name only if it
                    // matches tn and has at least two such instances. A type used by three
                    // instances with ParentId >= 0 qualifies; a type used once does not. The outer
                    // query then returns every instance of each qualifying type, without the
                    // ParentId condition.
                    SqliteCmdText = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType INNER JOIN " +
                    "     ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName INNER JOIN " +
                    "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE (ObjectType.Name IN (SELECT TypeName FROM ObjectInstance WHERE ParentId >= 0 GROUP BY TypeName HAVING TypeName LIKE " + tn + " AND COUNT(TypeName) > 1)) ORDER BY ObjectInstancePath.Path ASC;";
                }
                else
                {
                    // Same subquery as above, with an added Base IN list. An empty or wrong type
                    // list therefore narrows the result but does not change which type names count
                    // as shared.
                    SqliteCmdText = "SELECT ObjectInstancePath.Id, ObjectInstancePath.Path, ObjectType.Base, ObjectType.Name FROM ObjectType INNER JOIN " +
                    "     ObjectInstance ON ObjectType.Name = ObjectInstance.TypeName INNER JOIN " +
                    "     ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id " +
                    "WHERE ObjectType.Base IN(" + type + ") " +
                    "     AND (ObjectType.Name IN (SELECT TypeName FROM ObjectInstance WHERE ParentId >= 0 GROUP BY TypeName HAVING TypeName LIKE " + tn + " AND COUNT(TypeName) > 1)) ORDER BY ObjectInstancePath.Path ASC;";
                }

                var cmd = new SQLiteCommand(SqliteCmdText, db) { Connection = db };
                var reader = cmd.ExecuteReader();

                udtfiles.Clear();
                while (reader.Read())
                {
                    var prop = new EvbetixPropertyDb();

                    // Unlike QueryUdtFiles, Base is stored exactly as read, without shortening the
                    // iaseries prefixes.
                    prop.ObjectInstanceId = (reader["Id"] as Int64?);
                    prop.Path = (reader["Path"] as String);
                    prop.Base = (reader["Base"] as String);
                    prop.TypeName = (reader["Name"] as String);

                    udtfiles.Add(prop);
                }

                return true;
            }
            catch (SQLiteException ex)
            {
                AddError("*** " + "Listing UDT" + " ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
            catch (Exception ex)
            {
                AddError("*** " + "Listing UDT" + " ***" + "\n" + ex.Message);
                dbOk = false;
                return false;
            }
        }
    }
}
