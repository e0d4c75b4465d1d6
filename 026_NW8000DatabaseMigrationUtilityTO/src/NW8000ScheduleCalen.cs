/*
 * Reads one calendar block's settings out of a DataTable of name/value rows into a private struct,
 * then turns them into migration tables, an HTML report and XML output. The constructor runs
 * defineCalen, which fills the struct through the wrapper properties. defineCalen also counts an
 * issue when the end year is older than the current year, and another when no schedule links are
 * found; in that second case it marks the table's first row. Migrate then builds the Dpt,
 * SelectAV, SelectDV and NSP schedule tables in that order. FullReport writes one row per setting
 * and then the related tables. Most helpers split ScheduleName at ':' and use its first two parts
 * to build the names of related blocks and tables.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using System.Linq;


// First element in XXXXXYY yyyMMdd hh:mm is the type specifier (1,10,100,1000, 10000)
// Type of interpeted value.   Analog
// Value 1 YY 20 Year
// Value 2 Month
// Value 3 Day 

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// The calendar values live in the CalendarSchedule struct field; the constructor fills it
    /// once, and the migration, report and XML methods read it afterward.
    /// </summary>
    class NW8000ScheduleCalen: NW8000Schedules
    {
        /// <summary>
        /// Backing store for the ScheduleName override; the constructor sets it to the source
        /// table's name.
        /// </summary>
        string myTableName;
        /// <summary>
        /// Holds one field for each selectItems entry, plus the link flag and the issue counter
        /// that the base-class overrides expose.
        /// </summary>
        public struct CalenType
        {
            public Int16 UpDateTime;
            public Int16 UnitsIndex;
            public string Units;
            public UInt16 OnDate;
            public UInt16 OnTime;
            public UInt16 OffDate;
            public UInt16 OffTime;
            public string Mode;
            public Int16 ModeIndex;
            public string NotActive;
            public string Disable;
            public string OnValue;
            public string OffValue;
            public bool foundLinks;
            /// <summary>
            /// Only grows, because the FoundIssues setter adds to it instead of replacing it.
            /// </summary>
            public int issueCount;
        }

        /// <summary>
        /// Declared as a field rather than a property so the wrapper setters below change the
        /// struct in place; assigning a member of a struct returned by a property does not compile.
        /// </summary>
        CalenType CalendarSchedule;

        /// <summary>
        /// Set once by the constructor and compared as a string against the year part of a
        /// calculated date.
        /// </summary>
        string currentYear;
        /// <summary>
        /// Assigned by CreateNSPScheduleXML; null until that method runs.
        /// </summary>
        NW8000XmlWriter localWriter;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="inTable"></param>
        public NW8000ScheduleCalen(DataTable inTable)
        {
            // Must run before defineCalen, because CheckOutdated compares the end date against
            // this year.
            currentYear = SetCurrentYear();
            CalendarSchedule.issueCount = 0;
            // Every related block and table name is later derived from this value by splitting it
            // at ':'.
            ScheduleName = inTable.TableName;
            defineCalen(inTable);
        }

        #region ConversionMember

        /// <summary>
        /// defineCalen reads these entries strictly in this order through an incrementing index,
        /// and FullReport pairs indexes 2 to 10 with NSPNames, so the order must not change.
        /// </summary>
        readonly string[] selectItems = new string[] { "UPTIM", "UNITS", "ONDAT", "ONTIM", "OFDAT", "OFTIM", "MODE", "NOACT", "DISAB", "ONVAL", "OFVAL" };
        /// <summary>
        /// Parallel to selectItems; the blank entries for the first two and last two positions
        /// leave the NSP name column empty for those rows.
        /// </summary>
        public readonly string[] NSPNames = new string[] { "", "", "Start Date", "Start Time", "End Date", "End Time", "Mode", "Not Active", "Disabled", "", "" };


        /// <summary>
        /// Write-only, like CalendarUnitIndex and CalendarUnit: the stored values are set here but
        /// never read back through a property.
        /// </summary>
        public short CalendarUpdateTime { set => CalendarSchedule.UpDateTime = value; }
        public short CalendarUnitIndex { set => CalendarSchedule.UnitsIndex = value; }


        public string CalendarUnit { set => CalendarSchedule.Units = value; }

        public UInt16 CalendarOnDate { get => CalendarSchedule.OnDate; set => CalendarSchedule.OnDate = value; }
        public UInt16 CalendarOnTime { get => CalendarSchedule.OnTime; set => CalendarSchedule.OnTime = value; }
        public UInt16 CalendarOffTime { get => CalendarSchedule.OffTime; set => CalendarSchedule.OffTime = value; }
        public UInt16 CalendarOffDate { get => CalendarSchedule.OffDate; set => CalendarSchedule.OffDate = value; }
        public Int16 CalendarModeIndex { get => CalendarSchedule.ModeIndex; set => CalendarSchedule.ModeIndex = value; }
        public string CalendarNotActive { get => CalendarSchedule.NotActive; set => CalendarSchedule.NotActive = value; }

        public string CalendarDisable { get => CalendarSchedule.Disable; set => CalendarSchedule.Disable = value; }

        public string CalendarMode { get => CalendarSchedule.Mode; set => CalendarSchedule.Mode = value; }


        public string CalendarAnalogInputOnValue { get => CalendarSchedule.OnValue; set => CalendarSchedule.OnValue = value; }
        public string CalendarAnalogInputOffValue { get => CalendarSchedule.OffValue; set => CalendarSchedule.OffValue = value; }
        public override bool ScheduleFoundLinks { get => CalendarSchedule.foundLinks; set => CalendarSchedule.foundLinks = value; }

        /// <summary>
        /// The setter adds value to the count, so each "FoundIssues = 1" records one more issue and
        /// assigning 0 changes nothing.
        /// </summary>
        public override int FoundIssues { get => CalendarSchedule.issueCount; set => CalendarSchedule.issueCount += value; }

        

        #endregion

        #region Public
        // Check for the possibilities of key linkages to parent objects
        // no action if there are no links.   If links are found, must create
        // DPT,  SlectAV, and SlectDV objects
        // physical chart of the data follows:
        /*        
<block name="Calen:CALENDAR 1">
<property name="Interface Type">Advanced</property>
<property name="NSP iface">Digital Sched</property>
<property name="NSPPointNI">Schedule:CALENDAR 1</property>
<property name="NSP iface index">0</property>
<property name="Out of Service">off</property>
<property name="Pass Local Offline">off</property>
<property name="Flag Mask">off</property>
<property name="Standard Offline">off</property>
<property name="Debug">off</property>

<property name="Update Time">10</property>
<property name="Integration Timer">0</property>
<property name="Time Units"></property>
<property name="On Date">168000103</property>
<property name="On Time">000900</property>
<property name="Off Date">199991231</property>
<property name="Off Time">170000</property>
<property name="Mode">Normal</property>
<property name="Normal Mode Type">Disable</property>
<property name="Normal Condition">Ready</property>
<property name="Not Active Mode Type">Not Active</property>
<property name="Not Active Condition">Ready</property>
<property name="Analog Input On">On</property>
<property name="Analog Input Off">Off</property>
 */
        /// <summary>
        /// Given the NW-8 definition classes, create a new class
        /// suitable for NSP presentation
        /// </summary>
        /// <returns></returns>
        #endregion

        #region Conversion
        public override DataTable CreateNSPSchedule() => (CreateDigitalSchedule(this, NW8000Schedules.BlockType.Calen));

        /// <summary>
        /// Attached DI links are adjusted using the raw name first; only the Dpt object itself gets
        /// the name cleaned by NW8CheckBadCharacter.
        /// </summary>
        public override DataTable CreateDpt()
        {
            this.ModifyAttachedDILinks(ScheduleName);
            return CreateDptObject(NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));
        }
        public override DataTable CreateSelectAV()
        {
            // With an analog link, AI links are adjusted and a SelectAV is built from the on and
            // off values; otherwise the base class decides the result.
            if (TestForAnalogLink())
            {
                this.ModifyAttachedAILinks(ScheduleName);
                return (CreateSelectAVObject(ScheduleName, CalendarSchedule.OnValue, CalendarSchedule.OffValue));
            }
            else
                return base.CreateSelectAV();
        }
        public override Collection<DataTable> CreateSelectDV()
        {
            // Starts empty, so when no NoAct or Disable link exists, Migrate's loop adds no
            // SelectDV tables.
            Collection<DataTable> hold = new Collection<DataTable>();
            if (TestForNoActDisableLink())
            {
                hold = CreateSelectDVObject(NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName), CalendarSchedule.Disable, CalendarSchedule.NotActive, 1);
            }

            return hold;
        }
        /// <summary>
        /// Output order is the Dpt table, the SelectAV table, any SelectDV tables, then the NSP
        /// schedule table.
        /// </summary>
        public override Collection<DataTable> Migrate()
        {
            Collection<DataTable> result = new Collection<DataTable>();
            result.Add(CreateDpt());
            result.Add(CreateSelectAV());
            foreach (DataTable loctable in this.CreateSelectDV())
                result.Add(loctable);
            result.Add(CreateNSPSchedule());
            return (result);
        }
        #endregion

        #region Report
        /// <summary>
        /// Writes a header row from the split schedule name, then one row for each setting from ON
        /// DATE to OFF VALUE, with red messages for issues, then the related Dpt, SlectAv and
        /// SlectDv tables.
        /// </summary>
        public override bool FullReport(NW8000HTMLFile reporter)
        {
            string[] Items = new string[12];
            // Both splits give the same parts; Items has twelve slots, so a name with more than
            // twelve ':' parts would overflow the copy below.
            string[] Itemstest = ScheduleName.Split(":".ToCharArray());
            string[] test1 = ScheduleName.Split(":".ToCharArray());
            for (int i = 0; i < Itemstest.Length; i++)
                Items[i] = Itemstest[i];
            // Slots 2 and 3 are overwritten after the copy, so for "Calen:CALENDAR 1" the row
            // shows "Calen", "CALENDAR 1", "Schedule:Calen:CALENDAR 1" and "Digital Schedule".
            Items[2] = "Schedule:" + ScheduleName;
            Items[3] = "Digital Schedule";
            reporter.CreateTableDark();
            reporter.NewRow();
            reporter.InsertColumnBlank();
            BuildNW8TopRow(Items, ScheduleName);
            reporter.CreateTableGray(ScheduleHeader, 5);
            // Starting at 2 skips the UPTIM and UNITS entries, which get no report row.
            for (int i = 2; i < 11; i++)
            {
                Items[0] = selectItems[i];
                Items[2] = NSPNames[i];
                // Cleared on every pass so a message from an earlier row does not carry into this
                // one.
                Items[4] = "";
                bool setRed = false;
                switch (i)
                {
                    // ON DATE
                    case 2:
                        // CalculateDate fills the value slots of Items, including Items[3], which
                        // the OFF DATE case later splits to find the year.
                        CalculateDate(Items, (int)CalendarOnDate, true);
                        Items[4] = string.Format(CultureInfo.CurrentCulture,      "See Dpt:{0} Object for interface",ScheduleName);
                        break;
                    // ON Time
                    case 3:
                        // Leaves the row red when no schedule links were found during defineCalen.
                        CalculateTime(Items, (int)CalendarOnTime, true);
                        // All Issues here are set in the red.
                        setRed = CheckScheduleLinks(ScheduleFoundLinks, out string replyItem);
                        Items[4] = replyItem;
                        break;

                    // OFF Date
                    case 4:
                        // Leaves the row red when the year part of the formatted end date is
                        // earlier than currentYear.
                        CalculateDate(Items, (int)CalendarOffDate, true);
                        // All Issues here are set in the red.
                        setRed = CheckForEmptySchedule(currentYear, Items, out string replyString);
                        Items[4] = replyString;
                        break;
                    // OFF Time
                    case 5:
                        CalculateTime(Items, (int)CalendarOffTime, true);
                        break;
                    // Mode
                    case 6:
                        // Mode and the cases below show the same text in both value columns.
                        Items[1] = Items[3] = CalendarMode;
                        break;
                    //++NAV Name
                    case 7:
                        Items[1] = Items[3] = CalendarNotActive;
                        Items[4] = CheckCalendarNotActive(CalendarNotActive, test1);
                        break;
                    // Disable Name
                    case 8:
                        Items[1] = Items[3] = CalendarDisable;
                        Items[4] = CheckCalendarDisabled(CalendarDisable, test1);
                        break;

                    //++ON Value
                    case 9:
                        Items[1] = Items[3] = CalendarAnalogInputOnValue;
                        Items[4] = CheckAndSetCalendarAnalogInputOn(CalendarAnalogInputOnValue, test1, ScheduleName);
                        break;
                    //++Off Value
                    case 10:
                        Items[1] = Items[3] = CalendarAnalogInputOffValue;
                        Items[4] = CheckAndSetCalendarAnalogOff(CalendarAnalogInputOffValue, test1, ScheduleName);
                        break;
                }
                reporter.NewRow();
                // A flagged row writes only four normal columns; the message is then moved into
                // slot 0 and written as one red column in place of the fifth.
                if (setRed)
                {
                    reporter.InsertCols(Items, 4, ColumnWidth);
                    Items[0] = Items[4];
                    reporter.InsertColsRed(Items, 1);
                }
                else
                {
                    reporter.InsertCols(Items, 5, ColumnWidth);
                }
                reporter.CloseRow();
            }
            // Closes the gray settings table before the related objects are reported; the closes
            // after them unwind the dark table, the blank column and the row opened at the start.
            reporter.CloseTable();
            ReportDptObject(reporter);
            ReportSlectAvObject(reporter);
            ReportSlectDvObject(reporter);
            reporter.CloseTable();
            reporter.CloseTable();
            reporter.CloseColumnBlank();
            reporter.CloseRow();
            reporter.CloseTable();
            // Always returns false.
            return false;
        }

        /// <summary>
        /// Returns a pointer to the SlectAv object only when the off value is not "NA" and a block
        /// named from the first two name parts exists, e.g. "SlectAv:Calen CALENDAR 1".
        /// </summary>
        private string CheckAndSetCalendarAnalogOff(string calendarAnalogInputOffValue, string[] test1, string scheduleName)
        {
            string result = string.Empty;
            // The != test is exact and case-sensitive, so "na" or "Na" still counts as a value.
            if ((calendarAnalogInputOffValue != "NA") &&
                CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectAv:{0} {1}", test1[0], test1[1])))
            {
                result = string.Format(CultureInfo.CurrentCulture, "See SlectAv:{0} Object for usage", scheduleName);
            }

            return result;
        }
        /// <summary>
        /// Same test as the off-value check, applied to the on value.
        /// </summary>
        private string CheckAndSetCalendarAnalogInputOn(string calendarAnalogInputOnValue, string[] test1, string scheduleName)
        {
            string result = string.Empty;
            if ((calendarAnalogInputOnValue != "NA") &&
                CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectAv:{0} {1}", test1[0], test1[1])))
            {
                result = string.Format(CultureInfo.CurrentCulture, "See SlectAv:{0} Object for usage", scheduleName);
            }

            return result;
        }
        private string CheckCalendarDisabled(string calendarDisable, string[] test1)
        {
            string result = string.Empty;

            // Case-insensitive, so "off" and "Off" also suppress the message; the block looked up
            // carries the " Disab" suffix.
            if ((string.Compare(calendarDisable, "OFF", true, CultureInfo.CurrentCulture) != 0) &&
                CheckBlockExists(string.Format(CultureInfo.CurrentCulture
                    , "SlectDv:{0} {1} Disab"
                    , test1[0], test1[1])))
            {
                // The message names the disable value itself, not the schedule.
                result = string.Format(CultureInfo.CurrentCulture, "See SlectDv:{0} Object for usage", calendarDisable);
            }

            return result;
        }
        private string CheckCalendarNotActive(string calendarNotActive, string[] test1)
        {
            string result= string.Empty;
            // Same rule as the disable check, but with a " NoAct" block suffix.
            if ((string.Compare(calendarNotActive, "OFF", true, CultureInfo.CurrentCulture) != 0) &&
                CheckBlockExists(string.Format(CultureInfo.CurrentCulture
                    , "SlectDv:{0} {1} NoAct"
                    , test1[0], test1[1])))
            {
                result = string.Format(CultureInfo.CurrentCulture, "See SlectDv:{0} Object for usage", calendarNotActive);
            }

            return result;
        }

        private bool CheckForEmptySchedule(string currentYear, string[] items, out string replyString)
        {
            bool issueFound = false;
            replyString = string.Empty;
            // Needs Items[3] to hold at least three ':'-separated parts; for same-length digit
            // strings such as "2019" against "2024", the result is negative and the row is
            // flagged.
            if (string.Compare(items[3].Split(":".ToCharArray())[2], currentYear, true, CultureInfo.CurrentCulture) < 0)
            {
                replyString = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.EMPTY_SCHEDULE);
                issueFound = true;
            }

            return issueFound;
        }

        private bool CheckScheduleLinks(bool scheduleFoundLinks, out string replyItem)
        {
            bool issueFound = false;
            replyItem = string.Empty;
            // Reports an issue only when no links were found; the flag itself comes from
            // defineCalen.
            if (!scheduleFoundLinks)
            {
                issueFound = true;
                replyItem = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.SCHEDULE_LINK);
            }

            return issueFound;
        }

        public override void ReportDptObject(NW8000HTMLFile reporter)
        {
            // test1[1] requires ScheduleName to contain a ':'; without one this indexing throws.
            string[] test1 = ScheduleName.Split(":".ToCharArray());
            // Picks out the plain, Disab and NoAct DPT tables for this schedule from LocData and
            // reports each match.
            foreach (DataTable location in LocData)
                if (location.TableName.Equals(string.Format("DPT:{0} {1}", test1[0], test1[1]))
                    || location.TableName.Equals(string.Format("DPT:{0} {1} Disab", test1[0], test1[1]))
                    || location.TableName.Equals(string.Format("DPT:{0} {1} NoAct", test1[0], test1[1])))
                    BuildReportTable(location, reporter);
        }
        public override void ReportSlectAvObject(NW8000HTMLFile reporter)
        {
            string[] test1 = ScheduleName.Split(":".ToCharArray());
            // Only the SlectAv table named from the first two name parts is reported.
            foreach (DataTable location in LocData)
                if (location.TableName.Equals(string.Format("SlectAv:{0} {1}", test1[0], test1[1])))
                    BuildReportTable(location, reporter);
        }
        public override void ReportSlectDvObject(NW8000HTMLFile reporter)
        {
            string[] test1 = ScheduleName.Split(":".ToCharArray());
            // Reports both the Disab and NoAct SlectDv tables when present.
            foreach (DataTable location in LocData)
                if (location.TableName.Equals(string.Format("SlectDv:{0} {1} Disab", test1[0], test1[1])) ||
                    location.TableName.Equals(string.Format("SlectDv:{0} {1} NoAct", test1[0], test1[1])))
                    BuildReportTable(location, reporter);
        }
        #endregion


        #region Private
        /// <summary>
        /// Returns null, so this block reports no link string.
        /// </summary>
        public override string Links() => null;
        public override string ScheduleName { get => myTableName; set => myTableName = value; }

        private void defineCalen(DataTable Calen)
        {
            int count1 = 0;
            DataRow[] selectRows = null;
            // Each lookup must find at least one row and its IntValue must hold a boxed int,
            // otherwise indexing or the cast throws during construction.
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarUpdateTime = (Int16)(int)selectRows[0]["IntValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarUnitIndex = (Int16)(int)selectRows[0]["IntValue"];
            // UNITS is the one entry whose row supplies both an integer and a string; MODE below
            // does the same.
            CalendarUnit = (string)selectRows[0]["StrValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarOnDate = (UInt16)(int)selectRows[0]["IntValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarOnTime = (UInt16)(int)selectRows[0]["IntValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarOffDate = (UInt16)(int)selectRows[0]["IntValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarOffTime = (UInt16)(int)selectRows[0]["IntValue"];

            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarModeIndex = (Int16)(int)selectRows[0]["IntValue"];
            CalendarMode = (string)selectRows[0]["StrValue"];
            
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarNotActive = (string)selectRows[0]["StrValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarDisable = (string)selectRows[0]["StrValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarAnalogInputOnValue = (string)selectRows[0]["StrValue"];
            selectRows = Calen.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", selectItems[count1++]));
            CalendarAnalogInputOffValue = (string)selectRows[0]["StrValue"];

            // outdate if date is generally less than current year.
            // Start Year is the only significant field
            if (CheckOutdated(CalendarOffDate))
                FoundIssues = 1;
            // if no DisBlo or DiBis blocks, no operation.
            ScheduleFoundLinks = TestScheduleLinks(this);
            // Without links, the table's first row is marked with the not-migrated message and the
            // schedule-link issue, and one more issue is counted.
            if (!ScheduleFoundLinks)
            {
                // Schedule not released - mark the first row of the table for display.
                selectRows[0] = Calen.Rows[0];
                // Because selectRows[0] now refers to the table's first row, these writes land
                // there and not on the last row that was looked up.
                selectRows[0]["Results1"] = string.Format("{0} Was not migrated", Calen.TableName);
                selectRows[0]["Issues"] = true;
                selectRows[0]["Results2"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.SCHEDULE_LINK);
                selectRows[0]["IssueNumber"] = Messages.Issues.SCHEDULE_LINK;
                // Commits the edits so the marked row is left in the Unchanged state.
                Calen.AcceptChanges();
                FoundIssues = 1;
            }
        }


        public override bool CreateNSPScheduleXML(NW8000XmlWriter writer)
        {
            // The schedule object opened here stays open while the day calendar and the exceptions
            // are written and is closed last, so those calls must stay between open and close.
            localWriter = writer;
            string[] hold = new string[12];
            // Only the first five slots are filled; the rest stay null when passed to the writer.
            hold[0] = string.Format(CultureInfo.CurrentCulture, "schedule.{0}", "NSPDigitalSchedule");
            hold[1] = string.Format(CultureInfo.CurrentCulture, "Schedule:{0}", NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));
            hold[2] = string.Format(CultureInfo.CurrentCulture, "Generated Schedule");
            hold[3] = string.Format(CultureInfo.CurrentCulture, "Schedule.gif");
            hold[4] = string.Format(CultureInfo.CurrentCulture, "400");
            localWriter.CreateObjectWithOIAttribute(hold);

            DefineDayCalendar();
            // Dates and times go in as ints, and a mode index of 1 is passed as the true flag.
            CreateCalenScheduleExceptions((int)CalendarOnDate, (int)CalendarOffDate, (int)CalendarOnTime, (int)CalendarOffTime,
                    CalendarModeIndex == 1, NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));

            localWriter.CloseObject();

            // Always returns true.
            return true;
        }
        private bool TestForAnalogLink() => TestForAnalogLink(ScheduleName);

        private bool TestForNoActDisableLink() => TestForNoActDisableLink(ScheduleName);


        /// <summary>
        /// The parameter hides the property of the same name; a local seven-slot array receives the
        /// formatted date, and the test matches CheckForEmptySchedule's year comparison.
        /// </summary>
        private bool CheckOutdated(UInt16 CalendarOffDate)
        {
            bool result = false;
            string[] date = new string[7];
            CalculateDate(date, CalendarOffDate, true);
            if (string.Compare(date[3].Split(":".ToCharArray())[2], currentYear, true, CultureInfo.CurrentCulture) < 0)
                result = true;
            return result;
        }
        #endregion
    }
}
