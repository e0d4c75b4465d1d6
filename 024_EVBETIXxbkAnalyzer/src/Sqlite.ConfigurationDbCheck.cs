/*
 * Runs a long series of independent checks against a server's SQLite configuration database and
 * collects every problem found as a readable error message. Each check calls a Query method that
 * reports success and fills a shared field (properties, Servers, Ports, binds, or one of the
 * result lists), then inspects that field right away, so each check must stay directly after its
 * own query. Every failed check calls AddError and clears dbCfgOk. No failed check stops the ones
 * after it, so one run reports all issues at once. The xbk fields for server type, version and
 * limits decide which checks apply at all.
 */
using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Chilkat;

namespace EVBETIX_xbk_Analyzer
{
    partial class Sqlite : IDisposable
    {
        /// <summary>
        /// Checks run in a fixed order and each one only adds to the error list. The fullCheck flag
        /// affects only the final GUID mismatch check; all other checks run either way. The value
        /// returned is the dbOk field as it stands, and no line in this method assigns it.
        /// </summary>
        public bool ConfigurationDbCheck(bool fullCheck = true)
        {
            // Test server name (QC#29497):
            if (QueryProperties("LocalServer"))
            {
                // A fresh server object is built on every call, so a value left by an earlier run
                // cannot satisfy the null test further down.
                server = new EvbetixServerDb();
                // The properties field is refilled by each QueryProperties call, and the same
                // field is read again for ModbusNetworks and SmtpPassword, so this loop must run
                // before the next query replaces it.
                foreach (var item in properties)
                {
                    // Only the first FullPath property is used, because of the break below. If
                    // there is no FullPath property, ServerName is never set here and the name
                    // checks below are skipped.
                    if (item.Name == "FullPath")
                    {
                        server.FullPath = item.StringValue;
                        // For a path like "/ES/Servers/AS1", splitting on '/' gives "", "ES",
                        // "Servers", "AS1", so index 3 is the segment after Servers when Servers
                        // is the second segment. Any other path has its slashes trimmed, so
                        // "/ES1/" becomes "ES1".
                        if (item.StringValue.Contains("/Servers/"))
                            server.ServerName = item.StringValue.Split('/')[3];
                        else
                            server.ServerName = item.StringValue.Trim('/');
                        server.Id = item.Id;
                        break;
                    }
                }

                // Guards the case where no FullPath property was found, so the string tests below
                // only run on a real name.
                if (server.ServerName != null)
                {
                    // The en-dash and em-dash tests are separate, so a name that contains both
                    // dashes gets two errors. Unlike the tests below, these two apply to every
                    // server version.
                    if (server.ServerName.Contains('–'))
                    {
                        AddError("*** possible configuration issue *** (QC#29497)\nInvalid ServerName definition - Id: " + server.Id + 
                            " :: Server: " + server.ServerName + "\nCause: ServerName must not contain " + '–' + " (En-Dash / long dash)");
                        dbCfgOk = false;
                    }
                    if (server.ServerName.Contains('—'))
                    {
                        AddError("*** possible configuration issue *** (QC#29497)\nInvalid ServerName definition - Id: " + server.Id + 
                            " :: Server: " + server.ServerName + "\nCause: ServerName must not contain " + '—' + " (Em-Dash / long dash)");
                        dbCfgOk = false;
                    }

                    // The hyphen, hash and ampersand rules are enforced only for major version 1
                    // servers. On other versions such names pass without comment.
                    if (xbk.ServerVersionMajor == 1)
                    {
                        // Not allowed to start with a hyphen (QC#30435)
                        if (server.ServerName.StartsWith("-"))
                        {
                            AddError("*** possible configuration issue *** (QC#30435)\nInvalid ServerName definition - Id: " + server.Id + 
                                " :: Server: " + server.ServerName + "\nCause: ServerName must not start with a hyphen (-)");
                            dbCfgOk = false;
                        }
                        // Not allowed to contain a hash tag (QC#31006)
                        if (server.ServerName.Contains("#"))
                        {
                            AddError("*** possible configuration issue *** (QC#31006)\nInvalid ServerName definition - Id: " + server.Id + 
                                " :: Server: " + server.ServerName + "\nCause: ServerName must not contain a hash tag (#)");
                            dbCfgOk = false;
                        }
                        // Not allowed to contain an ampersand (QC#26113)
                        if (server.ServerName.Contains("&"))
                        {
                            AddError("*** possible configuration issue *** (QC#26113)\nInvalid ServerName definition - Id: " + server.Id + 
                                " :: Server: " + server.ServerName + "\nCause: ServerName must not contain ampersand (&)");
                            dbCfgOk = false;
                        }
                    }
                }
            }

            // Test server paths (QC#29095):
            if (QueryServerPaths())
            {
                // Servers is filled by QueryServerPaths. Each entry is checked on its own, and one
                // entry can produce both the leading-slash error and the duplicate error.
                foreach (var item in Servers)
                {
                    // A name without a leading '/' is a hard configuration issue rather than a
                    // possible one, which the message prefix reflects.
                    if (!item.ServerName.StartsWith("/"))
                    {
                        AddError("*** configuration issue *** (QC#29095)\nInvalid ServerName definition - Id: " + item.Id + 
                            " :: Server: " + item.ServerName + "\nCause: ServerName needs to start with a /");
                        dbCfgOk = false;
                    }

                    // Test for duplicate ServerName (QC#39913)
                    if (item.ServerName.Split('/').Length != item.ServerName.Split('/').Distinct().Count())
                    {
                        AddError("*** configuration issue *** (QC#39913)\nDuplicate ServerName definition - Id: " + item.Id + 
                            " :: Server: " + item.ServerName + 
                            "\nCause: ServerNames must be unique throughout the system for a successful upgrade to EBO 2.0 and above.");
                        dbCfgOk = false;
                    }
                }
            }

            // Test ports:
            if (QueryPorts())
            {
                foreach (var item in Ports)
                {
                    // Zero and negative port numbers are both flagged; any positive value passes
                    // without a range check.
                    if (item.IntValue <= 0)
                    {
                        AddError("*** configuration issue ***\nInvalid port definition - Id: " + item.Id + " :: Port type: " +
                            item.Name + " :: Port: " + item.IntValue + "\nCause: Active certificate needs to be deleted");
                        dbCfgOk = false;
                    }
                }
            }

            // Test workspace names:
            if (QueryWorkspaces())
            {
                foreach (var item in Workspaces)
                {
                    // Test for '&' in workspace names (QC#29170):
                    if (item.NAME.Contains("&"))
                    {
                        AddError("*** possible configuration issue *** (QC#29170)\nInvalid workspace definition - Id: " + item.Id + " :: Name: " + item.NAME +
                            "\nPath: " + item.Path + "\nCause: Workspace must not contain the character '&'");
                        dbCfgOk = false;
                    }
                }
            }

            // Test BACnet trend logs:
            if (QueryBACnetTrend())
            {
                foreach (var item in BACnetTrend)
                {
                    // The limit applies only when ServerType contains "AS". A buffer of exactly
                    // 1000 passes and 1001 is flagged; other server types are never flagged
                    // however large the buffer is.
                    if (item.IntValue > 1000 && xbk.ServerType.Contains("AS"))
                    {
                        AddError("*** configuration issue *** (QC#30081)\nInvalid BACnet trend definition - Id: " +
                            item.Id + "\nPath: " + item.Name + "\nCause: Buffer size is set to " + item.IntValue.ToString() + " and maximum allowed is 1000");
                        dbCfgOk = false;
                    }
                }
            }

            // Reloads the shared properties field, this time with Modbus network properties, which
            // replaces the LocalServer data read earlier.
            if (QueryProperties("ModbusNetworks"))
            {
                foreach (var item in properties)
                {
                    if (item.TypeName == "modbus.pt.ReceiveTimeout")
                    {
                        // Only set timeouts are compared: a null IntValue is skipped. A value of
                        // 149 is flagged and 150 passes. The message shows item.Value, not
                        // IntValue.
                        if (item.IntValue < 150 && item.IntValue != null)
                        {
                            AddError("*** configuration issue *** (QC#26487)\nInvalid Modbus network definition\nId: " +
                                item.Id + " :: Path: " + item.Path + "\nCause: Receive timeout too low: " + item.Value);
                            dbCfgOk = false;
                        }
                    }
                }
            }

            // For ServerType "NA" the && stops evaluation, so QueryLimitations is not called at
            // all and tLogCount and etLogCount are not refreshed.
            if (xbk.ServerType != "NA" && QueryLimitations())
            {
                // Strictly greater than: a count equal to the limit is accepted.
                if (tLogCount > xbk.LimitTLog)
                {
                    AddError("*** configuration issue ***\nToo many trend logs (both EVBETIX and BACnet) defined (Defined " + tLogCount + " and max is " + xbk.LimitTLog + ")");
                    dbCfgOk = false;
                }
                if (etLogCount > xbk.LimitETLog)
                {
                    AddError("*** configuration issue ***\nToo many extended trend logs defined (Defined " + etLogCount + " and max is " + xbk.LimitETLog + ")");
                    dbCfgOk = false;
                }
            }

            if (QueryDbCount())
            {
                // Only AS servers are checked, with two tiers. With LimitObjects 100000, a count
                // of 100001 is a hard error, 95000 is a warning (above 90000), and exactly 90000
                // passes. The else keeps a count over the limit from getting both messages. Both
                // tiers clear dbCfgOk.
                if (xbk.ServerType.StartsWith("AS") && dbCount > xbk.LimitObjects)
                {
                    AddError("*** upgrade issue *** (QC#30600)\nIssue: Too many objects in the database\nCause: There is " + dbCount + " objects in the database, and only " + xbk.LimitObjects + " is allowed\nFix: Delete objects in the database or contact technical support.");
                    dbCfgOk = false;
                }
                else if (xbk.ServerType.StartsWith("AS") && dbCount > (xbk.LimitObjects * .9))
                {
                    AddError("*** possible upgrade issue *** (QC#30600)\nIssue: There are many objects in the database\nCause: There is " + dbCount + " objects in the database, and " + xbk.LimitObjects + " is allowed\nFix: Delete objects in the database or contact technical support.");
                    dbCfgOk = false;
                }
            }

            // The bytes EF BF BD are the UTF-8 encoding of the Unicode replacement character
            // U+FFFD. All offending entries are joined, one per line, into a single error instead
            // of one error each.
            if (QueryReplacementChar() && replacementCharUsed.Count() > 0)
            {
                var errors = "";
                // Each entry is placed on its own line, so the message text ends with one line per
                // object.
                foreach (var item in replacementCharUsed)
                {
                    errors = errors + "\n" + item;
                }

                AddError("*** possible configuration issue ***\nReplacement character (hex EFBFBD) used in path, name or description of the following objects:" + errors);
                dbCfgOk = false;
            }

            // Runs only for version 1.0 to 1.7 inclusive. The query is nested inside the version
            // test, so it is not run on other versions.
            if (xbk.ServerVersionMajor == 1 && xbk.ServerVersionMinor <= 7)
            {
                if (QueryMicroNetStatusBind() && micronetStatusBind.Count() > 0)
                {
                    var errors = "";
                    foreach (var item in micronetStatusBind)
                    {
                        errors = errors + "\n" + item;
                    }

                    AddError("*** possible configuration issue *** (QC#30936,QC#31437)\nBindings made to the \"Status\" property of following MicroNet interface(s) or device(s):" + errors);
                    dbCfgOk = false;
                }
            }

            // Same pattern as the check above, but the upper bound is 1.8 inclusive.
            if (xbk.ServerVersionMajor == 1 && xbk.ServerVersionMinor <= 8)
            {
                if (QuerySigmaNetworkCommsBind() && sigmaNetworkCommsBind.Count() > 0)
                {
                    var errors = "";
                    foreach (var item in sigmaNetworkCommsBind)
                    {
                        errors = errors + "\n" + item;
                    }

                    AddError("*** possible configuration issue *** (QC#31669)\nTrend logs configured to log properties of the following \"Network Communication Statistics\" object(s):" + errors);
                    dbCfgOk = false;
                }
            }

            // Reloads properties with SMTP password entries. Only a null StringValue counts as
            // missing; an empty string passes.
            if (QueryProperties("SmtpPassword"))
            {
                foreach (var item in properties)
                {
                    // Filters by type name, so only password-typed properties in the reloaded list
                    // are tested.
                    if (item.TypeName == "system.pt.base.Password")
                    {
                        if (item.StringValue == null)
                        {
                            AddError("*** configuration issue *** (QC#31509)\nIssue: The Automation Server can not be renamed\nCause: The Automation Server has been cloned and the SMTP server " + item.Name + " is set to null\nFix: Define the " + item.Name + " for the SMTP server");
                            dbCfgOk = false;
                        }
                    }
                }
            }

            // These schedule issues are reported only as a possible issue. The fix text describes
            // a manual export, delete, warmstart and import cycle.
            if (QueryForeignAddressNull() && foreignAddressNull.Count() > 0)
            {
                var errors = "";
                foreach (var item in foreignAddressNull)
                {
                    errors = errors + "\n" + item;
                }

                AddError("*** possible configuration issue *** (QC#30926)\nIssue: Schedules not operating correctly\nCause: There is an issue with the following schedule(s)\nFix: Export the schedule, delete it, warmstart the server and import the schedule again." +
                    errors);
                dbCfgOk = false;
            }

            // LonVersion must be above 1 before the query runs; short-circuit evaluation skips
            // QueryXentaScheduleWrongType entirely otherwise.
            if (xbk.LonVersion > 1 && QueryXentaScheduleWrongType() && xentaScheduleWrongType.Count() > 0)
            {
                var errors = "";
                foreach (var item in xentaScheduleWrongType)
                {
                    errors = errors + "\n" + item;
                }

                AddError("*** configuration issue *** (QC#32098)\nIssue: Xenta Central Time Schedule can't be edited\nCause: There is an issue with the following schedule(s)\nFix: Export the schedule, delete it, edit the export changing \"lon.menta.xenta.schedule2\" to \"lon2.menta.xenta.schedule2\" and import the schedule again." +
                    errors);
                dbCfgOk = false;
            }

            // All affected servers are listed in one error, one per line.
            if (QueryRemoteAsMissingInfo() && remoteAsMissingInfo.Count() > 0)
            {
                var errors = "";
                foreach (var item in remoteAsMissingInfo)
                {
                    errors = errors + "\n" + item;
                }

                AddError("*** configuration issue *** (QC#32341)\nIssue: Communication failure or Enterprise Server crash after or during upgrade\nCause: Communication information is missing for the following server(s):" + errors);
                dbCfgOk = false;
            }

            // Builds two parts: a comma list of object instance ids and a path and error block per
            // item. They are joined into one message.
            if (QueryHexStringValue() && hexStringValue.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexStringValue)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                // Trim removes the trailing comma left by the loop, plus any leading or trailing
                // '*' or '.' characters. For ids "12,15," the result is "\nIds: 12,15".
                ids = "\nIds: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid value configured in the following object(s) or property:" + ids +
                    errors);
                dbCfgOk = false;
            }

