/*
 * Converts NETWORK 8000 schedule blocks, held as DataTables whose first row carries the Schedule,
 * Migrate and Converted flags, into schedule objects, and writes their converted form.
 * NW8000SchedulesLoad picks a subclass from each table-name prefix and records each object and its
 * source table in static collections. CreateConversionObjects then gathers the tables returned by
 * each schedule's Migrate(), appends them to the shared LocData and rewrites the IN_DI link
 * strings of every table to point at the new objects. The XML helpers write through the static
 * LocalWriter, which Migrate sets first, and Report and BuildReportTable write HTML through
 * NW8000HTMLFile. Dates and times travel as packed integers that CalculateDate and CalculateTime
 * unpack, and the static G_EventIndex and the per-instance CalInstance counters number the written
 * objects.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using System.Linq;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Base class for the schedule kinds built in NW8000SchedulesLoad. It holds the static state
    /// those kinds share (writer, reporter, registry of objects, block tables) and the helpers they
    /// use to build conversion tables, rewrite links and write XML. Most virtual members here
    /// return false, null or -1 and do nothing else.
    /// </summary>
    public class NW8000Schedules
    {
        #region Public Methods

        /// <summary>
        /// Gets the heading for the schedule block.
        /// </summary>
        public string[] ScheduleHeader { get; } = new[] { "SCHEDULE BLOCK ATTRIBUTES", "BLOCK VALUE", "Display Name", "Value", "Comments" };

        /// <summary>
        /// Gets the column headings for the parameter table.
        /// </summary>
        public string[] HeaderLine { get; } = new[] { "Parameters", "Display Name", "Value", "Units", "Comments" };

        /// <summary>
        /// Top header row of each report table, with the source system beside the target. The two
        /// empty cells fill out the four columns that ColSpan and ColumnWidth2 describe.
        /// </summary>
        public string[] BaseHeaderLine { get; } = new[] { "NETWORK 8000", "StruxureWare", "", "" };

        /// <summary>
        /// Widths of the five report columns that go with HeaderLine and ScheduleHeader.
        /// BuildReportTable passes them for every attribute row.
        /// </summary>
        public int[] ColumnWidth { get; } = new[] { 100, 140, 160, 100, 240 };

        /// <summary>
        /// Widths of the four-column rows. BuildReportTable uses them for the block title row and
        /// BuildNW8TopRow for its item row.
        /// </summary>
        public int[] ColumnWidth2 { get; } = new[] { 100, 140, 220, 280 };

        public int[] ColumnWidth3 { get; } = new[] { 190, 0 };

        /// <summary>
        /// Column spans passed with BaseHeaderLine to CreateTableGray in BuildReportTable. The
        /// first two cells each span two columns.
        /// </summary>
        public int[] ColSpan { get; } = new[] { 2, 2, 0, 0 };

        public string[] BS { get; } = new[] { "" };

        /// <summary>
        /// Gets or sets the schedule writer.
        /// </summary>
        /// <value>
        /// The schedule writer.
        /// </value>
        public static NW8000XmlWriter LocalWriter { get => localWriter; set => localWriter = value; }

        /// <summary>
        /// Gets or sets my schedules.
        /// </summary>
        /// <value>
        /// My schedules.
        /// </value>
        public static Collection<NW8000Schedules> MySchedules { get => mySchedules; set => mySchedules = value; }

        /// <summary>
        /// Gets or sets the loc data.
        /// </summary>
        /// <value>
        /// The loc data.
        /// </value>
        public static Collection<DataTable> LocData { get => locData; set => locData = value; }

        /// <summary>
        /// Static counter shared by every schedule object. SpecialEventHeader increments it before
        /// each use, so event numbers keep rising across all schedules written in a run unless
        /// something resets it.
        /// </summary>
        public static int G_EventIndex { get; set; } = 0;

        public string[] CalendarInstance { get; } = new[] { "InstanceNumber", "", "", "0", "", "", "", "", "0", "", "", "" };

        #endregion Public Methods

        #region Private Fields

        /// <summary>
        /// 
        /// An instance of a calendar entry.
        /// </summary>
        private int CalInstance = 1;

        /// <summary>
        /// Suffixes indexed by the link type number that NW8NSPTypeSelectDV receives: 1 is the
        /// disable link and 2 the not-active link. Index 0 only pads the array so those numbers
        /// index directly.
        /// </summary>
        private string[] linkType = new string[] { "", "Disab", "NoAct" };

        /// <summary>
        /// Index 0 is empty so that a month number 1-12 unpacked from a date indexes its
        /// abbreviation directly, as CalculateDate and CalculateEndDate do.
        /// </summary>
        private string[] Months = new string[] { "", "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };

        /// <summary>
        /// Ordered by bit: bit 0 of a day mask is Monday and bit 6 is Sunday. Every code but the
        /// last carries a trailing space, so CalculateDOW can join them by plain concatenation.
        /// </summary>
        private string[] DayCode = new string[] { "Mon ", "Tue ", "Wed ", "Thu ", "Fri ", "Sat ", "Sun" };

        /// <summary>
        /// Object header template for a date range calendar entry: class name, id prefix, display
        /// name, icon and a numeric attribute copied as is. The callers append the instance number
        /// to the id prefix.
        /// </summary>
        private string[] headDateRangeCalendarEntry = new string[] { "system.schedulecommon.propertytypes.calentry.DateRangeCalendarEntry", "CE000", "Calendar Entry", "Property.gif", "16535" };

        /// <summary>
        /// Header template for the effective-period object that CreateDateRange,
        /// CreateDefaultDateRange and CreateEmptyDateRange write.
        /// </summary>
        private string[] headDateRange = new string[] { "system.bacnetcommon.DateRange", "EP", "Effective Period", "Property.gif", "16535" };

        /// <summary>
        /// Element templates for the eight date range properties, laid out as name, empty slot,
        /// default value, then two zero fields. Callers copy one into an item holder and overwrite
        /// slot 2 with the real value. For a repeating year they skip that overwrite on the year
        /// elements, so the template default is written.
        /// </summary>
        private string[] propertyStartYear = new string[] { "StartYear", "", "2155", "0", "0" };

        private string[] propertyStartMonth = new string[] { "StartMonth", "", "255", "0", "0" };

        private string[] propertyStartDay = new string[] { "StartDayOfMonth", "", "255", "0", "0" };

        private string[] propertyStartDOW = new string[] { "StartDayOfWeek", "", "255", "0", "0" };

        private string[] propertyEndYear = new string[] { "EndYear", "", "2155", "0", "0" };

        private string[] propertyEndMonth = new string[] { "EndMonth", "", "255", "0", "0" };

        private string[] propertyEndDay = new string[] { "EndDayOfMonth", "", "255", "0", "0" };

        private string[] propertyEndDOW = new string[] { "EndDayOfWeek", "", "255", "0", "0" };

        /// <summary>
        /// Backing fields for the static properties above. Because they are static, every schedule
        /// object writes to the same writer and reads the same block list, so setting them affects
        /// all instances at once.
        /// </summary>
        private static NW8000XmlWriter localWriter = null;

        private static Collection<NW8000Schedules> mySchedules = new Collection<NW8000Schedules>();

        private static Collection<DataTable> locData = null;

        /// <summary>
        /// Source tables of every schedule that NW8000SchedulesLoad registered, in the order they
        /// were registered. CreateConversionObjects walks this list to rewrite the DV links of each
        /// schedule.
        /// </summary>
        private static Collection<DataTable> inSchedules = new Collection<DataTable>();

        #endregion Private Fields

        #region Protected Enums

        /// <summary>
        /// Block kinds. The ordinal of each value indexes the convertedType array in
        /// DigitalScheduleTopRow, so Calen (1) maps to CALEN and Week (5) to WEEK. Both must keep
        /// the same order.
        /// </summary>
        protected enum BlockType
        {
            /// <summary>
            /// The schedule
            /// </summary>
            Schedule,
            /// <summary>
            /// The calen
            /// </summary>
            Calen,
            /// <summary>
            /// The daily
            /// </summary>
            Daily,
            /// <summary>
            /// The holiday
            /// </summary>
            Holiday,
            /// <summary>
            /// The oss
            /// </summary>
            Oss,
            /// <summary>
            /// The week
            /// </summary>
            Week
        }

        #endregion Protected Enums

        #region Public Methods
        /// <summary>
        /// Gets or sets the loc report.
        /// </summary>
        /// <value>
        /// The loc report.
        /// </value>
        public static NW8000HTMLFile LocReporter { get; set; }

        /// <summary>
        /// Gets or sets the in schedules.
        /// </summary>
        /// <value>
        /// The in schedules.
        /// </value>
        internal static Collection<DataTable> InSchedules { get => inSchedules; set => inSchedules = value; }

        /// <summary>
        /// Creates the schedule objects.
        /// </summary>
        /// <param name="Data">The data.</param>
        public static void NW8000SchedulesLoad(Collection<DataTable> Data)
        {
            // Stores the collection statically so that later lookups such as FindTable and the
            // link tests search these same tables. Every table needs at least one row, because the
            // flags are read from Rows[0].
            LocData = Data;
            NW8000Schedules objectBuild = null;

            foreach (DataTable block in LocData)
            {
                // Only tables flagged as schedules are built. A DBNull flag counts as false and is
                // not cast.
                if (!DBNull.Value.Equals(block.Rows[0]["Schedule"]) && (bool)block.Rows[0]["Schedule"])
                {
                    // The text before the first ':' selects the schedule kind, so "WEEK:1" gives
                    // "WEEK". Table names must contain ':', because IndexOf returns -1 otherwise
                    // and Substring then throws.
                    switch (block.TableName.Substring(0, block.TableName.IndexOf(':')))
                    {
                        case "WEEK":
                            objectBuild = new NW8000ScheduleWeek(block);
                            // Week, calendar, holiday and daily source blocks get Migrate cleared.
                            // OSS blocks keep whatever Migrate flag they had.
                            block.Rows[0]["Migrate"] = false;
                            break;

                        case "CALEN":
                            objectBuild = new NW8000ScheduleCalen(block);
                            block.Rows[0]["Migrate"] = false;
                            break;

                        case "HOLI":
                            objectBuild = new NW8000ScheduleHoliday(block);
                            block.Rows[0]["Migrate"] = false;
                            break;

                        case "OSS":
                            objectBuild = new NW8000ScheduleOss(block);
                            break;

                        case "DAILY":
                            objectBuild = new NW8000ScheduleDaily(block);
                            block.Rows[0]["Migrate"] = false;
                            break;

                        default:
                            break;
                    }

                    if (objectBuild != null)
                    {
                        // Converted records whether the new object found links to the schedule.
                        // AcceptChanges commits the flag edits, so the rows read as unchanged
                        // afterwards.
                        block.Rows[0]["Converted"] = objectBuild.ScheduleFoundLinks;
                        block.AcceptChanges();
                        // The source table and its object are added together, so InSchedules and
                        // MySchedules grow in step and share the same order.
                        InSchedules.Add(block);
                        MySchedules.Add(objectBuild);
                    }
                }
            }
        }

        /// <summary>
        /// Requests the schedule.
        /// </summary>
        /// <param name="tableName">Name of the table.</param>
        /// <returns></returns>
        public NW8000Schedules RequestSchedule(string tableName)
        {
            // Returns the first registered schedule whose name equals tableName exactly
            // (case-sensitive) after NW8CheckBadCharacter cleans it. Returns null when none
            // matches.
            foreach (NW8000Schedules items in MySchedules)
            {
                if (NW8000BlockVariable.NW8CheckBadCharacter(items.ScheduleName) == tableName)
                {
                    return items;
                }
            }
            return null;
        }

        /// <summary>
        /// Creates the conversion objects.
        /// </summary>
        /// <param name="Data">The data.</param>
        public static void CreateConversionObjects(Collection<DataTable> Data)
        {
            // New tables are collected in a separate list and appended only after the loop. Adding
            // them to LocData while the foreach enumerates it would make the enumeration throw.
            LocData = Data;
            Collection<DataTable> conversionTables = new Collection<DataTable>();

            foreach (DataTable block in LocData)
            {
                // As in the loader, a DBNull Schedule flag counts as not a schedule.
                if (!DBNull.Value.Equals(block.Rows[0]["Schedule"]) && (bool)block.Rows[0]["Schedule"])
                {
                    TestAndPopulateConversionObjects(block.TableName, conversionTables);
                }
            }

            foreach (DataTable block in conversionTables)
            {
                if (block != null)
                {
                    // Null entries are skipped, so LocData receives only real tables.
                    LocData.Add(block);
                }
            }

            // Link rewriting runs after the append, so that name lookups made while rewriting can
            // find the SlectDv and DPT tables that were just added.
            foreach (DataTable schedule in InSchedules)
            {
                NW8000Process.Schedule.ModifyAttachedDVLinks(schedule.TableName);
            }
        }

        /// <summary>
        /// Tests if the table has a conversion object / creates one if it exists that was not created in the migrate of the schedule
        /// object.
        /// </summary>
        /// <param name="testName">Name of the test.</param>
        /// <param name="conversionTables">The conversion tables.</param>
        private static void TestAndPopulateConversionObjects(string testName, Collection<DataTable> conversionTables)
        {
            // Compares names case-insensitively and stops at the first match. Each table name
            // therefore triggers at most one schedule's Migrate().
            foreach (NW8000Schedules schedules in MySchedules)
            {
                if (String.Compare(schedules.ScheduleName, testName, true, CultureInfo.CurrentCulture) == 0)
                {
                    foreach (DataTable table in schedules.Migrate())
                    {
                        if (table != null)
                        {
                            conversionTables.Add(table);
                        }
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Migrates the specified data.
        /// </summary>
        /// <param name="Data">The data.</param>
        /// <param name="scheduleData">The schedule data.</param>
        /// <param name="writer">The writer.</param>
        /// <returns></returns>
        public bool Migrate(Collection<DataTable> Data, DataTable scheduleData, NW8000XmlWriter writer)
        {
            // Stores the writer statically. Every XML helper below writes through LocalWriter, so
            // it must be set before CreateNSPScheduleXML runs.
            LocalWriter = writer;

            string name = scheduleData.TableName;
            // Drops a leading type segment, so "Schedule:WEEK:1" becomes "WEEK:1". A two-part name
            // such as "WEEK:1" is kept as it is.
            string[] splitName = name.Split(":".ToCharArray());
            if (splitName.Length > 2)
            {
                name = splitName[1] + ":" + splitName[2];
            }
            else
            {
                name = splitName[0] + ":" + splitName[1];
            }

            foreach (NW8000Schedules sObject in MySchedules)
            {
                // Matches by substring, so the first registered schedule whose name contains the
                // normalized name writes its XML. The method returns true whether or not a
                // schedule was found.
                if (sObject.ScheduleName.Contains(name))
                {
                    sObject.CreateNSPScheduleXML(writer);
                    break;
                }
            }
            return true;
        }

        /// <summary>
        /// Finds the table.
        /// </summary>
        /// <param name="tableName">Name of the table.</param>
        /// <returns>
        /// DataTable large if it found it or null if not.
        /// </returns>
        public DataTable FindTable(string tableName)
        {
            // Both names pass through NW8CheckBadCharacter before a case-insensitive compare, so
            // callers may pass raw or cleaned names. Returns the first matching table or null.
            foreach (DataTable blockTable in locData)
            {
                if (String.Compare(NW8000BlockVariable.NW8CheckBadCharacter(blockTable.TableName),
                      NW8000BlockVariable.NW8CheckBadCharacter(tableName), true, CultureInfo.CurrentCulture) == 0)
                {
                    return blockTable;
                }
            }
            return null;
        }

        /// <summary>
        /// Reports the specified data.
        /// </summary>
        /// <param name="Data">The data.</param>
        /// <param name="reporter">The reporter.</param>
        /// <param name="inLine">if set to <c>true</c> [in line].</param>
        /// <returns></returns>
        public static bool Report(Collection<DataTable> Data, NW8000HTMLFile reporter, bool inLine)
        {
            // Sets the static list and reporter that BuildNW8TopRow and the reporting methods of
            // the schedule kinds use afterwards.
            LocData = Data;
            LocReporter = reporter;

            foreach (DataTable dt in Data)
            {
                if (!DBNull.Value.Equals(dt.Rows[0]["Schedule"]) && (bool)dt.Rows[0]["Schedule"])
                {
                    foreach (NW8000Schedules item in MySchedules)
                    {
                        if (String.Compare(item.ScheduleName, dt.TableName, true, CultureInfo.CurrentCulture) == 0)
                        {
                            // Each matching schedule's FullReport overwrites inLine, so the method
                            // returns the result of the last schedule reported. With no match, the
                            // caller's own value comes back unchanged.
                            inLine = item.FullReport(reporter);
                            break;
                        }
                    }
                }
            }
            return inLine;
        }

        /// <summary>
        /// Returns the number of issues found for this schedule.
        /// </summary>
        /// <param name="Data"></param>
        /// <returns></returns>
        public int IssueCount(DataTable Data)
        {
            int rValue = 0;
            // Returns 0 for tables that are not schedules and for schedules not in the registry.
            // Otherwise FoundIssues of the first case-insensitive name match is returned.
            if (!DBNull.Value.Equals(Data.Rows[0]["Schedule"]) && (bool)Data.Rows[0]["Schedule"])
            {
                foreach (NW8000Schedules item in MySchedules)
                {
                    if (String.Compare(item.ScheduleName, Data.TableName, true, CultureInfo.CurrentCulture) == 0)
                    {
                        rValue = item.FoundIssues;
                        break;
                    }
                }
            }
            return rValue;
        }

        /// <summary>
        /// Checks the block exists in the datatable.
        /// </summary>
        /// <param name="BlockName">Name of the block.</param>
        /// <returns></returns>
        public bool CheckBlockExists(string BlockName)
        {
            bool rValue = false;
            // Keeps scanning after a hit, so the result is true if any table name matches
            // case-insensitively. Names are compared raw, without NW8CheckBadCharacter.
            foreach (DataTable item in locData)
            {
                if (String.Compare(item.TableName, BlockName, true, CultureInfo.CurrentCulture) == 0)
                {
                    rValue = true;
                }
            }
            return rValue;
        }

        /// <summary>
        /// Creates the NSP xml object.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <returns></returns>
        public virtual bool CreateNSPScheduleXML(NW8000XmlWriter writer)
        {
            // pure virtual function should be overriden in child class
            return false;
        }

        /// <summary>
        /// Creates a full report.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        /// <returns></returns>
        public virtual bool FullReport(NW8000HTMLFile reporter)
        {
            // pure virtual function should be overriden in child class
            return false;
        }

        /// <summary>
        /// This function returns the links to this block.
        /// </summary>
        /// <returns></returns>
        public virtual string Links()
        {
            return null;
        }

        /// <summary>
        /// Gets or sets the name of the schedule.
        /// </summary>
        /// <value>
        /// The name of the schedule.
        /// </value>
        public virtual string ScheduleName
        {
            // In the base class a read of ScheduleName gives null and a write throws
            // InvalidOperationException.
            get { return null; }
            set { throw new InvalidOperationException(); }
        }

        /// <summary>
        /// Creates the DPT block for the schedule.
        /// </summary>
        /// <returns></returns>
        public virtual DataTable CreateDpt()
        {
            return null;
        }

        /// <summary>
        /// Creates the NSP schedule DPT block.
        /// </summary>
        /// <returns></returns>
        public virtual DataTable CreateNSPSchedule()
        {
            return null;
        }

        /// <summary>
        /// Creates the SelectAV block for the schedule.
        /// </summary>
        /// <returns></returns>
        public virtual DataTable CreateSelectAV()
        {
            return null;
        }

        /// <summary>
        /// Creates the SelectDV block for the schedule.
        /// </summary>
        /// <returns></returns>
        public virtual Collection<DataTable> CreateSelectDV()
        {
            return new Collection<DataTable>();
        }

        /// <summary>
        /// Gets or sets a value indicating whether [schedule found links].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [schedule found links]; otherwise, <c>false</c>.
        /// </value>
        public virtual bool ScheduleFoundLinks
        {
            // In the base class a read gives false (no links found) and a write throws
            // InvalidOperationException.
            get { return false; }
            set { throw new InvalidOperationException(); }
        }

        /// <summary>
        /// Gets or sets the found issues.
        /// </summary>
        /// <value>
        /// The found issues.
        /// </value>
        public virtual int FoundIssues
        {
            // In the base class a read gives -1 and a write throws InvalidOperationException.
            get { return -1; }
            set { throw new InvalidOperationException(); }
        }

        /// <summary>
        /// Reports the Dpt object to the reporter object.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        public virtual void ReportDptObject(NW8000HTMLFile reporter)
        {
        }

        /// <summary>
        /// Reports the slect av object to the reporter object.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        public virtual void ReportSlectAvObject(NW8000HTMLFile reporter)
        {
        }

        /// <summary>
        /// Reports the slect dv object to the reporter.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        public virtual void ReportSlectDvObject(NW8000HTMLFile reporter)
        {
        }

        /// <summary>
        /// Processes the extra objects to the schedule.
        /// </summary>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="reporter">The reporter.</param>
        public virtual void ProcessTheExtendSchedule(string tableName, NW8000HTMLFile reporter)
        {
        }

        #endregion Public Methods

        #region Public Classes and Enus
#pragma warning disable IDE0060 // Remove unused parameter
        private enum NSPSchedule
        {
            /// <summary>
            /// The binary
            /// </summary>
            Binary = 1,
            /// <summary>
            /// The calendar
            /// </summary>
            Calendar = 2,
            /// <summary>
            /// The analog
            /// </summary>
            Analog = 3,
            /// <summary>
            /// The multi select
            /// </summary>
            MultiSelect = 4
        }

#pragma warning restore IDE0060 // Remove unused parameter
        #endregion Public Classes and Enus

        bool startUsed;

        string modifyLink;

        public virtual System.Collections.ObjectModel.Collection<System.Data.DataTable> Migrate()
        {
            // Returns the extra tables a schedule kind needs. The base class has none and returns
            // null.
            return null;
        }

        #region Protected Methods
        /// <summary>
        /// Creates the digital schedule.
        /// </summary>
        /// <param name="cObject">The c object.</param>
        /// <param name="nValue">The n value.</param>
        /// <returns></returns>
        public DataTable CreateDigitalSchedule(NW8000Schedules cObject, object nValue)
        {
            // nValue must be a boxed BlockType or int. Unboxing any other type to the enum throws
            // InvalidCastException.
            BlockType inType = (BlockType)nValue;
            // ScheduleName needs at least two ':' parts, because DigitalScheduleTopRow reads
            // name[0] and name[1].
            string[] splitName = cObject.ScheduleName.Split(":".ToCharArray());
            // The new table is named "Schedule:" plus the schedule name, so "WEEK:1" gives
            // "Schedule:WEEK:1".
            DataTable newSchedule = new DataTable("Schedule:" + cObject.ScheduleName) { Locale = CultureInfo.CurrentCulture };
            NW8000BlockVariable.SetColumnLabels(newSchedule);
            DataRow topRow = DigitalScheduleTopRow(newSchedule, splitName, inType);
            newSchedule.Rows.Add(topRow);
            newSchedule.AcceptChanges();

            // Each kind adds one row per attribute its row builder knows: 10 for Week, 9 for
            // Calen, 6 for Daily and 14 for Oss. These counts must equal the array lengths in the
            // builders, or the index goes out of range. Holiday and Schedule get only the top row.
            switch (inType)
            {
                case BlockType.Week:
                    // The cast requires cObject to be the subclass that matches inType, or it
                    // throws InvalidCastException.
                    NW8000ScheduleWeek w = (NW8000ScheduleWeek)cObject;
                    for (int index = 0; index < 10; index++)
                    {
                        DataRow setRow = newSchedule.NewRow();
                        SetNewWeekScheduleRow(w, setRow, index);
                        newSchedule.Rows.Add(setRow);
                    }
                    newSchedule.AcceptChanges();
                    break;

                case BlockType.Calen:
                    NW8000ScheduleCalen c = (NW8000ScheduleCalen)cObject;
                    for (int index = 0; index < 9; index++)
                    {
                        DataRow setRow = newSchedule.NewRow();
                        SetNewCalenScheduleRow(c, setRow, index);
                        newSchedule.Rows.Add(setRow);
                    }
                    newSchedule.AcceptChanges();
                    break;

                case BlockType.Daily:
                    NW8000ScheduleDaily d = (NW8000ScheduleDaily)cObject;
                    for (int index = 0; index < 6; index++)
                    {
                        DataRow setRow = newSchedule.NewRow();
                        SetNewDailyScheduleRow(d, setRow, index);
                        newSchedule.Rows.Add(setRow);
                    }
                    newSchedule.AcceptChanges();
                    break;

                case BlockType.Oss:
                    NW8000ScheduleOss o = (NW8000ScheduleOss)cObject;
                    for (int index = 0; index < 14; index++)
                    {
                        DataRow setRow = newSchedule.NewRow();
                        SetNewOssScheduleRow(o, setRow, index);
                        newSchedule.Rows.Add(setRow);
                    }
                    newSchedule.AcceptChanges();
                    break;
            }
            return newSchedule;
        }

        /// <summary>
        /// Digitals the top row of the schedule.
        /// </summary>
        /// <param name="schedule">The schedule.</param>
        /// <param name="name">The name of the schedule after it is split.</param>
        /// <param name="value">The value of the BlockType enum.</param>
        /// <returns></returns>
        private DataRow DigitalScheduleTopRow(DataTable schedule, string[] name, BlockType value)
        {
            // Indexed by the BlockType ordinal, so index 0 (Schedule) gives an empty type.
            string[] convertedType = new[] { "", "CALEN", "DAILY", "HOLI", "OSS", "WEEK" };
            DataRow newRow = schedule.NewRow();

            newRow["NW8Type"] = convertedType[(short)value];
            // The display name joins the first two name parts with a space, so "WEEK" and "1" give
            // "WEEK 1". NSPName and NW8Name get the same text.
            newRow["NSPName"] = newRow["NW8Name"] = name[0] + " " + name[1];
            newRow["NSPType"] = "NSPDigitalSchedule";
            newRow["NSPAttribName"] = "Digital Schedule";
            newRow["Results1"] = newRow["Results1"] = "";
            newRow["Migrate"] = true;
            newRow["Schedule"] = true;
            newRow["Converted"] = true;
            newRow["Issues"] = false;

            return newRow;
        }

        /// <summary>
        /// Sets the new week schedule row.
        /// </summary>
        /// <param name="week">The week.</param>
        /// <param name="dr">The dr.</param>
        /// <param name="i">The i.</param>
        /// <returns></returns>
        private DataRow SetNewWeekScheduleRow(NW8000ScheduleWeek week, DataRow dr, int i)
        {
            // The three arrays run in parallel. Index i gives the source attribute code, the label
            // stored in both NSPAttribName and NSPType, and the name stored in both NSPName and
            // NSPAbbrev.
            string[] convertedType = new[] { "ACTDA", "ONTIM", "OFTIM", "HONTI", "HOFTI", "NOACT", "DISAB", "HOLID", "ONVAL", "OFVAL" };
            string[] atrib = new[] { "Active Days", "Start Time", "Stop Time", "Holiday Start", "Holiday Stop", "Not Active", "Disabled", "Holiday Schedule", "Analog On Value", "Analog Off Value" };
            string[] npsType = new[] { "DaysOfTheWeek", "ScheduleTime", "ScheduleTime", "ScheduleTime", "ScheduleTime", "NoAct", "Disabled", "HolidaySchedule", "OnValue", "OffValue" };
            int num = 0;
            string nameValue = "";
            // Rows 0-4 carry numbers in IntValue and rows 5-9 carry link or value strings in
            // StrValue. The unused column keeps 0 or an empty string.
            switch (i)
            {
                case 0:
                    num = week.WeekScheduleActiveDays;
                    break;

                case 1:
                    num = week.WeekScheduleOnTime;
                    break;

                case 2:
                    num = week.WeekScheduleOffTime;
                    break;

                case 3:
                    num = week.WeekScheduleHolidayOnTime;
                    break;

                case 4:
                    num = week.WeekScheduleHolidayOffTime;
                    break;

                case 5:
                    nameValue = week.ScheduleNotActive;
                    break;

                case 6:
                    nameValue = week.ScheduleDisable;
                    break;

                case 7:
                    nameValue = week.WeekScheduleHolidayControl;
                    break;

                case 8:
                    nameValue = week.WeekScheduleAnalogInputOnValue;
                    break;

                case 9:
                    nameValue = week.WeekScheduleAnalogInputOffValue;
                    break;

                default:
                    break;
            }
            dr["NW8Type"] = "WEEK";
            dr["NW8Name"] = convertedType[i];
            dr["NSPAttribName"] = dr["NSPType"] = atrib[i];
            dr["NSPAbbrev"] = dr["NSPName"] = npsType[i];
            dr["DefStrVal"] = "";
            dr["IntValue"] = num;
            dr["StrValue"] = nameValue;
            // Every generated row is flagged to migrate, as converted, and as part of a schedule.
            dr["Migrate"] = true;
            dr["Converted"] = true;
            dr["Schedule"] = true;
            return dr;
        }

        /// <summary>
        /// Sets the new calen schedule row.
        /// </summary>
        /// <param name="cal">The cal.</param>
        /// <param name="dr">The dr.</param>
        /// <param name="i">The i.</param>
        /// <returns></returns>
        private DataRow SetNewCalenScheduleRow(NW8000ScheduleCalen cal, DataRow dr, int i)
        {
            // Uses the same parallel-array layout as the week rows. Rows 0-3 hold the packed start
            // and end dates and times as numbers, and rows 4-8 hold strings.
            string[] convertedType = new[] { "ONDAT", "ONTIM", "OFDAT", "OFTIM", "MODE", "NOACT", "DISAB", "ONVAL", "OFVAL" };
            string[] atrib = new[] { "Start Date", "Start Time", "End Date", "End Time", "Active Mode", "Not Active", "Disabled", "Analog On Value", "Analog Off Value" };
            string[] npsType = new[] { "ScheduleTime", "ScheduleTime", "ScheduleTime", "ScheduleTime", "ScheduleMode", "NoTActive", "Disabled", "OnValue", "OffValue" };
            int num = 0;
            string nameValue = "";
            switch (i)
            {
                case 0:
                    num = cal.CalendarOnDate;
                    break;

                case 1:
                    num = cal.CalendarOnTime;
                    break;

                case 2:
                    num = cal.CalendarOffDate;
                    break;

                case 3:
                    num = cal.CalendarOffTime;
                    break;

                case 4:
                    nameValue = cal.CalendarMode;
                    break;

                case 5:
                    nameValue = cal.CalendarNotActive;
                    break;

                case 6:
                    nameValue = cal.CalendarDisable;
                    break;

                case 7:
                    nameValue = cal.CalendarAnalogInputOnValue;
                    break;

                case 8:
                    nameValue = cal.CalendarAnalogInputOffValue;
                    break;

                default:
                    break;
            }
            dr["NW8Type"] = "CALEN";
            dr["NW8Name"] = convertedType[i];
            dr["NSPAttribName"] = dr["NSPType"] = atrib[i];
            dr["NSPAbbrev"] = dr["NSPName"] = npsType[i];
            dr["DefStrVal"] = "";
            dr["IntValue"] = num;
            dr["StrValue"] = nameValue;
            dr["Migrate"] = true;
            dr["Converted"] = true;
            dr["Schedule"] = true;
            return dr;
        }

        /// <summary>
        /// Sets the new daily schedule row.
        /// </summary>
        /// <param name="day">The day.</param>
        /// <param name="dr">The dr.</param>
        /// <param name="i">The i.</param>
        /// <returns></returns>
        private DataRow SetNewDailyScheduleRow(NW8000ScheduleDaily day, DataRow dr, int i)
        {
            // Daily rows hold the start and end times as numbers in rows 0-1, then four string
            // rows: not active, disabled, and the analog on and off values.
            string[] convertedType = new[] { "ONTIM", "OFTIM", "NOACT", "DISAB", "ONVAL", "OFVAL" };
            string[] atrib = new[] { "Start Time", "End Time", "Not Active", "Disabled", "Analog On Value", "Analog Off Value" };
            string[] npsType = new[] { "ScheduleTime", "ScheduleTime", "NoTActive", "Disabled", "OnValue", "OffValue" };
            int num = 0;
            string nameValue = "";
            switch (i)
            {
                case 0:
                    num = day.DailyOnTime;
                    break;

                case 1:
                    num = day.DailyOffTime;
                    break;

                case 2:
                    nameValue = day.ScheduleNotActive;
                    break;

                case 3:
                    nameValue = day.ScheduleDisabled;
                    break;

                case 4:
                    nameValue = day.DailyAnalogOnValue;
                    break;

                case 5:
                    nameValue = day.DailyAnalogOffValue;
                    break;

                default:
                    break;
            }
            dr["NW8Type"] = "DAILY";
            dr["NW8Name"] = convertedType[i];
            dr["NSPAttribName"] = dr["NSPType"] = atrib[i];
            dr["NSPAbbrev"] = dr["NSPName"] = npsType[i];
            dr["DefStrVal"] = "";
            dr["IntValue"] = num;
            dr["StrValue"] = nameValue;
            dr["Migrate"] = true;
            dr["Converted"] = true;
            dr["Schedule"] = true;
            return dr;
        }

        /// <summary>
        /// Sets the new oss schedule row.
        /// </summary>
        /// <param name="oss">The oss.</param>
        /// <param name="dr">The dr.</param>
        /// <param name="i">The i.</param>
        /// <returns></returns>
        private DataRow SetNewOssScheduleRow(NW8000ScheduleOss oss, DataRow dr, int i)
        {
            // Fourteen rows in day order, Monday to Sunday. Even indexes hold a day's occupied
            // time and odd indexes the vacancy time of the same day. All values are numbers, so
            // StrValue stays empty.
            string[] convertedType = new[] { "OCCMO", "VACMO", "OCCTU", "VACTU", "OCCWE", "VACWE", "OCCTH", "VACTH", "OCCFR", "VACFR", "OCCSA", "VACSA", "OCCSU", "VACSU" };
            string[] atrib = new[] { "Monday Occupied", "Monday Unoccupied", "Tuesday Occupied", "Tuesday Unoccupied", "Wednes Occupied", "Wednesday Unoccupied", "Thursday Occupied", "Thursday Unoccupied", "Fridday Occupied", "Friday Unoccupied", "Saturday Occupied", "Saturday Unoccupied", "Sunday Occupied", "Sunday Unoccupied" };
            string[] npsType = new[] { "MondayStartTime", "MondayStopTime", "TuesdayStartTime", "TuesdayStopTime", "WednesdayStartTime", "WednesdayStopTime", "ThursdayStartTime", "ThursdayStopTime", "FridayStartTime", "FridayStopTime", "SaturdayStartTime", "SaturdayStopTime", "SundayStartTime", "SundayStopTime" };
            int num = 0;
            string nameValue = "";
            switch (i)
            {
                case 0:
                    num = oss.OssSchedule.OccupiedTimeMonday;
                    break;

                case 1:
                    num = oss.OssSchedule.VacancyTimeMonday;
                    break;

                case 2:
                    num = oss.OssSchedule.OccupiedTimeTuesday;
                    break;

                case 3:
                    num = oss.OssSchedule.VacancyTimeTuesday;
                    break;

                case 4:
                    num = oss.OssSchedule.OccupiedTimeWednesday;
                    break;

                case 5:
                    num = oss.OssSchedule.VacancyTimeWednesday;
                    break;

                case 6:
                    num = oss.OssSchedule.OccupiedTimeThursday;
                    break;

                case 7:
                    num = oss.OssSchedule.VacancyTimeThursday;
                    break;

                case 8:
                    num = oss.OssSchedule.OccupiedTimeFriday;
                    break;

                case 9:
                    num = oss.OssSchedule.VacancyTimeFriday;
                    break;

                case 10:
                    num = oss.OssSchedule.OccupiedTimeSaturday;
                    break;

                case 11:
                    num = oss.OssSchedule.VacancyTimeSaturday;
                    break;

                case 12:
                    num = oss.OssSchedule.OccupiedTimeSunday;
                    break;

                case 13:
                    num = oss.OssSchedule.VacancyTimeSunday;
                    break;

                default:
                    break;
            }
            dr["NW8Type"] = "OSS";
            dr["NW8Name"] = convertedType[i];
            dr["NSPAttribName"] = dr["NSPType"] = atrib[i];
            dr["NSPAbbrev"] = dr["NSPName"] = npsType[i];
            dr["DefStrVal"] = "";
            dr["IntValue"] = num;
            dr["StrValue"] = nameValue;
            dr["Migrate"] = true;
            dr["Converted"] = true;
            dr["Schedule"] = true;
            return dr;
        }
        #endregion Protected Methods

        /// <summary>
        /// Tests if schedule A is used by schedule B
        /// </summary>
        /// <param name="LinkName">Name of the link.</param>
        /// <returns></returns>
        public bool TestForAnalogLink(string LinkName)
        {
            DataRow[] testLinks;
            bool nReturn = false;

            // Checks the IN_AI rows of every table. A row counts when the part of its StrValue
            // before the first '/' equals LinkName case-insensitively. The scan does not stop at
            // the first hit.
            foreach (DataTable block in locData)
            {
                testLinks = block.Select("VType = 'IN_AI'");

                foreach (DataRow dr in testLinks)
                {
                    if (String.Compare(((string)dr["StrValue"]).Split("/".ToCharArray())[0], LinkName, true, CultureInfo.CurrentCulture) == 0)
                    {
                        nReturn = true;
                    }
                }
            }
            return nReturn;
        }

        /// <summary>
        /// Tests the schedule links to see if it is used by other objects.
        /// </summary>
        /// <param name="cObject">The c object.</param>
        /// <returns></returns>
        public bool TestScheduleLinks(NW8000Schedules cObject)
        {
            bool returnValue = false;
            // Only the text before the first '/' of the schedule name is searched for, and the
            // search is a case-sensitive substring test.
            string[] testName = cObject.ScheduleName.Split("/".ToCharArray());

            foreach (DataTable dt in locData)
            {
                // returnValue is passed into each helper, and a helper can only turn it true. One
                // hit in any table therefore makes the result true.
                if (DBNull.Value.Equals(dt.Rows[0]["Schedule"]) || !(bool)dt.Rows[0]["Schedule"])
                {
                    //not a schedule block
                    returnValue = TestMyNotScheduleLink(dt, returnValue, testName);
                }
                else
                {
                    returnValue = TestMyScheduleLink(dt, returnValue, testName);
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Tests my not schedule link.
        /// </summary>
        /// <param name="dt">The dt.</param>
        /// <param name="rValue">The return value.</param>
        /// <param name="testName">Name of the test.</param>
        /// <returns></returns>
        private bool TestMyNotScheduleLink(DataTable dt, bool rValue, string[] testName)
        {
            bool tValue = rValue;
            // For blocks that are not schedules, any analog or digital input whose StrValue
            // contains the name counts as a use.
            foreach (DataRow dr in dt.Select("VType = 'IN_AI' OR VType = 'IN_DI'"))
            {
                if (((string)dr["StrValue"]).Contains(testName[0]))
                {
                    tValue = true;
                }
            }
            return tValue;
        }

        /// <summary>
        /// Tests my schedule link.
        /// </summary>
        /// <param name="dt">The dt.</param>
        /// <param name="rValue">The return value.</param>
        /// <param name="testName">Name of the test.</param>
        /// <returns></returns>
        private bool TestMyScheduleLink(DataTable dt, bool rValue, string[] testName)
        {
            bool tValue = rValue;
            // In schedule blocks only the digital inputs named DISAB, NOACT, HOSCH or FOENA count.
            // Other schedule inputs do not mark the schedule as used.
            if ((bool)dt.Rows[0]["Schedule"])
            {
                foreach (DataRow dr in dt.Select("VType = 'IN_DI' AND ( NW8Name = 'DISAB' OR NW8Name = 'NOACT' OR NW8Name = 'HOSCH' OR NW8Name = 'FOENA')"))
                {
                    if (((string)dr["StrValue"]).Contains(testName[0]))
                    {
                        tValue = true;
                    }
                }
            }
            return tValue;
        }

        /// <summary>
        /// Tests all links in all blocks to see if this schedule is used in them.
        /// </summary>
        /// <param name="cObject">The c object.</param>
        /// <returns></returns>
        public bool TestAllLinks(NW8000Schedules cObject)
        {
            DataRow[] testLinks;
            bool nReturn = false;
            string[] testName = cObject.ScheduleName.Split("/".ToCharArray());

            // Applies the same test as for non-schedule blocks to every table, whatever its
            // Schedule flag.
            foreach (DataTable block in locData)
            {
                testLinks = block.Select("VType = 'IN_AI' OR VType = 'IN_DI'");

                foreach (DataRow dr in testLinks)
                {
                    if (((string)dr["StrValue"]).Contains(testName[0]))
                    {
                        nReturn = true;
                    }
                }
            }
            return nReturn;
        }

        /// <summary>
        /// Tests for no activate and disable links.
        /// </summary>
        /// <param name="LinkName">Name of the link.</param>
        /// <returns></returns>
        public bool TestForNoActDisableLink(string LinkName)
        {
            // FindTable must find LinkName. A value longer than 3 characters in the DISAB or NOACT
            // row counts as a present link, matching the Length > 3 tests in CreateSelectDVObject.
            DataRow[] disableChoice = FindTable(LinkName).Select("NW8Name = 'DISAB' OR NW8Name = 'NOACT'");
            bool rValue = false;
            foreach (DataRow dr in disableChoice)
            {
                if (!DBNull.Value.Equals(dr["StrValue"]) && ((string)dr["StrValue"]).Length > 3)
                {
                    rValue = true;
                }
            }
            return rValue;
        }

        /// <summary>
        /// Tests for alternate output.
        /// </summary>
        /// <param name="tableName">Name of the table.</param>
        /// <returns></returns>
        public bool TestForAlternateOutput(string tableName)
        {
            DataTable testTable = FindTable(tableName);
            // Another block uses the alternate outputs when one of its IN_DI rows has an NW8Value
            // equal to the table name plus ":ONDV" or ":OFFDV", such as "WEEK:1:ONDV". The compare
            // is case-insensitive.
            string newStr1 = tableName + ":ONDV";
            string newStr2 = tableName + ":OFFDV";
            bool rValue = false;

            foreach (DataTable block in locData)
            {
                DataRow[] testLinks = block.Select("VType = 'IN_DI'");

                foreach (DataRow dr in testLinks)
                {
                    if (String.Compare((string)dr["NW8Value"], newStr1, true, CultureInfo.CurrentCulture) == 0 ||
                         String.Compare((string)dr["NW8Value"], newStr2, true, CultureInfo.CurrentCulture) == 0)
                    {
                        rValue = true;
                    }
                }
            }
            return rValue;
        }

        /// <summary>
        /// Creates the select dv object.
        /// </summary>
        /// <param name="inName">Name of the in.</param>
        /// <param name="DisableValue">The disable value.</param>
        /// <param name="NotActiveValue">The not active value.</param>
        /// <param name="type">The type.</param>
        /// <returns></returns>
        public Collection<DataTable> CreateSelectDVObject(string inName, string DisableValue, string NotActiveValue, int type)
        {
            Collection<DataTable> returnValue = new Collection<DataTable>();
            string[] splitName = inName.Split(":".ToCharArray());
            string[] linkType = new[] { "", "Disab", "NoAct" };
            int linkTypeIndex = 0;

            string HoldValue;
            // HoldValue starts as the link to the schedule's output. For a schedule prefix it
            // names the DPT object, so "WEEK:1" gives "Dpt:WEEK 1/DV"; other names keep their
            // form, so "X:Y" gives "X:Y/DV". A third name part replaces DV, so "WEEK:1:ONDV" gives
            // "Dpt:WEEK 1/ONDV".
            if (testScheduleType(splitName))
            {
                HoldValue = string.Format("Dpt:{0} {1}/{2}", splitName[0], splitName[1], splitName.Length > 2 ? splitName[2] : "DV");
            }
            else
            {
                HoldValue = string.Format("{0}:{1}/{2}", splitName[0], splitName[1], splitName.Length > 2 ? splitName[2] : "DV");
            }

            // A disable link longer than 3 characters adds a SlectDv block named like
            // "SlectDv:WEEK 1 Disab". Its header row comes from NW8NSPTypeSelectDV with link type
            // 1.
            if (DisableValue.Length > 3)
            {
                /*Diabled link is there*/
                DataTable here = new DataTable("SlectDv:" + splitName[0] + " " + splitName[1] + " " + linkType[1]);
                NW8000BlockVariable.SetColumnLabels(here);
                DataRow newRow = here.NewRow();
                NW8NSPTypeSelectDV(newRow, inName, 1);
                here.Rows.Add(newRow);
                here.AcceptChanges();

                // Only conversion rows whose second column reads SlectDv are used. Every cell is
                // first formatted to a string, so DBNull cells become empty strings.
                foreach (DataRow dr in NW8000BlockVariable.GetConversionTable(new string[] { "SlectDv", "" }))
                {
                    string[] convertedLines = new string[dr.Table.Columns.Count];

                    for (int index = 0; index < dr.Table.Columns.Count; index++)
                    {
                        convertedLines[index] = string.Format("{0}", dr[index]);
                    }

                    if (String.Compare(convertedLines[1], "SlectDv", true, CultureInfo.CurrentCulture) == 0)
                    {
                        newRow = here.NewRow();
                        // TAB rows are property editor tab markers; all other rows are attribute
                        // rows. The DINP1 digital input is pointed at HoldValue, so this block
                        // takes the schedule output as its input.
                        if (convertedLines[2].Trim("\0 ".ToCharArray()) == "TAB")
                        {
                            newRow = BuildSelectDVTabRow(convertedLines, newRow);
                        }
                        else
                        {
                            NW8NSPAddRows(newRow, convertedLines, inName, 1, type);
                            if (((string)newRow["VType"]).Equals("IN_DI") && ((string)newRow["NW8Name"]).Equals("DINP1"))
                            {
                                newRow["StrValue"] = HoldValue;
                            }
                        }
                        here.Rows.Add(newRow);
                        here.AcceptChanges();
                    }
                }
                // HoldValue now names this block, so a not-active block built next takes the
                // disable block as its input and the two form a chain.
                HoldValue = here.TableName;
                linkTypeIndex = 1;
                returnValue.Add(here);
            }

            // The not-active block is built the same way with the NoAct suffix, from the rows that
            // GetConversionDefine("SLECT") returns, filtered on SlectDv. Its DINP1 input is
            // HoldValue with "/DV" appended.
            if (NotActiveValue.Length > 3)
            {
                /*Not active link is there*/
                DataTable here = new DataTable("SlectDv:" + splitName[0] + " " + splitName[1] + " " + linkType[2]);
                NW8000BlockVariable.SetColumnLabels(here);
                DataRow newRow = here.NewRow();
                NW8NSPTypeSelectDV(newRow, inName, 2);
                here.Rows.Add(newRow);
                here.AcceptChanges();

                foreach (DataRow dr in NW8000BlockVariable.GetConversionDefine("SLECT"))
                {
                    string[] convertedLines = new string[dr.Table.Columns.Count];

                    for (int index = 0; index < dr.Table.Columns.Count; index++)
                    {
                        convertedLines[index] = string.Format("{0}", dr[index]);
                    }

                    if (String.Compare(convertedLines[1], "SlectDv", true, CultureInfo.CurrentCulture) == 0)
                    {
                        newRow = here.NewRow();
                        if (convertedLines[2].Trim("\0 ".ToCharArray()) == "TAB")
                        {
                            newRow = BuildSelectDVTabRow(convertedLines, newRow);
                        }
                        else
                        {
                            NW8NSPAddRows(newRow, convertedLines, inName, 1, type);
                            if (((string)newRow["VType"]).Equals("IN_DI") && ((string)newRow["NW8Name"]).Equals("DINP1"))
                            {
                                newRow["StrValue"] = HoldValue + "/DV";
                            }
                        }
                        here.Rows.Add(newRow);
                        here.AcceptChanges();
                    }
                }
                HoldValue = here.TableName;
                linkTypeIndex = 2;
                returnValue.Add(here);
            }

            /*Test for second input option on dv block*/
            if (TestForAlternateOutput(inName))
            {
                /*Yes the DV also has an alternate output*/
                if (linkTypeIndex != 0)
                {
                    // When another block uses the alternate outputs and at least one SlectDv block
                    // exists, a DPT block is added after the chain. Its DINP inputs point at the
                    // last SlectDv block, its BVRef reads NA, and HoldValue then moves on to a Dpt
                    // name built from the schedule name and link suffix.
                    string newName = inName + " " + linkType[linkTypeIndex];
                    // The suffix becomes part of the name, so "WEEK:1 Disab" gives the table
                    // "DPT:WEEK 1 Disab".
                    DataTable newDptObject = CreateDptObject(newName);

                    foreach (DataRow dr in newDptObject.Select("VType = 'IN_DI' AND NW8Name = 'DINP'"))
                    {
                        dr["StrValue"] = HoldValue + "/DV";
                    }
                    newDptObject.AcceptChanges();

                    foreach (DataRow dr in newDptObject.Select("NW8Name = 'BVRef'"))
                    {
                        dr["StrValue"] = "NA";
                    }
                    newDptObject.AcceptChanges();
                    returnValue.Add(newDptObject);
                    string[] splitLocatedName = inName.Split(":".ToCharArray());
                    HoldValue = "Dpt:" + splitLocatedName[0] + " " + splitLocatedName[1] + linkType[linkTypeIndex];
                }
            }

            /*Now do the linking to this from others*/
            modifyLink = HoldValue;
            // modifyLink keeps the last object of the chain for later link rewriting. The returned
            // collection holds the tables in the order they were created.
            return returnValue;
        }

        /// <summary>
        /// Migrates the NSP types select dv.
        /// </summary>
        /// <param name="buildRow">The build row.</param>
        /// <param name="FromBlock">From block.</param>
        /// <param name="type">The type.</param>
        /// <returns></returns>
        private DataRow NW8NSPTypeSelectDV(DataRow buildRow, string FromBlock, int type)
        {
            buildRow["NW8Type"] = "SLECT";
            buildRow["NW8Name"] = FromBlock;
            buildRow["NSPType"] = "SlectDv";
            // FromBlock is split on both ':' and '/', so "WEEK:1/DV" still yields "WEEK" and "1".
            // With type 1 the name becomes "WEEK 1 Disab" and Results2 becomes "SlectDv:WEEK 1
            // Disab".
            string[] splitName = FromBlock.Split(":/".ToCharArray());
            buildRow["NSPName"] = splitName[0] + " " + splitName[1] + " " + linkType[type];
            buildRow["Results1"] = FromBlock + " - Migrated as:";
            buildRow["Results2"] = buildRow["NSPType"] + ":" + buildRow["NSPName"];
            buildRow["Migrate"] = true;
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
            return buildRow;
        }

        /// <summary>
        /// Builds the select dv tab row.
        /// </summary>
        /// <param name="inLine">The in line.</param>
        /// <param name="dr">The dr.</param>
        /// <returns></returns>
        private DataRow BuildSelectDVTabRow(string[] inLine, DataRow dr)
        {
            dr["NW8Type"] = inLine[0];
            dr["NW8Name"] = "TAB";
            dr["NSPType"] = inLine[1];
            // Column 9 of the conversion row holds the tab caption, with NUL and space padding
            // trimmed, so the row needs at least ten columns. The caption is stored as both
            // NSPName and StrValue, and BuildReportTable prints it as the tab value.
            dr["NSPName"] = dr["StrValue"] = inLine[9].Trim("\0 ".ToCharArray());
            dr["Migrate"] = true;
            dr["UseXML"] = false;
            return dr;
        }

        #region Modify Attached DV Links
        /// <summary>
        /// Modifies the attached dv links.
        /// </summary>
        /// <param name="nObjectName">Name of the n object.</param>
        public void ModifyAttachedDVLinks(string nObjectName)
        {
            // The default target is the schedule's DPT object, so "WEEK:1" gives "Dpt:WEEK 1".
            string[] splitName = nObjectName.Split(":".ToCharArray());
            string[] dvTypes = new[] { "/DV", "/OFFDV", "/ONDV" };
            Collection<DataTable> tableObjects = new Collection<DataTable>();
            string holdLink = splitName[0] + " " + splitName[1];
            modifyLink = "Dpt:" + splitName[0] + " " + splitName[1];

            // Each pass looks up the four possible chain objects, and the last one found wins. The
            // priority is DPT NoAct, then DPT Disab, then SlectDv NoAct, then SlectDv Disab, then
            // the DPT default. The lookups do not depend on the suffix, so every pass picks the
            // same target.
            for (int ni = 0; ni < dvTypes.Length; ni++)
            {
                // The links to rewrite look like "DPT:WEEK 1/DV", "DPT:WEEK 1/OFFDV" and "DPT:WEEK
                // 1/ONDV".
                string myObjectName = "DPT:" + splitName[0] + " " + splitName[1] + dvTypes[ni];

                DataTable dt = FindTable(string.Format("SlectDv:{0} Disab", holdLink));
                if (dt != null)
                {
                    modifyLink = string.Format("SlectDv:{0} Disab", holdLink);
                }
                tableObjects.Add(dt);

                DataTable da = FindTable(string.Format("SlectDv:{0} NoAct", holdLink));
                if (da != null)
                {
                    modifyLink = string.Format("SlectDv:{0} NoAct", holdLink);
                }
                tableObjects.Add(da);

                DataTable dk = FindTable(string.Format("DPT:{0} Disab", holdLink));
                if (dk != null)
                {
                    modifyLink = string.Format("DPT:{0} Disab", holdLink);
                }
                tableObjects.Add(dk);

                DataTable dp = FindTable(string.Format("DPT:{0} NoAct", holdLink));
                if (dp != null)
                {
                    modifyLink = string.Format("DPT:{0} NoAct", holdLink);
                }
                tableObjects.Add(dp);

                // The name is cleaned the same way the link values were, so the exact compare in
                // CompleteTheDataTable can match them.
                myObjectName = FixObjectName(myObjectName);
                CompleteTheDataTable(locData, myObjectName, modifyLink);
            }
        }

        /// <summary>
        /// Complete the data table.
        /// </summary>
        /// <param name="locData">The loc data.</param>
        /// <param name="ObjectName">Name of the object.</param>
        /// <param name="modifyLink">The modify link.</param>
        private void CompleteTheDataTable(Collection<DataTable> locData, string ObjectName, string modifyLink)
        {
            /*Now do the linking to this from others*/
            foreach (DataTable dt in locData)
            {
                // The locData parameter hides the static field of the same name, and
                // ModifyAttachedDVLinks passes the field itself. Rows of SlectDv blocks are
                // skipped except their INSEL rows, so the DINP1 inputs that CreateSelectDVObject
                // pointed at the previous link keep their values.
                foreach (DataRow dr in dt.Select("VType = 'IN_DI'"))
                {
                    if (!((string)dr["NSPType"]).Equals("SlectDv") || ((string)dr["NW8Name"]).Equals("INSEL"))
                    {
                        // A match keeps only the final ':' or '/' segment, with the cleaned target
                        // in front. "DPT:WEEK 1/ONDV" with the target "SlectDv:WEEK 1 NoAct"
                        // becomes the cleaned target plus "/ONDV". AcceptChanges commits each
                        // rewrite at once.
                        if (String.Compare((string)dr["StrValue"], ObjectName, true, CultureInfo.CurrentCulture) == 0)
                        {
                            string[] splitValue = ((string)dr["StrValue"]).Split(":/".ToCharArray());
                            dr["StrValue"] = NW8000BlockVariable.NW8CheckBadCharacter(modifyLink) + "/" + splitValue[splitValue.Length - 1];
                            dt.AcceptChanges();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fixes the name of the object.
        /// </summary>
        /// <param name="objName">Name of the object.</param>
        /// <returns></returns>
        private string FixObjectName(string objName)
        {
            // Keeps the last '/' segment as the suffix and cleans only what comes before it. With
            // three or more segments the first two stay together, so "a/b/c" becomes the cleaned
            // "a/b" plus "/c", and any segments between the second and the last are dropped.
            string[] split = objName.Split("/".ToCharArray());
            string conStr = "";
            conStr = split[0];
            if (split.Length > 2)
            {
                conStr = string.Format("{0}/{1}", split[0], split[1]);
            }
            return string.Format("{0}/{1}", NW8000BlockVariable.NW8CheckBadCharacter(conStr), split[split.Length - 1]);
        }
        #endregion Modify Attached DV Links

        /// <summary>
        /// Creates the select av object.
        /// </summary>
        /// <param name="inName">Name of the in.</param>
        /// <param name="OnValue">The on value.</param>
        /// <param name="OffValue">The off value.</param>
        /// <returns></returns>
        public DataTable CreateSelectAVObject(string inName, string OnValue, string OffValue)
        {
            // Builds one SlectAv block, so "WEEK:1" gives "SlectAv:WEEK 1", from the conversion
            // rows whose second column is SlectAv. Attribute rows go through NW8NSPAddRows with
            // type 0, so BuildCharValue fills AINP1 and AINP2 from the source block's OFVAL and
            // ONVAL analog inputs.
            string[] splitName = inName.Split(":".ToCharArray());
            DataTable selectAv = new DataTable("SlectAv:" + splitName[0] + " " + splitName[1]);
            NW8000BlockVariable.SetColumnLabels(selectAv);
            DataRow newRow = selectAv.NewRow();
            NW8NSPTypeSelectAV(newRow, inName);
            selectAv.Rows.Add(newRow);
            selectAv.AcceptChanges();

            foreach (DataRow dr in NW8000BlockVariable.GetConversionTable(new string[] { "SlectAv", "" }))
            {
                string[] convertedLines = new string[dr.Table.Columns.Count];

                for (int index = 0; index < dr.Table.Columns.Count; index++)
                {
                    convertedLines[index] = string.Format("{0}", dr[index]);
                }

                if (String.Compare(convertedLines[1], "SlectAv", true, CultureInfo.CurrentCulture) == 0)
                {
                    newRow = selectAv.NewRow();
                    if (convertedLines[2].Trim("\0 ".ToCharArray()) == "TAB")
                    {
                        newRow = BuildSelectDVTabRow(convertedLines, newRow);
                    }
                    else
                    {
                        NW8NSPAddRows(newRow, convertedLines, inName, 0, 0);
                    }
                    selectAv.Rows.Add(newRow);
                    selectAv.AcceptChanges();
                }
            }
            return selectAv;
        }

        /// <summary>
        /// Migrates the NSP select av types.
        /// </summary>
        /// <param name="buildRow">The build row.</param>
        /// <param name="FromBlock">From block.</param>
        /// <returns></returns>
        private DataRow NW8NSPTypeSelectAV(DataRow buildRow, string FromBlock)
        {
            buildRow["NW8Type"] = "SLECT";
            buildRow["NW8Name"] = FromBlock;
            buildRow["NSPType"] = "SlectAv";
            string[] splitName = FromBlock.Split(":".ToCharArray());
            buildRow["NSPName"] = splitName[0] + " " + splitName[1];
            buildRow["Results1"] = FromBlock + " - Migrated as:";
            // Unlike the SlectDv header, Results2 joins type and name with a space, not a colon.
            buildRow["Results2"] = buildRow["NSPType"] + " " + buildRow["NSPName"];
            buildRow["Migrate"] = true;
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
            return buildRow;
        }

        /// <summary>
        /// Builds the select av tab row.
        /// </summary>
        /// <param name="inLine">The in line.</param>
        /// <param name="dr">The dr.</param>
        /// <returns></returns>
        private DataRow buildSelectAVTabRow(string[] inLine, DataRow dr)
        {
            dr["NW8Type"] = inLine[0];
            dr["NW8Name"] = "TAB";
            dr["NSPType"] = inLine[1];
            dr["NSPName"] = dr["StrValue"] = inLine[9].Trim("\0 ".ToCharArray());
            dr["Migrate"] = true;
            dr["UseXML"] = false;
            return dr;
        }

        #region Modify Attached AI Links
        /// <summary>
        /// Modifies the attached ai links.
        /// </summary>
        /// <param name="nObjectName">Name of the n object.</param>
        public void ModifyAttachedAILinks(string nObjectName)
        {
            string[] splitName = nObjectName.Split(":".ToCharArray());
            // The target is the cleaned "SLECT:WEEK 1" for a schedule named "WEEK:1".
            string myObjectName = "SLECT:" + splitName[0] + " " + splitName[1];
            myObjectName = NW8000BlockVariable.NW8CheckBadCharacter(myObjectName);

            /*Now do the linking to this from others*/
            foreach (DataTable dt in locData)
            {
                foreach (DataRow dr in dt.Select("VType = 'IN_AI'"))
                {
                    // An analog input whose text before the first '/' names the schedule
                    // (case-insensitive) is replaced as a whole by the target, so any '/' suffix
                    // is dropped.
                    string[] sObjs = ((string)dr["StrValue"]).Split("/".ToCharArray());

                    if (String.Compare(sObjs[0], nObjectName, true, CultureInfo.CurrentCulture) == 0)
                    {
                        dr["StrValue"] = myObjectName;
                        dt.AcceptChanges();
                    }
                }
            }
        }
        #endregion Modify Attached AI Links

        /// <summary>
        /// Creates the DPT object.
        /// </summary>
        /// <param name="inName">Name of the in.</param>
        /// <returns></returns>
        public DataTable CreateDptObject(string inName)
        {
            // Names the table from the first two ':' parts, so "WEEK:1 Disab" gives "DPT:WEEK 1
            // Disab". Rows come from the DPT conversion rows whose second column is Dpt or New.
            string[] splitName = inName.Split(":".ToCharArray());
            DataTable dptObject = new DataTable("DPT:" + splitName[0] + " " + splitName[1]);
            NW8000BlockVariable.SetColumnLabels(dptObject);
            DataRow newRow = dptObject.NewRow();
            NW8NSPTypeDpt(newRow, inName);
            dptObject.Rows.Add(newRow);
            dptObject.AcceptChanges();

            foreach (DataRow dr in NW8000BlockVariable.GetConversionDefine("DPT"))
            {
                string[] convertedLines = new string[dr.Table.Columns.Count];
                for (int index = 0; index < dr.Table.Columns.Count; index++)
                {
                    convertedLines[index] = string.Format("{0}", dr[index]);
                }

                if (String.Compare(convertedLines[1], "Dpt", true, CultureInfo.CurrentCulture) == 0 ||
                      String.Compare(convertedLines[1], "New", true, CultureInfo.CurrentCulture) == 0)
                {
                    newRow = dptObject.NewRow();
                    if (convertedLines[2].Trim("\0 ".ToCharArray()) == "TAB")
                    {
                        newRow = BuildSelectDVTabRow(convertedLines, newRow);
                    }
                    else
                    {
                        // BVRef rows get their second column set to "Dpt" before NW8NSPAddRows,
                        // which compares that column with the mapped NSP type when it sets
                        // Migrate.
                        if (String.Compare(convertedLines[2].Trim("\0 ".ToCharArray()), "BVRef",
                              true, CultureInfo.CurrentCulture) == 0)
                        {
                            convertedLines[1] = "Dpt";
                        }
                        NW8NSPAddRows(newRow, convertedLines, inName, 0, 0);
                    }
                    dptObject.Rows.Add(newRow);
                    dptObject.AcceptChanges();
                }
            }
            return dptObject;
        }

        /// <summary>
        /// Builds the DPT tab row.
        /// </summary>
        /// <param name="inLine">The in line.</param>
        /// <param name="dr">The dr.</param>
        /// <returns></returns>
        private DataRow buildDptTabRow(string[] inLine, DataRow dr)
        {
            // Unlike the SlectDv tab row, every field here is trimmed and NW8Name comes from
            // column 2 instead of the fixed "TAB".
            dr["NW8Type"] = inLine[0].Trim("\0 ".ToCharArray());
            dr["NW8Name"] = inLine[2].Trim("\0 ".ToCharArray());
            dr["NSPType"] = inLine[1].Trim("\0 ".ToCharArray());
            dr["NSPName"] = dr["StrValue"] = inLine[9].Trim("\0 ".ToCharArray());
            dr["Migrate"] = true;
            dr["UseXML"] = false;
            return dr;
        }

        /// <summary>
        /// Migrates the NSP types dpt.
        /// </summary>
        /// <param name="buildRow">The build row.</param>
        /// <param name="FromBlock">From block.</param>
        /// <returns></returns>
        private DataRow NW8NSPTypeDpt(DataRow buildRow, string FromBlock)
        {
            buildRow["NW8Type"] = "DPT";
            buildRow["NW8Name"] = FromBlock;
            buildRow["NSPType"] = "Dpt";
            string[] splitName = FromBlock.Split(":".ToCharArray());
            // The display name is cleaned by NW8CheckBadCharacter, so "WEEK:1" gives the cleaned
            // form of "WEEK 1".
            buildRow["NSPName"] = NW8000BlockVariable.NW8CheckBadCharacter(string.Format("{0} {1}", splitName[0], splitName[1]));
            buildRow["Results1"] = FromBlock + " - Migrated as:";
            buildRow["Results2"] = buildRow["NSPType"] + " " + buildRow["NSPName"];
            buildRow["Migrate"] = true;
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
            return buildRow;
        }

        #region Modify Attached DI Links
        /// <summary>
        /// Modifies the attached di links.
        /// </summary>
        /// <param name="nObjectName">Name of the n object.</param>
        public void ModifyAttachedDILinks(string nObjectName)
        {
            string[] splitName = nObjectName.Split(":".ToCharArray());
            string[] subjectNames = new[] { "DV", "ONDV", "OFFDV" };
            string myObjectName;
            // For a name starting with "DPT" only the part after the prefix is used, so "DPT:WEEK
            // 1" and "WEEK:1" both lead to "Dpt:WEEK 1".
            if (String.Compare(splitName[0], "DPT", true, CultureInfo.CurrentCulture) == 0)
            {
                myObjectName = "Dpt:" + splitName[1];
            }
            else
            {
                myObjectName = "Dpt:" + splitName[0] + " " + splitName[1];
            }
            myObjectName = NW8000BlockVariable.NW8CheckBadCharacter(myObjectName);
            /*Now do the linking to this from others*/
            foreach (DataTable block in locData)
            {
                foreach (DataRow dr in block.Select("VType = 'IN_DI'"))
                {
                    string[] sObjs = ((string)dr["StrValue"]).Split("/".ToCharArray());

                    // Compares the cleaned names culture-sensitively and case-sensitively. A
                    // matching row must contain a '/', because sObjs[1] is read next.
                    if (NW8000BlockVariable.NW8CheckBadCharacter(sObjs[0])
                        .Equals(NW8000BlockVariable.NW8CheckBadCharacter(nObjectName), StringComparison.CurrentCulture))
                    {
                        bool isFound = false;

                        // A known suffix (DV, ONDV or OFFDV after upper-casing) is kept as
                        // written; any other suffix becomes "/DV". So "WEEK:1/OnDv" becomes
                        // "Dpt:WEEK 1/OnDv", while "WEEK:1/X" becomes "Dpt:WEEK 1/DV".
                        foreach (string item in subjectNames)
                        {
                            if (sObjs[1].ToUpper().Equals(item))
                            {
                                dr["StrValue"] = myObjectName + "/" + sObjs[1];
                                block.AcceptChanges();
                                isFound = true;
                            }
                        }

                        if (!isFound)
                        {
                            dr["StrValue"] = myObjectName + "/DV";
                            block.AcceptChanges();
                        }
                    }
                }
            }
        }
        #endregion Modify Attached DI Links

        /// <summary>
        /// Migrates the NSP rows.
        /// </summary>
        /// <param name="buildRow">The build row.</param>
        /// <param name="st">The st.</param>
        /// <param name="FromBlock">From block.</param>
        /// <param name="type">The type.</param>
        /// <param name="testType">Type of the test.</param>
        private void NW8NSPAddRows(DataRow buildRow, string[] st, string FromBlock, int type, int testType)
        {
            // st is one conversion row as strings: column 0 is the source type, 1 the target type,
            // 2 the attribute code, 3 the sentence, 4 the value type and 6 the default string. NUL
            // and space padding is trimmed wherever a column is read.
            buildRow["NW8Type"] = st[0].Trim("\0 ".ToCharArray());
            buildRow["NW8Name"] = st[2].Trim("\0 ".ToCharArray());
            buildRow["NSPType"] = NW8000BlockVariable.NW8TypeToNsp(st[0].Trim("\0 ".ToCharArray()), type);
            buildRow["NSPAttribName"] = NW8000BlockVariable.NW8SentenceToNsp(st[3]);
            buildRow["VType"] = st[4].Trim("\0 ".ToCharArray());
            // Outputs, whose VType starts with "Out" in any case, take their NSP name from the
            // output mapping; all other rows take it from the attribute mapping.
            if (((string)buildRow["VType"]).StartsWith("Out", true, CultureInfo.CurrentCulture))
            {
                buildRow["NSPName"] = buildRow["NSPAbbrev"] = NW8000BlockVariable.NW8OutputToNsp(st[2]);
            }
            else
            {
                buildRow["NSPName"] = buildRow["NSPAbbrev"] = NW8000BlockVariable.NW8AttribToNsp(st[2]);
            }

            // BuildCharValue and BuildNumberValue both trim st[2] in place, so the caller's array
            // is changed.
            buildRow["StrValue"] = BuildCharValue(st, FromBlock, testType);
            var split = ((string)buildRow["StrValue"]).Split(":".ToCharArray());
            var StringValueNA = ((string)buildRow["StrValue"]).Equals("NA");
            // Override is true when the value holds no ':' and is not "NA". "On" or an empty
            // string give true, and a link such as "Dpt:WEEK 1/DV" gives false.
            buildRow["Override"] = (split.Length <= 1 && !StringValueNA);
            buildRow["IntValue"] = BuildNumberValue(st, FromBlock);
            buildRow["DefStrVal"] = st[6].Trim("\0 ".ToCharArray());
            // Attribute codes that start with "Out" get UseXML false; all others get true.
            buildRow["UseXML"] = (st[2].Trim("\0 ".ToCharArray()).StartsWith("Out", true, CultureInfo.CurrentCulture)) ? false : true;
            // Migrate is true only when the target type column differs from the mapped NSP type
            // and is not "*".
            buildRow["Migrate"] = (st[1].Trim("\0 ".ToCharArray()) != (string)buildRow["NSPType"]) && (st[1].Trim("\0 ".ToCharArray()) != "*");
            buildRow["IntUnits"] = -1;
            buildRow["StrUnits"] = "";
            buildRow["Schedule"] = false;
            buildRow["Converted"] = true;
            buildRow["Issues"] = false;
        }

        #region Build Value and Units
        /// <summary>
        /// Builds the number value.
        /// </summary>
        /// <param name="st">The st.</param>
        /// <param name="FromBlock">From block.</param>
        /// <returns></returns>
        private int BuildNumberValue(string[] st, string FromBlock)
        {
            // Attribute codes not listed get -1, which BuildReportTable treats as no number, so it
            // shows the string value instead.
            int nReturn = -1;

            st[2] = st[2].Trim("\0 ".ToCharArray());
            switch (st[2])
            {
                case "UPTIM": nReturn = 5; break;
                case "DATYP": nReturn = 0; break;
                case "INMN": nReturn = -100000000; break;
                case "INMX": nReturn = 100000000; break;
                default: break;
            }
            return nReturn;
        }

        /// <summary>
        /// Testing the item against the possible known schedule types.
        /// </summary>
        /// <param name="testItem">The test item.</param>
        /// <returns>True when the item begins with one of the schedule types.</returns>
        private bool testScheduleType(string[] testItem)
        {
            bool result = false;
            // Compares only testItem[0], case-insensitively, against the five schedule prefixes.
            var scheduleType = new[] { "WEEK", "DAILY", "CALEN", "HOLI", "OSS", };

            for (int index = 0; index < scheduleType.Length; index++)
            {
                if (String.Compare(testItem[0], scheduleType[index], true, CultureInfo.CurrentCulture) == 0)
                {
                    result = true;
                }
            }

            return result;
        }

        /// <summary>
        /// Builds the char value.
        /// </summary>
        /// <param name="st">The st.</param>
        /// <param name="FromBlock">From block.</param>
        /// <param name="type">The type.</param>
        /// <returns>
        /// value to use formatted correctly
        /// </returns>
        private string BuildCharValue(string[] st, string FromBlock, int type)
        {
            string splitLine = "";

            string[] splitName = FromBlock.Split(":".ToCharArray());
            st[2] = st[2].Trim("\0 ".ToCharArray());
            switch (st[2])
            {
                // INSEL picks the selector input by link type. Type 0 links to the schedule
                // output, in Dpt form for schedule prefixes. Types 1 and 2 copy the source block's
                // DISAB or NOACT link through InputElementB. Any other type leaves the value
                // empty.
                case "INSEL":
                    switch (type)
                    {
                        case 0:
                            if (testScheduleType(splitName))
                            {
                                splitLine = string.Format("Dpt:{0} {1}/{2}", splitName[0], splitName[1], splitName.Length > 2 ? splitName[2] : "DV");
                            }
                            else
                            {
                                splitLine = string.Format("{0}:{1}/{2}", splitName[0], splitName[1], splitName.Length > 2 ? splitName[2] : "DV");
                            }

                            break;

                        case 1:
                            splitLine = InputElementB(FromBlock, "DISAB");
                            break;

                        case 2:
                            splitLine = InputElementB(FromBlock, "NOACT");
                            break;

                        default:
                            break;
                    }
                    break;

                case "BVRef":
                    // Builds the reference path from the first two name parts, so "WEEK:1" gives
                    // "Schedules/Schedule:WEEK:1/Value".
                    splitLine = "Schedules/Schedule:" + splitName[0] + ":" + splitName[1] + "/Value";
                    break;

                case "CENAB":
                    splitLine = "On";
                    break;

                case "DELAY":
                    splitLine = "0.0";
                    break;

                case "AINP1":
                    // AINP1 takes the source block's off value link and AINP2 its on value link.
                    splitLine = InputElementA(FromBlock, "OFVAL");
                    break;

                case "AINP2":
                    splitLine = InputElementA(FromBlock, "ONVAL");
                    break;

                case "DINP1":
                    if (testScheduleType(splitName))
                    {
                        splitLine = string.Format("Dpt:{0} {1}/{2}", splitName[0], splitName[1], splitName.Length > 2 ? splitName[2] : "DV");
                    }
                    else
                    {
                        splitLine = string.Format("{0}:{1}/{2}", splitName[0], splitName[1], splitName.Length > 2 ? splitName[2] : "DV");
                    }
                    break;

                // DINP2 is "Off" for link type 1 and "NA" for type 2. Other types leave it empty.
                case "DINP2":
                    switch (type)
                    {
                        case 1:
                            splitLine = "Off";
                            break;

                        case 2:
                            splitLine = "NA";
                            break;
                    }
                    break;

                case "DINP":
                case "DFTDV":
                    splitLine = "NA";
                    break;

                // Codes not listed return an empty string.
                default:
                    break;
            }

            return splitLine;
        }

        /// <summary>
        /// Inputs the element b.
        /// </summary>
        /// <param name="FromBlock">From block.</param>
        /// <param name="location">The location.</param>
        /// <returns></returns>
        private string InputElementB(string FromBlock, string location)
        {
            DataTable testTable = null;
            string returnString = string.Empty;
            // Finds the source table by comparing cleaned names. The last IN_DI row whose NW8Name
            // contains location then supplies the link, and the result is empty when none does.
            foreach (DataTable item in LocData)
            {
                if (NW8000BlockVariable.NW8CheckBadCharacter(item.TableName) == NW8000BlockVariable.NW8CheckBadCharacter(FromBlock))
                {
                    testTable = item;
                    break;
                }
            }

            if (testTable != null)
            {
                foreach (DataRow dr in testTable.Select("VType = 'IN_DI'"))
                {
                    if (((string)dr["NW8Name"]).Contains(location))
                    {
                        string[] split = ((string)dr["StrValue"]).Split(":/".ToCharArray());
                        // A link to a schedule block is redirected to that schedule's DPT object,
                        // keeping any third segment: "WEEK:2" gives "Dpt:WEEK 2/DV" and
                        // "WEEK:2/ONDV" gives "Dpt:WEEK 2/ONDV". Other links are copied unchanged.
                        if (testScheduleType(split))
                        {
                            if (split.Length > 1 && !split[0].Contains("DPT") && !split[0].Contains("Dpt"))
                            {
                                returnString = "Dpt:" + split[0] + " " + split[1] + (split.Length > 2 ? "/" + split[2] : "/DV");
                            }
                            else
                            {
                                returnString = (string)dr["StrValue"];
                            }
                        }
                        else
                        {
                            returnString = (string)dr["StrValue"];
                        }
                    }
                }
            }
            return returnString;
        }

        /// <summary>
        /// Sets the current year.
        /// </summary>
        /// <returns></returns>
        protected string SetCurrentYear()
        {
            // Returns the year as a four-digit string. Callers compare it with other four-digit
            // year strings, where string order matches numeric order.
            return DateTime.Now.Year.ToString();
        }

        /// <summary>
        /// Inputs the element a.
        /// </summary>
        /// <param name="FromBlock">From block.</param>
        /// <param name="location">The location.</param>
        /// <returns></returns>
        private string InputElementA(string FromBlock, string location)
        {
            DataTable testTable = null;
            string returnString = string.Empty;
            foreach (DataTable item in LocData)
            {
                // FromBlock is compared as given against the cleaned table name. Among the IN_AI
                // rows whose NW8Name contains location, the last one wins.
                if (NW8000BlockVariable.NW8CheckBadCharacter(item.TableName) == FromBlock)
                {
                    testTable = item;
                    break;
                }
            }

            if (testTable != null)
            {
                foreach (DataRow dr in testTable.Select("VType = 'IN_AI'"))
                {
                    if (((string)dr["NW8Name"]).Contains(location))
                    {
                        returnString = (string)dr["StrValue"];
                    }
                }
            }
            return returnString;
        }
        #endregion Build Value and Units

        /// <summary>
        /// Migrates the name of the NSP from.
        /// </summary>
        /// <param name="inLine">The in line.</param>
        /// <param name="dr">The dr.</param>
        private void NW8NSPMigrate(string inLine, DataRow dr)
        {
            // Sets Migrate only for a value longer than one character and never clears the flag.
            if (inLine.Length > 1)
            {
                dr["Migrate"] = true;
            }
        }

        /// <summary>
        /// Methods that build the reports.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="tableName">Name of the table.</param>
        public void BuildNW8TopRow(string[] items, string tableName)
        {
            int[] colSpan = new int[2] { 2, 2 };
            string[] headLine = new string[2];
            // The first header cell carries an HTML anchor named after the table, so other parts
            // of the report can link to it. LocReporter must already be set, as Report does.
            headLine[0] = string.Format("<A NAME=\"{0}\">{1}</A>", tableName, BaseHeaderLine[0]);
            headLine[1] = BaseHeaderLine[1];
            LocReporter.CreateTableGray(colSpan, headLine, 4);
            LocReporter.InsertCols(items, 4, ColumnWidth2);
        }

        /// <summary>
        /// Builds the NSP link type.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="dr">The dr.</param>
        public void BuildNSPLinkType(string[] items, DataRow dr)
        {
            // items needs at least four slots. The link text fills both the value column and the
            // last column.
            items[0] = (string)dr["NW8Name"];
            items[3] = items[1] = (string)dr["StrValue"];
            items[2] = (string)dr["NSPType"];
        }

        /// <summary>
        /// Builds the NSP date time type.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="dr">The dr.</param>
        public void BuildNSPDateTimeType(string[] items, DataRow dr)
        {
            items[0] = (string)dr["NW8Name"];
            // Only P_TIME, P_DATE and P_DOW rows are formatted. Other types leave the remaining
            // slots as they were.
            switch ((string)dr["VType"])
            {
                case "P_TIME":

                    CalculateTime(items, dr);
                    break;

                case "P_DATE":

                    CalculateDate(items, dr);
                    break;

                case "P_DOW":

                    CalculateDOW(items, dr);
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// Calculates the time.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="dr">The dr.</param>
        public void CalculateTime(string[] items, DataRow dr)
        {
            /*Start Time	*/
            items[3] = items[1] = string.Format("{0:D2}:{1:D2}:{2:D2}",
                                                         (ushort)(int)dr["IntValue"] / 2048,
                                                         ((ushort)((int)dr["IntValue"] & 0x07FF)) / 32,
                                                         ((ushort)((int)dr["IntValue"] & 0x001F)) * 2);
            // Above, items[1] and items[3] get the time unpacked from IntValue: hours = value /
            // 2048, minutes = (value & 0x07FF) / 32, seconds = (value & 0x1F) * 2. So 17472 gives
            // 8, 34 and 0, shown as "08:34:00", and seconds are always even. items[2] gets the
            // type label.
            items[2] = (string)dr["NSPType"];
        }

        /// <summary>
        /// Calculates the time.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="inTime">The in time.</param>
        /// <param name="collect">if set to <c>true</c> [collect].</param>
        public void CalculateTime(string[] items, int inTime, bool collect)
        {
            /*Start Time	*/
            items[3] = items[1] = string.Format("{0:D2}:{1:D2}:{2:D2}",
                                                         ((ushort)inTime) / 2048,
                                                         (((ushort)(inTime & 0x07FF)) / 32),
                                                         ((ushort)((inTime & 0x001F)) * 2));
        }

        /// <summary>
        /// Calculates the time.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="inTime">The in time.</param>
        public void CalculateTime(string[] items, int inTime)
        {
            /*Start Time	*/
            items[0] = string.Format("{0:D2}", ((ushort)inTime) / 2048);
            // Hours, minutes and seconds go to separate slots. Minutes and seconds are clamped to
            // 59, because their bit fields can reach 63 and 62; hours are not clamped. So 17472
            // gives "08", "34" and "00".
            items[1] = string.Format("{0:D2}", (((ushort)(inTime & 0x07FF)) / 32) < 60 ? ((ushort)(inTime & 0x07FF)) / 32 : 59);
            items[2] = string.Format("{0:D2}", (((ushort)((inTime & 0x001F)) * 2) >= 60) ? 59 : ((ushort)((inTime & 0x001F)) * 2));
        }

        /// <summary>
        /// Calculates the date.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="inDate">The in date.</param>
        /// <param name="collect">if set to <c>true</c> [collect].</param>
        public void CalculateDate(string[] items, int inDate, bool collect)
        {
            /*Start Date	*/
            items[3] = items[1] = string.Format("{2:D2}:{1:D2}:{0:D2}",
                                                     ((ushort)inDate) / 512 + 1980,
                                                     Months[(ushort)((inDate & 0x01FF)) / 32],
                                                     ((ushort)inDate & 0x001F));
        }

        /// <summary>
        /// Calculates the date.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="inDate">The in date.</param>
        public void CalculateDate(string[] items, int inDate)
        {
            /*Start Date	*/
            items[0] = string.Format("{0:D4}", ((ushort)inDate) / 512 + 1980);
            // Year is value / 512 + 1980, month is (value & 0x1FF) / 32 and day is value & 0x1F.
            // So 22223 gives 43 + 1980 = 2023, month 6 and day 15.
            items[1] = string.Format("{0:D2}", ((ushort)(inDate & 0x01FF)) / 32);
            items[2] = string.Format("{0:D2}", ((ushort)inDate & 0x001F));
            // The fields are rolled over in place when the day exceeds the month length, so day 30
            // of month 2 moves into month 3.
            ValidateTheScheduleDates(items, items);
        }

        /// <summary>
        /// Calculates the date.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="dr">The dr.</param>
        public void CalculateDate(string[] items, DataRow dr)
        {
            /*Start Date	*/
            if ((int)dr["IntValue"] == 0)
            {
                // A zero value means no date: the value slot is blanked and items[3] is left
                // unchanged.
                items[1] = "";
            }
            else
            {
                // Otherwise items[1] and items[3] get "day:Mon:year", so 22223 gives
                // "15:Jun:2023". The month abbreviation is a string, so the D2 format has no
                // effect on it.
                items[1] = items[3] = string.Format("{2:D2}:{1:D2}:{0:D2}",
                                                             ((ushort)(int)dr["IntValue"]) / 512 + 1980,
                                                             Months[(ushort)(((int)dr["IntValue"] & 0x01FF)) / 32],
                                                             ((ushort)(int)dr["IntValue"] & 0x001F));
            }
            items[2] = (string)dr["NSPType"];

            // Holders with more than eight slots also get the year, month and day as separate
            // strings in slots 8-10.
            if (items.Length > 8)
            {
                // DAC EP is 5 colums, need to set the eyar, month, day seapratly
                items[8] = string.Format("{0:D2}", ((ushort)(int)dr["IntValue"]) / 512 + 1980);
                items[9] = string.Format("{0:D2}", ((ushort)((int)dr["IntValue"] & 0x01FF)) / 32);
                items[10] = string.Format("{0:D2}", ((ushort)(int)dr["IntValue"] & 0x001F));
            }
        }

        /// <summary>
        /// Validates the date range.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="endDate">The end date.</param>
        /// <param name="bEveryYear">if set to <c>true</c> [b every year].</param>
        /// <returns></returns>
        public bool ValidateDateRange(int startDate, int endDate, bool bEveryYear)
        {
            string[] startItems = new string[5];
            string[] endItems = new string[5];
            bool nReturn = false;

            CalculateDate(startItems, startDate);
            CalculateDate(endItems, endDate);

            // Only yearly ranges are checked. The result is true when the start month and day fall
            // after the end month and day, meaning the range wraps past the year end; for example,
            // start month 12 day 20 and end month 1 day 5 give true. Non-yearly ranges always give
            // false.
            if (bEveryYear)
            {
                int items1 = System.Convert.ToInt32(startItems[1]);
                int items11 = System.Convert.ToInt32(endItems[1]);

                if (items1 > items11)
                {
                    nReturn = true;
                }
                if (items1 == items11)
                {
                    int items2 = System.Convert.ToInt32(startItems[2]);
                    int items12 = System.Convert.ToInt32(endItems[2]);

                    if (items2 > items12)
                    {
                        nReturn = true;
                    }
                }
            }
            return nReturn;
        }

        /// <summary>
        /// Validates the schedule dates.
        /// </summary>
        /// <param name="endItems">The end items.</param>
        /// <param name="items">The items.</param>
        /// <returns></returns>
        public string[] ValidateTheScheduleDates(string[] endItems, string[] items)
        {
            // Month lengths are indexed 1-12, with index 0 as padding so month numbers index
            // directly.
            int[] dayAdjustment = new int[] { 0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
            int year = System.Convert.ToInt32(items[0]);
            int month = System.Convert.ToInt32(items[1]);
            int day = System.Convert.ToInt32(items[2]);

            // February of a leap year gets 29 days under the Gregorian rule: divisible by 4,
            // except centuries not divisible by 400. The year 2155 is excluded and keeps 28 days.
            if (month == 2 && year != 2155 && year % 4 == 0)
            {
                if (year % 100 == 0 && year % 400 != 0)
                {
                    dayAdjustment[month] = 28;
                }
                else
                {
                    dayAdjustment[month] = 29;
                }
            }

            // At most one rollover happens, so day 30 of month 2 in year 2024 becomes day 1 of
            // month 3, and month 12 rolls into month 1 of the next year. The results are written
            // back as four- and two-digit strings.
            if (day > dayAdjustment[month])
            {
                day -= dayAdjustment[month];
                month++;
                if (month > 12)
                {
                    month = 1;
                    year++;
                }
            }

            endItems[0] = string.Format("{0:D4}", year);
            endItems[1] = string.Format("{0:D2}", month);
            endItems[2] = string.Format("{0:D2}", day);
            return endItems;
        }

        /// <summary>
        /// Calculates the end date.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="n_StartDate">The n_ start date.</param>
        /// <param name="n_Duration">Duration of the n_.</param>
        public void CalculateEndDate(string[] items, int n_StartDate, int n_Duration)
        {
            string[] startItems = new string[5];
            CalculateDate(startItems, n_StartDate);
            CalculateEndDate(startItems, startItems, n_Duration);

            // The end date is computed in place in startItems. items[3] then gets "day:Mon:year"
            // and items[4] "year:month:day", which callers split on ':' to read the end year,
            // month and day. items needs at least five slots.
            items[3] = string.Format("{0}:{1}:{2}", startItems[2], Months[System.Convert.ToInt32(startItems[1])], startItems[0]);
            items[4] = string.Format("{2}:{1}:{0}", startItems[2], startItems[1], startItems[0]);
        }

        /// <summary>
        /// Calculates the end date.
        /// </summary>
        /// <param name="endItems">The end items.</param>
        /// <param name="items">The items.</param>
        /// <param name="n_Duration">Duration of the n_.</param>
        public void CalculateEndDate(string[] endItems, string[] items, int n_Duration)
        {
            int[] dayAdjustment = new int[] { 0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
            int year = System.Convert.ToInt32(items[0]);
            int month = System.Convert.ToInt32(items[1]);
            int day = System.Convert.ToInt32(items[2]);

            // The duration is added to the day first. For example, month 1 day 30 plus 5 gives day
            // 35, which the loop below turns into day 4 of month 2.
            day += n_Duration;

            // Only a February start month gets the leap-year length. Later months reached by the
            // loop use the table as it is.
            if (month == 2 && year != 2155 && year % 4 == 0)
            {
                if (year % 100 == 0 && year % 400 != 0)
                {
                    dayAdjustment[month] = 28;
                }
                else
                {
                    dayAdjustment[month] = 29;
                }
            }

            // A result below 1 steps back one month and lands on that month's table length. For
            // example, month 3 day 1 plus -1 gives day 28 of month 2.
            if (day < 1)
            {
                month--;
                if (month < 1)
                {
                    month = 12;
                    year--;
                }
                day = dayAdjustment[month];
            }
            else
            {
                // A positive overflow repeats until the day fits, and after month 12 it moves to
                // month 1 of the next year.
                while (day > dayAdjustment[month])
                {
                    day -= dayAdjustment[month];
                    month++;
                    if (month > 12)
                    {
                        month = 1;
                        year++;
                    }
                }
            }

            endItems[0] = string.Format("{0:D4}", year);
            endItems[1] = string.Format("{0:D2}", month);
            endItems[2] = string.Format("{0:D2}", day);
        }

        /// <summary>
        /// Calculates the dow.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="days">The days.</param>
        public void CalculateDOW(string[] items, int days)
        {
            /*Days Of The Week	*/
            ushort inBits = (ushort)days;

            // Slot 2 is cleared and slot 1 is built from the bit mask. For example, 5 (bits 0 and
            // 2) gives "Mon Wed ".
            items[2] = items[1] = "";

            for (int index = 0; index < 7; index++)
            {
                if ((inBits & (1 << index)) > 0)
                {
                    items[1] += DayCode[index];
                }
            }

            // The full mask 127 and the Monday-to-Friday mask 31 are replaced by fixed labels.
            // items[3] gets the same text.
            if (inBits == 127)
            {
                items[1] = "All Days";
            }

            if (inBits == 31)
            {
                items[1] = "Mon Tue Wed Thu Fri";
            }
            items[3] = items[1];
        }

        /// <summary>
        /// Calculates the dow.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="dr">The dr.</param>
        public void CalculateDOW(string[] items, DataRow dr)
        {
            /*Days Of The Week	*/
            ushort inBits = (ushort)(int)dr["IntValue"];

            // Decodes the mask from IntValue the same way and puts the fixed label "Schedule Days"
            // in slot 2. The mask is cast to ushort, and only bits 0-6 produce day codes.
            items[1] = string.Empty;
            for (int index = 0; index < 7; index++)
            {
                if ((inBits & (1 << index)) > 0)
                {
                    items[1] += DayCode[index];
                }
            }

            if (inBits == 127)
            {
                items[1] = "All Days";
            }

            if (inBits == 31)
            {
                items[1] = "Mon Tue Wed Thu Fri";
            }
            items[3] = items[1];
            items[2] = "Schedule Days";
        }

        /// <summary>
        /// Builds the report table.
        /// </summary>
        /// <param name="BlockTable">The block table.</param>
        /// <param name="reporter">The reporter.</param>
        public void BuildReportTable(DataTable BlockTable, NW8000HTMLFile reporter)
        {
            // The first row selected is the block's header row. If it is not Converted, the loop
            // stops and nothing is written.
            bool headLine = true;
            string[] hLine = new string[HeaderLine.Length];

            foreach (DataRow dr in BlockTable.Select())
            {
                if (headLine)
                {
                    if ((bool)dr["Converted"])
                    {
                        // Writes the gray base header, the block title row (type, name, NSP type,
                        // NSP name) and the column header table. headLine is then cleared, so the
                        // following rows are treated as attribute rows.
                        reporter.CreateTableGray(ColSpan, BaseHeaderLine, 4);
                        hLine[0] = "<B>" + (string)dr["NW8Type"] + "</B>";
                        hLine[1] = (string)dr["NW8Name"];
                        hLine[2] = (string)dr["NSPType"];
                        hLine[3] = (string)dr["NSPName"];

                        reporter.NewRow();
                        reporter.InsertCols(hLine, 4, ColumnWidth2);
                        reporter.CloseRow();
                        reporter.CreateTableGray(HeaderLine, 5, ColumnWidth);
                        headLine = false;
                    }
                    else
                    {
                        break;
                    }
                }
                else if ((bool)dr["Migrate"])
                {
                    // Only rows with Migrate set are listed. TAB rows print the tab caption in
                    // bold.
                    if ((string)dr["NW8Name"] == "TAB")
                    {
                        hLine[0] = string.Format(CultureInfo.CurrentCulture, "&nbsp;");
                        hLine[1] = string.Format(CultureInfo.CurrentCulture, " Property Editor Tab =");
                        hLine[3] = string.Format(CultureInfo.CurrentCulture, "{0}", DBNull.Value.Equals(dr["StrUnits"]) ? " " : (string)dr["StrUnits"]);
                        hLine[2] = string.Format(CultureInfo.CurrentCulture, "{0}", DBNull.Value.Equals(dr["StrValue"]) ? " " : (string)dr["StrValue"]);
                        hLine[4] = "&nbsp;";
                        reporter.NewRow();
                        reporter.InsertColsBold(hLine, 4, ColumnWidth);
                        hLine[0] = "&nbsp;";
                        reporter.InsertColsRed(hLine, 1);
                        reporter.CloseRow();
                    }
                    else
                    {
                        hLine[0] = string.Format(CultureInfo.CurrentCulture,
                                                        " {0}",
                                                        DBNull.Value.Equals(dr["NSPAbbrev"]) ? " " : (string)dr["NSPAbbrev"]);
                        hLine[1] = string.Format(CultureInfo.CurrentCulture,
                                                        " - {0}",
                                                        (string)dr["NSPAttribName"]);
                        hLine[3] = string.Format(CultureInfo.CurrentCulture,
                                                        "{0}",
                                                        DBNull.Value.Equals(dr["StrUnits"])
                                                           ? " "
                                                           : ((string)dr["StrUnits"]).Equals("EMPTY")
                                                           ? "NA" : (string)dr["StrUnits"]);

                        // The number is shown when IntValue is 0 or more and StrValue has fewer
                        // than 2 characters. Otherwise the string is shown, falling back to
                        // DefStrVal when StrValue is empty, and "EMPTY" in either is shown as NA.
                        if (((int)dr["IntValue"] > -1) && (((string)dr["StrValue"]).Length < 2))
                        {
                            hLine[2] = string.Format(CultureInfo.CurrentCulture,
                                                            "{0}",
                                                            (int)dr["IntValue"]);
                        }
                        else
                        {
                            hLine[2] = string.Format(CultureInfo.CurrentCulture,
                                                            "{0}",
                                                            DBNull.Value.Equals(dr["StrValue"]) ? " "
                                                                  : ((string)dr["StrValue"]).Length < 1
                                                                      ? ((string)dr["DefStrVal"])
                                                                      .Equals("EMPTY")
                                                                          ? "NA" : (string)dr["DefStrVal"]
                                                                          : ((string)dr["StrValue"])
                                                                              .Equals("EMPTY")
                                                                              ? "NA" : (string)dr["StrValue"]);
                        }
                        hLine[4] = "&nbsp;";
                        reporter.NewRow();
                        reporter.InsertColsWithBreak(hLine, 4, ColumnWidth, true);
                        // Results1, or a blank cell when it is null, goes in an extra red column
                        // after the four value columns.
                        hLine[0] = DBNull.Value.Equals(dr["Results1"]) ? "&nbsp;" : (string)dr["Results1"];
                        reporter.InsertColsRed(hLine, 1);
                        reporter.CloseRow();
                    }
                }
            }

            // The table is closed only when a header was written.
            if (!headLine)
            {
                reporter.CloseTable();
            }
        }

        #region Schedule XML Objects
        /// <summary>
        /// Creates the daily schedule object for one day of the week.
        /// </summary>
        /// <param name="startTime">The start time.</param>
        /// <param name="stopTime">The stop time.</param>
        /// <param name="onValue">The on value.</param>
        /// <param name="offValue">The off value.</param>
        /// <param name="nDayOfWeek">The day of the week, 1 is Monday.</param>
        /// <param name="type">if set to <c>true</c> the values are written as given.</param>
        public void CreateDay(int startTime, int stopTime, string onValue, string offValue, int nDayOfWeek, bool type = false)
        {
            string[] headDay = new[] { "system.schedulecommon.propertytypes.DailySchedule", "WS0000", "WeekDay", "Property.gif", "16535" };
            string[] dayNames = new[] { "", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday" };
            string[] itemHolder = new string[11];

            // Days 1-7 are written; 8 or more writes nothing. dayNames[0] is empty padding.
            if (nDayOfWeek < 8)
            {
                for (int index = 0; index < 5; index++)
                {
                    itemHolder[index] = headDay[index];
                }
                // The object id is the prefix plus the day number, so Monday gets "WS00001".
                itemHolder[1] = string.Format("{0}{1}", headDay[1], nDayOfWeek);
                itemHolder[2] = dayNames[nDayOfWeek];
                LocalWriter.CreateObjectWithOIAttribute(itemHolder, true);

                itemHolder[3] = "0";
                itemHolder[0] = "DayOfWeek";
                itemHolder[2] = string.Format("{0}", nDayOfWeek);
                LocalWriter.CreateElements(itemHolder, false);

                // Time value pairs are written only when onValue is "1" and the start and stop
                // times differ. Otherwise the day object stays empty, which is how
                // DefineDayCalendar uses it.
                if (!string.IsNullOrEmpty(onValue) && startTime != stopTime && onValue.Equals("1"))
                {
                    CreateTimeValuePair(startTime, stopTime, onValue, offValue, type);
                }
                LocalWriter.CloseObject();
            }
        }

        /// <summary>
        /// Creates a single time value pair.
        /// </summary>
        /// <param name="start">The time of the pair.</param>
        /// <param name="onValue">The value; "0" writes no value.</param>
        /// <param name="pairCount">The number of the pair.</param>
        private void CreateSingleEntryTimeValuePair(int start, string onValue, int pairCount)
        {
            string[] headPair = new[] { "system.schedulecommon.propertytypes.tvp.OnOffTimeValuePair", "TVP", "", "Property.gif", "16777363" };
            string[] itemHolder = new string[11];
            string[] timeItems = new string[7];
            string[] element = new string[11];

            for (int index = 0; index < 5; index++)
            {
                itemHolder[index] = headPair[index];
            }
            // Pair ids are "TVP" plus the count in five digits, such as "TVP00003".
            itemHolder[1] = string.Format("{0}{1:D5}", headPair[1], pairCount);
            LocalWriter.CreateObjectWithOIAttribute(itemHolder, false);

            element[3] = "0";
            // Hour, minute and second elements are each left out when they read "00", so a pair at
            // midnight has no time elements.
            CalculateTime(timeItems, start);
            if (String.Compare(timeItems[0], "00") != 0)
            {
                element[0] = "Hour";
                element[2] = timeItems[0];
                LocalWriter.CreateElements(element, false);
            }
            if (String.Compare(timeItems[1], "00") != 0)
            {
                element[0] = "Minute";
                element[2] = timeItems[1];
                LocalWriter.CreateElements(element, false);
            }
            if (String.Compare(timeItems[2], "00") != 0)
            {
                element[0] = "Second";
                element[2] = timeItems[2];
                LocalWriter.CreateElements(element, false);
            }

            // A value of "0" writes no Value element. null is not equal to "0", so a null value
            // does write one.
            if (onValue != "0")
            {
                element[0] = "Value";
                element[2] = onValue;
                LocalWriter.CreateElements(element, false);
            }
            LocalWriter.CloseObject();
        }

        /// <summary>
        /// Writes the hour, minute and second elements of a time value pair.
        /// </summary>
        /// <param name="element">The element holder.</param>
        /// <param name="timeItems">The time items.</param>
        private void WriteTimeElements(string[] element, string[] timeItems)
        {
            // Only the hour is left out when it reads "00"; minute and second are always written,
            // unlike in CreateSingleEntryTimeValuePair.
            if (String.Compare(timeItems[0], "00") != 0)
            {
                element[0] = "Hour";
                element[2] = timeItems[0];
                LocalWriter.CreateElements(element, false);
            }
            element[0] = "Minute";
            element[2] = timeItems[1];
            LocalWriter.CreateElements(element, false);
            element[0] = "Second";
            element[2] = timeItems[2];
            LocalWriter.CreateElements(element, false);
        }

        /// <summary>
        /// Creates the time value pairs for a start and stop time.
        /// </summary>
        /// <param name="start">The start.</param>
        /// <param name="stop">The stop.</param>
        /// <param name="onValue">The on value.</param>
        /// <param name="offValue">The off value.</param>
        /// <param name="type">if set to <c>true</c> the values are written as given.</param>
        public void CreateTimeValuePair(int start, int stop, string onValue, string offValue, bool type)
        {
            string[] headPair = new[] { "system.schedulecommon.propertytypes.tvp.OnOffTimeValuePair", "TVP00001", "", "Property.gif", "16777363" };
            string[] objectHolder = new string[11];
            string[] element = new string[11];
            string[] timeItems = new string[7];
            // closePending records whether the first object is still open, so that object is
            // closed exactly once whether or not a value was written.
            bool closePending = true;

            // Slots 5 and 8 of the holders are set to "0" once and reused for every element and
            // object below.
            element[8] = element[5] = objectHolder[5] = "0";
            for (int index = 0; index < 5; index++)
            {
                objectHolder[index] = headPair[index];
            }
            LocalWriter.CreateObjectWithOIAttribute(objectHolder, false);
            CalculateTime(timeItems, start);

            // A value is written when either value is non-empty and not "0", or when type is set.
            if ((!string.IsNullOrEmpty(onValue) && !onValue.Equals("0")) || (!string.IsNullOrEmpty(offValue) && !offValue.Equals("0")) || type)
            {
                element[3] = "0";
                WriteTimeElements(element, timeItems);
                element[0] = "Value";
                // Unless type asks for values as given, a missing onValue or one longer than one
                // character becomes "1".
                if (!type && (onValue == null || onValue.Length > 1))
                {
                    onValue = "1";
                }
                element[2] = onValue;
                LocalWriter.CreateElements(element, false);
                LocalWriter.CloseObject();
                closePending = false;

                // A stop time is added only for an on value of "1" and differing start and stop
                // times.
                if (start != stop && !string.IsNullOrEmpty(onValue) && onValue.Equals("1"))
                {
                    objectHolder[1] = "TVP00002";
                    // Times are compared as unsigned. A stop after the start, or a stop of 0,
                    // gives one off pair: start 17472 (08:34:00) and stop 34816 (17:00:00) give
                    // TVP00001 and TVP00002.
                    if ((uint)start < (uint)stop || stop == 0)
                    {
                        CalculateTime(timeItems, stop);
                        LocalWriter.CreateObjectWithOIAttribute(objectHolder, false);
                        WriteTimeElements(element, timeItems);
                        element[0] = "Value";
                        // Without type, the off pair carries a null value instead of offValue.
                        element[2] = type ? offValue : null;
                        LocalWriter.CreateElements(element, false);
                        LocalWriter.CloseObject();
                    }

                    // A stop before the start means the period crosses midnight. After the start
                    // pair come a pair at 00:00 with the on value (TVP00003) and the stop pair
                    // (TVP00004). Start 45056 (22:00:00) and stop 12288 (06:00:00) give pairs at
                    // 22:00, 00:00 and 06:00.
                    if ((uint)start > (uint)stop && stop != 0)
                    {
                        /*The period runs over midnight*/
                        CalculateTime(timeItems, 0);
                        objectHolder[1] = "TVP00003";
                        LocalWriter.CreateObjectWithOIAttribute(objectHolder, false);
                        WriteTimeElements(element, timeItems);
                        element[0] = "Value";
                        element[2] = onValue;
                        LocalWriter.CreateElements(element, false);
                        LocalWriter.CloseObject();

                        CalculateTime(timeItems, stop);
                        // The closing pair is skipped when the stop hour reads 24.
                        if (String.Compare(timeItems[0], "24") != 0)
                        {
                            objectHolder[1] = "TVP00004";
                            LocalWriter.CreateObjectWithOIAttribute(objectHolder, false);
                            WriteTimeElements(element, timeItems);
                            element[0] = "Value";
                            element[2] = type ? offValue : null;
                            LocalWriter.CreateElements(element, false);
                            LocalWriter.CloseObject();
                        }
                    }
                }
            }

            if (closePending)
            {
                LocalWriter.CloseObject();
            }
        }

        /// <summary>
        /// Creates a date calendar entry.
        /// </summary>
        /// <param name="items">The year, month and day.</param>
        /// <param name="everyYear">if set to <c>true</c> the entry repeats every year.</param>
        public void CreateDateCalendarEntry(string[] items, bool everyYear)
        {
            string[] headEntry = new[] { "system.schedulecommon.propertytypes.calentry.DateCalendarEntry", "EP", "Effective Period", "Property.gif", "145" };
            string[] year = new[] { "Year", "", "2155", "0", "0", "", "", "", "", "", "" };
            string[] month = new[] { "Month", "", "255", "0", "0", "", "", "", "", "", "" };
            string[] dayOfMonth = new[] { "DayOfMonth", "", "255", "0", "0", "", "", "", "", "", "" };
            string[] dayOfWeek = new[] { "DayOfWeek", "", "255", "0", "0", "", "", "", "", "", "" };

            // For a yearly entry the Year element keeps its template value instead of items[0].
            // Month and day always come from items, and day of week stays at the template value.
            LocalWriter.CreateObjectWithOIAttribute(headEntry);
            if (!everyYear)
            {
                year[2] = items[0];
            }
            LocalWriter.CreateElements(year, false);
            month[2] = items[1];
            LocalWriter.CreateElements(month, false);
            dayOfMonth[2] = items[2];
            LocalWriter.CreateElements(dayOfMonth, false);
            LocalWriter.CreateElements(dayOfWeek, false);
            LocalWriter.CloseObject();
        }

        /// <summary>
        /// Creates a date calendar entry for the given year.
        /// </summary>
        /// <param name="items">The year, month and day.</param>
        public void CreateDateCalendarEntry(string[] items)
        {
            CreateDateCalendarEntry(items, false);
        }

        /// <summary>
        /// Creates a date range calendar entry.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="nDuration">The duration in days.</param>
        /// <param name="yearRepeat">if set to <c>true</c> the entry repeats every year.</param>
        public void CreateDateRangeCalendarEntry(int startDate, int nDuration, bool yearRepeat)
        {
            CreateDateRangeCalendarEntry(startDate, nDuration, yearRepeat, "Ok");
        }

        /// <summary>
        /// Copies the source items into the item holder.
        /// </summary>
        /// <param name="itemHolder">The item holder.</param>
        /// <param name="source">The source.</param>
        private static void CopyItems(string[] itemHolder, string[] source)
        {
            // Copies only source.Length slots and leaves the later slots as they were;
            // CopyItemsAndClear empties those slots instead.
            for (int index = 0; index < source.Length; index++)
            {
                itemHolder[index] = source[index];
            }
        }

        /// <summary>
        /// Copies the source items into the item holder and empties the rest.
        /// </summary>
        /// <param name="itemHolder">The item holder.</param>
        /// <param name="source">The source.</param>
        private static void CopyItemsAndClear(string[] itemHolder, string[] source)
        {
            int index = 0;
            for (; index < source.Length; index++)
            {
                itemHolder[index] = source[index];
            }
            // Empties every slot after the template, so values from an earlier, longer entry do
            // not carry over.
            for (; index < itemHolder.Length; index++)
            {
                itemHolder[index] = "";
            }
        }

        /// <summary>
        /// Creates a date range calendar entry from converted dates.
        /// </summary>
        /// <param name="convertedDate">Start year, month, day followed by end year, month, day.</param>
        /// <param name="yearRepeat">if set to <c>true</c> the entry repeats every year.</param>
        public void CreateDateRangeCalendarEntry(string[] convertedDate, bool yearRepeat)
        {
            string[] itemHolder = new string[11];

            CopyItems(itemHolder, headDateRangeCalendarEntry);
            // Each call takes the next instance number of this object, giving ids "CE00001",
            // "CE00002" and so on.
            itemHolder[1] = string.Format("{0}{1:D2}", headDateRangeCalendarEntry[1], CalInstance++);
            LocalWriter.CreateObjectWithOIAttribute(itemHolder);

            CopyItems(itemHolder, propertyStartYear);
            // convertedDate holds the start year, month and day in slots 0-2 and the end year,
            // month and day in slots 3-5. For a yearly range both year elements keep the template
            // value.
            if (!yearRepeat)
            {
                itemHolder[2] = string.Format("{0}", convertedDate[0]);
            }
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyStartMonth);
            itemHolder[2] = string.Format("{0}", convertedDate[1]);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyStartDay);
            itemHolder[2] = string.Format("{0}", convertedDate[2]);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyStartDOW);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndYear);
            if (!yearRepeat)
            {
                itemHolder[2] = string.Format("{0}", convertedDate[3]);
            }
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndMonth);
            itemHolder[2] = string.Format("{0}", convertedDate[4]);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndDay);
            itemHolder[2] = string.Format("{0}", convertedDate[5]);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndDOW);
            LocalWriter.CreateElements(itemHolder, false);
            LocalWriter.CloseObject();
        }

        /// <summary>
        /// Creates a date range calendar entry from a start date and a duration.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="nDuration">The duration in days.</param>
        /// <param name="yearRepeat">if set to <c>true</c> the entry repeats every year.</param>
        /// <param name="Test">The test.</param>
        public void CreateDateRangeCalendarEntry(int startDate, int nDuration, bool yearRepeat, string Test)
        {
            string[] dateItems = new string[5];
            string[] itemHolder = new string[11];
            string[] endDate;

            CopyItems(itemHolder, headDateRangeCalendarEntry);
            itemHolder[1] = string.Format("{0}{1:D2}", headDateRangeCalendarEntry[1], CalInstance++);
            // Unpacks the start date into year, month and day strings, with the day rolled over if
            // it exceeds the month length.
            CalculateDate(dateItems, startDate);
            LocalWriter.CreateObjectWithOIAttribute(itemHolder);

            CopyItems(itemHolder, propertyStartYear);
            if (!yearRepeat)
            {
                itemHolder[2] = dateItems[0];
            }
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyStartMonth);
            itemHolder[2] = dateItems[1];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyStartDay);
            itemHolder[2] = dateItems[2];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyStartDOW);
            LocalWriter.CreateElements(itemHolder, false);

            // CalculateEndDate writes the end date into dateItems[4] as "year:month:day", which is
            // split here to fill the end elements.
            CalculateEndDate(dateItems, startDate, nDuration);
            endDate = dateItems[4].Split(":".ToCharArray());

            CopyItems(itemHolder, propertyEndYear);
            if (!yearRepeat)
            {
                itemHolder[2] = string.Format("{0}", endDate[0]);
            }
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndMonth);
            itemHolder[2] = string.Format("{0}", endDate[1]);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndDay);
            itemHolder[2] = string.Format("{0}", endDate[2]);
            LocalWriter.CreateElements(itemHolder, false);

            CopyItems(itemHolder, propertyEndDOW);
            LocalWriter.CreateElements(itemHolder, false);
            LocalWriter.CloseObject();
        }

        /// <summary>
        /// Creates the default date range without any dates.
        /// </summary>
        public void CreateDefaultDateRange()
        {
            string[] itemHolder = new string[11];

            // Writes the effective-period object with every element at its template default.
            CopyItemsAndClear(itemHolder, headDateRange);
            LocalWriter.CreateObjectWithOIAttribute(itemHolder);

            CopyItemsAndClear(itemHolder, propertyStartYear);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyStartMonth);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyStartDay);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyStartDOW);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyEndYear);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyEndMonth);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyEndDay);
            LocalWriter.CreateElements(itemHolder, false);
            CopyItemsAndClear(itemHolder, propertyEndDOW);
            LocalWriter.CreateElements(itemHolder, false);
            LocalWriter.CloseObject();
        }

        /// <summary>
        /// Creates the date range.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="endDate">The end date.</param>
        /// <param name="bEveryYear">if set to <c>true</c> the range repeats every year.</param>
        public void CreateDateRange(int startDate, int endDate, bool bEveryYear)
        {
            string[] dateItems = new string[5];
            // A start date below 1 means no date, so the default range is written instead.
            if (startDate < 1)
            {
                CreateDefaultDateRange();
                return;
            }

            CalculateDate(dateItems, startDate);
            string[] itemHolder = new string[11];

            CopyItemsAndClear(itemHolder, headDateRange);
            LocalWriter.CreateObjectWithOIAttribute(itemHolder);

            CopyItemsAndClear(itemHolder, propertyStartYear);
            // A yearly range writes "2155" for both years instead of the unpacked year.
            itemHolder[2] = bEveryYear ? "2155" : dateItems[0];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItemsAndClear(itemHolder, propertyStartMonth);
            itemHolder[2] = dateItems[1];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItemsAndClear(itemHolder, propertyStartDay);
            itemHolder[2] = dateItems[2];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItemsAndClear(itemHolder, propertyStartDOW);
            LocalWriter.CreateElements(itemHolder, false);

            CalculateDate(dateItems, endDate);

            CopyItemsAndClear(itemHolder, propertyEndYear);
            itemHolder[2] = bEveryYear ? "2155" : dateItems[0];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItemsAndClear(itemHolder, propertyEndMonth);
            itemHolder[2] = dateItems[1];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItemsAndClear(itemHolder, propertyEndDay);
            itemHolder[2] = dateItems[2];
            LocalWriter.CreateElements(itemHolder, false);

            CopyItemsAndClear(itemHolder, propertyEndDOW);
            LocalWriter.CreateElements(itemHolder, false);
            LocalWriter.CloseObject();
        }

        /// <summary>
        /// Creates the holiday schedule exceptions.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="duration">The duration.</param>
        /// <param name="startTime">The start time.</param>
        /// <param name="endTime">The end time.</param>
        /// <param name="holidayStart">The holiday start.</param>
        /// <param name="name">The name.</param>
        protected void CreateHolidayScheduleExceptions(ushort startDate, ushort duration, ushort startTime, ushort endTime, ushort holidayStart, string name)
        {
            string[] startItems = new string[3];
            string[] endItems = new string[11];

            // startItems gets the year, month and day of the packed start date. The end date is
            // read back from endItems[4].
            CalculateDate(startItems, startDate);
            CalculateEndDate(endItems, startDate, duration);
            string[] endDate = endItems[4].Split(":".ToCharArray());

            // Holidays whose start year is before the current year are skipped. The compare works
            // on four-digit strings.
            if (String.Compare(startItems[0], SetCurrentYear(), true, CultureInfo.CurrentCulture) >= 0)
            {
                // The base start and end times are passed as the schedule times, holidayStart
                // serves as both exception times, and the holiday does not repeat yearly. flag1 is
                // false.
                CreateScheduleExceptions(startItems, endDate, startTime, endTime, holidayStart, holidayStart, false, name, false);
            }
        }

        /// <summary>
        /// Creates the holiday schedule exceptions.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="duration">The duration.</param>
        /// <param name="startTime">The start time.</param>
        /// <param name="endTime">The end time; -1 uses the start time.</param>
        /// <param name="name">The name.</param>
        protected void CreateHolidayScheduleExceptions(short startDate, short duration, short startTime, short endTime, string name)
        {
            string[] startItems = new string[3];
            string[] endItems = new string[11];

            // An end time of -1 means the same time as the start.
            if (endTime == -1)
            {
                endTime = startTime;
            }

            CalculateDate(startItems, startDate);
            CalculateEndDate(endItems, startDate, duration);
            string[] endDate = endItems[4].Split(":".ToCharArray());

            if (String.Compare(startItems[0], SetCurrentYear(), true, CultureInfo.CurrentCulture) >= 0)
            {
                // Base times are 0 and flag1 is true, so the last day opens with an on pair at
                // midnight.
                CreateScheduleExceptions(startItems, endDate, 0, 0, startTime, endTime, false, name, true);
            }
        }

        /// <summary>
        /// Creates the schedule exceptions for the first, middle and last day.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="endDate">The end date.</param>
        /// <param name="baseStartTime">The base start time.</param>
        /// <param name="baseEndTime">The base end time.</param>
        /// <param name="calenStartTime">The exception start time.</param>
        /// <param name="calenEndTime">The exception end time.</param>
        /// <param name="b_EveryYear">if set to <c>true</c> the exceptions repeat every year.</param>
        /// <param name="name">The name.</param>
        /// <param name="flag1">if set to <c>true</c> the last day starts occupied.</param>
        public void CreateScheduleExceptions(string[] startDate, string[] endDate, int baseStartTime, int baseEndTime, int calenStartTime, int calenEndTime, bool b_EveryYear, string name, bool flag1)
        {
            // pairCount is passed by value, so each day method numbers its pairs from 1.
            int pairCount = 1;
            startUsed = false;

            // The three steps run in order. The start day returns the next date, the mid-day range
            // starts there, and the last day uses the end date. startUsed, set by the first step,
            // is read by the second.
            if (String.Compare(startDate[0], SetCurrentYear(), true, CultureInfo.CurrentCulture) >= 0)
            {
                string[] midStart = CreateExceptionStartDay(startDate, endDate, baseStartTime, baseEndTime, calenStartTime, calenEndTime, b_EveryYear, pairCount, name, flag1);
                string[] lastDate = CreateExceptionMidDay(midStart, endDate, baseStartTime, baseEndTime, calenStartTime, calenEndTime, b_EveryYear, pairCount, name, flag1);
                CreateExceptionLastDay(midStart, lastDate, baseStartTime, baseEndTime, calenStartTime, calenEndTime, b_EveryYear, pairCount, name, flag1);
            }
        }

        /// <summary>
        /// Creates the exception for the first day.
        /// </summary>
        /// <returns>The date following the start date.</returns>
        private string[] CreateExceptionStartDay(string[] startDate, string[] endDate, int baseStartTime, int baseEndTime, int exceptionOnTime, int exceptionOffTime, bool b_EveryYear, int TVPairCount, string name, bool flag1)
        {
            string[] nextDate = new string[3];
            for (int index = 0; index < 3; index++)
            {
                nextDate[index] = startDate[index];
            }
            string[] element = new string[11];

            // A start-day event is written when the exception starts after midnight, or when
            // compareStartEndDate puts the dates one day apart.
            if (exceptionOnTime != 0 || compareStartEndDate(startDate, endDate) == 1)
            {
                // SpecialEventHeader opens the event object, and the CloseObject call at the end
                // of this block closes it.
                SpecialEventHeader();
                element[0] = "EventName";
                element[2] = string.Format("{0}-Start", name);
                LocalWriter.CreateElements(element, false);
                CreateDateCalendarEntry(startDate, b_EveryYear);

                // If the exception starts before the base start, the day opens with a "0" pair and
                // the base start follows with "1". Otherwise the exception time itself turns the
                // day on.
                if (exceptionOnTime < baseStartTime)
                {
                    CreateSingleEntryTimeValuePair(exceptionOnTime, "0", TVPairCount++);
                    CreateSingleEntryTimeValuePair(baseStartTime, "1", TVPairCount++);
                    if (baseEndTime != 0)
                    {
                        CreateSingleEntryTimeValuePair(baseEndTime, "0", TVPairCount++);
                    }
                }
                else
                {
                    CreateSingleEntryTimeValuePair(exceptionOnTime, "1", TVPairCount++);
                    if (baseEndTime != 0 && baseEndTime != baseStartTime)
                    {
                        CreateSingleEntryTimeValuePair(baseEndTime, "0", TVPairCount);
                    }
                }

                // nextDate becomes the day after the start, so the mid-day range begins there.
                // Without an event it stays the start date.
                CalculateEndDate(nextDate, startDate, 1);
                LocalWriter.CloseObject();
                startUsed = true;
            }
            return nextDate;
        }

        /// <summary>
        /// Creates the exception for the days between the first and the last day.
        /// </summary>
        /// <returns>The end date.</returns>
        private string[] CreateExceptionMidDay(string[] startDate, string[] endDate, int baseStartTime, int baseEndTime, int exceptionOnTime, int exceptionOffTime, bool b_EveryYear, int TVPairCount, string name, bool flag1)
        {
            string[] midStart = new string[3];
            string[] midEnd = new string[3];
            for (int index = 0; index < 3; index++)
            {
                midStart[index] = startDate[index];
                midEnd[index] = endDate[index];
            }
            string[] element = new string[11];

            // The range ends the day before endDate either way: the date is stepped back here when
            // an off time exists, and below otherwise once the event is written.
            if (exceptionOffTime != 0)
            {
                CalculateEndDate(midEnd, endDate, -1);
            }

            // A mid-day event needs more than one day between the start and the range end, or an
            // off time with endDate after the start.
            if (compareStartEndDate(midStart, midEnd) > 1 || (exceptionOffTime != 0 && compareStartEndDate(midStart, endDate) > 0))
            {
                SpecialEventHeader();
                element[0] = "EventName";
                element[2] = string.Format("{0}-Mid", name);
                LocalWriter.CreateElements(element, false);

                string[] rangeDate = new string[7];
                if (exceptionOffTime == 0)
                {
                    CalculateEndDate(midEnd, midEnd, -1);
                }
                for (int index = 0; index < 3; index++)
                {
                    rangeDate[index] = midStart[index];
                    rangeDate[index + 3] = midEnd[index];
                }
                CreateDateRangeCalendarEntry(rangeDate, b_EveryYear);

                // With a base start time the day opens with "0" and turns on at the base start.
                // The "0" pair sits at midnight when a start-day event was written and at the
                // exception start otherwise. Without a base start the day turns on at midnight.
                if (baseStartTime > 0)
                {
                    CreateSingleEntryTimeValuePair(startUsed ? 0 : exceptionOnTime, "0", TVPairCount++);
                    CreateSingleEntryTimeValuePair(baseStartTime, "1", TVPairCount++);
                    if (baseEndTime != 0)
                    {
                        CreateSingleEntryTimeValuePair(baseEndTime, "0", TVPairCount++);
                    }
                }
                else
                {
                    CreateSingleEntryTimeValuePair(baseStartTime, "1", TVPairCount++);
                    if (baseEndTime != 0)
                    {
                        CreateSingleEntryTimeValuePair(baseEndTime, "0", TVPairCount++);
                    }
                }
                LocalWriter.CloseObject();
            }
            // Returns endDate unchanged, not the range end.
            return endDate;
        }

        /// <summary>
        /// Creates the exception for the last day.
        /// </summary>
        private void CreateExceptionLastDay(string[] startDate, string[] endDate, int baseStartTime, int baseEndTime, int exceptionOnTime, int exceptionOffTime, bool b_EveryYear, int TVPairCount, string name, bool flag1)
        {
            string[] element = new string[11];

            // The last-day event is written only when there is an exception off time.
            if (exceptionOffTime != 0)
            {
                SpecialEventHeader();
                element[0] = "EventName";
                element[2] = string.Format("{0}-Finish", name);
                LocalWriter.CreateElements(element, false);
                CreateDateCalendarEntry(endDate, b_EveryYear);

                // A zero base start is replaced by 99999, so the comparisons treat it as later
                // than any exception time.
                int testBase = baseStartTime == 0 ? 99999 : baseStartTime;
                // flag1 makes the day start on at midnight. Otherwise CreateNormalTimeValuePairs
                // picks the opening pairs.
                if (flag1)
                {
                    CreateSingleEntryTimeValuePair(0, "1", TVPairCount++);
                }
                else
                {
                    CreateNormalTimeValuePairs(exceptionOnTime, testBase, TVPairCount, exceptionOffTime, baseStartTime, baseEndTime);
                }

                // The base end pair is added only when it falls before the exception end.
                if (baseEndTime != 0 && baseEndTime < exceptionOffTime)
                {
                    CreateSingleEntryTimeValuePair(baseEndTime, "0", TVPairCount++);
                }
                // The final pair at the exception end passes a null value. null is not "0", so its
                // Value element is written.
                CreateSingleEntryTimeValuePair(exceptionOffTime, null, TVPairCount++);
                LocalWriter.CloseObject();
            }
        }

        /// <summary>
        /// Creates the normal time value pairs of the last day.
        /// </summary>
        private void CreateNormalTimeValuePairs(int exceptionOnTime, int testBase, int TVPairCount, int exceptionOffTime, int baseStartTime, int baseEndTime)
        {
            // An exception start before testBase opens the day with "0" at midnight, and turns it
            // on at the base start only when that comes before the exception end. Otherwise the
            // exception start turns the day on.
            if (exceptionOnTime < testBase)
            {
                CreateSingleEntryTimeValuePair(0, "0", TVPairCount++);
                if (testBase < exceptionOffTime)
                {
                    CreateSingleEntryTimeValuePair(baseStartTime, "1", TVPairCount);
                }
            }
            else
            {
                CreateSingleEntryTimeValuePair(exceptionOnTime, "1", TVPairCount);
            }
        }

        /// <summary>
        /// Compares the start and end date.
        /// </summary>
        /// <param name="internalStartDate">The start date.</param>
        /// <param name="internalEndDate">The end date.</param>
        /// <returns>The number of days between the dates in the same year, otherwise 2.</returns>
        private int compareStartEndDate(string[] internalStartDate, string[] internalEndDate)
        {
            int result = 2;
            int[] dayAdjustment = new int[] { 0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
            int startYear = System.Convert.ToInt32(internalStartDate[0]);
            int startMonth = System.Convert.ToInt32(internalStartDate[1]);
            int startDay = System.Convert.ToInt32(internalStartDate[2]);
            int endYear = System.Convert.ToInt32(internalEndDate[0]);
            int endMonth = System.Convert.ToInt32(internalEndDate[1]);
            int endDay = System.Convert.ToInt32(internalEndDate[2]);

            // Different years give 2 and the same month gives the day difference. Different months
            // give the days left in the start month plus the end day, so month 1 day 30 to month 2
            // day 2 gives 31 - 30 + 2 = 3; months in between are not counted.
            if (startYear == endYear)
            {
                if (startMonth != endMonth)
                {
                    result = dayAdjustment[startMonth] - startDay + endDay;
                }
                else
                {
                    result = endDay - startDay;
                }
            }
            return result;
        }

        /// <summary>
        /// Creates the calendar schedule exceptions.
        /// </summary>
        public void CreateCalenScheduleExceptions(int startDate, int endDate, int baseStartTime, int baseEndTime, int calenStartTime, int calenEndTime, bool b_EveryYear, string name)
        {
            string[] startItems = new string[3];
            // Unpacks both dates and passes them on with flag1 false.
            CalculateDate(startItems, startDate);
            string[] endItems = new string[3];
            CalculateDate(endItems, endDate);
            CreateScheduleExceptions(startItems, endItems, baseStartTime, baseEndTime, calenStartTime, calenEndTime, b_EveryYear, name, false);
        }

        /// <summary>
        /// Creates the calendar schedule exceptions.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="endDate">The end date.</param>
        /// <param name="startTime">The start time.</param>
        /// <param name="endTime">The end time.</param>
        /// <param name="b_EveryYear">if set to <c>true</c> the exceptions repeat every year.</param>
        /// <param name="name">The name.</param>
        protected void CreateCalenScheduleExceptions(int startDate, int endDate, int startTime, int endTime, bool b_EveryYear, string name)
        {
            string[] dateItems = new string[7];
            string[] element = new string[11];
            // The element holder starts with every slot empty and slot 3 set to "0", and is reused
            // for each EventName element.
            for (int index = 0; index < 11; index++)
            {
                element[index] = "";
            }
            element[3] = "0";

            CalculateDate(dateItems, startDate);
            // Non-yearly entries are written only when the start year is the current year or
            // later.
            if (b_EveryYear || String.Compare(dateItems[0], SetCurrentYear(), true, CultureInfo.CurrentCulture) >= 0)
            {
                // A start time above 32, which CalculateTime unpacks as later than 00:01:00, or a
                // yearly repeat needs special events. Otherwise a plain date range is written.
                if (startTime > 32 || b_EveryYear)
                {
                    if (startTime > 32)
                    {
                        SpecialEventHeader();
                        element[0] = "EventName";
                        element[2] = string.Format("{0}-1", name);
                        LocalWriter.CreateElements(element, false);
                        CreateDateCalendarEntry(dateItems, b_EveryYear);
                        // When the entry runs past the start day, the first event stays on until
                        // midnight (stop 0). On a single day it stops at endTime.
                        if (startDate < endDate)
                        {
                            CreateTimeValuePair(startTime, 0, "1", null, false);
                        }
                        else
                        {
                            CreateTimeValuePair(startTime, endTime, "1", null, false);
                        }
                        LocalWriter.CloseObject();
                    }

                    // The days strictly between start and end get a range event that is on all
                    // day. startDate + 1 adds one to the day field of the packed value.
                    if (startDate + 1 < endDate)
                    {
                        SpecialEventHeader();
                        int duration = CalculateDuration(startDate, endDate);
                        element[0] = "EventName";
                        element[2] = string.Format("{0}-2", name);
                        LocalWriter.CreateElements(element, false);
                        // The range length is CalculateDuration minus 2 when the last day has its
                        // own end time, and minus 1 otherwise.
                        if (endTime > 0)
                        {
                            duration -= 2;
                        }
                        else
                        {
                            duration--;
                        }
                        CreateDateRangeCalendarEntry(startDate + 1, duration, b_EveryYear);
                        CreateTimeValuePair(0, 0, "1", null, false);
                        LocalWriter.CloseObject();
                    }

                    // A multi-day entry gets a last-day event that is on from midnight until
                    // endTime.
                    if (startDate != endDate)
                    {
                        SpecialEventHeader();
                        element[0] = "EventName";
                        element[2] = string.Format("{0}-3", name);
                        LocalWriter.CreateElements(element, false);
                        CalculateDate(dateItems, endDate);
                        CreateDateCalendarEntry(dateItems, b_EveryYear);
                        CreateTimeValuePair(0, endTime, "1", null, false);
                        LocalWriter.CloseObject();
                    }

                    // A single-day entry with an early start gets one event from startTime to
                    // endTime.
                    if (startDate == endDate && startTime <= 32)
                    {
                        SpecialEventHeader();
                        element[0] = "EventName";
                        element[2] = string.Format("{0}-4", name);
                        LocalWriter.CreateElements(element, false);
                        CalculateDate(dateItems, startDate);
                        CreateDateCalendarEntry(dateItems, b_EveryYear);
                        CreateTimeValuePair(startTime, endTime, "1", "0", false);
                        LocalWriter.CloseObject();
                    }
                }
                else
                {
                    CreateDateRange(startDate, endDate, b_EveryYear);
                }
            }
        }

        /// <summary>
        /// Calculates the number of days between two dates.
        /// </summary>
        /// <param name="startDate">The start date.</param>
        /// <param name="endDate">The end date.</param>
        /// <returns></returns>
        private int CalculateDuration(int startDate, int endDate)
        {
            int[] dayAdjustment = new int[] { 0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
            string[] dateItems = new string[6];
            int duration;

            CalculateDate(dateItems, startDate);
            int startDay = System.Convert.ToInt32(dateItems[2]);
            int startMonth = System.Convert.ToInt32(dateItems[1]);
            CalculateDate(dateItems, endDate);
            int endDay = System.Convert.ToInt32(dateItems[2]);
            int endMonth = System.Convert.ToInt32(dateItems[1]);

            // Gives the difference within one month, or else the rest of the start month plus the
            // full months in between plus the end day. So month 1 day 30 to month 3 day 2 gives 1
            // + 28 + 2 = 31. Years are ignored and February counts 28.
            if (startMonth == endMonth)
            {
                duration = endDay - startDay;
            }
            else
            {
                duration = dayAdjustment[startMonth++] - startDay;
                while (startMonth < endMonth)
                {
                    duration += dayAdjustment[startMonth++];
                }
                duration += endDay;
            }
            return duration;
        }

        /// <summary>
        /// Opens a special event object and writes its index.
        /// </summary>
        public void SpecialEventHeader()
        {
            string[] headEvent = new[] { "system.schedulecommon.propertytypes.SpecialEvent", "ES000", "", "Property.gif", "16777363" };
            string[] itemHolder = new string[11];

            // The static counter is incremented before use, so the first event is "ES00001". The
            // event object is left open; each caller writes its own elements and then calls
            // CloseObject.
            G_EventIndex++;
            CopyItems(itemHolder, headEvent);
            itemHolder[1] = string.Format("{0}{1:D2}", itemHolder[1], G_EventIndex);
            LocalWriter.CreateObjectWithOIAttribute(itemHolder);

            // The holder is cleared and reused for the EventIndex element, which carries the same
            // number.
            for (int index = 0; index < itemHolder.Length; index++)
            {
                itemHolder[index] = "";
            }
            itemHolder[0] = "EventIndex";
            itemHolder[2] = string.Format("{0}", G_EventIndex);
            itemHolder[3] = "0";
            LocalWriter.CreateElements(itemHolder, false);
        }
        #endregion Schedule XML Objects

        #region Public Methods
        /// <summary>
        /// 
        /// Defines the day calendar.
        /// </summary>
        protected void DefineDayCalendar()
        {
            // Writes an empty effective period and then seven empty day objects, Monday to Sunday.
            // The null values mean CreateDay writes no time pairs.
            CreateEmptyDateRange();
            for (int i = 0; i < 7; i++)
            {
                CreateDay(0, 0, null, null, i + 1, false);
            }
        }
        #endregion Public Methods

        #region Private Methods
        private void CreateEmptyDateRange()
        {
            // Unlike CreateDefaultDateRange, only the day-of-month and day-of-week elements are
            // written, each at its template value. These arrays have 11 slots, so each one
            // overwrites the whole holder.
            string[] StartDayOfMonth = new string[] { "StartDayOfMonth", "", "255", "0", "0", "", "", "", "", "", "" };
            string[] StartDayOfWeek = new string[] { "StartDayOfWeek", "", "255", "0", "0", "", "", "", "", "", "" };
            string[] EndDayOfMonth = new string[] { "EndDayOfMonth", "", "255", "0", "0", "", "", "", "", "", "" };
            string[] EndDayOfWeek = new string[] { "EndDayOfWeek", "", "255", "0", "0", "", "", "", "", "", "" };

            string[] itemHolder = new string[11];

            for (int index = 0; index < headDateRange.Length; index++)
            {
                itemHolder[index] = headDateRange[index];
            }
            // The header template fills slots 0-4, and the remaining slots stay null.
            LocalWriter.CreateObjectWithOIAttribute(itemHolder, true);

            for (int index = 0; index < StartDayOfMonth.Length; index++)
            {
                itemHolder[index] = StartDayOfMonth[index];
            }
            LocalWriter.CreateElements(itemHolder, false);

            for (int index = 0; index < StartDayOfWeek.Length; index++)
            {
                itemHolder[index] = StartDayOfWeek[index];
            }
            LocalWriter.CreateElements(itemHolder, false);

            for (int index = 0; index < EndDayOfMonth.Length; index++)
            {
                itemHolder[index] = EndDayOfMonth[index];
            }
            LocalWriter.CreateElements(itemHolder, false);

            for (int index = 0; index < EndDayOfWeek.Length; index++)
            {
                itemHolder[index] = EndDayOfWeek[index];
            }
            LocalWriter.CreateElements(itemHolder, false);
            LocalWriter.CloseObject();
        }
        #endregion Private Methods
    }
}
