/*
 * Converts each trend block table in the shared working list into up to four new per-input trend
 * tables, and flags problems along the way. ConvertAllTrends drives the work for every table whose
 * name starts with TREND. It first marks issue rows, then CollectTrendInformation copies the
 * block's values into instance fields. ConversionTrends_BuildNewTrend then turns each usable input
 * link into a table built row by row from three index-aligned name arrays. Those fields are shared
 * between the collect and build steps, so for each block the two must run in that order. After all
 * blocks are done, links in the new tables are checked against the working list, and only then are
 * the new tables appended to it.
 */
namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
	using System;
	using System.Data;
	using System.Collections.ObjectModel;
	using System.Globalization;

	/// <summary>
	/// Holds the working list it reads and extends, plus scratch fields for the current block; one
	/// instance processes blocks one after another and reuses those fields.
	/// </summary>
	internal class NW8000CreateConversionTrends
    {
        /// <summary>
        /// Shared list of all block tables. It is read for trend blocks and link targets, and the
        /// generated trend tables are appended to it at the end of ConvertAllTrends.
        /// </summary>
        Collection<DataTable> WorkingList;

        public NW8000CreateConversionTrends(Collection<DataTable> nData)
        {
            WorkingList = nData;
        }

        /// <summary>
        /// TrendRowName, NW8000TrendName and TrendRowAttribute are parallel arrays of 12 entries:
        /// entry n gives the new name, the legacy name and the attribute label of generated row n.
        /// Entries 0 and 3 are Parameters tab rows, and index 9 has an empty legacy name. Adding a
        /// row means adding to all three arrays at the same position.
        /// </summary>
        readonly string[] TrendRowName = new string[] { "Parameters", "LogPoint", "TriggerSignal", "Parameters",
                                                     "LogginType", "Interval", "TriggerWhen", "MaxHandleInterval",
                                                     "LogSize", "ActivationType", "StartTime", "StartSignal"};
        readonly string[] NW8000TrendName = new string[] { "TAB", "INPX", "SAINP", "TAB", "INTYPE",
                                                        "RATE", "TMODE", "MAXINT", "SMPLS",
                                                        "", "START", "ENABL"};
        readonly string[] TrendRowAttribute = new string[] { "Parameters", "Object point to be logged", "Log trigger signal", "Parameters",
                                                     "Input type to log", "Log interval", "Log trigger kind",  "Maximum handle interval",
                                                     "Log size", "Log activation type", "Log start time", "Enable log signal"};
        /// <summary>
        /// Per-input slots filled from the INTYn and INPn rows; index 0 holds input 1.
        /// </summary>
        string[] inType = new string[4];
        string[] inLink = new string[4];
        int[] inTypeInt = new int[4];
        /// <summary>
        /// Row index that BuildNextRow tests before it asks GetTrendStringValue for a value.
        /// </summary>
        private const int VALID_ENABLE = 13;

        /// <summary>
        /// Per-block values filled by CollectTrendInformation and read while the generated tables
        /// are built. sampleTime is in milliseconds; startTime and stopTime are 0 when the block's
        /// SSSTI value is 0.
        /// </summary>
        string trendName;
        string trendDescription;
        string samplePointer;
        string sampleEnable;
        string clearSamplePointer;
        int numberOfPoints;
        int numberOfSamples;
        long sampleTime;
        int sampleMode;
        int timeMode;
        int startTime;
        int stopTime;
        int updateTime;

        /// <summary>
        /// Returns false in every case; results are reported through row columns and the report
        /// file, not through the return value.
        /// </summary>
        public bool ConvertAllTrends()
        {
            // New tables are gathered here and appended to WorkingList only after the loop,
            // because adding to a collection while a foreach enumerates it throws.
            Collection<DataTable> trends = new Collection<DataTable>();

            foreach (DataTable dt in WorkingList)																	// Search for each NW8 Trend block
            {
                // The match ignores case. Generated tables are not yet in the list during this
                // call, so they are never picked up here.
                if (dt.TableName.StartsWith("TREND", true, CultureInfo.CurrentCulture))
                {
                    // Runs before collecting, so issue flags land on the source rows; the
                    // AcceptChanges inside it commits them.
                    TestTrendBlockForIssues(dt);
					
					bool noTimeLimit = false;																		
					DataRow[] dataRows = dt.Select();
					// Assumes the block has an SSSTI row. An SSSTI value of 0 makes the START and
					// STOP fields read as 0 below.
					if (((int)dt.Select("NW8Name = 'SSSTI'")[0]["IntValue"]) == 0)
					{
						noTimeLimit = true;
					}
                    // firstRecord is passed by value, so CollectTrendInformation treats the first
                    // row of dataRows as the header row that holds the trend name.
                    bool firstRecord = true;
                    // Only the point count is reset per block; CollectTrendInformation raises it
                    // once for each INPn link longer than four characters.
                    numberOfPoints = 0;

                    CollectTrendInformation(dataRows, firstRecord, noTimeLimit);
                    // With no counted input link the block is left unconverted, and its header row
                    // gets the NO_LOG_POINT issue and Migrate false.
                    if (numberOfPoints > 0)
                    {
						ConversionTrends_BuildNewTrend(sampleMode, trends, dt, dataRows);
                    }
                    else
                    {
                        dataRows[0]["Results2"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.NO_LOG_POINT);
                        dataRows[0]["IssueNumber"] = Messages.Issues.NO_LOG_POINT;
                        dataRows[0]["Migrate"] = false;
                    }

                    // Commits the header-row edits and any ENABL and SAINP values the build step
                    // wrote back.
                    dt.AcceptChanges();
                }
            }
            try
            {
                // A failure in the link checks is written to the report file instead of stopping
                // the conversion, and the new tables are still appended below.
                TestAllLinks(trends);
            }
            catch (Exception e)
            {
                NW8000Process.WriteLineToReportFile("Trend link test failed.  " + e.ToString());
            }

            foreach (DataTable dt in trends)
            {
                WorkingList.Add(dt);
            }
            return false;
        }

        /// <summary>
        /// Dispatches each row on its legacy NW8Name into the shared fields and ignores unknown
        /// names. Rows are taken in table order, which matters for SRSEC, SRMIN and SRHRS: they
        /// read sampleMode, so an SMODE row earlier in the table decides which of them sets
        /// sampleTime.
        /// </summary>
        private void CollectTrendInformation(DataRow[] selectData, bool firstRecord, bool noTimeLimit)
        {
            foreach (DataRow dr in selectData)
            {
                if (firstRecord)
                {
                    trendName = (string)dr["NSPName"];
                    firstRecord = false;
                }
                else
                {
                    switch ((string)dr["NW8Name"])
                    {
						case "TITLE":
							// Only letters, digits, underscore and space survive, as
							// RemoveBadCharacters builds it.
							trendDescription = RemoveBadCharacters((string)dr["StrValue"]);
							break;
						case "UPTIM":
							updateTime = (int)dr["IntValue"];
							break;
						case "SMPLS":
							numberOfSamples = (int)dr["IntValue"];
							break;
						case "INTY1":
							inType[0] = (string)dr["StrValue"];
							inTypeInt[0] = (int)dr["IntValue"];
							break;
						case "INTY2":
							inType[1] = (string)dr["StrValue"];
							inTypeInt[1] = (int)dr["IntValue"];
							break;
						case "INTY3":
							inType[2] = (string)dr["StrValue"];
							inTypeInt[2] = (int)dr["IntValue"];
							break;
						case "INTY4":
							inType[3] = (string)dr["StrValue"];
							inTypeInt[3] = (int)dr["IntValue"];
							break;
						// Each INPn link fills its slot and may raise numberOfPoints. A link of
						// four characters or fewer is stored but not counted.
						case "INP1":
							inLink[0] = (string)dr["StrValue"];
							numberOfPoints = ConversionTrends_CheckNewNumberOfPoints(inLink, 0, numberOfPoints);
							break;
						case "INP2":
							inLink[1] = (string)dr["StrValue"];
							numberOfPoints = ConversionTrends_CheckNewNumberOfPoints(inLink, 1, numberOfPoints);
							break;
						case "INP3":
							inLink[2] = (string)dr["StrValue"];
							numberOfPoints = ConversionTrends_CheckNewNumberOfPoints(inLink, 2, numberOfPoints);
							break;
						case "INP4":
							inLink[3] = (string)dr["StrValue"];
							numberOfPoints = ConversionTrends_CheckNewNumberOfPoints(inLink, 3, numberOfPoints);
							break;
						case "START":
							// START and STOP become 0 when SSSTI is 0; otherwise they keep the
							// row's integer value.
							startTime = ConversionTrends_CheckTimeLimit(noTimeLimit, dr);
							break;
						case "STOP":
							stopTime = ConversionTrends_CheckTimeLimit(noTimeLimit, dr);
							break;
						case "SSSTI":
							timeMode = (int)dr["IntValue"];
							break;
						case "SMODE":
							sampleMode = (int)dr["IntValue"];
							break;
						case "ENABL":
							sampleEnable = (string)dr["StrValue"];
							break;
						case "SAINP":
							samplePointer = (string)dr["StrValue"];
							break;
						case "RTRDA":
							clearSamplePointer = (string)dr["StrValue"];
							break;
						case "SRSEC":
							// Unit index 0, 1 and 2 mean seconds, minutes and hours. Only the unit
							// that matches the current sampleMode changes sampleTime.
							sampleTime = ConnversionTrends_CheckAndSetSampleTime(sampleMode, dr, 0);
							break;
						case "SRMIN":
							sampleTime = ConnversionTrends_CheckAndSetSampleTime(sampleMode, dr, 1);
							break;
						case "SRHRS":
							sampleTime = ConnversionTrends_CheckAndSetSampleTime(sampleMode, dr, 2);
							break;
						default:
							break;
					}
                }
            }
        }
		#region ConvertAllTrends
		/// <summary>
		/// Walks the four input slots and creates one interval trend for each link that splits into
		/// more than two parts on ':' or '/' and does not end in Cause. In modes below 3 it writes
		/// the collected ENABL value back to the source block, and only for links that pass the
		/// split test. In modes 3 and above it also writes SAINP, and does so for every slot.
		/// </summary>
		private void ConversionTrends_BuildNewTrend(int sampleMode, Collection<DataTable> trends, DataTable CheckTrend, DataRow[] selectData)
		{
			int inLinkPointer = 0;
			if (sampleMode < 3)
			{
				for (int i = 0; i < 4; i++)
				{
					// A link such as A:B/C splits into three parts and qualifies; a plain name or
					// A:B does not.
					string[] testForStringType = inLink[i].Split(":/".ToCharArray());
					if (testForStringType.Length > 2)
					{
						inLinkPointer = ConversionTrends_CheckStringType(testForStringType, inLinkPointer, trends, CheckTrend, i);
						CheckTrend.Select("NW8Name = 'ENABL'")[0]["StrValue"] = sampleEnable;
					}
				}
			}
			else
			{
				for (int i = 0; i < 4; i++)
				{
					string[] testForStringType = inLink[i].Split(":/".ToCharArray());
					if (testForStringType.Length > 2)
					{
						inLinkPointer = ConversionTrends_CheckStringType(testForStringType, inLinkPointer, trends, CheckTrend, i);
					}
					CheckTrend.Select("NW8Name = 'SAINP'")[0]["StrValue"] = samplePointer;
					CheckTrend.Select("NW8Name = 'ENABL'")[0]["StrValue"] = sampleEnable;
				}
			}
			// Marks the source header as converted and excluded from migration. The end of the 1-N
			// range is numberOfPoints from the collect step.
			selectData[0]["Results2"] = String.Format("Converted to trend:{0}:1-{1} ", trendName, numberOfPoints);
			selectData[0]["Converted"] = true;
			selectData[0]["Migrate"] = false;
		}
		/// <summary>
		/// Adds a table only when the link's last part is not Cause, and advances the pointer only
		/// for those tables. The returned value therefore counts the tables made so far for this
		/// block.
		/// </summary>
		private int ConversionTrends_CheckStringType(string[] testForStringType, int inLinkPointer, Collection<DataTable>trends, DataTable checkTrend, int i)
		{
			if (!TestForStringType(testForStringType))
			{
				inLinkPointer++;
				trends.Add(CreateIntervalTrend(i, inLinkPointer, checkTrend));
			}
			return inLinkPointer;
		}
		/// <summary>
		/// Returns the sample time in milliseconds when the unit index matches sampleMode, and
		/// otherwise returns the current field unchanged. Example: sampleMode 1 with an SRMIN value
		/// of 5 gives 5 * 60000 = 300000.
		/// </summary>
		private long ConnversionTrends_CheckAndSetSampleTime(int sampleMode, DataRow dr, int unitIndex)
		{
			int[] millisecondsPerUnit = new int[] { 1000, 60000, 3600000 };
			if (sampleMode == unitIndex)
			{
				// The product is computed in int before widening to long, so the hour unit stays
				// within int range only up to 596 hours.
				sampleTime = (int)dr["IntValue"] * millisecondsPerUnit[unitIndex];
			}
			return sampleTime;
		}
		/// <summary>
		/// Returns 0 when the block has no time limit, otherwise the row's integer value.
		/// </summary>
		private int ConversionTrends_CheckTimeLimit(bool noTimeLimit, DataRow dr)
		{
			int timeLimit = 0;
			if (!noTimeLimit)
			{
				timeLimit = (int)dr["IntValue"];
			}
			return timeLimit;
		}
		/// <summary>
		/// Returns the caller's count, raised by one when the link at index is longer than four
		/// characters.
		/// </summary>
		private int ConversionTrends_CheckNewNumberOfPoints(string[] inLink, int index, int numberOfPoints)
		{
			if (inLink[index].Length > 4)
			{
				numberOfPoints++;
			}
			return numberOfPoints;
		}
		#endregion 
		/// <summary>
		/// Builds a copy that keeps only ASCII letters, digits, underscore and space, in their
		/// original order; null gives an empty string. Example: Zone-1 Temp. becomes Zone1 Temp.
		/// </summary>
		private string RemoveBadCharacters(string description)
        {
            string allowedBaseFolderName = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789_ ";
            string newDescription = string.Empty;

            for (int i = 0; description != null && i < description.Length; i++)
            {
                if (allowedBaseFolderName.IndexOf(description[i]) != -1)
                {
                    newDescription += description[i];
                }
            }
            return newDescription;
        }
        /// <summary>
        /// Sets issue columns on the source block's rows before conversion. Each Select below
        /// indexes its first result, so the block must hold SSSTI, SMODE, RTRDA and ENABL rows.
        /// </summary>
        private void TestTrendBlockForIssues(DataTable CheckTrend)
        {
            // Input-point links that have more than two parts and end in Cause get TREND_STRING;
            // BuildNewTrend skips these same links.
            DataRow[] dataRows = CheckTrend.Select("VType = 'IN_PTI'");
            foreach (DataRow dr in dataRows)
            {
                string[] testForStringType = ((string)dr["StrValue"]).Split(":/".ToCharArray());
                if (testForStringType.Length > 2 && TestForStringType(testForStringType))
                {
                    dr["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.TREND_STRING);
                    dr["IssueNumber"] = Messages.Issues.TREND_STRING;
                    dr["Issues"] = true;
                }
            }
            dataRows = CheckTrend.Select("NW8Name = 'SSSTI'");
            CheckSSSTIString(dataRows);

            dataRows = CheckTrend.Select("NW8Name = 'SMODE'");
            CheckSMODEStrings(dataRows, CheckTrend);

            dataRows = CheckTrend.Select("NW8Name = 'RTRDA'");
            CheckRTRDAStrings(dataRows);

            dataRows = CheckTrend.Select("NW8Name = 'ENABL'");
            CheckENABLStrings(dataRows, CheckTrend);

            CheckTrend.AcceptChanges();
        }
        /// <summary>
        /// Checks the ENABL link only if it is longer than two characters, is not On or Off, and
        /// holds at least one '/'. With three or more parts, the table and item are the second and
        /// third parts; otherwise they are the first and second. So X/AHU1/DO3 and AHU1/DO3 both
        /// check item DO3 in table AHU1.
        /// </summary>
        private void CheckENABLStrings(DataRow[] testStrings, DataTable checkTrend)
        {
            if (((string)testStrings[0]["StrValue"]).Length > 2)
            {
                string[] testForValidLink = ((string)testStrings[0]["StrValue"]).Split("/".ToCharArray());
                if (!testForValidLink[0].Equals("On") && !testForValidLink[0].Equals("Off") && testForValidLink.Length > 1)
                {
                    string testForTable;
                    string testForItem;

                    if (testForValidLink.Length > 2)
                    {
                        testForTable = testForValidLink[1];
                        testForItem = testForValidLink[2];
                    }
                    else
                    {
                        testForTable = testForValidLink[0];
                        testForItem = testForValidLink[1];
                    }
                    CheckForItemLinkValid(testForTable, testForItem, testStrings, checkTrend);
                }
            }
        }
        /// <summary>
        /// Looks for the first table named testForTable, ignoring case, and in it for a row whose
        /// NW8Name is the item. A found item reports nothing and a missing item flags BAD_LINK. If
        /// no table has that name, nothing is flagged.
        /// </summary>
        private void CheckForItemLinkValid(string testForTable, string testForItem, DataRow[] testStrings, DataTable checkTrend)
        {
            foreach (var dt in WorkingList)
            {
                if (String.Compare(dt.TableName, testForTable, true, CultureInfo.CurrentCulture) == 0)
                {
                    // Single quotes are doubled so the item name stays one literal inside the
                    // Select filter.
                    string FindWhat = String.Format("NW8Name = '{0}'", testForItem.Replace("'", "''"));
                    DataRow[] validItem = dt.Select(FindWhat);
                    if (!DBNull.Value.Equals(validItem) && validItem.Length >= 1 && String.Compare((string)validItem[0]["NW8Name"], testForItem, true, CultureInfo.CurrentCulture) == 0)
                    {
                        break;
                    }
                    else
                    {
                        // Keeps the first two colon-separated parts of the trend table's name, so
                        // A:B:C becomes A:B. The name needs at least one colon, or the index
                        // throws.
                        string[] tName = checkTrend.TableName.Split(":".ToCharArray());
                        string sName = string.Format("{0}:{1}", tName[0], tName[1]);
                        LocateAndSetDisplay(WorkingList, sName, testStrings);
                        return;
                    }
                }
            }
        }
        /// <summary>
        /// Flags BAD_LINK on the row that has the checked row's NW8Name, inside the first table
        /// whose name equals errorTableName ignoring case, then commits that table. The parameter
        /// hides the field of the same name. Assumes that row exists in the table.
        /// </summary>
        private void LocateAndSetDisplay(Collection<DataTable> WorkingList, string errorTableName, DataRow[] testStrings)
        {
            foreach (var dt in WorkingList)
            {
                if (dt.TableName.Equals(errorTableName, StringComparison.CurrentCultureIgnoreCase))
                {
                    DataRow[] row = dt.Select("NW8Name = '" + ((string)testStrings[0]["NW8Name"]).Replace("'", "''") + "'");
                    row[0]["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.BAD_LINK);
                    row[0]["IssueNumber"] = Messages.Issues.BAD_LINK;
                    row[0]["Issues"] = true;
                    dt.AcceptChanges();
                    return;
                }
            }
        }
        /// <summary>
        /// An RTRDA value longer than three characters is taken as a link and gets TREND_CLEAR.
        /// </summary>
        private void CheckRTRDAStrings(DataRow[] testStrings)
        {
            if (((string)testStrings[0]["StrValue"]).Length > 3)
            {
                testStrings[0]["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.TREND_CLEAR);
                testStrings[0]["IssueNumber"] = Messages.Issues.TREND_CLEAR;
                testStrings[0]["Issues"] = true;
            }
        }
        /// <summary>
        /// Sample modes above 2 require SAINP to contain a colon. Without one, the SAINP row gets
        /// MISSING_REFERENCE, not the SMODE row.
        /// </summary>
        private void CheckSMODEStrings(DataRow[] testStrings, DataTable checkTrend)
        {
            if ((int)testStrings[0]["IntValue"] > 2)
            {
                testStrings = checkTrend.Select("NW8Name = 'SAINP'");
                if (((string)testStrings[0]["StrValue"]).Split(":".ToCharArray()).Length < 2)
                {
                    testStrings[0]["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.MISSING_REFERENCE);
                    testStrings[0]["IssueNumber"] = Messages.Issues.MISSING_REFERENCE;
                    testStrings[0]["Issues"] = true;
                }
            }
        }
        /// <summary>
        /// Only an SSSTI value of exactly 1 gets CREATE_SCHEDULE.
        /// </summary>
        private void CheckSSSTIString(DataRow[] testStrings)
        {
            if ((int)testStrings[0]["IntValue"] == 1)
            {
                testStrings[0]["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.CREATE_SCHEDULE);
                testStrings[0]["IssueNumber"] = Messages.Issues.CREATE_SCHEDULE;
                testStrings[0]["Issues"] = true;
            }
        }
        /// <summary>
        /// Builds a table named Trend:name:n, where n is the input slot plus one, so a skipped slot
        /// leaves a gap in the numbering. The table gets the standard column labels, a header row
        /// of type 0 and one row per TrendRowName entry.
        /// </summary>
        private DataTable CreateIntervalTrend(int i, int inLinkPointer, DataTable CheckTrend)
        {
            DataTable dt = new DataTable(String.Format("Trend:{0}:{1}", trendName, i + 1));
            dt.Locale = System.Globalization.CultureInfo.CurrentCulture;
            NW8000BlockVariable.SetColumnLabels(dt);

            dt.Rows.Add(BuildTopRow(0, i + 1, dt.NewRow()));
            dt.AcceptChanges();

            for (int rowCount = 0; rowCount < TrendRowName.Length; rowCount++)
            {
                // AcceptChanges after each Add commits the rows one by one as they are built.
                dt.Rows.Add(BuildNextRow(i, rowCount, inLinkPointer, dt.NewRow(), CheckTrend));
                dt.AcceptChanges();
            }
            return dt;
        }
        /// <summary>
        /// Same layout as CreateIntervalTrend, but the header row carries type 1.
        /// </summary>
        private DataTable CreateChangeOfStateTrend(int i, int inLinkPointer, DataTable CheckTrend)  
        {
            DataTable dt = new DataTable(String.Format("Trend:{0}:{1}", trendName, i + 1));
            dt.Locale = System.Globalization.CultureInfo.CurrentCulture;
            NW8000BlockVariable.SetColumnLabels(dt);

            dt.Rows.Add(BuildTopRow(1, i + 1, dt.NewRow()));
            dt.AcceptChanges();

            for (int rowCount = 0; rowCount < TrendRowName.Length; rowCount++)
            {
                dt.Rows.Add(BuildNextRow(i, rowCount, inLinkPointer, dt.NewRow(), CheckTrend));
                dt.AcceptChanges();
            }
            return dt;
        }
        /// <summary>
        /// Fills the header row: the integer value holds the trend type, and NSPName is name:n with
        /// n the one-based input slot. The two result columns together read as a converted-to
        /// message.
        /// </summary>
        private DataRow BuildTopRow(int type, int inLinkPointer, DataRow topRow)
        {
            topRow["NW8Type"] = "TREND";
            topRow["NW8Name"] = trendName;
            topRow["NSPType"] = "trend";
            topRow["NSPName"] = string.Format("{0}:{1}", trendName, inLinkPointer);
            topRow["StrValue"] = trendDescription;
            topRow["IntValue"] = type;
            topRow["Migrate"] = true;
            topRow["Converted"] = true;
            topRow["Issues"] = false;
            topRow["Results1"] = String.Format("TREND.{0} Input #{1} Converted to", trendName, inLinkPointer);
            topRow["Results2"] = String.Format("trend:{0}:{1}", trendName, inLinkPointer);
            topRow["Folder"] = "Trends";
            return topRow;
        }
        /// <summary>
        /// Fills generated row rowCount from the matching entries of the parallel arrays and from
        /// the collected fields; the input link comes from slot i.
        /// </summary>
        private DataRow BuildNextRow(int i, int rowCount, int inLinkPointer, DataRow nextRow, DataTable CheckTrend)
        {
            nextRow["NW8Type"] = "TREND";
            nextRow["NW8Name"] = GetNW8000Name(rowCount);
            nextRow["NSPName"] = GetTrendName(rowCount);
            nextRow["NSPType"] = "trend";
            nextRow["NSPAbbrev"] = GetTrendName(rowCount);

            // The string value comes from GetTrendStringValue, unless rowCount equals VALID_ENABLE
            // and the enable link is shorter than four characters, in which case it is empty.
            nextRow["StrValue"] = (rowCount == VALID_ENABLE) && (sampleEnable.Length < 4) ? "" : GetTrendStringValue(rowCount, inLink[i], sampleTime, numberOfSamples, sampleMode,
                                                      startTime, samplePointer, timeMode, sampleEnable);
            nextRow["IntValue"] = GetIntAttributeValue(rowCount, sampleMode);
            nextRow["DefStrVal"] = "EMPTY";
            nextRow["NSPAttribName"] = GetTrendAttribute(rowCount);
            nextRow["IntUnits"] = -1;
            nextRow["StrUnits"] = "";
            // Rows 1 and 2 are input-point links, and so is row 6 in sample modes above 2. Tab
            // rows 0 and 3 get no type, and the remaining rows are TREND.
            nextRow["VType"] = ((rowCount == 1) || (rowCount == 2) || ((rowCount == 6) && (sampleMode > 2))) ? "IN_PTI" :
                               ((rowCount == 0) || (rowCount == 3)) ? "" : "TREND";
            nextRow["Override"] = false;
            nextRow["Migrate"] = true;
            nextRow["Converted"] = ((rowCount == 0) || (rowCount == 3)) ? false : true;
            // A new row holds DBNull unless its column has a default, so Issues is set to false
            // only when nothing else supplied it.
            if (DBNull.Value.Equals(nextRow["Issues"]))
            {
                nextRow["Issues"] = false;
            }
            nextRow["UseXML"] = ((rowCount == 0) || (rowCount == 3)) ? false : true;
            nextRow["Folder"] = "Trends";
            return nextRow;
        }
        /// <summary>
        /// Appends a ten-row Invert object in fixed order: header, Parameters tab, update time,
        /// invert input, action output, Input Configuration tab, calculate enable, digital input
        /// linked to nLink, Output Values tab and a Boolean output. Each row is committed as soon
        /// as it is added.
        /// </summary>
        private void CreateInvertObject(DataTable nObject, string nLink, string tName, int item, int upTime)
        {
            for (int rowCount = 0; rowCount < 10; rowCount++)
            {
                switch (rowCount)
                {
                    case 0:
                        {
                            nObject.Rows.Add(FirstRow(nObject, tName, item));
                            break;
                        }
                    case 1:
                    case 5:
                    case 8:
                        {
                            nObject.Rows.Add(InvertRowTab(nObject, rowCount));
                            break;
                        }
                    case 2:
                        {
                            nObject.Rows.Add(InvertRowOne(nObject, upTime));
                            break;
                        }
                    case 3:
                        {
                            nObject.Rows.Add(InvertRowTwo(nObject));
                            break;
                        }
                    case 4:
                        {
                            nObject.Rows.Add(InvertRowThree(nObject));
                            break;
                        }
                    case 6:
                        {
                            nObject.Rows.Add(InvertRowFour(nObject));
                            break;
                        }
                    case 7:
                        {
                            nObject.Rows.Add(InvertRowFive(nObject, nLink));
                            break;
                        }
                    case 9:
                        {
                            nObject.Rows.Add(InvertRowSix(nObject, nLink));
                            break;
                        }
                }
                nObject.AcceptChanges();
            }
        }
        /// <summary>
        /// Header row for the Invert object; Results1 and Results2 read as a message naming the
        /// trend it feeds, with x in place of an input number.
        /// </summary>
        private DataRow FirstRow(DataTable nObject, string tName, int item)
        {
            DataRow firstRow = nObject.NewRow();
            firstRow["NW8Type"] = "NEW";
            firstRow["NW8Name"] = tName;
            firstRow["NSPType"] = "Invert";
            firstRow["NSPName"] = String.Format("{0}", tName);
            firstRow["StrValue"] = "";
            firstRow["IntValue"] = -1;
            firstRow["Migrate"] = true;
            firstRow["Converted"] = true;
            firstRow["Issues"] = false;
            firstRow["Results1"] = String.Format("<B>Invert</B> Object created as trigger input to");
            firstRow["Results2"] = String.Format("trend:{0}:x", tName);
            firstRow["Folder"] = "Control";
            return firstRow;
        }
        private DataRow InvertRowTab(DataTable nObject, int i)
        {
            DataRow tabRow = nObject.NewRow();
            tabRow["NW8Type"] = "LOGIC";
            tabRow["NW8Name"] = "TAB";
            tabRow["NSPType"] = "Invert";
            // Index 5 gives the Input Configuration tab, 1 gives Parameters, and any other value
            // gives Output Values, matching the positions CreateInvertObject passes.
            string tabName = (i == 5) ? "Input Configuration" : (i == 1) ? "Parameters" : "Output Values";
            tabRow["NSPName"] = tabName;
            tabRow["StrValue"] = tabName;
            tabRow["Migrate"] = true;
            tabRow["UseXML"] = false;
            return tabRow;
        }
        private DataRow InvertRowOne(DataTable nObject, int upTime)
        {
            // The six values fill the first six columns by position, so they rely on the column
            // order the table was created with. The same holds for the other InvertRow builders.
            string[] rowInfo = new string[] { "LOGIC", "UPTIM", "Invert", "UpTim", "UpTim", "Update time" };
            DataRow newRow = nObject.NewRow();
            for (int x = 0; x < 6; x++)
            {
                newRow[x] = rowInfo[x];
            }
            newRow["IntValue"] = upTime;
            // The update time is stored both as an integer and as its text.
            newRow["StrValue"] = String.Format("{0}", upTime);
            newRow["IntUnits"] = 5;
            newRow["StrUnits"] = "Sec";
            newRow["Migrate"] = true;
            newRow["UseXML"] = true;
            return newRow;
        }
        private DataRow InvertRowTwo(DataTable nObject)
        {
            string[] rowInfo = new string[] { "LOGIC", "INVT1", "Invert", "Invt1", "Invt1", "Invert input" };
            DataRow newRow = nObject.NewRow();
            for (int x = 0; x < 6; x++)
            {
                newRow[x] = rowInfo[x];
            }
            newRow["IntValue"] = 0;
            newRow["StrValue"] = "Normal";
            newRow["IntUnits"] = -1;
            newRow["StrUnits"] = "";
            newRow["Migrate"] = true;
            newRow["UseXML"] = true;
            return newRow;
        }
        private DataRow InvertRowThree(DataTable nObject)
        {
            string[] rowInfo = new string[] { "LOGIC", "INOUT", "Invert", "InOut", "InOut", "Action output" };
            DataRow newRow = nObject.NewRow();
            for (int x = 0; x < 6; x++)
            {
                newRow[x] = rowInfo[x];
            }
            newRow["IntValue"] = 0;
            newRow["StrValue"] = "Normal";
            newRow["IntUnits"] = -1;
            newRow["StrUnits"] = "";
            newRow["Migrate"] = true;
            newRow["UseXML"] = true;
            return newRow;
        }
        private DataRow InvertRowFour(DataTable nObject)
        {
            string[] rowInfo = new string[] { "LOGIC", "CENAB", "Invert", "Cenab", "Cenab", "Calculate enable" };
            DataRow newRow = nObject.NewRow();
            for (int x = 0; x < 6; x++)
            {
                newRow[x] = rowInfo[x];
            }
            newRow["IntValue"] = 1;
            newRow["StrValue"] = "On";
            // Calculate enable is set On and marked overridden.
            newRow["override"] = true;
            newRow["IntUnits"] = -1;
            newRow["StrUnits"] = "";
            newRow["Migrate"] = true;
            newRow["UseXML"] = true;
            return newRow;
        }
        private DataRow InvertRowFive(DataTable nObject, string nLink)
        {
            string[] rowInfo = new string[] { "LOGIC", "DINP1", "Invert", "DInp1", "DInp1", "Digital input 1" };
            DataRow newRow = nObject.NewRow();
            for (int x = 0; x < 6; x++)
            {
                newRow[x] = rowInfo[x];
            }
            newRow["IntValue"] = -1;
            newRow["StrValue"] = nLink;
            newRow["Override"] = false;
            newRow["VType"] = "IN_DI";
            newRow["IntUnits"] = -1;
            newRow["StrUnits"] = "";
            newRow["Migrate"] = true;
            newRow["UseXML"] = true;
            // A link without a colon gets MISSING_INPUT_LINK and is marked overridden.
            if (nLink.Split(":".ToCharArray()).Length < 2)
            {
                newRow["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.MISSING_INPUT_LINK);
                newRow["IssueNumber"] = Messages.Issues.MISSING_INPUT_LINK;
                newRow["Override"] = true;
            }
            return newRow;
        }
        private DataRow InvertRowSix(DataTable nObject, string nLink)
        {
            string[] rowInfo = new string[] { "LOGIC", "BV", "Invert", "BV", "BV", "Boolean value output" };
            DataRow newRow = nObject.NewRow();
            for (int x = 0; x < 6; x++)
            {
                newRow[x] = rowInfo[x];
            }
            newRow["IntValue"] = -1;
            newRow["Override"] = false;
            newRow["VType"] = "OUT_BV";
            newRow["IntUnits"] = 0;
            newRow["StrUnits"] = "";
            newRow["Migrate"] = true;
            newRow["UseXML"] = false;
            return newRow;
        }
        /// <summary>
        /// These three lookups index the parallel arrays; an index outside 0 to 11 throws.
        /// </summary>
        private string GetNW8000Name(int i)
        {
            return NW8000TrendName[i];
        }
        private string GetTrendName(int i)
        {
            return TrendRowName[i];
        }
        private string GetTrendAttribute(int i)
        {
            return TrendRowAttribute[i];
        }
        /// <summary>
        /// Row 4, the input type, gives 1 for sample modes above 2 and 0 otherwise. Row 6, the
        /// trigger kind, gives 2 only for mode 3 and 0 otherwise. Every other row gets -1.
        /// </summary>
        private int GetIntAttributeValue(int i, int sMode)
        {
            int intValue;
            switch (i)
            {
                case 4:
                    {
                        intValue = (sMode > 2) ? 1 : 0;
                        break;
                    }
                case 6:
                    {
                        intValue = (sMode == 3) ? 2 : 0;
                        break;
                    }
                default:
                    intValue = -1;
                    break;
            }
            return intValue;
        }
        /// <summary>
        /// Maps a generated row index to its text value; indexes 0 to 11 follow the arrays. Index
        /// 12 returns the enable link only when it is longer than three characters, index 13
        /// returns an empty string, and any other index returns 0.
        /// </summary>
        private string GetTrendStringValue(int i, string inLink, long sampleTime, int nSize, int sMode, int startTime, string samplePointer,
                                           int timeMode, string enablePointer)
        {
            string retVal = "";
            switch (i)
            {
                case 0:
                case 3:
                    retVal = TrendRowName[i];
                    break;
                case 1:
                    string[] testForStringType = inLink.Split(":/".ToCharArray());
                    retVal = CheckInputType(testForStringType, inLink);
                    break;
                case 4:
                    retVal = CheckLogType(sMode, timeMode);
                    break;
                case 5:
                    // A zero or negative sample time falls back to 30000 milliseconds.
                    retVal = String.Format("{0}", sampleTime > 0 ? sampleTime : 30000);
                    break;
                case 2:
                    retVal = String.Format("{0}", samplePointer);
                    break;
                case 6:
                    retVal = CheckTriggerKind(sMode);
                    break;
                case 7:
                    // The maximum handle interval is one less than the sample interval, so 60000
                    // gives 59999; with no interval the value is 0.
                    retVal = String.Format("{0}", sampleTime > 0 ? sampleTime - 1 : 0);
                    break;
                case 8:
                    retVal = String.Format("{0}", nSize);
                    break;
                case 9:
                    retVal = CheckActivationType(sMode, enablePointer);
                    break;
                case 10:
                    // The start time is packed as hours times 2048 plus minutes times 64 plus
                    // seconds, so 8:30:15 is 8*2048+30*64+15 = 18319. The uint cast turns a
                    // negative value into a huge hour, so such a value, like any hour of 24 or
                    // more, resets the whole time to 0.
                    int h = (int)((uint)startTime / 2048);
                    if ((h >= 24) || (h < 0))
                    {
                        startTime = 0;
                        h = 0;
                    }
                    int m = (int)((startTime & 0x7FF) / 64);
                    // Seconds take the low six bits, so values 60 to 63 can occur, and the
                    // DateTime constructor throws on them.
                    int s = (int)(startTime & 0x3F);
                    DateTime today = DateTime.Now;
                    DateTime start = new DateTime(today.Year, today.Month, today.Day, h, m, s);
                    // Date drops the time of day, so the text is Tx followed by the binary form of
                    // today's date at midnight.
                    retVal = String.Format("Tx{0}", start.Date.ToBinary());
                    break;
                case 11:
                    retVal = CheckEnableType(enablePointer);
                    break;
                case 12:
                    if ((enablePointer != null) && (enablePointer.Length > 3))
                    {
                        retVal = String.Format("{0}", enablePointer);
                    }
                    break;
                case 13:
                    break;
                default:
                    retVal = "0";
                    break;
            }
            return retVal;
        }
        /// <summary>
        /// Mode 3 gives 2. Other modes give 1 when an enable link longer than three characters
        /// exists, and 0 otherwise.
        /// </summary>
        private string CheckActivationType(int sMode, string enablePointer)
        {
            string retValue = "{0}";
            int value;
            if (sMode != 3)
            { value = (enablePointer != null) && (enablePointer.Length > 3) ? 1 : 0; }
            else
            { value = 2; }
            return String.Format(retValue, value);
        }
        /// <summary>
        /// Returns 1 when an enable link longer than three characters exists, otherwise 0; null
        /// counts as no link.
        /// </summary>
        private string CheckEnableType(string enablePointer)
        {
            string retVal;
            if ((enablePointer != null) && (enablePointer.Length > 3))
            {
                retVal = "1";
            }
            else
            {
                retVal = "0";
            }
            return retVal;
        }
        /// <summary>
        /// Mode 3 means Change- Off to On, higher modes mean Change of State, and lower modes have
        /// no trigger text.
        /// </summary>
        private string CheckTriggerKind(int sMode)
        {
            if (sMode >= 3)
            {
                if (sMode == 3)
                {
                    return "Change- Off to On";
                }
                else
                {
                    return "Change of State";
                }
            }
            return "";
        }
        /// <summary>
        /// Sample modes above 2 read as Variable Triggered, and an SSSTI value of 1 forces that
        /// text in lower modes too.
        /// </summary>
        private string CheckLogType(int sMode, int timeMode)
        {
            string retValue = String.Format("{0}", sMode > 2 ? "Variable Triggered" : "Timed Interval");

            if (timeMode == 1)
            {
                retValue = String.Format("{0}", "Variable Triggered");
            }
            return retValue;
        }
        /// <summary>
        /// A link ending in Cause is written as Off instead of the link text.
        /// </summary>
        private string CheckInputType(string[] testForStringType, string inLink)
        {
            string retVal;
            if (TestForStringType(testForStringType))
            {
                retVal = "Off";
            }
            else
            {
                retVal = String.Format("{0}", inLink);
            }
            return retVal;
        }
        /// <summary>
        /// True when the last part of the split link equals Cause, ignoring case. Split always
        /// returns at least one part, so the index is valid.
        /// </summary>
        private bool TestForStringType(string[] testItem)
        {
            return String.Compare(testItem[((testItem).Length) - 1], "Cause", true, CultureInfo.CurrentCulture) == 0;
        }
        /// <summary>
        /// Checks the SAINP, ENABL and INPX rows of each generated table. A value containing '/' is
        /// split into table and item by the same rule as CheckENABLStrings and checked against
        /// WorkingList; values without '/' are skipped.
        /// </summary>
        private void TestAllLinks(Collection<DataTable> trends)
        {
            foreach (DataTable dt in trends)
            {
                foreach (DataRow dr in dt.Select("NW8Name = 'SAINP' OR NW8Name = 'ENABL' OR NW8Name = 'INPX'"))
                {
                    DataRow[] testItem = null;   // Make this explicitly Nulll for use in the called function 
                    string[] testStrings = ((string)dr["StrValue"]).Split("/".ToCharArray());
                    if (testStrings.Length > 1)
                    {
                        string testForTable;
                        string testForItem;

                        if (testStrings.Length > 2)
                        {
                            testForTable = testStrings[1];
                            testForItem = testStrings[2];
                        }
                        else
                        {
                            testForTable = testStrings[0];
                            testForItem = testStrings[1];
                        }
                        ValidateItemLink(testForTable, testForItem, dt, testItem, testStrings, dr);
                    }
                }
            }
        }
        /// <summary>
        /// On a missing item, shortens the generated table name Trend:name:n to Trend:name and
        /// reports there. The incoming validItem is overwritten by the lookup.
        /// </summary>
        private void ValidateItemLink(string testForTable, string testForItem, DataTable dt, DataRow[] validItem, 
                                      string[] checkLine, DataRow dr)
        {
            foreach (var dataTable in WorkingList)
            {
                if (String.Compare(dataTable.TableName, testForTable, true, CultureInfo.CurrentCulture) == 0)
                {
                    string FindWhat = String.Format("NW8Name = '{0}'", testForItem.Replace("'", "''"));       // could only be one because name is unique
                    validItem = dataTable.Select(FindWhat);
                    if (!DBNull.Value.Equals(validItem) && validItem.Length >= 1 && String.Compare((string)validItem[0]["NW8Name"], testForItem, true, CultureInfo.CurrentCulture) == 0)
                    {
                        break;
                    }
                    else
                    {
                        // The generated tables are appended only after this check, so the report
                        // can only land in an existing table whose name matches, ignoring case.
                        string[] tName = dt.TableName.Split(":".ToCharArray());
                        string sName = string.Format("{0}:{1}", tName[0], tName[1]);
                        CheckAndReportOnLinks(sName, dr, dt);
                        return;
                    }
                }
            }
        }
        /// <summary>
        /// In every table named errorTableName, ignoring case, finds the first row whose string
        /// value equals the bad link. It flags that row BAD_LINK, sets the generated row's value to
        /// 0 and commits both tables. If no row matches, nothing changes; an exception is logged
        /// and the search goes on with the next table.
        /// </summary>
        private void CheckAndReportOnLinks(string errorTableName, DataRow dr, DataTable dt)
        {
            foreach (var dataTable in WorkingList)
            {
                if (String.Compare(dataTable.TableName, errorTableName, true, CultureInfo.CurrentCulture) == 0)
                {
                    try
                    {
                        DataRow[] row = dataTable.Select("StrValue = '" + ((string)dr["StrValue"]).Replace("'", "''") + "'");
                        if (row.Length != 0)
                        {
                            row[0]["Results1"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.BAD_LINK);
                            row[0]["IssueNumber"] = Messages.Issues.BAD_LINK;
                            row[0]["Issues"] = true;
                            dataTable.AcceptChanges();
                            dr["StrValue"] = "0";
                            dt.AcceptChanges();
                        }
                    }
                    catch (Exception e)
                    {
                        NW8000Process.WriteLineToReportFile("Trend link test failed.  " + e.ToString());
                    }
                }
            }
        }
    }
}