            // Register 0 entries are gathered by the query; the message notes that address 0 is
            // only valid with Jbus.
            if (QueryModbusRegister0() && modbusRegister0.Count() > 0)
            {
                var errors = "";
                foreach (var item in modbusRegister0)
                {
                    errors = errors + "\n" + item;
                }

                AddError("*** configuration issue *** (QC#32603)\nIssue: Modbus communication unstable\nCause: Invalid register address (Register 0 can only be used with Jbus) for the following register(s):" + errors);
                dbCfgOk = false;
            }

            // Same id and path layout as the string value check, applied to INET point names.
            if (QueryHexInetPoint() && hexInetPoint.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexInetPoint)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nIds: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid object or property name in the following INET object(s):" +
                    ids + errors);
                dbCfgOk = false;
            }

            // Like the INET point check, but the ids are labelled as object ids in the message.
            if (QueryHexInetProperty() && hexInetProperty.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexInetProperty)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nObject Ids: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid property value (XML invalid) in the following INET object(s):" +
                    ids + errors);
                dbCfgOk = false;
            }

            // The if has no braces, so only the nested if below is gated by the version test.
            // Major versions 0 and 1 run it; 2 and above skip the query.
            if (xbk.ServerVersionMajor < 2)
                if (QueryNullInetProperty() && nullInetProperty.Count() > 0)
                {
                    var errors = "";
                    var ids = "";
                    foreach (var item in nullInetProperty)
                    {
                        // Uses the property's own Id, not ObjectInstanceId, so these ids refer to
                        // properties.
                        ids = ids + item.Id.ToString() + ",";
                        errors = errors + "\nPath: " + item.Path;
                    }
                    ids = "\nProperty Ids: " + ids.Trim(',', '*', '.');

                    AddError("*** configuration issue *** (QC#33533,QC#34705)\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid property value (null) in the following INET object(s):" +
                        ids + errors);
                    dbCfgOk = false;
                }

            // A single top server is normal; only two or more are reported, with the count shown
            // in the message.
            if (xbk.ServerVersionMajor < 2)
                if (QueryTopServersDefined() && topServersDefined > 1)
                {
                    AddError("*** configuration issue *** (QC#33155)\nIssue: Server restarting frequently\nCause: More than one top server configured in the system (" + topServersDefined.ToString() + " defined)\nFix: Contact technical support to get the database fixed");
                    dbCfgOk = false;
                }

            // Skipped for PCS server types and for major version 2 and above. The binds field
            // filled here is filled again by QueryRS485Ports further down, so this loop must read
            // it before that query runs.
            if (xbk.ServerVersionMajor < 2 && xbk.ServerType != "PCS")
                if (QueryAlarmNotificationRemoteTrigger() && binds.Count > 0)
                {
                    var errors = "";
                    var ids = "";
                    foreach (var item in binds)
                    {
                        ids = ids + item.Id.ToString() + ",";
                        // Subject is shown as the notification and Target as its trigger variable.
                        errors = errors + "\nNotification: " + item.Subject + " - Trigger: " + item.Target;
                    }
                    ids = "\nBinding entry ids: " + ids.Trim(',', '*', '.');

                    AddError("*** possible configuration issue *** (QC#33357)\nIssue: Server fails to start\nCause: Alarm triggered notification with a trigger variable on a remote server:" +
                        ids + errors);
                    dbCfgOk = false;
                }

            // Checks the LonWorks device addresses gathered by QueryLonSubnetNode and collects all
            // out-of-range devices into one error.
            if (QueryLonSubnetNode() && lonWorksDevices.Count > 0)
            {
                var errors = "";
                var errorFound = false;
                foreach (var item in lonWorksDevices)
                {
                    // A null Subnet or Node counts as valid. Subnet must be 1 to 255 and Node 1 to
                    // 127, so Subnet 0 or Node 128 makes the device invalid, while Subnet 255 with
                    // Node 127 passes.
                    var subnetInvalid = (item.Subnet < 1 && item.Subnet != null) || (item.Subnet > 255 && item.Subnet != null);
                    var nodeInvalid = (item.Node < 1 && item.Node != null) || (item.Node > 127 && item.Node != null);

                    // Devices with both values in range, or null, are skipped here before the path
                    // test.
                    if (!subnetInvalid && !nodeInvalid)
                    {
                        continue;
                    }

                    // A device whose path ends in "/DomainTableEntry_1" is never reported, even
                    // with out-of-range values.
                    if (!item.Path.EndsWith("/DomainTableEntry_1"))
                    {
                        errors = errors + "\nDevice: " + item.Path;
                        errors = errors + "\n  - Subnet: " + item.Subnet.ToString();
                        errors = errors + "\n  - Node: " + item.Node.ToString();
                        
                        // errorFound is needed because the path filter can drop every invalid
                        // device, and then no error should be added even though the list was not
                        // empty.
                        errorFound = true;
                    }
                }

                if (errorFound)
                {
                    AddError("*** possible configuration issue *** (QC#33319)\nIssue: Server fails to start\nCause: LonWorks configured with invalid Subnet and/or Node address\nInformation: Valid range is 1-255 for subnets and 1-127 nodes" + errors);
                    dbCfgOk = false;
                }
            }

            // Same id and path layout as the INET checks, applied to BACnet descriptions.
            if (QueryHexBACnetDescription() && hexBACnetDescription.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexBACnetDescription)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nIds: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid description in the following BACnet object(s):" + ids + errors);
                dbCfgOk = false;
            }

            // Same layout again for BACnet names, with the message noting the wider effect of a
            // bad name.
            if (QueryHexBACnetName() && hexBACnetName.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexBACnetName)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nIds: " + ids.Trim(',', '*', '.');

                // A bad BACnet name affects the EVBETIX name, the EVBETIX path and the BACnet name at the
                // same time, as the message states.
                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid name in the following BACnet object(s):\n(Affects EVBETIX Name, EVBETIX Path and BACnet name)" + ids + errors);
                dbCfgOk = false;
            }

            // Same layout for BACnet property values, labelled as object ids.
            if (QueryHexBACnetProperty() && hexBACnetProperty.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexBACnetProperty)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nObject Ids: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid property value (XML invalid) in the following BACnet object(s):" +
                    ids + errors);
                dbCfgOk = false;
            }

            // QueryRS485Ports refills binds, and the alarm-trigger check above has already used
            // the earlier contents. Here Target is the port and Subject the object that uses it.
            if (QueryRS485Ports())
            {
                // Linq grouping and aggregation
                var port = from i in binds
                           group i.Subject by i.Target into g
                           select g;

                foreach (var item in port)
                {
                    // A port used by one object is fine. Each port used by two or more objects
                    // gets its own separate error.
                    if (item.Count() > 1)
                    {
                        var errors = "";
                        foreach (var error in item)
                        {
                            // The first object starts the text without a leading newline, so for
                            // port "COM1" with objects A and B the text is "    - Object: A\n    -
                            // Object: B".
                            if (errors == "")
                                errors = "    - Object: " + error;
                            else
                                errors = errors + "\n    - Object: " + error;
                        }

                        AddError("*** configuration issue *** (QC#31280)\nIssue: Upgrade failure or WorkStation crash\nCause: The same RS485 port is configured for more than one object:\n  - Port: " + item.Key + "\n" + errors);
                        dbCfgOk = false;
                    }
                }
            }

            // Same id and path layout as the other hex checks, applied to alarm message text.
            if (QueryHexAlarmMessage() && hexAlarmMessage.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexAlarmMessage)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nIds: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid value in the following alarm message(s):" + ids + errors);
                dbCfgOk = false;
            }

            // Same layout for state text values.
            if (QueryHexStateText() && hexStateText.Count() > 0)
            {
                var errors = "";
                var ids = "";
                foreach (var item in hexStateText)
                {
                    ids = ids + item.ObjectInstanceId.ToString() + ",";
                    errors = errors + "\nPath: " + item.Path;
                    errors = errors + "\n  - Error: " + item.Value;
                }
                ids = "\nProperty Ids: " + ids.Trim(',', '*', '.');

                AddError("*** configuration issue ***\nIssue: Upgrade failure or WorkStation crash\nCause: Invalid property value (XML invalid) in the following object(s)" +
                    ids + errors);
                dbCfgOk = false;
            }

            // Unlike the other version gates, this one runs only for major version 2 and later.
            if (xbk.ServerVersionMajor >= 2)
                if (QueryCustomEnumUpperCase() && CustomEnumUpperCase.Count() > 0)
                {
                    var errors = "";
                    var ids = "";
                    foreach (var item in CustomEnumUpperCase)
                    {
                        ids = ids + item.Id.ToString() + ",";
                        errors = errors + "\nName: " + item.Name;
                    }
                    ids = "\nProperty Ids: " + ids.Trim(',', '*', '.');

                    AddError("*** configuration issue *** (QC#36003,QC#37816,QC#38023)\nIssue: Possible upgrade failure\nCause: Custom enumerations containing upper case letters in the following properties" +
                        ids + errors);
                    dbCfgOk = false;
                }

            // Each entry lists path, object type and property id on separate lines, with no id
            // summary line.
            if (QueryInvalidDataType() && InvalidDataType.Count() > 0)
            {
                var errors = "";
                foreach (var item in InvalidDataType)
                {
                    errors = errors + "\nName: " + item.Path + "\n - Object type: " + item.TypeName + "\n - Property id: " + item.Id.ToString();
                }

                AddError("*** configuration issue *** (QC#39217)\nIssue: Possible upgrade or restore failure\nCause: Invalid datatype defined in the following properties" +
                    errors);
                dbCfgOk = false;
            }

            // Lists each Xenta that appears in more than one Xenta group, one path per line.
            if (QueryXentaGroupCount() && XentaGroupCount.Count() > 0)
            {
                var errors = "";
                foreach (var item in XentaGroupCount)
                {
                    errors = errors + "\n" + item.Path;
                }

                AddError("*** configuration issue ***\nIssue: Xenta commissioning error, and Xenta group editor crash\nCause: The following Xenta(s) defined more than once in the Xenta groups" + errors);
                dbCfgOk = false;
            }

            // Lists each Xenta that has an IO module index in use more than once, together with
            // the repeated index.
            if (QueryXentaIOIndexCount() && XentaIOIndexCount.Count() > 0)
            {
                var errors = "";
                foreach (var item in XentaIOIndexCount)
                {
                    // Path.GetDirectoryName is applied twice to drop the last two segments. On
                    // Windows it returns backslashes, which are turned back into '/'. For example
                    // "/ES/Lon/Xenta1/IO/Module" becomes "/ES/Lon/Xenta1".
                    var xentaPath = Path.GetDirectoryName(Path.GetDirectoryName(item.Path).ToString()).ToString().Replace("\\", "/");
                    errors = errors + "\n" + xentaPath + "\n - IO module index " + item.IntValue.ToString();
                }

                AddError("*** configuration issue *** (QC#41619)\nIssue: Xenta commissioning error, and WorkStation crash\nCause: The following Xenta(s) has the same IO module index used more than once" + errors);
                dbCfgOk = false;
            }

            // Lists groups whose workspace references are invalid; the message ties this to a
            // specific login error.
            if (QueryGroupInvalidWorkspace() && GroupInvalidWorkspace.Count() > 0)
            {
                var errors = "";
                foreach (var item in GroupInvalidWorkspace)
                {
                    errors = errors + "\n" + item;
                }

                AddError("*** configuration issue *** (QC#41791)\nIssue: Login error with 'Service Not Supported' message\nCause: The following group(s) have invalid workspace references" + errors);
                dbCfgOk = false;
            }

            // Each invalid alarm filter is shown with its path and its filter text.
            if (QueryEventFilterText() && EventFilterText.Count() > 0)
            {
                var errors = "";
                foreach (var item in EventFilterText)
                {
                    errors = errors + "\n" + item.Path + " - Filter: " + item.StringValue;
                }

                AddError("*** configuration issue *** (QC#44106)\nIssue: Server crash following upgrade to EBO 2.0 or later\nCause: The following alarm filters are invalid" + errors);
                dbCfgOk = false;
            }

            // This is the only check that fullCheck turns off, and it applies only when ServerType
            // starts with "AS". The braceless if gates just the nested if below.
            if (fullCheck && xbk.ServerType.StartsWith("AS"))
                if (QueryServerGUIDMismatch() && serverGUIDMismatch)
                {
                    AddError("*** possible configuration issue ***\nIssue: Servers may go offline or detach by themselves" +
                    "\nCause: Mismatch between server GUID known to the ES and the actual server GUID. The server has been restored with new ID's but with the same name and IP address" +
                    "\nFix: Detach the server, and attach it again with the same name");
                    dbCfgOk = false;
                }



            // The checks above only ever clear dbCfgOk; the value returned is the separate dbOk
            // field, left as it was.
            return dbOk;
        }
    }
}
