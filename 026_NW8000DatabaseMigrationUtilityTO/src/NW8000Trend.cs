/*
 * Renders each migrated trend block as nested HTML tables through the NW8000HTMLFile writer passed
 * to Report. CreateTrendReports pairs each table whose name starts with "TREND" with a migrated
 * table whose name starts with "Trend". For each pair it writes an anchored heading, the
 * logged-variable rows and an attribute table, filled in turn by ReportLogPoints,
 * ReportEnablePoints and ReportNW8000Settings, then any matching Invert block.
 * ReportNW8000Settings depends on two fields, trendMode and useStartStop, which the SMODE and
 * SSSTI rows set during the same walk, so later interval and start/stop rows print according to
 * them. Table names are split on ':' and their second part links a trend to its Invert table.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

//
// Originally included in the NW8000MigrationUtility class, this class is used to create the display
// of the trend logs in the NSP in the custom conversion tool.
//
namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    //
    // This class creates the display of the Trend logs in the NSP in the custom tool development.
    //
    internal class NW8000Trend
    {
        /// <summary>
        /// Writer set by Report; every helper writes through it, so Report must run before any of
        /// them.
        /// </summary>
        private NW8000HTMLFile OutFile;
        private string[] HeaderLine = new string[] { "Parameters", "Display Name", "Value", "Units", "Comments" };
        /// <summary>
        /// Four header cells; CreateTrendReports uses only the first two with its anchor, while
        /// ReportInvertObject passes all four.
        /// </summary>
        private string[] baseHeader = new string[] { "NETWORK 8000", "StruxureWare", "", "" };

        /// <summary>
        /// Column widths for the five-column Invert attribute rows, in the same order as
        /// HeaderLine.
        /// </summary>
        private int[] CW = new int[] { 100, 140, 160, 100, 240 };
        /// <summary>
        /// Passed to CreateTableGray alongside the header labels; the first two labels get a span
        /// of 2.
        /// </summary>
        private int[] colSpan = new int[] { 2, 2, 0, 0 };
        /// <summary>
        /// Widths for the four-cell Invert header row written from the first Invert row.
        /// </summary>
        private int[] CW4 = new int[] { 100, 140, 200, 300 };

        /// <summary>
        /// Heading of the per-trend attribute table; every attribute row uses TrendCW for its
        /// widths.
        /// </summary>
        private string[] TrendHeader = new string[] { "TREND BLOCK ATTRIBUTES", "BLOCK VALUE", "Display Name", "Value", "Comments" };
        private int[] TrendCW = new int[] { 130, 140, 80, 150, 190 };
        private int[] TrendCW2 = new int[] { 275, 430, 0, 0, 0 };
        /// <summary>
        /// Width for the single plain comment cell added in ReportNW8000Settings when there is no
        /// message.
        /// </summary>
        private int[] TrendCW3 = new int[] { 190, 0 };
        /// <summary>
        /// Widths for the four-cell logged-variable rows written above the attribute table.
        /// </summary>
        private int[] TrendCW4 = new int[] { 130, 140, 200, 220 };

        private string[] TrendLabelsOld = { "DESCR", "NOFIN", "SIZE", "LOGGINGTYPE", "INTERVAL", "INTERVAL", "INTERVAL", "STARTSIGNAL", "START", "STOP", "", "", "", "", "" };
        /// <summary>
        /// Parallel to NW800TrendItems: the label at an index is the display name for the NW8000
        /// item at the same index, so both arrays must keep the same length and order. Empty labels
        /// (TMODE and INTY1 to INTY4) produce rows with no display name and no value.
        /// </summary>
        private string[] TrendLabels = { "Description", "NOFIN", "Log records", "Type", "Interval", "Interval", "Interval", "Start variable", "START", "STOP", "", "", "", "", "" };
        /// <summary>
        /// Searched by GetTypeIndex; the index found selects the label from TrendLabels.
        /// </summary>
        private string[] NW800TrendItems = { "TITLE", "NOFIN", "SMPLS", "SMODE", "SRSEC", "SRMIN", "SRHRS", "SSSTI", "START", "STOP", "TMODE", "INTY1", "INTY2", "INTY3", "INTY4" };
        /// <summary>
        /// Display names used by position: 0 for ENABL, 1 for SAINP, 2 for logged variables, and 3
        /// or 4 for the trend type chosen by SetModeType.
        /// </summary>
        string[] displayItemsInNsp = { "Start variable", "Trigger variable", "Logged variable", "Variable Triggered Trend Log", "Interval Trend Log" };

        /// <summary>
        /// Sampling mode from the last SMODE row processed; it is a field, so it keeps its value
        /// across trends, and BuildTrendType uses it to print only the interval row that matches
        /// the mode (0 seconds, 1 minutes, 2 hours).
        /// </summary>
        private int trendMode;

        //
        // This function prepares the base reporting information for the trend data in the NW8000 program
        //  The Trends are ordered in the reports in the order specified, therefore, searching for the trends
        //  will take a bit longer.
        //
        //
        public bool Report(Collection<DataTable> Data, NW8000HTMLFile reporter, bool inLine)
        {
            // Setup the localized variables
            OutFile = reporter;

            // Create the output file
            return CreateTrendReports(inLine, Data);
        }

        //
        // Creates the trend reports from the to be migrated dataset
        private bool CreateTrendReports(bool inLine, Collection<DataTable> Blocks)
        {
            // Initial table heading
            Collection<DataTable> nTrend = new Collection<DataTable>();
            // Trend tables marked for migration; used only to check whether a match exists for
            // each TREND table.
            Collection<DataTable> nLocalTrend = new Collection<DataTable>();

            //
            // Identify and save all of the trends found
            foreach (DataTable dt in Blocks)
            {
                // The comparison is case sensitive, so "Trend" and "TREND" names fall into
                // separate lists; Rows[0] is only read for names beginning with "Trend".
                if (dt.TableName.StartsWith("Trend", false, CultureInfo.CurrentCulture) && (bool)(dt.Rows[0]["Migrate"]))
                {
                    nLocalTrend.Add(dt);
                }

                if (dt.TableName.StartsWith("TREND", false, CultureInfo.CurrentCulture))
                {
                    nTrend.Add(dt);
                }
            }

            // With no TREND tables nothing is written and inLine is returned unchanged.
            if (nTrend.Count > 0)
            {
                OutFile.WriteHeading3("Trends");
                // Any TREND table makes the result false, even if none of them has a migrated
                // match.
                inLine = false;

                // For all trend items found,
                foreach (DataTable newDt in nTrend)
                {
                    // Locate matching entry
                    bool foundMatch = false;

                    foreach (DataTable dt in nLocalTrend)
                    {
                        // Case-insensitive prefix match, so a migrated table named "Trend:T1"
                        // matches the TREND table "TREND:T1".
                        if (dt.TableName.StartsWith(newDt.TableName, true, CultureInfo.CurrentCulture))
                        {
                            foundMatch = true;
                        }
                    }

                    // This is the tablebuilder
                    if (foundMatch)
                    {
                        string[] reportInformation = new string[5];
                        // Create table A
                        reportInformation[0] = reportInformation[1] = reportInformation[2] = reportInformation[3] = reportInformation[4] = "";
                        OutFile.CreateTableDark();
                        OutFile.NewRow();
                        OutFile.InsertColumnBlank();
                        // The anchor name is the table name passed through NW8CheckBadCharacter,
                        // so other pages can link to this trend.
                        string[] lImfo = { string.Format("<A Name=\"{0}\">{1}</A>", NW8000BlockVariable.NW8CheckBadCharacter(newDt.TableName), baseHeader[0]), baseHeader[1] };
                        OutFile.CreateTableGray(colSpan, lImfo, 4);

                        // Move the data to the table
                        string[] strType = newDt.TableName.Split(":".ToCharArray());
                        reportInformation[0] = strType[0];
                        reportInformation[1] = strType[1];
                        reportInformation[2] = "Trend";

                        // If the trend is determind to be variable triggered, generate the variable rows
                        DataRow[] rows = newDt.Select("VType = 'IN_PTI'");
                        // Counts every IN_PTI row, printed or not, so the suffix reflects row
                        // position; the third IN_PTI row gives "T1:3" even if the first two were
                        // skipped.
                        int locIndex = 0;
                        foreach (DataRow dr in rows)
                        {
                            locIndex++;
                            // Rows whose StrValue has four characters or fewer are not listed.
                            if (((string)dr["StrValue"]).Length > 4)
                            { 
                                // Rows flagged with issues are left out of this list; a null
                                // Issues counts as no issue.
                                if (DBNull.Value.Equals(dr["Issues"]) || !((bool)(dr["Issues"])))
                                {
                                    reportInformation[3] = string.Format("{0}:{1}", strType[1], locIndex);
                                    OutFile.NewRow();
                                    OutFile.InsertCols(reportInformation, 4, TrendCW4);
                                    OutFile.CloseRow();
                                    // After the first printed row the type and name cells are
                                    // blanked so they appear only once.
                                    reportInformation[0] = reportInformation[1] = "";
                                }
                            }
                        }

                        // Create the attribute table
                        OutFile.CreateTableGray(TrendHeader, 5, TrendCW);
                        // Add the attributes...
                        ReportLogPoints(newDt, nLocalTrend);
                        // The same table is passed twice; the second argument is where
                        // ReportTheNW8NameEqualSAIN looks for the SMODE row.
                        ReportEnablePoints(newDt, newDt);
                        // Writes the remaining attributes; ENABL, RTRDA, SAINP and IN_PTI rows are
                        // excluded there because the two calls above already wrote them.
                        ReportNW8000Settings(newDt);
                        // Closes the attribute table before the Invert tables, which go into the
                        // same blank column.
                        OutFile.CloseTable();

                        // Add the variable list
                        ReportInvertObject(Blocks, newDt.TableName);

                        // Closes, in reverse order, the column, row and dark table opened at the
                        // start of this trend.
                        OutFile.CloseColumnBlank();
                        OutFile.CloseRow();
                        OutFile.CloseTable();
                    }
                }
            }
            return inLine;
        }

        //
        // This function reports the invert points that could possible be part of this object. If
        //  no invert data is found, no data is reported.
        private void ReportInvertObject(Collection<DataTable> Blocks, string ObjectName)
        {
            // The second part of the trend name, for example "T1" from "TREND:T1", selects Invert
            // tables named "Invert:T1".
            string[] objTitle = ObjectName.Split(":".ToCharArray());

            foreach (DataTable dt in Blocks)
            {
                string[] strType = dt.TableName.Split(":".ToCharArray());
                // Exact, case-sensitive match on both parts of the name.
                if (strType[0].Equals("Invert") && strType[1].Equals(objTitle[1]))
                {
                    // True until the first row is handled; that row supplies the block header
                    // rather than an attribute.
                    bool isTable = true;
                    string[] item = new string[5];

                    DataRow[] results = dt.Select();
                    isTable = true;
                    foreach (DataRow dr in results)
                    {
                        if (isTable)
                        {
                            // Check to see if this table exists?
                            if(!(bool)dr["Converted"])
                            {
                                //Skip the section if no variables are defined
                                break;
                            }

                            // The first row writes the block header (bold type, name, the word
                            // Invert and the name again), then opens the HeaderLine table for the
                            // attribute rows that follow.
                            OutFile.CreateTableGray(colSpan, baseHeader, 4);
                            item[0] = "<B>" + (string)dr["NW8Type"] + "</B>";
                            item[1] = (string)dr["NW8Name"];
                            item[2] = "Invert";
                            item[3] = (string)dr["NW8Name"];
                            OutFile.NewRow();
                            OutFile.InsertCols(item, 4, CW4);
                            OutFile.CloseRow();
                            isTable = false;
                            OutFile.CreateTableGray(HeaderLine, 5);
                        }
                        else
                        {
                            // Later rows print only when marked for migration.
                            if ((bool)dr["Migrate"])
                            {
                                // Generate a line that has a different set of parameters
                                if ((string)dr["NW8Name"] == "TAB")
                                {
                                    // TAB rows print a bold property editor tab line instead of an
                                    // attribute, with a blank red comment cell.
                                    item[0] = string.Format(CultureInfo.CurrentCulture, "&nbsp;");
                                    item[1] = string.Format(CultureInfo.CurrentCulture, " Property Editor Tab =");
                                    item[3] = string.Format(CultureInfo.CurrentCulture, "{0}", (DBNull.Value.Equals(dr["StrUnits"]) ? " " : (string)(dr["StrUnits"])));
                                    item[2] = string.Format(CultureInfo.CurrentCulture, "{0}", (DBNull.Value.Equals(dr["StrValue"]) ? " " : (string)(dr["StrValue"])));
                                    item[4] = "&nbsp;";
                                    OutFile.NewRow();
                                    OutFile.InsertColsBold(item, 4, CW);
                                    item[0] = "&nbsp;";
                                    OutFile.InsertColsRed(item, 1);
                                    OutFile.CloseRow();
                                }
                                else
                                {
                                    // A missing abbreviation or missing units print as a single
                                    // space; units of "EMPTY" print as "NA".
                                    item[0] = string.Format(CultureInfo.CurrentCulture, " {0}", (DBNull.Value.Equals(dr["NSPAbbrev"]) ? " " : (string)(dr["NSPAbbrev"])));
                                    item[1] = string.Format(CultureInfo.CurrentCulture, " - {0}", (string)dr["NSPAttribName"]);
                                    item[3] = string.Format(CultureInfo.CurrentCulture, "{0}", DBNull.Value.Equals(dr["StrUnits"]) ? " " : (((string)(dr["StrUnits"])).Equals("EMPTY") ? "NA" : (string)(dr["StrUnits"])));
                                    // The integer is used only when it is not negative and the
                                    // string is at most one character; for example, IntValue 5
                                    // with StrValue "" prints "5".
                                    if (((int)dr["IntValue"] > -1) && !DBNull.Value.Equals(dr["StrValue"]) && ((string)dr["StrValue"]).Length < 2)
                                    {
                                        item[2] = string.Format(CultureInfo.CurrentCulture, "{0}", (int)dr["IntValue"]);
                                    }
                                    else
                                    {
                                        // Otherwise the string is used: null prints a space, an
                                        // empty string falls back to DefStrVal, and "EMPTY" in
                                        // either prints "NA"; IntValue -1, StrValue "" and
                                        // DefStrVal "EMPTY" print "NA".
                                        item[2] = string.Format(CultureInfo.CurrentCulture, "{0}", DBNull.Value.Equals(dr["StrValue"]) ? " " : ((((string)dr["StrValue"]).Length < 1) ? (((string)(dr["DefStrVal"])).Equals("EMPTY") ? "NA" : (string)(dr["DefStrVal"])) : (((string)(dr["StrValue"])).Equals("EMPTY") ? "NA" : (string)(dr["StrValue"]))));
                                    }
                                    item[4] = "&nbsp;";

                                    OutFile.NewRow();
                                    OutFile.InsertCols(item, 4, CW);
                                    // The comment cell shows Results1 in red, or a blank when it
                                    // is null.
                                    item[0] = DBNull.Value.Equals(dr["Results1"]) ? "&nbsp;" : (string)(dr["Results1"]);
                                    OutFile.InsertColsRed(item, 1);
                                    OutFile.CloseRow();
                                }
                            }
                        }
                    }
                    OutFile.CloseTable();
                }
            }
        }

        //
        // Writes the attributes of the trends
        private void ReportNW8000Settings(DataTable dt)
        {
            // Excludes the rows already written by ReportLogPoints and ReportEnablePoints, so each
            // appears once.
            DataRow[] nResults = dt.Select("NW8Name NOT = 'ENABL' AND NW8Name NOT = 'RTRDA' AND NW8Name Not = 'SAINP' AND VType NOT = 'IN_PTI'");

            // Reset for each trend; an SSSTI row with value 1 sets it, and only START and STOP
            // rows met after that print, so row order in the table matters.
            useStartStop = false;
            foreach (DataRow dr in nResults)
            {
                // Rows with an empty string and an IntValue of -1 have nothing to show and are
                // skipped.
                if (((((string)dr["StrValue"]).Length > 0) || ((int)dr["intValue"] != -1)))
                {
                    string[] items = new string[5];
                    bool bPrint = false;
                    items[2] = items[3] = items[4] = "";

                    // Unknown names get 440, beyond the end of TrendLabels, and so never print.
                    int locIndex = GetTypeIndex((string)dr["NW8Name"]);
                    if (locIndex < TrendLabels.Length)
                    {
                        items[0] = SetItem1(dr);
                        bPrint = true;
                        // NW8Value is trimmed of nulls and spaces and upper-cased; if nothing is
                        // left, the integer is shown instead.
                        items[1] = string.Format(CultureInfo.CurrentCulture, "{0}", ((string)(dr["NW8Value"])).Trim("\0 ".ToCharArray()).ToUpper(CultureInfo.CurrentCulture));
                        if (items[1].Length < 1 && ((int)dr["IntValue"] > -1))
                        {
                            // The ushort cast keeps the low 16 bits of IntValue.
                            items[1] = string.Format(CultureInfo.CurrentCulture, "{0}", (ushort)((int)dr["IntValue"]));
                        }
                        // Default value cell; BuildTrendType clears it and refills it for
                        // non-empty labels.
                        items[3] = string.Format(CultureInfo.CurrentCulture, "{0}", dr["StrValue"]);
                        items[2] = TrendLabels[locIndex];
                        // Empty labels (indices 10 to 14) still print, with a blank display name
                        // and value.
                        if (items[2].Length < 1)
                        {
                            items[3] = "";
                        }
                        else
                        {
                            // BuildTrendType can suppress the row and may put a message in
                            // items[4].
                            bPrint = BuildTrendType(items, dr, bPrint);
                        }
                    }
                    if (bPrint)
                    {
                        OutFile.NewRow();
                        // Values of 31 characters or more go through InsertColsWithBreak.
                        if (items[3].Length < 31)
                        {
                            OutFile.InsertCols(items, 4, TrendCW);
                        }
                        else
                        {
                            OutFile.InsertColsWithBreak(items, 4, TrendCW, true);
                        }
                        // The comment cell reuses slot 0: a message longer than one character
                        // prints in red, otherwise a plain cell of width TrendCW3.
                        items[0] = items[4];
                        if (items[4].Length > 1)
                        {
                            OutFile.InsertColsRed(items, 1);
                        }
                        else
                        {
                            OutFile.InsertCols(items, 1, TrendCW3);
                        }
                        OutFile.CloseRow();
                    }
                }
            }
        }

        //
        // This function creates and formats the trend attribute values
        private bool BuildTrendType(string[] items, DataRow dr, bool bPrint)
        {
            // Cleared first so cases that set nothing, such as NOFIN, leave the value blank.
            items[3] = "";

            switch ((string)(dr["NW8Name"]))
            {
                case "SMODE":
                    SetModeType(items, dr);
                    break;
                case "SMPLS":
                    items[3] = string.Format(CultureInfo.CurrentCulture, "{0}", (int)dr["IntValue"]);
                    break;
                case "SRSEC":
                    // Only the interval row matching trendMode prints; with mode 1, an SRMIN of 15
                    // prints "15 Minute(s)" and the SRSEC and SRHRS rows are dropped. For modes 3
                    // and above none of the three print.
                    if (trendMode == 0)
                    {
                        items[3] = string.Format(CultureInfo.CurrentCulture, "{0} Second(s)", (int)dr["IntValue"]);
                    }
                    else
                    {
                        bPrint = false;
                    }
                    break;
                case "SRMIN":
                    if (trendMode == 1)
                    {
                        items[3] = string.Format(CultureInfo.CurrentCulture, "{0} Minute(s)", (int)dr["IntValue"]);
                    }
                    else
                    {
                        bPrint = false;
                    }
                    break;
                case "SRHRS":
                    if (trendMode == 2)
                    {
                        items[3] = string.Format(CultureInfo.CurrentCulture, "{0} Hour(s)", (int)dr["IntValue"]);
                    }
                    else
                    {
                        bPrint = false;
                    }
                    break;
                case "SSSTI":
                    // Sets useStartStop, which the START and STOP cases read.
                    ShowStartStopSelect(items, dr);
                    break;
                case "START":
                case "STOP":
                    CalculateTime(items, dr);
                    // Start and stop times print only when an earlier SSSTI row in the same walk
                    // enabled them.
                    bPrint = useStartStop;
                    break;
                case "NOFIN":
                    // NOFIN rows are never printed.
                    bPrint = false;
                    break;
                default:
                    // Of the items with non-empty labels, only TITLE reaches this case, and it
                    // shows its string value.
                    items[3] = (string)dr["StrValue"];
                    break;
            }
            return bPrint;
        }

        //
        // This function sets the value if the start stop values are used in place of the start and stop
        //  Valid only for interval logging. If the value is set, another link must be created in the program
        //  to the timeclock and a calendar to cause the interval on and off.
        private void ShowStartStopSelect(string[] items, DataRow dr)
        {
            int val = (int)(dr["IntValue"]);
            // At 1 the value cell is cleared and a CREATE_SCHEDULE message goes to the comment
            // cell; any other value blanks the display name while the row still prints.
            if (val == 1)
            {
                useStartStop = true;
                items[3] = "";
                items[4] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.CREATE_SCHEDULE);
            }
            else
            {
                items[2] = "";
            }
        }
        //
        // Calculates the delta view point start / stop time in hours minutes and seconds
        private bool useStartStop = false;
        private void CalculateTime(string[] items, DataRow dr)
        {
            // The time is packed in 16 bits: hours from bit 11 up, minutes in bits 6 to 10,
            // seconds in bits 0 to 5. For 26511: 26511/2048 = 12, (26511 & 0x7FF)/64 = 1935/64 =
            // 30, and 26511 & 0x3F = 15, printed "12:30:15". Zero leaves the block value blank.
            int val = (int)(dr["IntValue"]);
            if (val == 0)
            {
                items[1] = "";
            }
            else
            {
                items[1] = string.Format(CultureInfo.CurrentCulture, "{0:D2}:{1:D2}:{2:D2}", (ushort)val / 2048, (ushort)(val & 0x07FF) / 64, (ushort)val & 0x003F);
            }
            // The display name is cleared, so the time shows only in the NW8000 columns.
            items[2] = "";
        }

        //
        // Determines the trend mode (By seconds, minutes, or hours)
        private void SetModeType(string[] items, DataRow dr)
        {
            // Stored in the field so later SRSEC, SRMIN and SRHRS rows can use it; values below 3
            // give the interval type, 3 and above the variable-triggered type.
            trendMode = (int)dr["intValue"];
            if (trendMode < 3)
            {
                items[3] = displayItemsInNsp[4];
            }
            else
            {
                items[3] = displayItemsInNsp[3];
            }
        }

        //
        // This function searches for the type of the item common in both systems with different domain names
        private int GetTypeIndex(string item)
        {
            // Linear, case-sensitive search; the first equal entry wins.
            for (int cnt = 0; cnt < NW800TrendItems.Length; cnt++)
            {
                if (item == NW800TrendItems[cnt])
                {
                    return cnt;
                }
            }

            // Sentinel larger than any index; ReportNW8000Settings compares it against
            // TrendLabels.Length.
            return 440;
        }

        //
        // This function reports the status of the two enable / disable points for the trend.
        private void ReportEnablePoints(DataTable dt, DataTable NW8000Data)
        {
            // Handles only the three enable-related items, which ReportNW8000Settings excludes.
            DataRow[] rows = dt.Select("NW8Name = 'ENABL' OR NW8Name = 'RTRDA' OR NW8Name = 'SAINP'");
            foreach (DataRow dr in rows)
            {
                string[] items = new string[5];
                items[0] = SetItem1(dr);
                items[1] = string.Format(CultureInfo.CurrentCulture, "{0}", ((string)dr["NW8Value"]).ToUpper(CultureInfo.CurrentCulture));

                // ENABL and SAINP go to their own writers; RTRDA falls through to the last branch.
                if (((string)dr["NW8Name"]).StartsWith("ENA", true, CultureInfo.CurrentCulture))
                {
                    ReportTheNW8NameENA(items, displayItemsInNsp, OutFile, dr);
                }
                else if (((string)dr["NW8Name"]).StartsWith("SAIN", true, CultureInfo.CurrentCulture))
                {
                    ReportTheNW8NameEqualSAIN(items, displayItemsInNsp, NW8000Data, OutFile, dr);
                }
                else
                {
                    // RTRDA shows no display name; a value longer than four characters gets the
                    // TREND_CLEAR message in red.
                    items[2] = items[3] = "";
                    OutFile.NewRow();
                    OutFile.InsertCols(items, 4, TrendCW);
                    if (items[1].Length > 4)
                    {
                        items[0] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.TREND_CLEAR);
                    }
                    else
                    {
                        items[0] = "";
                    }
                    OutFile.InsertColsRed(items, 1);
                    OutFile.CloseRow();
                }
            }
        }

        //
        // If the NW8Name is ENA? then process this line of the table
        private void ReportTheNW8NameENA(string[] items, string[] displayItemsInNsp, NW8000HTMLFile OutFile, DataRow dr)
        {
            items[2] = displayItemsInNsp[0];
            // A value shorter than two characters prints "Null".
            items[3] = string.Format(CultureInfo.CurrentCulture, "{0}", ((((string)dr["StrValue"]).Length < 2) ? "Null" : dr["StrValue"]));
            items[4] = "";
            OutFile.NewRow();
            // With issues set, four cells plus Results1 in red (blank when null); otherwise five
            // plain cells with an empty comment.
            if (!(DBNull.Value.Equals(dr["Issues"])) && ((bool)(dr["Issues"])))
            {
                OutFile.InsertCols(items, 4, TrendCW);
                if (!(DBNull.Value.Equals(dr["Results1"])))
                {
                    items[0] = (string)(dr["results1"]);
                }
                else
                {
                    items[0] = "";
                }
                OutFile.InsertColsRed(items, 1);
            }
            else
            {
                OutFile.InsertCols(items, 5, TrendCW);
            }
            OutFile.CloseRow();
        }

        //
        // This function reports the state of the RTRDA and SAIN items for the NW8000 trend log
        //  This gets a lil bit more complicate since they are dependent on the trend mode.
        private void ReportTheNW8NameEqualSAIN(string[] items, string[] displayItemsInNsp, DataTable NW8000Data, NW8000HTMLFile OutFile, DataRow dr)
        {
            items[4] = "";
            items[2] = displayItemsInNsp[1];
            items[3] = string.Format(CultureInfo.CurrentCulture, "{0}", ((((string)dr["StrValue"]).Length < 2) ? "Null" : dr["StrValue"]));
            // Reads the first SMODE row of the trend table, so the table must contain one.
            DataRow[] rows = NW8000Data.Select("NW8Name = 'SMODE'");
            int value = (int)rows[0]["IntValue"];
            // Above 2 is the variable-triggered type, so the trigger variable is shown and flagged
            // MISSING_REFERENCE when the NW8000 value is under four characters.
            if (value > 2)
            {
                OutFile.NewRow();
                OutFile.InsertCols(items, 4, TrendCW);
                if (items[1].Length < 4)
                {
                    items[0] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.MISSING_REFERENCE);
                }
                else
                {
                    items[0] = "";
                }
                OutFile.InsertColsRed(items, 1);
                OutFile.CloseRow();
            }
            else
            {
                // In interval mode the display name and value are blanked by copying the empty
                // items[4].
                items[2] = items[3] = items[4];
                OutFile.NewRow();
                OutFile.InsertCols(items, 5, TrendCW);
                OutFile.CloseRow();
            }
        }

        //
        // Reports the Log points in the trends. These are the variable names.
        private void ReportLogPoints(DataTable dt, Collection<DataTable> nLocalTrend)
        {
            // Same IN_PTI rows and length test as the list in CreateTrendReports, but here rows
            // with issues are shown, with their Results1 text in red.
            DataRow[] rows = dt.Select("VType = 'IN_PTI'");
            int locIndex = 0;
            foreach (DataRow dr in rows)
            {
                locIndex++;
                if (((string)dr["StrValue"]).Length > 4)
                {
                    string[] items = new string[5];
                    items[0] = SetItem1(dr);
                    items[1] = string.Format(CultureInfo.CurrentCulture, "{0}", dr["NW8Value"]);
                    items[3] = string.Format(CultureInfo.CurrentCulture, "{0}", dr["StrValue"]);
                    items[2] = displayItemsInNsp[2];
                    OutFile.NewRow();
                    OutFile.InsertCols(items, 4, TrendCW);
                    if(!DBNull.Value.Equals(dr["Issues"]) && ((bool)dr["Issues"]))
                    {
                        items[0] = (string)(dr["Results1"]);
                    }
                    else
                    {
                        items[0] = "";
                    }
                    OutFile.InsertColsRed(items, 1);
                    OutFile.CloseRow();
                }
            }
        }

        //
        // Locate entry within a datatable
        private DataTable LocateConvertedTable(Collection<DataTable> nLocalTrend, string finder)
        {
            foreach (DataTable dt in nLocalTrend)
            {
                // Returns the first table whose name starts with finder, ignoring case, or null
                // when none does.
                if (dt.TableName.StartsWith(finder, true, CultureInfo.CurrentCulture))
                {
                    return dt;
                }
            }
            return null;
        }

        //
        // This function creates the first item for the list
        private string SetItem1(DataRow dr)
        {
            // The NW8000 item name becomes the first cell of each attribute row.
            return string.Format(CultureInfo.CurrentCulture, "{0}", (string)dr["NW8Name"]);
        }
    }
}
