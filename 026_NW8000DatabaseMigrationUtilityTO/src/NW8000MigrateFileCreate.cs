using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion {
    /// Class to create Migration Xml files for Nw8000 to SE8000 Migration.
    public class NW8000MigrateFileCreate:IDisposable {        
        /// <summary>
        /// The order of these values is matched index for index against tabValue, so reordering
        /// either list changes which builder a section uses.
        /// </summary>
        private enum Steps {
            selStart,selParameters, selInputConfig, selInputRef, selCommand, selEMSInput, selControlVal,
            selControlCfg, selSetpoint, selSetReset, selOutput, selSelfTune, selDigitalIn, selAnalogIn,
            selRelayOut, selWindowVal, selAnalogOut, selDigitalOut, selBasic, selScheduleRef
        }
        /// <summary>
        /// Sixteen entries, indexed 0..15 by the folded digital unit code.
        /// </summary>
        private string[] outDigitalUnits = { "nw8000.pt.DvUnits", "nw8000.pt.DvUnitsNrmAlm", "nw8000.pt.DvUnitsAlmNrm",
          "nw8000.pt.DvUnitsNrmHi", "nw8000.pt.DvUnitsHiNrm", "nw8000.pt.DvUnitsNormLo", "nw8000.pt.DvUnitsLoNrm", 
          "nw8000.pt.DvUnitsLoHi", "nw8000.pt.DvUnitsHiLo", "nw8000.pt.DvUnitsOpnCl", "nw8000.pt.DvUnitsClOpn",
          "nw8000.pt.DvUnitsNrmFa", "nw8000.pt.DvUnitsFaNrm", "nw8000.pt.DvUnitsSumWn", "nw8000.pt.DvUnitsWnSum",
          "nw8000.pt.DvUnitsUnocOc"
        };
        /// <summary>
        /// Indexed directly by IntUnits; only indices 0..13 are read.
        /// </summary>
        private string[] outAnalogueUnits = { "0x200001", "0x280003", "0x280001", "0x320001", "0x3210001", "0x2E0007", "0x2E0006", 
          "0x0F0004", "0x230005", "0xF0008", "0x30a0002", "0x210005", "0x2E0005", "0x010001", "0x010001"
        };
        /// <summary>
        /// Entry order must match the Steps enum exactly. The index found for a TAB row's NSPName
        /// is used directly as a Steps value.
        /// </summary>
        private string[] tabValue = { "Start", "Parameters", "Input Configuration", "Inputs", "Command Inputs", "EMS Inputs", "Control Values",
          "Controller Configuration", "Setpoints", "Setpoint Reset", "Outputs", "Self Tune Values", "Digital Inputs", "Analog Inputs",
          "Relay Outputs", "Window Values", "Analog Outputs", "Digital Outputs", "Basic", "Schedule Reference"
        };
        private string[] NetworkItems = { "AI", "AO", "DI", "DO", "ZONE2", "PEM1", "FLO2", "MN", "SGRP2", "LIM", "RLCM",
                                        "SGCM", "MNFLO", "VVBOX", "AI", "AO", "DI", "DO", "PULSE", "MOMEN" };
        private string[] NetworkASD = {"ZONE2", "PEM1", "FLO2", "MN", "MNFLO", "SGRP2", "LIM"};
        private string[] NetworkGCS = { "AI", "DI", "AO", "DO", "VVBOX", "PULSE", "MOMEN" };
        private string[] NetworkLCM = { "RLCM", "SGCM" };
        /// <summary>
        /// Written into slot 8 to mark a value as a link to another object.
        /// </summary>
        private const string USE_REFERENCE = "-12";
        private const int VALID_ANALOG_UNIT = 14;
        private const int BASE_ANALOG_UNIT = 0;
        private const int TEST_DIGITAL_UNIT = 300;
        private const int BASE_DIGITAL_UNIT = 0;
        private const int VALID_DIGITAL_UNIT = 15;
        private const int OFFSET_DIGITAL_UNIT = 32;
        private const string baseTypeName = "NETWORK 8000 Interface";
        private const string baseFolderType = "~/NETWORK 8000 Interface/";
        private const string baseApplicationFolder = "~/NETWORK 8000 Interface/Application/";
        private NW8000XmlWriter MigrateFile;
        
        /// Creates and populates a Migration Xml file
        /// <param name="nw8Data">The collection of nw8000 database data tables</param>
        /// <param name="fileName">The name of the migration file to create</param>
        /// <param name="headValues">Nw8000NS Header Information from opened B&E file and System</param>
        /// <returns>Success of File creation</returns>
        public bool CreateMigrateFile(Collection<DataTable> nw8Data, string fileName, NW8000HeaderInformation headValues) {
            // A new writer is created on every call; Dispose releases only the most recent one.
            MigrateFile = new NW8000XmlWriter();
            var state = MigrateFile.CreateFile(fileName);
            if (state) {
                var nwFolders = new[] { "Control", "Points", "Notification", "Schedules", "Trends", "ASD Network", "GCS Network", "LCM Network" };
                var folderCreate = false;
                MigrateFile.TORRIDORHeader(baseTypeName, headValues.GetTORRIDOR);
                MigrateFile.CreateTorridorName(headValues);
                MigrateFile.CreateBaseFolders(0);
                for (int i = 0; i < nwFolders.Length; i++) {
                    // Closes the folder opened on the previous pass before the next one is
                    // handled.
                    if (folderCreate) {
                        MigrateFile.CloseFolderObject();
                    }
                    folderCreate = false;
                    // Only the first five folders are opened here. The three network folders are
                    // opened in CheckAndSetCorrectFolder, and only when some table matches them.
                    if (i < 5) {
                        MigrateFile.CreateFolderObject(nwFolders[i]);
                        folderCreate = true;
                    }
                    CreateObjectsByFolder(nwFolders[i], nw8Data, folderCreate, baseFolderType);
                }
                // Closes whatever folder the last pass left open, then unwinds the remaining
                // levels in turn.
                if (folderCreate) {
                    MigrateFile.CloseFolderObject();
                }
                MigrateFile.CloseFolderObject();
                MigrateFile.ClosePropertyGroup();
                MigrateFile.CloseFile();
            }
            return state;
        }

        /// Creates the User Object for a given folder
        /// <param name="currentFolderSelected">Folder to process Current options are
        /// ("Control", "Points", "Notification", "Schedules", "Trends", "ASD Network", "GCS Network","LCM Network")</param>
        /// <param name="nw8Data">Collection of Nw8 Database Tables</param>
        /// <param name="folderObject">Current open Folder</param>
        /// <param name="locPath">Link path based on Folders</param>
        private void CreateObjectsByFolder(string currentFolderSelected, Collection<DataTable> nw8Data, bool folderObject, string locPath) {
            var usingFolders = new UsingFolders {
                RelativeLink = "~/NETWORK 8000 Interface/Application/",
                networkRelativeLink = "~/NETWORK 8000 Interface/",
                applicationFolder = true
            };
            foreach (var dt in nw8Data) {
                if (dt.Rows.Count > 0) {
                    var firstItem = true;
                    var closePg = true;
                    var objectSelect = 0;
                    var extSel = new[] { ".TLog", ".TLogSignalTriggered" };
                    // A table belongs to this folder when its first row's Folder value matches the
                    // folder name, ignoring case.
                    if (!Equals(dt.Rows[0]["Folder"], DBNull.Value) &&
                         string.Compare((string)dt.Rows[0]["Folder"],
                         currentFolderSelected, true, CultureInfo.CurrentCulture) == 0) {
                        // The returned flag is kept, so later matching tables in the same folder
                        // do not open the folder again.
                        folderObject = CheckAndSetCorrectFolder(folderObject, usingFolders, currentFolderSelected, locPath);
                        for (int j = 0; j < dt.Rows.Count; j++) {
                            var dataRow = dt.Rows[j];
                            if (firstItem) {
                                // The first row of each table is its header. If it is not marked
                                // for migration the whole table is skipped and no property group
                                // is opened, so none is closed.
                                if (!(bool)dataRow["Migrate"]) {
                                    closePg = false;
                                    break;
                                }
                                // Schedule tables are written entirely by NW8000Process.Schedule,
                                // not row by row here, and no property group is opened for them.
                                if (TestForSchedule(dataRow) || TestForOSSSchedule(dataRow)) {
                                    if (NW8000Process.Schedule != null && NW8000Process.Schedule.Migrate(nw8Data, dt, MigrateFile))
                                        closePg = false;
                                    closePg = false;
                                    break;
                                }
                                // Column lookups ignore case when names are unique, so NspType and
                                // NSPType read the same column. The "trend" test itself is
                                // case-sensitive.
                                if (((string)dataRow["NspType"]).Contains("trend")) { // Special trend creation
                                    // IntValue selects the suffix: 0 gives ".TLog" and 1 gives
                                    // ".TLogSignalTriggered". Any other value throws
                                    // IndexOutOfRangeException.
                                    var trendObj = ((string)dataRow["NSPType"]) + extSel[(int)dataRow["IntValue"]];
                                    string[] trendInfo = {trendObj, "Trend:" + (string)dataRow["NSPName"], (string)dataRow["StrValue"], "TrendLog.gif"};
                                    MigrateFile.CreateObject(trendInfo);
                                } else {
                                    string link = locPath + "/" + (string)dataRow["NspType"] + ":" + (string)dataRow["NspName"];
                                    string[] createPropValues = { (string)dataRow["NSPType"], (string)dataRow["NSPName"], link };
                                    MigrateFile.CreatePropertyGroup(createPropValues, 1);
                                }
                                objectSelect = 0;
                                firstItem = false;
                            } else if ((bool)dataRow["Migrate"]) {
                                string[] items = new string[12];
                                // Only rows with no Results1, Results1 mentioning Units, or
                                // NW8Name SAINP or INPX are written. Any other row of the table
                                // produces nothing.
                                if (Equals(dataRow["Results1"], DBNull.Value)
                                 || ((string)dataRow["Results1"]).Contains("Units")
                                 || (string)dataRow["NW8Name"] == "SAINP"
                                 || (string)dataRow["NW8Name"] == "INPX") {
                                    // TAB rows start a new section. The index of the matching name
                                    // in tabValue becomes objectSelect, which must line up with
                                    // the Steps enum, and every row after it uses that step until
                                    // the next TAB row. If the name is not found, objectSelect
                                    // keeps its previous value.
                                    if (string.Compare((string)dataRow["NW8Name"], "TAB", true, CultureInfo.CurrentCulture) == 0) {
                                        for (int k = 0; k < tabValue.Length; k++) {
                                            if (string.Compare((string)dataRow["NSPName"], tabValue[k], true, CultureInfo.CurrentCulture) == 0) {
                                                objectSelect = k;
                                                k = tabValue.Length;
                                            }
                                        }
                                        items[0] = (string)dataRow["NW8Name"];
                                        items[1] = (string)dataRow["NSPName"];
                                    } else {
                                        items[11] = (string)dataRow["NW8Name"];
                                        string[] refout;
                                        var cont = BuildReportUsingObjectSelect(dataRow, objectSelect, items, usingFolders, out refout);
                                        // Some builders return a new array, so the reassignment is
                                        // required. NW8Name placed in slot 11 above survives only
                                        // in the default branch; the other branches put NW8Type
                                        // there.
                                        items = refout;
                                        if (cont)
                                            continue;
                                    }
                                    // Checked only after the builders have run, because
                                    // OutputOrBasicObjects and CheckAndSetSetpointTypes can clear
                                    // UseXML on this same row to suppress its element.
                                    if ((bool)dataRow["UseXML"]) {
                                        MigrateFile.CreateElements(items, ((string)dataRow["VType"]).StartsWith("IN"));
                                    }
                                }
                            }
                        }
                        if (closePg) {
                            MigrateFile.ClosePropertyGroup();
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Decides for values to pass to the NW8000XmlWriter.CreateElements function
        /// </summary>
        /// <param name="dr">DataRow from NspLib table</param>
        /// <param name="objectSelect">Which item to process based on the Step Enum</param>
        /// <param name="items">Option values to send to Creation</param>
        /// <param name="usingFolders">Connection to relative link values</param>
        /// <param name="itemsOut">Values to send to Creation</param>
        /// <returns>true if the row is to be skipped</returns>
        private bool BuildReportUsingObjectSelect(DataRow dr, int objectSelect, string[] items,
                                                  UsingFolders usingFolders, out string[] itemsOut) {
            var result = false;
            // Steps without a case here (Start, Parameters, Control Values, Controller
            // Configuration, Setpoint Reset, Self Tune, Relay Outputs, Window Values, Digital
            // Outputs) take the default branch.
            switch (objectSelect) {
                case (int)Steps.selInputConfig:     // Inside Group, conduct Input Configuration
                case (int)Steps.selInputRef:        // Inside Group, conduct Inputs References
                case (int)Steps.selCommand:         // Inside Group, conduct InputsReference - Command type
                case (int)Steps.selEMSInput:        // Inside Group, conduct InputsReference - EMS type
                case (int)Steps.selDigitalIn:       // Inside Group, conduct Digital Inputs
                case (int)Steps.selAnalogIn:        // Inside Group, conduct Analog Inputs
                case (int)Steps.selScheduleRef:     // Inside Group, Schedule Ref values Off, Network
                    items = CheckAndSetInputTypes(dr, usingFolders.networkRelativeLink, usingFolders.RelativeLink);
                    // An empty name in slot 0 means the builder produced nothing to write, so the
                    // row is skipped.
                    if (string.IsNullOrEmpty(items[0])) {
                        result = true;
                    }
                    break;
                case (int)Steps.selOutput:          // Within Output Object Attribute Values
                case (int)Steps.selAnalogOut:
                case (int)Steps.selBasic:
                    items = OutputOrBasicObjects(dr);
                    break;
                case (int)Steps.selSetpoint:        // Within Setpoint Object Attribute Values
                    items = CheckAndSetSetpointTypes(dr);
                    // Only MNFLO setpoints fill slot 0; any other type returns an empty slot 0 and
                    // is skipped.
                    if (string.IsNullOrEmpty(items[0])) {
                        result = true;
                    }
                    break;
                default:
                    // Slot 8 starts empty; the network lookup may later set it to USE_REFERENCE.
                    items[8] = "";
                    // Must run before ProcessForInitialNotNull, which reads the masked IntValue.
                    ProcessForGcsAd(dr);
                    result = ProcessForInitialNotNull(items, dr, usingFolders);
                    if (!Equals(dr["NSPAttribName"], DBNull.Value)) {
                        items[1] = (string)dr["NSPAttribName"];
                    } else {
                        items[1] = " ";
                    }
                    items[0] = (string)dr["NSPName"];
                    items[4] = "0";
                    break;
            }
            itemsOut = items;
            return result;
        }
        /// <summary>
        /// Process the IntValue from a direction other than the use of OutputOrBasicObjects
        /// <param name="items">Selected data elements</param>
        /// <param name="dr">The database row source</param>
        /// <param name="usingFolders">Connection to relative link values</param>
        /// </summary>
        /// <returns>false unless continue required</returns>
        private bool ProcessForInitialNotNull(string[] items, DataRow dr, UsingFolders usingFolders) {
            var result = false;
            if (!Equals(dr["IntValue"], DBNull.Value)) {
                // IntValue -1 means the text in StrValue carries the value. Any other number is
                // taken as the value itself. A null IntValue writes a single space.
                if ((int)dr["IntValue"] == -1) {
                    result = MoveTheStrValueToThisCreation(items, dr, usingFolders);
                } else {         	// No Capture Units
                    MigrateCaptureUnits(items, dr);
                }
                items[4] = "0";
            } else {
                items[2] = " ";
            }
            return result;
        }
        /// <summary>
        /// If GcsAd keep only the lower 5 bits unless "Virtual"
        /// </summary>
        /// <param name="dr">GcsAd table row</param>
        private void ProcessForGcsAd(DataRow dr) {
            // Writes the masked address back into the row, so later reads of IntValue see it. For
            // example 37 & 31 = 5. A value of -1 is left as is so it still takes the StrValue
            // path.
            if ((string)dr["NSPName"] == "GcsAd") {
                var addr = (int)dr["IntValue"];
                if (addr != -1) {
                    addr = addr & 31;
                    dr["IntValue"] = addr;
                }
            }
        }
        /// <summary>
        /// Capture units on the Integer value when there is no sting entry for the item.
        /// </summary>
        /// <param name="items">Selected data elements</param>
        /// <param name="dr">Database row with the entry</param>
        private void MigrateCaptureUnits(string[] items, DataRow dr) {
            // "English" is tested first, so text containing both words yields "1". "Metric" alone
            // yields "2".
            if(((string)dr["StrValue"]).Contains("English") ||
                ((string)dr["StrValue"]).Contains("Metric")) {
                    items[2] = ((string)dr["StrValue"]).Contains("English") ? "1":"2";
                    items[3] = "0";
            } else {
                items[2] = string.Format(CultureInfo.CurrentCulture, "{0}", dr["IntValue"]);
                items[3] = "0";
            }
        }
        /// <summary>
        /// Moves the string value into the main line value unless Virtual, On or Off are the Value
        /// </summary>
        /// <param name="items">Migration Element value to send tos file</param>
        /// <param name="dr">Database Row used to move the data from the items</param>
        /// <param name="usingFolders">Set the values of the folders as required.</param>
        private bool MoveTheStrValueToThisCreation(string[] items, DataRow dr, UsingFolders usingFolders)
        {
            var result = false;
            // The order of these tests matters. "Off" is taken literally only when NW8Name is not
            // SAINP; for SAINP it falls through to the network lookup, which skips the row.
            if (string.Compare((string)dr["StrValue"], "Virtual", true, CultureInfo.CurrentCulture) == 0) {
                items[2] = "255";
            } else if (string.Compare((string)dr["StrValue"], "On", true, CultureInfo.CurrentCulture) == 0) {
                items[2] = "1";
            } else if(string.Compare((string)dr["StrValue"],"Off", true, CultureInfo.CurrentCulture) == 0 &&
                                        String.Compare((string)dr["NW8Name"],"SAINP",true, CultureInfo.CurrentCulture) != 0) {
                items[2] = "0";
            } else if(String.Compare((string)dr["NW8Name"], "SAINP", true, CultureInfo.CurrentCulture) == 0 ||
                string.Compare((string)dr["NW8Name"], "ENABL", true, CultureInfo.CurrentCulture) == 0 ||
                string.Compare((string)dr["NW8Name"], "INPX", true, CultureInfo.CurrentCulture) == 0) {
                bool causeContinue;
                CheckForNetworkAndCollectInfo(dr, items, usingFolders, out causeContinue);
                result = causeContinue;
            } else if ((string)dr["NSPName"] == "GcsAd") {
                items[2] = null;
            } else {
                items[2] = (string)dr["StrValue"];
            }
            // An empty or null value sets flag slot 3 to "1", unless the row is already being
            // skipped.
            if (!result && (items[2] == null || items[2].Length < 1)) {
                items[3] = "1";
            } else {
                items[3] = "0";
            }
            return result;
        }
        /// <summary>
        /// Find network information and collect it, or set to ignore.
        /// </summary>
        /// <param name="dr">Data row with current info in it</param>
        /// <param name="items">values need for file processing</param>
        /// <param name="usingFolders">set current folder values</param>
        /// <param name="causeContinue">return contine if you get in a loop</param>
        private void CheckForNetworkAndCollectInfo(DataRow dr, string[] items, UsingFolders usingFolders,
                                                   out bool causeContinue) {
            causeContinue = false;
            // A value naming a network is rooted at the interface folder. Other values are rooted
            // at the Application folder. Both mark slot 8 as a reference.
            if (((string)dr["StrValue"]).Contains("Network")) {
                items[2] = usingFolders.networkRelativeLink + (string)dr["StrValue"];
            } else {
                // Skips the row for "NA" (length below 3 and containing NA), for values shorter
                // than two characters (including empty), or for "Off" in any case.
                if ((((string)dr["StrValue"]).Contains("NA") &&
                     ((string)dr["StrValue"]).Length < 3) ||
                    ((((string)dr["StrValue"]).Length < 2) ||
                    String.Compare((string)dr["StrValue"], "Off", true, CultureInfo.CurrentCulture) == 0)) {
                    causeContinue = true;
                    return;
                }
                items[2] = usingFolders.RelativeLink + (string)dr["StrValue"];
            }
            items[8] = USE_REFERENCE;
        }
        /// <summary>
        /// Check if the folder is open, if not set and open the correct folder.
        /// </summary>
        /// <param name="folderObject">Whether folder is open or not</param>
        /// <param name="usingFolders">Folder path to select</param>
        /// <param name="currentFolderSelected">Folder to process</param>
        /// <param name="locPath">Folder link to process</param>
        /// <returns>return folder status</returns>
        private bool CheckAndSetCorrectFolder(bool folderObject, UsingFolders usingFolders, 
                                              string currentFolderSelected, string locPath) {
            // Opens the folder only when none is open for this name. On the first call it closes
            // one folder level before creating the new one, and records that it did so in
            // applicationFolder.
            if (!folderObject) {
                usingFolders.RelativeLink = "~/NETWORK 8000 Interface/Application/";
                usingFolders.networkRelativeLink = "~/NETWORK 8000 Interface/";
                if (usingFolders.applicationFolder) {
                    MigrateFile.CloseFolderObject();
                    usingFolders.applicationFolder = false;
                }
                string[] s = {currentFolderSelected, locPath};
                MigrateFile.CreateFolderObject(s[0]);
                folderObject = true;
            }
            return folderObject;
        }
        /// <summary>
        /// Parse and Return the settings for Setpoint Types
        /// </summary>
        /// <param name="dr">database row</param>
        /// <returns>Item string for file write</returns>
        private string[] CheckAndSetSetpointTypes(DataRow dr) {
            var items = new string[12];
            items[11] = (string)dr["NW8Type"];
            if (items[11] == "MNFLO") {
                // Needs non-empty unit text and a non-negative unit code. Otherwise the row's
                // UseXML is cleared so nothing is written for it.
                if (!Equals(dr["StrUnits"], DBNull.Value) && ((string)dr["StrUnits"]).Length > 0
                        && (int)dr["IntUnits"] >= 0) {
                    items[3] = "1";
                    items = CaptureAndReportOnUnits(dr, items);
                    if (!string.IsNullOrEmpty(dr["NSPAttribName"] as string)) {
                        items[1] = (string)dr["NSPAttribName"];
                    } else {
                        items[1] = " ";
                    }
                    items[0] = (string)dr["NSPName"];
                } else {
                    dr["UseXML"] = false;
                }
            }
            return items;
        }
        /// <summary>
        /// Capture and report on units
        /// </summary>
        /// <param name="dr">database row</param>
        /// <param name="items">string elements to update</param>
        private string[] CaptureAndReportOnUnits(DataRow dr, string[] items) {
            if (string.Compare((string)dr["VType"], "OUT_DV", true, CultureInfo.CurrentCulture) == 0) {
                var unit = (int)dr["IntUnits"];
                // Digital units are folded into the 0..15 range of outDigitalUnits: 300 becomes 0,
                // values above 15 drop by 32, and anything negative becomes 0. For example 33
                // becomes 1, and 20 becomes -12 and then 0.
                if (unit == TEST_DIGITAL_UNIT) {
                    unit = BASE_DIGITAL_UNIT;
                }
                if (unit > VALID_DIGITAL_UNIT) {
                    unit -= OFFSET_DIGITAL_UNIT;
                }
                if (unit < 0) {
                    unit = BASE_DIGITAL_UNIT;
                }
                items[9] = outDigitalUnits[unit];
                items[10] = "8";
            } else {
                // Only indices 0..13 of outAnalogueUnits are used. Callers reach here only with
                // IntUnits >= 0, so the lower bound is already met. Any higher unit gets an empty
                // unit string.
                if ((int)dr["IntUnits"] < VALID_ANALOG_UNIT) {
                    items[9] = outAnalogueUnits[(int)dr["IntUnits"]];
                } else {
                    items[9]  = "";
                }
                items[10] = "7";
            }
            return items;
        }
        /// <summary>
        /// Check and set the input types
        /// </summary>
        /// <param name="dr">database row</param>
        /// <param name="networkRelativeLink">Link to the network folders</param>
        /// <param name="RelativeLink">Link to the application folders</param>
        /// <returns>Items for input types</returns>
        private string[] CheckAndSetInputTypes(DataRow dr, string networkRelativeLink, string RelativeLink) {
            var items = new string[12];
            items[11] = (string)dr["NW8Type"];
            // A row left at its default returns an array with an empty slot 0, which makes the
            // caller skip it.
            if (!SetToDefault(dr)) {
                if ((bool)dr["Override"]) {
                    // These are exact, case-sensitive matches: "Virtual" gives 255, "On" gives 1,
                    // "Off" gives 0, and any other text passes through unchanged.
                    items[2] = ((string)dr["StrValue"]) == "Virtual" ? "255" :
                        ((string)dr["StrValue"]) == "On" ? "1" :
                        ((string)dr["StrValue"]) == "Off" ? "0" : (string)dr["StrValue"];
                    // RLCM points take the "Val" suffix; every other type takes "Par".
                    if(((string)dr["NW8Type"]).Contains("RLCM")) {	// Only needed for RLCM names
                        items[0] = (string)dr["NSPName"] + "Val";
                    } else {
                        items[0] = (string)dr["NSPName"] + "Par";
                        if(((string)dr["NW8Type"]).Contains("MNFLO")) { 		// Get Attribute units
							items[5] = (string)dr["NSPName"] + "Par";
                            if((string)dr["VType"] == "IN_AI" ||
                                (string)dr["VType"] == "OUT_AV") {
                                int unit = (int)dr["IntUnits"];
                                items[4] = "1";
                                if(unit >= BASE_ANALOG_UNIT && unit < VALID_ANALOG_UNIT) { // Valid New Units
                                    items[9] = outAnalogueUnits[unit];
                                    items[10] = "7";
                                }
                            }
						}
                    }
                    items[1] = (string)dr["NSPAttribName"];
                    items[3] = "0";
                    items[4] = "0";
                } else {
                    // FOUR CONDITIONS
                    // Digital Input with NA Override
                    // Analog Input with NA override
                    // Digital Input with Off/On override
                    // Analog Input with set-point override
                    if (SetToDefault(dr)) {
                        items[2] = "";
                        items[3] = "1";
                    } else {
                        // NA on anything but a digital input writes an empty value and sets the
                        // flag in slot 3 to "1".
                        if ((string)dr["StrValue"] == "NA" && (string)dr["VType"] != "IN_DI") {
                            items[2] = "";
                            items[3] = "1";
                        } else {
                            // Only the part before the first "/" decides the link root. For
                            // example "AHU1/SAT" becomes "~/NETWORK 8000
                            // Interface/Application/AHU1/SAT". A first part containing "NA" leaves
                            // the value unset.
                            string[] driText = ((string)dr["StrValue"]).Split("/".ToCharArray());
                            if (driText[0].Contains("Network")) {
                                items[2] = networkRelativeLink + (string)dr["StrValue"];
                            } else if (!driText[0].Contains("NA")) {
                                items[2] = RelativeLink + (string)dr["StrValue"];
                            }
                            items[3] = "0";
                        }
                    }
                    items[1] = (string)dr["NSPAttribName"];
                    // NUL and space padding is trimmed before matching the value type.
                    switch (((string)dr["VType"]).Trim("\0 ".ToCharArray())) {
                        case "D_VAL":
                        case "A_VAL":
                            items[0] = (string)dr["NSPName"];
                            break;
                        case "A_REF":
                        case "D_REF":
                            items[0] = (string)dr["NSPName"];
                            items[8] = USE_REFERENCE;
                            items[4] = "0";
                            break;
                        case "IN_AI":
                            items[0] = (string)dr["NSPName"] + "Ref";
                            items[7] = "-4";
                            items[5] = ((string)dr["NSPName"] + "Par");
							items[6] = (string)dr["NSPAttribName"];
                            var unit = (int)dr["IntUnits"];
                            items[4] = "1";
                            items[8] = USE_REFERENCE;
                            if (unit >= BASE_ANALOG_UNIT && unit < VALID_ANALOG_UNIT) { // unit is analog
                                items[9] = outAnalogueUnits[unit];
                                items[10] = "7";
                            }
                            break;
                        case "IN_DI": // Only this type in this area is affected by Off/On if NA
                            items[0] = (string)dr["NSPName"] + "Ref";
                            if (string.Compare((string)dr["StrValue"], "On", true, CultureInfo.CurrentCulture) == 0) {
                                items[2] = "1";
                            } else if (string.Compare((string)dr["StrValue"], "Off", true, CultureInfo.CurrentCulture) == 0) {
                                items[2] = "0";
                            }
							items[5] = ((string)dr["NSPName"] + "Par");
							items[6] = (string)dr["NSPAttribName"];
                            unit = (int)dr["IntUnits"];
                            items[4] = "1";
                            items[8] = USE_REFERENCE;
                            // A negative unit leaves no unit entries (slots 9 and 10) for this
                            // digital input.
                            if (unit < 0) {
                                break;
                            }
                            // Same digital unit folding as ConfigureDigitalOutputUnits: 300
                            // becomes 0, above 15 subtract 32, then clamp at 0.
                            if (unit == TEST_DIGITAL_UNIT) {
                                unit = BASE_DIGITAL_UNIT;
                            }
                            if (unit > VALID_DIGITAL_UNIT) {
                                unit -= OFFSET_DIGITAL_UNIT;
                            }
                            if (unit < 0) {
                                unit = BASE_DIGITAL_UNIT;
                            }
                            items[9] = outDigitalUnits[unit];
                            items[10] = "8";
                            break;
                        default:
                            items[0] = (string)dr["NSPName"] + "Ref";
                            // NA on a digital input gets "-1" instead of "-4", per the existing
                            // RLCM note.
                            if ((string)dr["StrValue"] == "NA" && (string)dr["VType"] == "IN_DI") {
                                items[7] = "-1"; // RLCM Setting works for digital RLCM's which only set Operation if the setpoint is set.
                                                 // In this condition assume need setting and use if it happens to be enums.
                            } else {
                                items[7] = "-4";
                            }
                            items[5] = ((string)dr["NSPName"] + "Par");
                            items[6] = (string)dr["NSPAttribName"];
                            items[8] = "0";
                            if ((string)dr["VType"] == "IN_DI") {
                                 items[8] = USE_REFERENCE;
                            }
                            break;
                    }
                }
            }
            return items;
        }
		/// <summary>
        /// Process Output Or Basic Objects from NW8000 to "Net Man"
        /// </summary>
        /// <param name="dr">database row</param>
        /// <returns>Item string for file write</returns>
        private string[] OutputOrBasicObjects(DataRow dr) {
            var items = new string[12];
			items[11] = (string)dr["NW8Type"];
            // Same unit precondition as the setpoint builder. Failing rows have UseXML cleared
            // rather than being skipped.
            if(!Equals(dr["StrUnits"],DBNull.Value) && ((string)dr["StrUnits"]).Length > 0
                    && (int)dr["IntUnits"] >= 0) {
                items[3] = "1";
                // Force special types
                if (string.Compare((string)dr["VType"],"OUT_DV", true,CultureInfo.CurrentCulture) == 0) {
                    ConfigureDigitalOutputUnits(dr, items);
                } else {
                    // The >= 0 check at the top of this branch keeps the index non-negative. Units
                    // of 14 and above get an empty unit string.
                    if ((int)dr["IntUnits"] < VALID_ANALOG_UNIT) {
                        items[9] = outAnalogueUnits[(int)dr["IntUnits"]];
                    } else {
                        items[9] = "";
                    }
                    items[10] = "7";
                }
                if (!string.IsNullOrEmpty(dr["NSPAttribName"] as string)) {
                    items[1] = (string)dr["NSPAttribName"];
                } else {
                    items[1] = " ";
                }
                items[0] = (string)dr["NSPName"];
            } else {
                dr["UseXML"] = false;
            }
            return items;
        }
        /// <summary>
        /// Configure Digital Output Units
        /// </summary>
        /// <param name="dr">database row</param>
        /// <param name="items">string elements to update</param>
        private void ConfigureDigitalOutputUnits(DataRow dr, string[] items) {
            // 300 maps to 0 and values above 15 drop by 32, so 40 becomes 8 and 20 is clamped to
            // 0.
            int unit = (int)dr["IntUnits"];
            if (unit == TEST_DIGITAL_UNIT) {
                unit = BASE_DIGITAL_UNIT;
            }
            if (unit > VALID_DIGITAL_UNIT) {
                unit -= OFFSET_DIGITAL_UNIT;
            }
            if (unit < 0) {
                unit = BASE_DIGITAL_UNIT;
            }
            items[9] = outDigitalUnits[unit];
            items[10] = "8";
        }
        /// <summary>
        /// Determine if the passed data set is default, and return successful
        /// </summary>
        private bool SetToDefault(DataRow dr) {
            var tag = "";
            var intVal = -1;
            if (!Equals(dr["DefStrVal"], DBNull.Value)) {
                tag = string.Format("{0}", dr["DefStrVal"]);
            }
            if (tag != null) {
                tag = tag.Trim("\0 ".ToCharArray());
            }
            if (!Equals(dr["DefValue"], DBNull.Value)) {
                intVal = (int)dr["DefValue"];
            }
            // A default is only considered when StrValue is "NA" or "NULL", and for IN_DI points
            // only when NspType is exactly "Sgcm". For other digital inputs an NA is kept as a
            // real override.
            if (((string) dr["StrValue"] == "NA" || (string) dr["StrValue"] == "NULL") && 
                  (((string) dr["VType"] != "IN_DI") || ((string) dr["NspType"] == "Sgcm"))) {
                // exception RLCM / SGCM digital needs non default override
            
                if (((!string.IsNullOrEmpty(tag) && tag.Length > 1 &&
                     string.Compare((string)dr["StrValue"], tag, true, CultureInfo.CurrentCulture) == 0)) 
                     || ((intVal != -1 && intVal == (int)dr["IntValue"]) ) ) {

                        return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Check the Network Name Type if a Poll return true.
        /// </summary>
        /// <param name="dr">database row</param>
        private bool TestForPollType(DataRow dr) {
            return ((string) dr["NW8Type"]).StartsWith("POLL",true,
                                                                      CultureInfo.CurrentCulture);
        }
        /// <summary>
        /// Test for network types based on the Folder Count
        /// </summary>
        /// <param name="folderCount">folder position</param>
        /// <param name="dt">datatable name</param>
        /// <returns>true if this is a network type</returns>
        private bool CheckNetworkItem(int folderCount, DataTable dt) {
            var isNetworkItem = false;
            // folderCount 5, 6 and 7 are the positions of "ASD Network", "GCS Network" and "LCM
            // Network" in the folder list of CreateMigrateFile.
            switch (folderCount) {
                case 5:
                    isNetworkItem = TestForASDNetwork(dt);
                    break;
                case 6:
                    isNetworkItem = TestForGCSNetwork(dt);
                    break;
                case 7:
                    isNetworkItem = TestForLCMNetwork(dt);
                    break;
                default:
                    isNetworkItem = TestNetworkItem(dt);
                    break;
            }
            return isNetworkItem;
        }
        /// <summary>
        /// Check if this is a network item
        /// </summary>
        /// <param name="dt">current item</param>
        private bool TestNetworkItem(DataTable dt) {
            bool result = false;
            // Table names have the form "Type:Name", and only the type before ":" is compared,
            // ignoring case.
            string[] search = dt.TableName.Split(":".ToCharArray());
            for (int i = 0; i < NetworkItems.Length; i++) {
                if (string.Compare(search[0], NetworkItems[i], true, CultureInfo.CurrentCulture) == 0) {
                    if (i < 4) {
                        var rows = dt.Select("VType = 'P_LPA_AD'");
                        foreach (DataRow dr in rows) {
                            if ((int)dr["IntValue"] != -1) {
                                result = true;
                            }
                        }
                    }
                    result = true;
                }
            }
            return result;
        }
        /// <summary>
        /// Test for the Local Control Module Network Types
        /// </summary>
        /// <param name="dt">data table reference</param>
        private bool TestForLCMNetwork(DataTable dt) {
            bool result = false;
            string[] search = dt.TableName.Split(":".ToCharArray());
            for(int i=0;i<NetworkLCM.Length;i++){
                if (string.Compare(search[0],NetworkLCM[i], true, CultureInfo.CurrentCulture)==0) {
                    result = true;
                }
            }
            return result;
        }
        /// <summary>
        /// Test for Graphical Communication Server Network Types
        /// </summary>
        /// <param name="dt">data table reference</param>
        private bool TestForGCSNetwork(DataTable dt) {
            bool result = false;
            string[] search = dt.TableName.Split(":".ToCharArray());
            for(int i=0;i<NetworkGCS.Length;i++){
                if (string.Compare(search[0],NetworkGCS[i], true, CultureInfo.CurrentCulture)==0) {
                    // The first four GCS types (AI, DI, AO, DO) count only when some P_LPA_AD row
                    // has an IntValue other than -1. The rest always count.
                    if (i < 4) {
                        result = CheckDataAndSetReturn(dt, result);
                    } else {
                        result = true;
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Check the passed Data Table for Data
        /// </summary>
        /// <param name="dt">Data Table</param>
        /// <param name="rValue">Return value from calling subroutine</param>
        /// <returns>return true if the referenced type is requested</returns>
        private bool CheckDataAndSetReturn(DataTable dt, bool rValue) {
            // Returns true as soon as any P_LPA_AD row has an IntValue other than -1. With no such
            // row the caller's value is returned unchanged.
            var selection = dt.Select("VType = 'P_LPA_AD'");
            foreach (var dr in selection) {
                if ((int)dr["IntValue"] != -1) {
                    rValue = true;
                }
            }
            return rValue;
        }
        /// <summary>
        /// Test for the Air Systems Delivery TORRIDOR NETWORK 8000 Types
        /// </summary>
        /// <param name="dt">data table reference</param>
        private bool TestForASDNetwork(DataTable dt) {
            bool result = false;
            string[] search = dt.TableName.Split(":".ToCharArray());
            for(int i=0;i<NetworkASD.Length;i++){
                if (string.Compare(search[0],NetworkASD[i], true, CultureInfo.CurrentCulture)==0) {
                    result = true;
                }
                    
            }
            return result;
        }
        /// <summary>
        /// Test for the OSS run in this schedule
        /// </summary>
        /// <param name="dr">data Row reference</param>
        private bool TestForOSSSchedule(DataRow dr) {
            // All three must hold: the table name contains "Schedule", NW8Type starts with "OSS"
            // in any case, and the Schedule flag is set.
            var test = dr.Table.TableName.Contains("Schedule") && ((string)dr["NW8Type"]).StartsWith("OSS", true, CultureInfo.CurrentCulture)
                && (bool)dr["Schedule"];
            return test;
        }
        /// <summary>
        /// If schedule is a holiday, weekly, calendar or Daily OSS, return
        /// true to fix schedule entries into Schedule.WeekSchedule.sda file.
        /// </summary>
        /// <param name="dr">Data Row from NspLib submitted earlier</param>
        private bool TestForSchedule(DataRow dr) {
            // Prefixes are matched ignoring case. An NSPType starting with Apt or Dpt excludes the
            // row even when NW8Type matches, for example "WeeklySched" with "AptX".
            var types = new[] { "Holi", "Week", "Calen", "Daily"};
            var exceptions = new[] { "Apt", "Dpt" };
            bool isScheduleType = false;
            for (int i = 0; i < types.Length; i++) {
                if (((string)dr["NW8Type"]).StartsWith(types[i], true, CultureInfo.CurrentCulture)) {
                    isScheduleType = true;
                    for (int j = 0; j < exceptions.Length; j++) {
                        if (((string) dr["NSPType"]).StartsWith(exceptions[j], true,
                                                                                       CultureInfo.CurrentCulture)) {
                            isScheduleType = false;
                        }
                    }
                }
            }
            return isScheduleType;
        }
        /// <summary>
        /// Internal class to hold relative link references to Networks in NW8000 tree
        /// </summary>
        internal class UsingFolders {
            /// <summary>
            /// Link roots for the current folder pass: the Application folder and the interface
            /// folder. applicationFolder records whether a folder level still has to be closed
            /// before the first network folder is opened.
            /// </summary>
            internal string RelativeLink;
            internal string networkRelativeLink;
            internal bool applicationFolder;
        }
        #region IDisposable Support
        /// <summary>
        /// Dispose the file if it is open.
        /// </summary>
        /// <param name="disposing">current file state</param>
        protected virtual void Dispose(bool disposing) 
        {
            // Only the writer is released; nothing else is held.
            if (disposing && MigrateFile != null)
            {
                MigrateFile.Dispose();
            }
        }
        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
