/*
 * Turns Network 8000 POLL blocks that read an address outside this unit into new APT or DPT
 * tables, points other blocks' input links at those new tables, and writes the POLL section of the
 * HTML migration report. CreateConversionObjects must run first: it stores the shared table
 * collection in locData, decodes each POLL table's NOADD address, builds the replacement tables
 * and appends them to that collection, which ReportPoll then reads. ReportPoll writes each POLL
 * table's own rows next to its generated table. The link field carries text from the NOADD row to
 * the LcmAd and NAME rows, so the order of those rows in the table matters.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    public class NW8000PollBlocks
    {
        #region memberVariables

        /// <summary>
        /// Generated APT and DPT tables, held here until the scan in CreateConversionObjects ends
        /// and then appended to the shared collection.
        /// </summary>
        private Collection<DataTable> Conversion = new Collection<DataTable>();
        /// <summary>
        /// POLL tables whose NOADD address stays inside this unit; the code shown here only adds to
        /// it.
        /// </summary>
        private Collection<DataTable> migratedPoll = new Collection<DataTable>();
        /// <summary>
        /// The caller's table collection, shared by reference: conversions append to it, and the
        /// link rewriters change rows in its tables.
        /// </summary>
        private Collection<DataTable> locData;
        private NW8000MigrationPropertyMessages Error = new NW8000MigrationPropertyMessages();

        /// <summary>
        /// Column titles for the five-column attribute table in ReportPoll; baseHeader supplies the
        /// two heading cells above the summary row.
        /// </summary>
        private String[] Header = { "POLL BLOCK ATTRIBUTES", "BLOCK Value", "Display Name", "Value", "Comments" };
        private String[] baseHeader = { "NETWORK 8000", "StruxureWare", "", "" };

        /// <summary>
        /// Parallel to EVBETIXLcmObjectTable: both hold 42 names, and the index LocateInTable finds
        /// here picks the name there, so the two must keep the same order and length. DELAY appears
        /// twice; the first match wins, and both positions map to LcmDelay.
        /// </summary>
        private String[] LcmObjectTable = { "AI", "DI", "PULSE", "AO", "DO", "APT", "DPT", "MOMEN", "HILO", "TOTAL", "BTUH", "FLOW",
                                            "DEGDA", "ALARM", "COS", "TREND", "EMS", "MTR", "DCC", "OSS", "EDL", "ENTHL", "DAILY",
                                            "WEEK", "CALEN", "HOLI", "DELAY", "POLL", "SLCM", "LABEL", "RESET", "RAMP", "TSTAT",
                                            "LOOP", "SEQ", "PWM", "CURVE", "MATH", "LOGIC", "DELAY", "SLECT", "LIMIT"};

        private String[] EVBETIXLcmObjectTable = { "LcmAI", "LcmDI", "LcmPulse", "LcmAO", "LcmDO", "LcmApt",
                "LcmDpt", "LcmMomen", "LcmHiLo", "LcmTotal", "LcmBtuh", "LcmFlow",
                "LcmDegDa", "LcmAlarm", "LcmCos", "LcmTrend", "LcmEms", "LcmMtr",
                "LcmDcc", "LcmOSS", "LcmEDL", "LcmEnthl", "LcmDaily",
                "LcmWeek", "LcmCalen", "LcmHoli", "LcmDelay", "LcmPoll", "LcmSlcm",
                "LcmLabel", "LcmReset", "LcmRamp", "LcmTstat",
                "LcmLoop", "LcmSeq", "LcmPwm", "LcmCurve", "LcmMath", "LcmLogic",
                "LcmDelay", "LcmSlect", "LcmLimit" };

        /// <summary>
        /// PollCW goes with the five-column rows, PollCW4 with the four-column summary row and
        /// colSpan with the two-cell heading, each passed to the reporter together with the
        /// matching count.
        /// </summary>
        private int[] PollCW = { 130, 140, 80, 150, 190 };
        private int[] PollCW2 = { 275, 430, 0, 0, 0 };
        private int[] PollCW4 = { 130, 140, 200, 220 };
        private int[] colSpan = { 2, 2, 0, 0 };

        /// <summary>
        /// Header of this unit, read once when the object is built; CaptureNoAddCase takes its host
        /// number.
        /// </summary>
        private NW8000HeaderInformation header = NW8000Process.HeaderInformation;
        /// <summary>
        /// Count of POLL tables replaced by APT or DPT blocks; CountIssues hands it to the caller.
        /// </summary>
        private int externalLink;
        /// <summary>
        /// Text carried between WriteDataLine calls: set from the NOADD row, extended by the LcmAd
        /// row and read by the NAME row of the same POLL table.
        /// </summary>
        private String link;

        #endregion memberVariables

        #region Public Methods

        //Process Polled Blocks
        public void CreateConversionObjects(Collection<DataTable> data)
        {
            // Must be set before the scan, since the conversion helpers search locData for source
            // tables and attached links.
            locData = data;

            foreach (DataTable dt in locData)
            {
                // Names are matched case-insensitively, and CheckConversion runs only for POLL
                // tables; only tables that were not replaced get their link name rewritten.
                if (dt.TableName.StartsWith("POLL", true, CultureInfo.CurrentCulture) && !CheckConversion(dt))
                {
                    UpdateLinkName(dt);
                }
            }
            // Appended after the scan, because adding to data while the foreach above enumerates
            // the same collection would throw.
            foreach (DataTable table in Conversion)
            {
                data.Add(table);
            }
        }

        //Count Issues created by this method
        public void CountIssues(Int32[] issues)
        {
            // The caller's array needs at least two slots; slot 1 receives the count of replaced
            // POLL blocks.
            issues[1] = externalLink;  //External Link
        }

        #endregion Public Methods

        #region Convert Member Function

        //Check if this Poll Block reads a local address in the unit
        private bool CheckConversion(DataTable poll)
        {
            Boolean answer = false;
            // Every POLL table needs a NOADD row, since dr[0] is read without a length check; a
            // zero NOADD value returns false, so the caller renames the link.
            DataRow[] dr = poll.Select("NW8Name = 'NOADD'");
            if ((Int32)dr[0]["IntValue"] != 0)
            {
                NW8000HeaderInformation header = NW8000Process.HeaderInformation;
                // NOADD packs host, TORRIDOR and LCM into one integer, e.g. 0x020305 gives host 2, TORRIDOR
                // 3, LCM 5.
                Int32 host = (Int32)dr[0]["IntValue"] / 0x10000;
                Int32 torridor = (Int32)dr[0]["IntValue"] / 0x100 % 0x100;
                Int32 lcm = (Int32)dr[0]["IntValue"] % 0x100;

                // A zero TORRIDOR or host counts as this unit; a nonzero LCM without both 0x60 bits set
                // also counts as external.
                if (((header.GetTORRIDOR != torridor) && (torridor != 0)) || ((header.GetHost != host) && (host != 0)) || ((lcm > 0x00) && ((lcm & 0x60) != 0x60)))
                {
                    // External address: the block is replaced and counted, and returning true
                    // stops the caller's link rename.
                    CreateConversion(poll);
                    externalLink++;
                    answer = true;
                }
                else
                {
                    // Local address: the table is only recorded.
                    migratedPoll.Add(poll);
                }
            }
            return answer;
        }

        //Convert Network 8000 Object Name to LCM_XX format
        private String ConvertToEVBETIXNameType(String linkToConvert)
        {
            // The input comes back unchanged when its part before the first colon is not in
            // LcmObjectTable. For example "AI:12" becomes "LcmAI:12"; only the first two colon
            // parts are kept, and a matched prefix needs a colon after it because array[1] is
            // read.
            String answer = linkToConvert;

            String[] array = linkToConvert.Split(":".ToCharArray());
            Int32 index = LocateInTable(array[0]);
            if (index > -1)
            {
                answer = String.Format("{0}:{1}", EVBETIXLcmObjectTable[index], array[1]);
            }
            return answer;
        }

        //Find Item in Table
        private Int32 LocateInTable(String link)
        {
            // Linear, exact, case-sensitive search over LcmObjectTable that returns the first
            // matching index, or -1.
            Boolean found = true;

            for (Int32 i = 0; (i < LcmObjectTable.Length) & found; i++)
            {
                if (LcmObjectTable[i] == link)
                {
                    return i;
                }
            }
            return -1;
        }

        //Create Apt Dpt Objects
        private void CreateConversion(DataTable poll)
        {
            // The DaTyp row's IntValue picks the block: 0 builds an APT, any other value a DPT.
            // The table needs a row with that NSPName, since [0] is read unchecked.
            if ((Int32)(poll.Select("NSPName = 'DaTyp'")[0]["IntValue"]) == 0)
            {
                Conversion.Add(CreateAptObject(poll));
            }
            else
            {
                Conversion.Add(CreateDptObject(poll));
            }
            // The POLL table's first row is marked converted and not migrated; ReportPoll later
            // selects tables by this Converted flag.
            poll.Rows[0]["Migrate"] = false;
            poll.Rows[0]["Converted"] = true;
            poll.Rows[0]["NSPType"] = "POLL";
            poll.AcceptChanges();
        }

        //Create an Apt Block to use with Polled Apogee Value
        private DataTable CreateAptObject(DataTable poll)
        {
            String tableName = poll.TableName;
            String[] array = tableName.Split(":".ToCharArray());
            // Named from the first two colon parts of the POLL table name, e.g. "POLL:5" gives
            // "APT:POLL 5"; ReportPoll later finds it by the ending ":POLL 5".
            DataTable dt = new DataTable("APT:" + array[0] + " " + array[1]);
            dt.Locale = CultureInfo.CurrentCulture;
            NW8000BlockVariable.SetColumnLabels(dt);
            // Row 0 describes the new block itself; the rows built from the define table follow
            // it.
            DataRow NSPRow = dt.NewRow();
            NW8NSPTypeApt(NSPRow, tableName);
            dt.Rows.Add(NSPRow);
            dt.AcceptChanges();

            // Each APT define row becomes one row of the new table; every column is turned into
            // text, so parse[n] matches column n of the define table and parse[2] is the attribute
            // name.
            DataRow[] drc = NW8000BlockVariable.GetConversionDefine("APT");
            foreach (DataRow dr in drc)
            {
                String[] parse = new String[dr.Table.Columns.Count];
                for (Int32 index = 0; index < dr.Table.Columns.Count; index++)
                {
                    parse[index] = String.Format("{0}", dr[index]);
                }
                NSPRow = dt.NewRow();
                // NUL and space are trimmed first because the comparison is exact.
                if (parse[2].Trim("\0 ".ToCharArray()) == "TAB")
                {
                    NSPRow = buildTabRow(parse, NSPRow);
                }
                else
                {
                    // The AVRef row's type column is forced to "Apt" before NW8NSPAddRows uses it
                    // in the Migrate test.
                    if (String.Compare(parse[2].Trim("\0 ".ToCharArray()), "AVRef", true, CultureInfo.CurrentCulture) == 0)
                    {
                        parse[1] = "Apt";
                    }
                    NW8NSPAddRows(NSPRow, parse, tableName, poll);
                    String block = parse[2].Trim("\0 ".ToCharArray());
                    // UseXML is cleared for the AVVal and AINP rows, overriding the value
                    // NW8NSPAddRows set.
                    if ((block == "AVVal") || (block == "AINP"))
                    {
                        NSPRow["UseXML"] = false;
                    }
                }
                dt.Rows.Add(NSPRow);
                dt.AcceptChanges();
            }
            // Runs before the new table joins the collection, so only IN_AI links in tables
            // already there are rewritten.
            ModifyAttachedAILinks(tableName);

            return dt;
        }

        //Create an Dpt Block to use with Polled Apogee Value
        private DataTable CreateDptObject(DataTable poll)
        {
            String tableName = poll.TableName;
            String[] array = tableName.Split(":".ToCharArray());
            // Same build as CreateAptObject, with DPT defines and BVRef, BVVal and DINP in place
            // of the analog names.
            DataTable dt = new DataTable("DPT:" + array[0] + " " + array[1]);
            dt.Locale = CultureInfo.CurrentCulture;
            NW8000BlockVariable.SetColumnLabels(dt);
            DataRow NSPRow = dt.NewRow();
            NW8NSPTypeDpt(NSPRow, tableName);
            dt.Rows.Add(NSPRow);
            dt.AcceptChanges();

            DataRow[] drc = NW8000BlockVariable.GetConversionDefine("DPT");
            foreach (DataRow dr in drc)
            {
                String[] parse = new String[dr.Table.Columns.Count];
                for (Int32 index = 0; index < dr.Table.Columns.Count; index++)
                {
                    parse[index] = String.Format("{0}", dr[index]);
                }
                NSPRow = dt.NewRow();
                if (parse[2].Trim("\0 ".ToCharArray()) == "TAB")
                {
                    NSPRow = buildTabRow(parse, NSPRow);
                }
                else
                {
                    if (String.Compare(parse[2].Trim("\0 ".ToCharArray()), "BVRef", true, CultureInfo.CurrentCulture) == 0)
                    {
                        parse[1] = "Dpt";
                    }
                    NW8NSPAddRows(NSPRow, parse, tableName, poll);
                    String block = parse[2].Trim("\0 ".ToCharArray());
                    if ((block == "BVVal") || (block == "DINP"))
                    {
                        NSPRow["UseXML"] = false;
                    }
                }
                dt.Rows.Add(NSPRow);
                dt.AcceptChanges();
            }
            // IN_DI links in tables already in the collection are pointed at the new DPT table.
            ModifyAttachedDILinks(tableName);

            return dt;
        }

        //Change DI Link to Work with the DPT block
        public void ModifyAttachedDILinks(String objectName)
        {
            String[] array = objectName.Split(":".ToCharArray());
            // E.g. "POLL:5" gives "DPT:POLL 5"; the attribute after the slash is kept, so
            // "POLL:5/DV" becomes "DPT:POLL 5/DV".
            String dtname = "DPT:" + array[0] + " " + array[1];

            // Every table in locData is scanned; a matching StrValue needs a slash, since
            // dArray[1] is read.
            foreach (DataTable dt in locData)
            {
                DataRow[] drc = dt.Select("VType = 'IN_DI'");
                foreach (DataRow dr in drc)
                {
                    // Only a link whose part before the "/" equals this table name is rewritten.
                    String[] dArray = ((String)dr["StrValue"]).Split("/".ToCharArray());
                    if (dArray[0] == objectName)
                    {
                        dr["StrValue"] = dtname + "/" + dArray[1];
                        dt.AcceptChanges();
                    }
                }
            }
        }

        //Change Analog Link to Work with the Apt Block
        public void ModifyAttachedAILinks(String objectName)
        {
            String[] array = objectName.Split(":".ToCharArray());
            // Unlike the DI rewrite, the whole link is replaced with the APT's AV output, so
            // "POLL:5/XY" becomes "APT:POLL 5/AV" whatever follows the slash.
            String dtname = "APT:" + array[0] + " " + array[1] + "/AV";

            foreach (DataTable dt in locData)
            {
                DataRow[] drc = dt.Select("VType = 'IN_AI'");
                foreach (DataRow dr in drc)
                {
                    if (((String)dr["StrValue"]).Split("/".ToCharArray())[0] == objectName)
                    {
                        dr["StrValue"] = dtname;
                        dt.AcceptChanges();
                    }
                }
            }
        }

        //Update EVBETIX links to work with this block
        private void UpdateLinkName(DataTable dt)
        {
            // Column 8 of the NAME row holds the link text that gets the Lcm name form; a table
            // without a NAME row is left alone.
            DataRow[] dr = dt.Select("NW8Name = 'NAME'");
            if (dr.Length != 0)
            {
                dr[0][8] = ConvertToEVBETIXNameType((String)dr[0][8]);
                dt.AcceptChanges();
            }
        }

        #endregion Convert Member Function

        #region Report Member Function

        //Produce the Migration Report for this Block
        public void ReportPoll(NW8000HTMLFile reporter)
        {
            // data holds the cells of one report row: four for the summary row, five for each
            // attribute row.
            String[] data = new String[5];
            Boolean first = true;
            Boolean importLine = false;

            foreach (DataTable poll in locData)
            {
                // Only POLL tables with Converted set on their first row are reported; names
                // containing DPT or APT are excluded because generated names such as "APT:POLL 5"
                // also contain POLL.
                if (poll.TableName.Contains("POLL") && (Boolean)(poll.Rows[0]["Converted"])
                    && (!poll.TableName.Contains("DPT")) && (!poll.TableName.Contains("APT")))
                {
                    // The POLL heading is written once, before the first reported table.
                    if (first)
                    {
                        reporter.WriteHeading3("POLL");
                        first = false;
                    }
                    // Opens nested tables in order: the dark outer table, a blank column, a gray
                    // heading table and later the gray attribute table; the closing calls at the
                    // end undo them in reverse.
                    reporter.CreateTableDark();
                    reporter.NewRow();
                    reporter.InsertColumnBlank();
                    String[] array = poll.TableName.Split(":".ToCharArray());
                    String[] headers = new String[2];
                    headers[1] = baseHeader[1];
                    // The anchor name is the table name passed through NW8CheckBadCharacter.
                    headers[0] = String.Format("<A NAME=\"{0}\">{1}</A>", NW8000BlockVariable.NW8CheckBadCharacter(poll.TableName), baseHeader[0]);
                    reporter.CreateTableGray(colSpan, headers, 4);
                    data[0] = array[0];
                    data[1] = array[1];

                    // Reads the POLL table's second row, so the table needs at least two rows;
                    // "PollAv" labels the target Apt, anything else Dpt.
                    data[2] = ((String)poll.Rows[1]["NSPType"] == "PollAv") ? "Apt:" : "Dpt:";

                    data[3] = array[0] + " " + array[1];
                    reporter.NewRow();
                    reporter.InsertCols(data, 4, PollCW4);

                    reporter.CreateTableGray(Header, 5, PollCW);
                    String arrayName = String.Format("{0} {1}", array[0], array[1]);

                    // Finds the generated table by its name ending, e.g. ":POLL 5" for "APT:POLL
                    // 5", then reports the POLL table's own rows and uses the generated table only
                    // for lookups.
                    foreach (DataTable table in locData)
                    {
                        if (table.TableName.EndsWith(":" + arrayName, StringComparison.Ordinal))
                        {
                            if (table.TableName.Contains("DPT") || table.TableName.Contains("APT"))
                            {
                                // The POLL table's first row is skipped; each later row is written
                                // only when its writer returns true.
                                Boolean header = true;
                                foreach (DataRow dr in poll.Select())
                                {
                                    if (!header)
                                    {
                                        // Cleared each time because the array is reused and the
                                        // WriteDataLine cases fill only some of the five slots.
                                        for (Int32 index = 0; index < 5; index++)
                                        {
                                            data[index] = "";
                                        }
                                        if (((String)dr["NW8Name"]).Contains("TAB"))
                                        {
                                            importLine = WritePropertyLine(data, dr);
                                        }
                                        else
                                        {
                                            importLine = WriteDataLine(data, dr, table);
                                        }
                                        if (importLine)
                                        {
                                            reporter.NewRow();
                                            reporter.InsertCols(data, 5, PollCW);
                                            reporter.CloseRow();
                                        }
                                    }
                                    else
                                    {
                                        header = false;
                                    }
                                }
                            }
                        }
                    }
                    // Three CloseTable calls match the three tables opened above, innermost first,
                    // with the blank column and row closed before the outer table.
                    reporter.CloseTable();
                    reporter.CloseTable();
                    reporter.CloseColumnBlank();
                    reporter.CloseRow();
                    reporter.CloseTable();
                }
            }
        }

        //Conversion Line
        private static Boolean WritePropertyLine(String[] items, DataRow dr)
        {
            // Tab rows leave slots 0 and 1 empty from the clearing in ReportPoll and are always
            // printed.
            items[2] = "TAB";
            items[3] = "Property Editor Tab";
            items[4] = (String)dr["NSPName"];
            return true;
        }

        //Conversion Line
        private Boolean WriteDataLine(String[] items, DataRow dr, DataTable pdt)
        {
            Boolean result = false;
            // The NW8 name picks how the row is shown; the NOADD case also stores link, so that
            // row must come before the LcmAd and NAME rows.
            items[0] = (String)dr["NW8Name"];
            switch (items[0])
            {
                case "NOADD":
                    result = CaptureNoAddCase(dr, items);
                    // Stored even when the NOADD line itself is not printed.
                    link = items[1];
                    break;

                case "LcmAd":
                    result = CaptureLcmAdCase(dr, items);
                    break;

                case "NAME":
                    result = CaptureNameCase(dr, items, pdt);
                    break;

                case "CENAB":
                    items[1] = !DBNull.Value.Equals(dr["StrValue"]) ? (String)dr["StrValue"] : "";
                    items[2] = "Cenab";
                    // The generated table must have a CENAB row, since drc[0] is read without a
                    // check; its value fills slot 3.
                    DataRow[] drc = pdt.Select("NW8Name = 'CENAB'");
                    items[3] = !DBNull.Value.Equals(drc[0]["StrValue"]) ? (String)drc[0]["StrValue"] : "";
                    result = true;
                    break;

                case "AUNIT":
                case "DUNIT":
                case "DATYP":
                    items[1] = !DBNull.Value.Equals(dr["StrValue"]) ? (String)dr["StrValue"] : "";
                    result = true;
                    break;

                case "UPTIM":
                    // E.g. IntValue 5 with StrUnits "x" puts "5 x" in both value slots.
                    items[3] = items[1] = String.Format(CultureInfo.CurrentCulture, "{0} {1}", (Int32)dr["IntValue"], (String)dr["StrUnits"]);
                    items[2] = "UpTim";
                    result = true;
                    break;

                default:
                    // Any other row shows its value in both value slots beside its NSP name; a
                    // DBNull value becomes an empty string.
                    items[1] = !DBNull.Value.Equals(dr["StrValue"]) ? (String)dr["StrValue"] : "";
                    items[2] = !DBNull.Value.Equals(dr["NSPName"]) ? (String)dr["NSPName"] : "";
                    items[3] = !DBNull.Value.Equals(dr["StrValue"]) ? (String)dr["StrValue"] : "";
                    result = true;
                    break;
            }
            return result;
        }

        /// <summary>
        /// External Link Does not have a Link Number Need to Give it one!
        /// Update EVBETIX Link display
        /// </summary>
        private Boolean CaptureNameCase(DataRow dr, string[] items, DataTable pdt)
        {
            // Slot 3 joins the carried link and the name, e.g. link "NET02:TORRIDOR_03:LCM_05" and
            // name "X1" give "NET02:TORRIDOR_03:LCM_05:X1".
            items[1] = !DBNull.Value.Equals(dr["StrValue"]) ? (String)dr["StrValue"] : "";
            // The attribute is AInp for an APT table and DInp otherwise.
            items[2] = pdt.TableName.Contains("APT:") ? "AInp" : "DInp";
            items[3] = link + ":" + items[1];
            // Every NAME line carries the EXTERNAL_LINK issue text in red.
            items[4] = "<font COLOR=\"Red\">" + NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.EXTERNAL_LINK) + "</font>";
            return true;
        }

        /// <summary>
        /// Convert Local Reference Block ID to Text
        /// </summary>
        private Boolean CaptureLcmAdCase(DataRow dr, string[] items)
        {
            Boolean result = false;
            // IntValue -1 means no LcmAd value, and the line is not printed.
            Int32 type = ((Int32)dr["IntValue"]);
            if (type != -1)
            {
                // Only the low five bits count: 0x25 gives 5 and "LCM_05", while 0 gives "LOCAL".
                type &= 0x1F;
                string lcm_type = (type == 0) ? String.Format("LOCAL") : String.Format("LCM_{0:D2}", type);
                // The D2 specifier has no effect on the string link, so the result is link, a
                // colon and the LCM text; link keeps it for the NAME row.
                items[1] = String.Format(CultureInfo.CurrentCulture, "{1:D2}:{0}", lcm_type, link);
                link = items[1];
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Update Block Address for This Panel
        /// </summary>
        private bool CaptureNoAddCase(DataRow dr, string[] items)
        {
            Boolean result = false;
            // Same split as CheckConversion: 0x020365 gives host 2, TORRIDOR 3 and LCM byte 0x65.
            Int32 value = ((Int32)dr["IntValue"]);
            Int32 host = value / 0x10000;
            Int32 torridor = (value % 0x10000) / 0x100;
            Int32 lcm = value % 0x100;
            // undefined is 1 unless both 0x60 bits of the LCM byte are set; the mask below then
            // keeps the low five bits.
            Int32 undefined = ((lcm & 0x60) == 0x60) ? 0 : 1;
            lcm &= 0x1F;
            // When undefined is 1, the masked LCM value becomes the TORRIDOR number under this
            // unit's host and the line is printed: 0x020305 gives TORRIDOR_05. Otherwise the
            // decoded host and TORRIDOR are used and the method returns false: 0x020365 gives
            // "NET02:TORRIDOR_03".
            if (undefined != 0)
            {
                items[1] = String.Format(CultureInfo.CurrentCulture, "NET{1:D2}:TORRIDOR_{0:D2}", lcm, header.GetHost);
                result = true;
            }
            else items[1] = String.Format(CultureInfo.CurrentCulture, "NET{1:D2}:TORRIDOR_{0:D2}", torridor, host);
            return result;
        }

        #endregion Report Member Function

        #region Network 8000 Decompile functions

        //temp DataTable definition functions
        private DataRow buildTabRow(String[] inLine, DataRow dr)
        {
            // Tab rows take their display text from define column 9, stored as both NSPName and
            // StrValue; ReportPoll prints NSPName for them.
            dr["NW8Type"] = inLine[0].Trim("\0 ".ToCharArray());
            dr["NW8Name"] = inLine[2].Trim("\0 ".ToCharArray());
            dr["NSPType"] = inLine[1].Trim("\0 ".ToCharArray());
            dr["NSPName"] = dr["StrValue"] = inLine[9].Trim("\0 ".ToCharArray());
            dr["Migrate"] = true;
            dr["UseXML"] = false;
            return dr;
        }

        /// <summary>
        /// Builds the first row of a new DPT table: "POLL:5" gives NSPName "POLL 5" and Results2
        /// "Dpt:POLL 5".
        /// </summary>
        private static DataRow NW8NSPTypeDpt(DataRow buildRow, String FromBlock)
        {
            buildRow["NW8Type"] = "DPT";
            buildRow["NW8Name"] = FromBlock;
            buildRow["NSPType"] = "Dpt";
            String[] array = FromBlock.Split(":".ToCharArray());
            buildRow["NSPName"] = array[0] + " " + array[1];
            buildRow["Results1"] = FromBlock + " - Migrated as:";
            buildRow["Results2"] = buildRow["NSPType"] + ":" + buildRow["NSPName"];
            buildRow["Migrate"] = true;
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
            return buildRow;
        }

        /// <summary>
        /// Same as NW8NSPTypeDpt, but with the APT and Apt types.
        /// </summary>
        private static DataRow NW8NSPTypeApt(DataRow buildRow, String FromBlock)
        {
            buildRow["NW8Type"] = "APT";
            buildRow["NW8Name"] = FromBlock;
            buildRow["NSPType"] = "Apt";
            String[] array = FromBlock.Split(":".ToCharArray());
            buildRow["NSPName"] = array[0] + " " + array[1];
            buildRow["Results1"] = FromBlock + " - Migrated as:";
            buildRow["Results2"] = buildRow["NSPType"] + ":" + buildRow["NSPName"];
            buildRow["Migrate"] = true;
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
            return buildRow;
        }

        //Load data into the DataTable from constant tables
        // Value "poll" DataTable to check for external links.
        private void NW8NSPAddRows(DataRow buildRow, String[] st, String FromBlock, DataTable poll)
        {
            // Define columns used: 0 is the NW8 type, 1 the type for the Migrate test, 2 the
            // attribute name, 3 the sentence, 4 the value type and 6 the default string.
            buildRow["NW8Type"] = st[0].Trim("\0 ".ToCharArray());
            buildRow["NW8Name"] = st[2].Trim("\0 ".ToCharArray());
            buildRow["NSPType"] = NW8000BlockVariable.NW8TypeToNsp(st[0].Trim("\0 ".ToCharArray()), 0);
            buildRow["NSPName"] = NW8000BlockVariable.NW8AttribToNsp(st[2]);
            buildRow["NSPAttribName"] = NW8000BlockVariable.NW8SentenceToNsp(st[3]);
            buildRow["VType"] = st[4].Trim("\0 ".ToCharArray());
            if (((String)buildRow["VType"]).StartsWith("Out", true, CultureInfo.CurrentCulture))
            {
                buildRow["NSPAbbrev"] = NW8000BlockVariable.NW8OutputToNsp(st[2]);
            }
            else
            {
                buildRow["NSPAbbrev"] = NW8000BlockVariable.NW8AttribToNsp(st[2]);
            }
            // BuildCharValue trims st[2] in place, so the name mappings above get the untrimmed
            // text and the calls after it get the trimmed one.
            buildRow["StrValue"] = BuildCharValue(st, FromBlock, poll);
            // Override is false for values containing a colon, such as "NET02:TORRIDOR03:LCM05",
            // and for "NA"; values like "0.0" or an empty string give true.
            buildRow["Override"] = (((String)buildRow["StrValue"]).Split(":".ToCharArray()).Length > 1
                                    || ((String)buildRow["StrValue"]).Equals("NA")) ? false : true;

            buildRow["IntValue"] = BuildNumberValue(st);
            buildRow["DefStrVal"] = st[6].Trim("\0 ".ToCharArray());
            // UseXML is false only when the attribute name starts with "Out", in any letter case.
            buildRow["UseXML"] = st[2].Trim("\0 ".ToCharArray()).StartsWith("Out", true, CultureInfo.CurrentCulture) ? false : true;
            // Migrate is true when define column 1 equals the mapped NSP type or is "*".
            buildRow["Migrate"] = (st[1].Trim("\0 ".ToCharArray()) == (String)buildRow["NSPType"]) || (st[1].Trim("\0 ".ToCharArray()) == "*");
            buildRow["IntUnits"] = -1;
            buildRow["StrUnits"] = "";
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
        }

        //Builds Integer Values for table
        private Int32 BuildNumberValue(string[] st)
        {
            // Fixed defaults for four attributes; any other name keeps -1.
            Int32 value = -1;
            st[2] = (st[2].Trim("\0 ".ToCharArray()));
            switch (st[2])
            {
                case "UPTIM":
                    value = 5;
                    break;

                case "DATYP":
                    value = 0;
                    break;

                case "INMN":
                    value = -100000000;
                    break;

                case "INMX":
                    value = 100000000;
                    break;
            }
            return value;
        }

        //Builds string values for table
        private String BuildCharValue(String[] st, String FromBlock, DataTable poll)
        {
            String strValue = "";
            // array holds the POLL table name parts, e.g. POLL and 5; any attribute not listed
            // below gets an empty string.
            String[] array = FromBlock.Split(":".ToCharArray());
            st[2] = (st[2].Trim("\0 ".ToCharArray()));
            switch (st[2])
            {
                case "INSEL":
                    // Points INSEL at the DV output of this block's DPT table, e.g. "DPT:POLL
                    // 5/DV".
                    strValue = "DPT:" + array[0] + " " + array[1] + "/DV";
                    break;

                case "AVRef":
                case "BVRef":
                    strValue = "NA";
                    break;

                case "CENAB":
                    // Copies the CENAB input link from the source POLL table.
                    strValue = InputElement(FromBlock, "CENAB", "IN_DI");
                    break;

                case "DELAY":
                    strValue = "0.0";
                    break;

                case "AINP":
                case "DINP":
                case "DFTAV":
                case "DFTDV":
                    // DFTAV and DFTDV reach BuildNodeAddress but get "NA", since it formats only
                    // AINP and DINP.
                    strValue = BuildNodeAddress(st, poll);
                    break;
            }
            return strValue;
        }

        //Builds node address for AINP or DINP blocks
        private String BuildNodeAddress(String[] define, DataTable poll)
        {
            String ans = "NA";
            DataRow[] drc = poll.Select("NW8Name = 'NOADD'");
            // Trims space and NUL as the other comparisons do; the NOADD row is needed only for
            // AINP and DINP, where drc[0] is read.
            String name = define[2].Trim(" \0".ToCharArray());
            if ((name == "AINP") || (name == "DINP"))
            {
                if ((Int32)drc[0]["IntValue"] != 0)
                {
                    Int32 host = ((Int32)drc[0]["IntValue"] / 0x10000);
                    Int32 torridor = (Int32)drc[0]["IntValue"] / 0x100 % 0x100;
                    Int32 lcm = (Int32)drc[0]["IntValue"] % 0x100;
                    // Formats e.g. 0x020305 as NET02:TORRIDOR03:LCM05; a zero NOADD leaves "NA".
                    ans = String.Format("NET{0:D2}:TORRIDOR{1:D2}:LCM{2:D2}", host, torridor, lcm);
                }
            }
            return ans;
        }

        private String InputElement(String FromBlock, String location, String Type)
        {
            // Finds the table named FromBlock in locData, then returns the StrValue of the last
            // row of the given VType whose NW8Name contains location; returns an empty string when
            // nothing matches.
            DataTable dt = null;
            String row = "";
            foreach (DataTable find in locData)
            {
                if (find.TableName == FromBlock)
                {
                    dt = find;
                    break;
                }
            }
            if (dt != null)
            {
                DataRow[] drc = dt.Select("VType = '" + Type + "'");
                foreach (DataRow dr in drc)
                {
                    if (((String)dr["NW8Name"]).Contains(location))
                    {
                        row = (String)dr["StrValue"];
                    }
                }
            }
            return row;
        }

        #endregion Network 8000 Decompile functions
    }
}
