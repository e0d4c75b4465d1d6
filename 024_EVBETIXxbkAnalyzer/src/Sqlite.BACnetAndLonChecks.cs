/*
 * Runs consistency checks on an SQLite model database that holds object instances, their paths,
 * property instances, bindings and types, with one method per check on the partial Sqlite class.
 * Each check calls OpenDb, runs its query and stores its findings in a class-level list or flag
 * that other code reads afterwards. Some checks instead reuse QueryProperties, which leaves its
 * rows in the shared properties list, or pass ids on to QueryBinds. Several checks flag text that
 * XmlConvert.VerifyXmlChars rejects and keep the exception text as the finding. On any exception a
 * method adds an error, clears dbOk and returns false.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Data;
using System.Data.SQLite;
using System.Text.RegularExpressions;

namespace EVBETIX_xbk_Analyzer
{
	partial class Sqlite : IDisposable
	{
		#region Functions

		/// <summary>
		/// Finds property instances of type inet.pt.lim1_16 whose IntValue is null and rebuilds
		/// nullInetProperty from them, so a second call replaces the first call's findings.
		/// </summary>
		public bool QueryNullInetProperty()
		{
			try {
				OpenDb();
				string query = "SELECT PropertyInstance.Id as piid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.IntValue as iv, PropertyInstance.StringValue as sv " +
							   "FROM ObjectInstancePath " +
							   "     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
							   "     INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId " +
							   "WHERE PropertyInstance.TypeName = 'inet.pt.lim1_16' " +
							   "      AND IntValue IS NULL;";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				nullInetProperty = new List<EvbetixPropertyDb>();
				while(reader.Read()) {
					// The as-cast yields null instead of throwing when the column holds DBNull or
					// a value of another boxed type.
					long? propertyInstanceId = reader["piid"] as Nullable<long>;
					// The id kept here is the property instance id (piid), not a path id.
					long? objectInstiancePathId_ = propertyInstanceId;
					string objectInstancePath_ = reader["oip"] as string;
					string propertyInstanceName = reader["pin"] as string;

					EvbetixPropertyDb prop = new EvbetixPropertyDb();
					prop.Id = objectInstiancePathId_;
					// The finding's path is the object path plus the property name, for example
					// "~/A/B" and "Port" give "~/A/B/Port".
					prop.Path = objectInstancePath_ + "/" + propertyInstanceName;
					
					nullInetProperty.Add(prop);
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryNullInetProperty ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryNullInetProperty ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Counts the distinct model paths under '~/System/Server Communication/Models/' that carry
		/// a ServerName property, leaving out paths containing '/Members/', and stores the count in
		/// topServersDefined.
		/// </summary>
		public bool QueryTopServersDefined()
		{
			try {
				OpenDb();
				string query = "SELECT COUNT(DISTINCT Path) AS Cnt FROM PropertyInstance as pin JOIN ObjectInstancePath as oip ON pin.ObjectInstanceId = oip.Id " +
								"WHERE Path like '~/System/Server Communication/Models/%' " +
								"      AND pin.Name='ServerName' " +
								"      AND Path NOT LIKE '%/Members/%';";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				hexInetProperty = new List<EvbetixPropertyDb>();
				while(reader.Read()) {
					// COUNT with no GROUP BY returns exactly one row, so this loop assigns once.
					topServersDefined = reader.GetInt16(0);
				}
				
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryTopServersDefined ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryTopServersDefined ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Finds bindings from the Schedule property of AlarmTriggeredNotification objects to
		/// targets of the three placeholder types, then hands them to QueryBinds.
		/// </summary>
		public bool QueryAlarmNotificationRemoteTrigger()
		{
			try {
				List<int> targetIds = new List<int>();
				
				OpenDb();
				SQLiteCommand command = new SQLiteCommand();
				command.Connection = db;
				
				string query = "select be.id BindingEntryId, be.SubjectId, pi.Id PropertyInstanceId, be.TargetId from ObjectInstance OI " +
								"       join PropertyInstance pi on pi.[ObjectInstanceId] = oi.[Id] and pi.[Name] = 'Schedule' " +
								"       join BindingEntry be on be.[SubjectPropertyId] = pi.[Id] " +
								"		join ObjectInstance roi on roi.[Id] = be.[TargetId] and roi.[TypeName] in ('system.placeholder.NetworkServer', 'system.placeholder.NetworkObject', 'system.placeholder.Mounted') " +
								"where OI.[TypeName] = 'notification.AlarmTriggeredNotification';";
				command.CommandText = query;
				SQLiteDataReader reader = command.ExecuteReader();
				
				while(reader.Read()) {
					// Column 0 is be.id (BindingEntryId), so the list holds binding entry ids
					// rather than the TargetId column.
					int targetId = reader.GetInt32(0);
					targetIds.Add(targetId);
				}
				// The reader is closed before QueryBinds runs on the same connection.
				reader.Close();
				
				// With no matching bindings QueryBinds is not called, so whatever it stored on an
				// earlier call stays as it was.
				if (targetIds.Count() == 0) {
					return true;
				}
				
				// The ids go in as the third argument, with the other arguments left at -1, false
				// or null.
				QueryBinds(-1, -1, targetIds, false, null, null, null, null);
				
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryAlarmNotificationRemoteTrigger ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryAlarmNotificationRemoteTrigger ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Merges the Subnet and NodeAddress properties of LON objects into one LonWorksDeviceDb
		/// per object instance id and rebuilds lonWorksDevices.
		/// </summary>
		public bool QueryLonSubnetNode()
		{
			try {
				OpenDb();
				string query = "SELECT " +
								"  PropertyInstance.Id, PropertyInstance.ObjectInstanceId oid, ObjectInstancePath.Path oip, PropertyInstance.Name pin, PropertyInstance.TypeName, PropertyInstance.IntValue val " +
								"FROM " +
								"    ObjectInstance INNER JOIN " +
								"              ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id INNER JOIN " +
								"              PropertyInstance ON ObjectInstance.Id = PropertyInstance.ObjectInstanceId " +
								"WHERE " +
								"   PropertyInstance.TypeName IN ('lon.pt.Subnet','lon.pt.NodeAddress','lon2.pt.Subnet','lon2.pt.NodeAddress')";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();

				lonWorksDevices = new List<LonWorksDeviceDb>();
				while(reader.Read()) {
					long? objectInstiance_ = reader["oid"] as Nullable<long>;
					long? objectInstiancePathId_ = objectInstiance_;
					string objectInstancePath_ = reader["oip"] as string;
					string propertyInstanceName = reader["pin"] as string;
					long? value_ = reader["val"] as Nullable<long>;
					long? value = value_;
					
					bool itemExists = false;
					// Each row scans the whole list for its object id, so an object whose
					// properties arrive on separate rows ends up in a single entry.
					foreach(LonWorksDeviceDb device in lonWorksDevices) {
						if (device.ObjectInstanceId == objectInstiance_) {
							// Only names equal to "Subnet" or "Node" set a value; a row with any
							// other name still creates or marks the entry but changes neither
							// field. Example: object 7 with rows Subnet=3 and Node=12 gives one
							// entry with Subnet 3 and Node 12.
							if(propertyInstanceName == "Subnet") {
								device.Subnet = value;
							} else if (propertyInstanceName == "Node") {
								device.Node = value;
							}
							itemExists = true;
						}
					}
					if(!itemExists) {
						LonWorksDeviceDb newItem = new LonWorksDeviceDb();
						newItem.ObjectInstanceId = objectInstiance_;
						newItem.Path = objectInstancePath_;
						if (propertyInstanceName == "Subnet") {
							newItem.Subnet = value;
						} else if (propertyInstanceName == "Node") {
							newItem.Node = value;
						}
						lonWorksDevices.Add(newItem);
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryLonSubnetNode ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryLonSubnetNode ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Collects bacnet.* objects whose non-empty description holds characters that XML does not
		/// allow, and rebuilds hexBACnetDescription.
		/// </summary>
		public bool QueryHexBACnetDescription()
		{
			try {
				OpenDb();
				string query = "SELECT ObjectInstance.Id as oiid, ObjectInstancePath.Path as oip, ObjectInstance.Name oin, ObjectInstance.DESCR as descr " +
								"FROM ObjectInstancePath " +
								"     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
								"WHERE ObjectInstance.TypeName LIKE 'bacnet.%' " +
								"       AND descr IS NOT NULL " +
								"       AND descr != '';";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				hexBACnetDescription = new List<EvbetixPropertyDb>();
				while (reader.Read()) {
					long? objectInstancePathId_ = reader["oiid"] as Nullable<long>;
					long? objectInstancePathId = objectInstancePathId_;
					string objectInstancePath_ = reader["oip"] as string;
					string objectInstanceName = reader["oin"] as string;
					string objectInstanceDescr = reader["descr"] as string;

					try {
						// VerifyXmlChars throws at a character outside the XML character range,
						// such as U+0001; valid strings add nothing, and the query has already
						// removed null and empty values.
						XmlConvert.VerifyXmlChars(objectInstanceDescr);
					} catch (Exception ex) {
						EvbetixPropertyDb prop = new EvbetixPropertyDb();
						prop.ObjectInstanceId = objectInstancePathId;
						prop.Path = objectInstancePath_;
						prop.StringValue = objectInstanceDescr;
						// Value keeps the exception text and StringValue the raw description, so
						// the report shows both the reason and the text.
						prop.Value = ex.Message;
						
						hexBACnetDescription.Add(prop);
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryHexBACnetDescription ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryHexBACnetDescription ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Same check as the description check, applied to the Name of bacnet.* objects; the
		/// finding keeps only the id, path and exception text.
		/// </summary>
		public bool QueryHexBACnetName()
		{
			try {
				OpenDb();
				string query = "SELECT ObjectInstance.Id as oiid, ObjectInstancePath.Path as oip, ObjectInstance.Name oin " +
								"FROM ObjectInstancePath " +
								"     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
								"WHERE ObjectInstance.TypeName LIKE 'bacnet.%' " +
								"       AND oin IS NOT NULL " +
								"       AND oin != '';";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				hexBACnetName = new List<EvbetixPropertyDb>();
				while (reader.Read()) {
					long? objectInstancePathId_ = reader["oiid"] as Nullable<long>;
					long? objectInstancePathId = objectInstancePathId_;
					string objectInstancePath_ = reader["oip"] as string;
					string objectInstanceName = reader["oin"] as string;

					try {
						XmlConvert.VerifyXmlChars(objectInstanceName);
					} catch (Exception ex) {
						EvbetixPropertyDb prop = new EvbetixPropertyDb();
						prop.ObjectInstanceId = objectInstancePathId;
						prop.Path = objectInstancePath_;

						prop.Value = ex.Message;
						
						hexBACnetName.Add(prop);
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryHexBACnetName ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryHexBACnetName ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Applies the XML character check to every non-empty string property value of bacnet.*
		/// objects and rebuilds hexBACnetProperty.
		/// </summary>
		public bool QueryHexBACnetProperty()
		{
			try {
				OpenDb();
				string query = "SELECT ObjectInstancePath.Id as oipid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv " +
								"FROM ObjectInstancePath " +
								"     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
								"     INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId " +
								"WHERE ObjectInstance.TypeName LIKE 'bacnet.%' " +
								"       AND sv IS NOT NULL " +
								"       AND sv != '';";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				hexBACnetProperty = new List<EvbetixPropertyDb>();
				while (reader.Read()) {
					long? objectInstancePathId_ = reader["oipid"] as Nullable<long>;
					long? objectInstancePathId = objectInstancePathId_;
					string objectInstancePath_ = reader["oip"] as string;
					string propertyInstanceName = reader["pin"] as string;
					string propertyInstanceStringValue = reader["sv"] as string;
					
					try {
						XmlConvert.VerifyXmlChars(propertyInstanceStringValue);
					} catch (Exception ex) {
						EvbetixPropertyDb prop = new EvbetixPropertyDb();
						prop.ObjectInstanceId = objectInstancePathId;
						// The path joins the object path and the property name, so each finding
						// points at one property.
						prop.Path = objectInstancePath_ + "/" + propertyInstanceName;
						prop.StringValue = propertyInstanceStringValue;

						prop.Value = ex.Message;
						
						hexBACnetProperty.Add(prop);
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryHexBACnetProperty ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryHexBACnetProperty ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Loads the RS485Ports properties through QueryProperties and passes their object instance
		/// ids to QueryBinds.
		/// </summary>
		public bool QueryRS485Ports()
		{
			try {
				QueryProperties("RS485Ports");

				List<int> objectInstanceId = new List<int>();
				foreach(EvbetixPropertyDb prop in properties) {
					// A null ObjectInstanceId makes the cast throw InvalidOperationException, and
					// the general catch then returns false.
					objectInstanceId.Add((int)prop.ObjectInstanceId);
				}
				// The id list goes in as the last argument, with true as the fourth argument and
				// an empty string as the seventh.
				QueryBinds(-1, -1, null, true, null, null, "", objectInstanceId);
				
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryRS485Ports ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryRS485Ports ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Applies the XML character check to the AlarmMessage and ResetMessage values of alarm.*
		/// objects and rebuilds hexAlarmMessage.
		/// </summary>
		public bool QueryHexAlarmMessage()
		{
			try {
				OpenDb();
				
				// The WHERE clause uses the result aliases pin and sv, which SQLite resolves to
				// the selected columns.
				string query = "SELECT ObjectInstancePath.Id as oipid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv " +
								"FROM ObjectInstancePath " +
								"     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
								"     INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId " +
								"WHERE ObjectInstance.TypeName LIKE 'alarm.%' AND pin IN ('AlarmMessage','ResetMessage') " +
								"      AND sv IS NOT NULL " +
								"       AND sv != '';";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				hexAlarmMessage = new List<EvbetixPropertyDb>();
				while (reader.Read())
				{
					long? objectInstancePathId_ = reader["oipid"] as Nullable<long>;
					long? objectInstancePathId = objectInstancePathId_;
					string objectInstancePath_ = reader["oip"] as string;
					string propertyInstanceName = reader["pin"] as string;
					string propertyInstanceStringValue = reader["sv"] as string;
					
					try {
						XmlConvert.VerifyXmlChars(propertyInstanceStringValue);
					} catch (Exception ex) {
						EvbetixPropertyDb prop = new EvbetixPropertyDb();
						prop.ObjectInstanceId = objectInstancePathId;
						prop.Path = objectInstancePath_ + "/" + propertyInstanceName;
						prop.StringValue = propertyInstanceStringValue;

						prop.Value = ex.Message;
						
						hexAlarmMessage.Add(prop);
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryHexAlarmMessage ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryHexAlarmMessage ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Sets serverGUIDMismatch when a LocalServer FullPath names a known server but its
		/// converted GUID differs from that server's model GUID.
		/// </summary>
		public bool QueryServerGUIDMismatch()
		{
			try {
				// The flag is reset first, so a call that finds nothing, or returns early, leaves
				// it false.
				serverGUIDMismatch = false;

				// The server list must be built before the second QueryProperties call, because
				// that call replaces the contents of properties.
				QueryProperties("Servers");
				List<string> servers = new List<string>();
				List<EvbetixServerDb> serversDistinct = new List<EvbetixServerDb>();
				for(int i = 0; i < properties.Count; i++) {
					string modelGuid = Functions.ModelFromFullPath(properties[i].Path);
					// Only ServerName rows are taken, and the first one seen for each model GUID
					// wins, so later rows for the same model are skipped.
					if (!servers.Contains(modelGuid) && properties[i].Name == "ServerName") {
						EvbetixServerDb srvProp = new EvbetixServerDb();
						srvProp.ServerName = properties[i].Value;
						srvProp.GUID = modelGuid;
						serversDistinct.Add(srvProp);
						servers.Add(modelGuid);
					}
				}
				// With no servers, or no LocalServer rows, there is nothing to compare and the
				// flag stays false.
				if (serversDistinct.Count == 0) {
					return true;
				}
				QueryProperties("LocalServer");
				if (properties.Count == 0) {
					return true;
				}
				
				for(int a = 0; a < properties.Count; a++) {
					if (properties[a].Name == "FullPath") {
						for(int b = 0; b < serversDistinct.Count; b++) {
							// Example: a FullPath value "Srv1" matching server Srv1 with model
							// GUID g1, where the base64 GUID converts to g2, sets the flag; it is
							// never cleared later in the loop, so a single mismatch is enough.
							if (properties[a].Value == serversDistinct[b].ServerName && Functions.GuidB64ToGuidHex(properties[a].GUID) != serversDistinct[b].GUID) {
								serverGUIDMismatch = true;
							}
						}
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryServerGUIDMismatch ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryServerGUIDMismatch ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Applies the XML character check to non-empty StateText properties of type
		/// system.pt.String and rebuilds hexStateText.
		/// </summary>
		public bool QueryHexStateText()
		{
			try {
				OpenDb();
				// LIKE with no wildcard acts as an equality test that ignores ASCII letter case in
				// SQLite.
				string query = "SELECT PropertyInstance.Id as piid, ObjectInstancePath.Path as oip, PropertyInstance.Name pin, PropertyInstance.StringValue as sv " +
								"FROM ObjectInstancePath " +
								"     INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id " +
								"     INNER JOIN PropertyInstance ON ObjectInstancePath.Id = PropertyInstance.ObjectInstanceId " +
								"WHERE PropertyInstance.TypeName LIKE 'system.pt.String' AND pin IN ('StateText') " +
								"      AND sv IS NOT NULL " +
								"       AND sv != '';";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				hexStateText = new List<EvbetixPropertyDb>();
				while (reader.Read())
				{
					long? propertyInstancePathId_ = reader["piid"] as Nullable<long>;
					long? propertyInstancePathId = propertyInstancePathId_;
					string objectInstancePath_ = reader["oip"] as string;
					string propertyInstanceName = reader["pin"] as string;
					string propertyInstanceStringValue = reader["sv"] as string;
					
					try {
						XmlConvert.VerifyXmlChars(propertyInstanceStringValue);
					} catch (Exception ex) {
						EvbetixPropertyDb prop = new EvbetixPropertyDb();
						// Here ObjectInstanceId receives the property instance id (piid), not an
						// object id.
						prop.ObjectInstanceId = propertyInstancePathId;
						prop.Path = objectInstancePath_ + "/" + propertyInstanceName;
						prop.StringValue = propertyInstanceStringValue;

						prop.Value = ex.Message;
						
						hexStateText.Add(prop);
					}
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryHexStateText ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryHexStateText ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Flags custom enum types whose last dot-separated name segment contains an uppercase
		/// ASCII letter and rebuilds customEnumUpperCase.
		/// </summary>
		public bool QueryCustomEnumUpperCase()
		{
			try {
				OpenDb();
				// SQLite LIKE ignores ASCII letter case, so a name such as "UDT.ENUM.x" also
				// matches; NULL names never match.
				string query = "SELECT Id, Name FROM PropertyType WHERE Name LIKE 'udt.enum.%';";
				SQLiteCommand cmd = new SQLiteCommand(query, db);
				cmd.Connection = db;
				SQLiteDataReader reader = cmd.ExecuteReader();
				
				customEnumUpperCase = new List<EvbetixPropertyDb>();
				while(reader.Read())
				{
					string name = reader["Name"] as string;
					long? id_ = reader["Id"] as Nullable<long>;
					long? id = id_;
					
					// The pattern matches a single letter A to Z anywhere in the segment;
					// uppercase letters outside ASCII do not match.
					string pattern = "[A-Z]";
					string last = name.Split('.').Last();
					
					// Example: "udt.enum.Color" gives the segment "Color", which is flagged
					// because of the "C", while "udt.enum.colors" is not flagged.
					if (Regex.IsMatch(last, pattern)) {
						EvbetixPropertyDb prop = new EvbetixPropertyDb();
						prop.Id = id;
						prop.Name = name;
						
						customEnumUpperCase.Add(prop);
					}
				}
				reader.Close();
				
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryCustomEnumUpperCase ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryCustomEnumUpperCase ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Lists properties whose InitValueDataType is 16 or more, once for each object instance of
		/// the owning type, and rebuilds invalidDataType.
		/// </summary>
		public bool QueryInvalidDataType()
		{
			try {
				OpenDb();
				// The LEFT JOINs keep a property even when no type or instance matches it, with
				// null columns in that case; a type with three instances yields three rows for the
				// same property.
				string query = "SELECT " +
								"	oip.Path AS ObjectInstancePath_Path, " +
								"	p.Name AS Property_Name, " +
								"	ot.Id AS ObjectType_Id, " +
								"	ot.Name AS ObjectType_Name, " +
								"	oi.Id AS ObjectInstance_Id, " +
								"	p.Id AS Property_Id, " +
								"	p.InitValueDataType AS Property_InitValueDataType " +
								"FROM Property AS p " +
								"	LEFT JOIN ObjectType AS ot ON p.ObjectTypeId = ot.Id " +
								"	LEFT JOIN ObjectInstance AS oi ON ot.Name = oi.TypeName " +
								"	LEFT JOIN ObjectInstancePath AS oip on oi.Id = oip.Id " +
								"WHERE p.InitValueDataType >= 16";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				invalidDataType = new List<EvbetixPropertyDb>();
				while(reader.Read()) {
					long? objectInstancePathId_ = reader["ObjectInstance_Id"] as Nullable<long>;
					long? objectInstancePathId = objectInstancePathId_;
					string objectInstancePath_ = reader["ObjectInstancePath_Path"] as string;
					string propertyInstanceName = reader["Property_Name"] as string;
					long? propertyInstanceId_ = reader["Property_Id"] as Nullable<long>;
					long? propertyInstanceId = propertyInstanceId_;
					string objectTypeName = reader["ObjectType_Name"] as string;

					EvbetixPropertyDb prop = new EvbetixPropertyDb();
					prop.ObjectInstanceId = objectInstancePathId;
					// A null path becomes empty in the concatenation, so a property "X" with no
					// instance gives the path "/X".
					prop.Path = objectInstancePath_ + "/" + propertyInstanceName;
					prop.Id = propertyInstanceId;
					prop.TypeName = objectTypeName;
					
					invalidDataType.Add(prop);
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryInvalidDataType ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryInvalidDataType ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		/// <summary>
		/// Reports binding targets that more than two Members bindings point to from LON archive or
		/// Xenta groups, and rebuilds xentaGroupCount.
		/// </summary>
		public bool QueryXentaGroupCount()
		{
			try {
				OpenDb();
				// Rows are grouped by subject property name and target path; SubjectId in HAVING
				// is a bare column, so SQLite tests it against a value taken from one row of each
				// group. Example: three Members bindings to one target path give a count of 3, so
				// that path is reported once.
				string query = "SELECT Id, SubjectId, (SELECT Path FROM ObjectInstancePath WHERE Id = SubjectId) AS Subject, " +
								"	(SELECT Name FROM PropertyInstance WHERE Id = SubjectPropertyId) AS SubjectProperty, " +
								"	TargetId, (SELECT Path FROM ObjectInstancePath WHERE Id = TargetId) AS Target " +
								"FROM BindingEntry " +
								"GROUP BY SubjectProperty, Target " +
								"HAVING SubjectProperty = 'Members'" +
								"    AND SubjectId IN (SELECT Id FROM ObjectInstance WHERE TypeName IN ('lon.groups.ArchiveGroup','lon2.groups.ArchiveGroup','lon.groups.XentaGroup','lon2.groups.XentaGroup'))" +
								"    AND COUNT(*) > 2";
				SQLiteDataReader reader = new SQLiteCommand(query,db) {Connection = db}.ExecuteReader();
				
				xentaGroupCount = new List<EvbetixPropertyDb>();
				while(reader.Read()) {
					string target = reader["Target"] as string;
					string targetPath = target;

					EvbetixPropertyDb prop = new EvbetixPropertyDb();
					// Only the target path is kept for each finding.
					prop.Path = targetPath;
					xentaGroupCount.Add(prop);
				}
				return true;
			} catch (SQLiteException sqlEx) {
				AddError("*** QueryXentaGroupCount ***" + "\n" + sqlEx.Message);
				dbOk = false;
				return false;
			} catch (Exception ex) {
				AddError("*** QueryXentaGroupCount ***" + "\n" + ex.Message);
				dbOk = false;
				return false;
			}
		}
		
		#endregion Functions
	}
}
