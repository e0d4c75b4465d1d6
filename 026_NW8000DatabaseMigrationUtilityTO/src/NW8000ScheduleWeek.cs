/*
 * Converts one week schedule, read from a DataTable of named rows, into TORRIDOR schedule objects,
 * an XML digital schedule and an HTML report. The constructor loads every value into the weekType
 * struct through DefineWeek and tests the schedule's links, and every later method reads that
 * struct through the properties. Migrate collects the Dpt, SelectAv, SelectDv and NSP schedule
 * tables. CreateNSPScheduleXML writes seven day entries, plus holiday-time days or holiday and
 * calendar exceptions taken from another schedule named in the holiday control value. FullReport
 * renders the same values as HTML rows and finds related objects by names built from the first two
 * colon-separated parts of the schedule name.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Week schedule conversion to TORRIDOR seasonal schedules.
    /// </summary>
    internal class NW8000ScheduleWeek : NW8000Schedules
    {
        /// <summary>
        /// Holds every value read by DefineWeek. It is a struct kept in a field, so assignments
        /// such as WeekSchedule.OnTime = value change the stored copy in place; turning it into a
        /// property would make those member assignments fail to compile.
        /// </summary>
        private weekType WeekSchedule;
        private NW8000MigrationPropertyMessages Error = new NW8000MigrationPropertyMessages();
        private string myTableName;
        /// <summary>
        /// Set by CreateNSPScheduleXML, so the object opened there is closed on the same writer.
        /// </summary>
        private NW8000XmlWriter localWriter;
        /// <summary>
        /// The order matters: DefineWeek reads these names in exactly this sequence, and FullReport
        /// indexes positions 2 to 11 in step with NSPNames.
        /// </summary>
        private string[] selectItems = { "UPTIM", "UNITS", "ACTDA", "ONTIM", "OFTIM", "HONTI", "HOFTI", "NOACT", "DISAB", "HOLID", "ONVAL", "OFVAL" };
        /// <summary>
        /// Runs parallel to selectItems; an empty entry gives that item a blank label column in the
        /// report.
        /// </summary>
        private string[] NSPNames = { string.Empty, string.Empty, "Schedule Days", "On Time", "Off Time", "Holiday On Time", "Holiday Off Time", string.Empty, string.Empty, string.Empty, string.Empty, string.Empty };
        /// <summary>
        /// Text compared against the year field of holiday end dates in ProcessTheExtendSchedule.
        /// </summary>
        private string currentYear;

        /// <summary>
        /// Initializes a new instance of the <see cref="NW8000ScheduleWeek"/> class.
        /// </summary>
        /// <param name="inTable">dataTable containing a full week schedule.</param>
        public NW8000ScheduleWeek(DataTable inTable)
        {
            // The table name becomes the schedule name; the lookup and report methods split it on
            // ':' and use parts 0 and 1, so it needs at least one colon.
            this.ScheduleName = inTable.TableName;
            this.currentYear = this.SetCurrentYear();
            // Zeroed directly because the FoundIssues setter adds to the count rather than
            // replacing it.
            this.WeekSchedule.issueCount = 0;
            // Runs last, once the name and year are set, because it also tests links and may
            // record an issue.
            this.DefineWeek(inTable);
        }

        /// <inheritdoc />
        public override DataTable CreateDpt()
        {
            // Attached DI links are adjusted before the Dpt object is built, and the object name
            // is passed through NW8CheckBadCharacter.
            this.ModifyAttachedDILinks(this.ScheduleName);
            return this.CreateDptObject(NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName));
        }

        /// <inheritdoc />
        public override DataTable CreateSelectAV()
        {
            // The analog select object is built only when the analog link test passes; otherwise
            // the base class result is returned.
            if (this.TestForAnalogLink())
            {
                this.ModifyAttachedAILinks(this.ScheduleName);
                return this.CreateSelectAVObject(NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName), this.WeekSchedule.Disable, this.WeekSchedule.NotActive);
            }
            else
            {
                return base.CreateSelectAV();
            }
        }

        /// <inheritdoc />
        public override Collection<DataTable> CreateSelectDV()
        {
            // Starts empty, so Migrate adds no SelectDv tables when there are no NoAct or Disable
            // links.
            Collection<DataTable> tl = new Collection<DataTable>();
            if (this.TestForNoActDisableLink())
            {
                int numEnumSelects = 1;
                tl = this.CreateSelectDVObject(NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName), this.WeekSchedule.Disable, this.WeekSchedule.NotActive, numEnumSelects);
            }

            return tl;
        }

        /// <inheritdoc />
        public override DataTable CreateNSPSchedule()
        {
            return this.CreateDigitalSchedule(this, BlockType.Week);
        }

        /// <inheritdoc />
        public override Collection<DataTable> Migrate()
        {
            // Tables go in a fixed order: Dpt, SelectAv, any SelectDv tables, then the NSP
            // schedule.
            Collection<DataTable> c = new Collection<DataTable>();
            c.Add(this.CreateDpt());
            c.Add(this.CreateSelectAV());
            foreach (DataTable dt in this.CreateSelectDV())
            {
                c.Add(dt);
            }

            c.Add(this.CreateNSPSchedule());
            return c;
        }

        /// <inheritdoc />
        public override bool CreateNSPScheduleXML(NW8000XmlWriter writer)
        {
            // Kept so that the CloseObject at the end goes to this same writer.
            this.localWriter = writer;

            // Five object attributes in order: type, name, description, icon and a fixed value,
            // passed to CreateObjectWithOIAttribute.
            string[] attr = new string[5];

            // Create the Object
            attr[0] = string.Format(CultureInfo.CurrentCulture, @"schedule.{0}", "NSPDigitalSchedule");
            attr[1] = string.Format(CultureInfo.CurrentCulture, @"Schedule:{0}", NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName));
            attr[2] = string.Format(CultureInfo.CurrentCulture, @"Generated Schedule");
            attr[3] = string.Format(CultureInfo.CurrentCulture, @"Schedule.gif");
            attr[4] = string.Format(CultureInfo.CurrentCulture, @"400");
            this.localWriter.CreateObjectWithOIAttribute(attr);
            // Regular days are written only when the holiday control is empty or anything other
            // than ON (case-insensitive); for ON, InsertHolidayCalendarType writes the days with
            // holiday times instead.
            if (string.IsNullOrEmpty(this.WeekScheduleHolidayControl) || string.Compare(this.WeekScheduleHolidayControl, "ON", true, CultureInfo.CurrentCulture) != 0)
            {
                // Both times are compared as unsigned 16-bit values, so a negative short sorts
                // above every positive one. On not after Off is a same-day window; otherwise
                // LocalBuildDayCalendar places the off time on the following day.
                if ((ushort)this.WeekScheduleOnTime <= (ushort)this.WeekScheduleOffTime)
                {
                    for (int day = 0; day < 7; day++)
                    {
                        // Bit n of ActiveDays selects day n, and CreateDay receives n + 1, so days
                        // are numbered 1 to 7. For example, ActiveDays 5 (binary 101) gives days 1
                        // and 3 the on/off pair and the other five days 0, 0.
                        if ((this.WeekScheduleActiveDays & (1 << day)) > 0)
                        {
                            this.CreateDay(this.WeekScheduleOnTime, this.WeekScheduleOffTime, "1", null, day + 1, false);
                        }
                        else
                        {
                            this.CreateDay(0, 0, null, null, day + 1, false);
                        }
                    }
                }
                else
                {
                    this.LocalBuildDayCalendar(this.WeekScheduleActiveDays);
                }
            }

            // Any non-empty holiday control, ON included, adds the holiday section after the
            // regular days.
            if (!string.IsNullOrEmpty(this.WeekScheduleHolidayControl))
            {
                this.InsertHolidayCalendarType();
            }

            localWriter.CloseObject();
            // Always reports success; failures inside the writer calls are not turned into false
            // here.
            return true;
        }

        /// <summary>
        /// Build the calender for the week days.
        /// </summary>
        /// <param name="weekScheduleActiveDays">Specifies the days active for the schedule.</param>
        private void LocalBuildDayCalendar(short weekScheduleActiveDays)
        {
            // Handles an on time later than the off time. The on time is stored on each active day
            // and the off time on the day after it, so a window that starts on one day ends on the
            // next.
            int[] linkOn = new int[7];
            int[] linkOff = new int[7];
            int i = 0;
            // j stays one step ahead of i and wraps from 6 to 0, so active day index 6 puts its
            // off time on day index 0.
            for (int j = 1; i < 7; i++, j++)
            {
                if (j > 6)
                {
                    j = 0;
                }

                // The test reads the property, not the parameter, and both hold the same
                // active-days value.
                if ((this.WeekScheduleActiveDays & (1 << i)) > 0)
                {
                    linkOn[i] = this.WeekScheduleOnTime;
                    linkOff[j] = this.WeekScheduleOffTime;
                }
            }

            for (int j = 0; j < 7; j++)
            {
                // Example: days 0 and 1 active, on time A, off time B. Day 0 gets (A, 0), day 1
                // gets (A, B) and day 2 gets (0, B). Days where both values are zero get 0, 0.
                if ((linkOn[j] != linkOff[j]) || (linkOn[j] != 0))
                {
                    this.CreateDay(linkOn[j], linkOff[j], null, null, j + 1, false);
                }
                else
                {
                    this.CreateDay(0, 0, null, null, j + 1, false);
                }
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether all attached links and objects were found.
        /// </summary>
        public override bool ScheduleFoundLinks
        {
            get
            {
                // Set by DefineWeek from TestAllLinks; FullReport flags the ONTIM row when it is
                // false.
                return this.WeekSchedule.foundLinks;
            }

            set
            {
                this.WeekSchedule.foundLinks = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating any book conversion issues.
        /// </summary>
        public override int FoundIssues
        {
            get
            {
                return this.WeekSchedule.issueCount;
            }

            set
            {
                // Assignment adds: FoundIssues = 1 raises the count by one, and assigning 0 leaves
                // it unchanged. The getter returns the running total.
                this.WeekSchedule.issueCount += value;
            }
        }

        /// <summary>
        /// Insert exceptions where needed.
        /// </summary>
        private void InsertHolidayCalendarType()
        {
            // Example: "HOLI:NAME/x" splits into items[0] "HOLI:NAME" and calType[0] "HOLI". A
            // value with no '/' leaves items[0] as the whole string.
            string[] items = this.WeekScheduleHolidayControl.Split("/".ToCharArray());
            string[] calType = items[0].Split(":".ToCharArray());

            string[] attr = new string[5];

            // Matches exactly and case-sensitively; any other prefix falls to default and writes
            // nothing.
            switch (calType[0])
            {
                case "ON":
                    // The same day loop as the regular path, but it uses the holiday on/off times.
                    for (int day = 0; day < 7; day++)
                    {
                        if ((this.WeekScheduleActiveDays & (1 << day)) > 0)
                        {
                            this.CreateDay(this.WeekSchedule.HolidayOnTime, this.WeekSchedule.HolidayOffTime, "1", null, day + 1, false);
                        }
                        else
                        {
                            this.CreateDay(0, 0, null, null, day + 1, false);
                        }
                    }

                    break;
                case "HOLI":
                    // A direct cast: RequestSchedule must return a holiday schedule or null, and
                    // any other schedule type throws InvalidCastException here.
                    NW8000ScheduleHoliday tlH = (NW8000ScheduleHoliday)this.RequestSchedule(items[0]);
                    if (tlH != null)
                    {
                        // Writes one exception per holiday entry. All of them share this week's
                        // holiday on/off times and the holiday schedule's change time.
                        for (int numHolidays = 0; numHolidays < tlH.NumberOfHolidays; numHolidays++)
                        {
                            this.CreateHolidayScheduleExceptions((ushort)tlH.HolidayStartDate(numHolidays), (ushort)tlH.HolidayDuration(numHolidays), (ushort)this.WeekSchedule.HolidayOnTime, (ushort)this.WeekSchedule.HolidayOffTime, (ushort)tlH.HolidayChangeTime, tlH.ScheduleName);
                        }
                    }

                    break;
                case "CALEN":
                    NW8000ScheduleCalen tlC = (NW8000ScheduleCalen)this.RequestSchedule(items[0]);
                    if (tlC != null)
                    {
                        // Writes a single exception range. The last flag is true only when the
                        // calendar's mode index is 1.
                        this.CreateCalenScheduleExceptions((int)tlC.CalendarOnDate, (int)tlC.CalendarOffDate, this.WeekSchedule.HolidayOnTime, this.WeekSchedule.HolidayOffTime, (int)tlC.CalendarOnTime, (int)tlC.CalendarOffTime, tlC.CalendarModeIndex == 1, tlC.ScheduleName);
                    }

                    break;
                default:
                    break;
            }
        }

        /// <inheritdoc />
        public override bool FullReport(NW8000HTMLFile reporter)
        {
            // The name's colon parts are copied into the first slots, so a name with more than 11
            // parts would overrun this array. Slots 2 and 3 are then overwritten for the top row.
            string[] test = new string[11];
            string[] parts = this.ScheduleName.Split(":".ToCharArray());
            for (int i = 0; i < parts.Length; i++)
            {
                test[i] = parts[i];
            }

            test[2] = "Schedule:" + this.ScheduleName;
            test[3] = "Digital Schedule";
            reporter.CreateTableDark();
            reporter.NewRow();
            reporter.InsertColumnBlank();
            this.BuildNW8TopRow(test, this.ScheduleName);
            // The gray table takes five columns, and every row below fills test[0] to test[4] to
            // match.
            reporter.CreateTableGray(this.ScheduleHeader, 5);
            bool problem;
            // Walks selectItems from index 2 to 11, so UPTIM and UNITS never get a row. Index 9
            // (HOLID) falls to default and gets only its code here; its detail follows after the
            // loop.
            for (int i = 2; i < 12; i++)
            {
                // Columns 1 to 4 are cleared each pass so no value carries over from the previous
                // row.
                test[1] = string.Empty;
                test[2] = string.Empty;
                test[3] = string.Empty;
                test[4] = string.Empty;
                test[0] = this.selectItems[i];
                problem = false;
                switch (i)
                {
                    case 2:
                        this.CalculateDOW(test, this.WeekScheduleActiveDays);
                        test[4] = string.Format(CultureInfo.CurrentCulture, @"See Dpt:{0} Object for interface", this.ScheduleName);
                        break;
                    case 3:
                        this.CalculateTime(test, this.WeekScheduleOnTime, true);
                        // A missing link is reported on the ONTIM row only, as a red message in
                        // place of the fifth column.
                        if (!this.ScheduleFoundLinks)
                        {
                            problem = true;
                            test[4] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.SCHEDULE_LINK);
                        }

                        break;
                    case 4:
                        this.CalculateTime(test, this.WeekScheduleOffTime, true);
                        break;
                    case 5:
                        this.CalculateTime(test, this.WeekScheduleHolidayOnTime, true);
                        break;
                    case 6:
                        this.CalculateTime(test, this.WeekScheduleHolidayOffTime, true);
                        break;
                    case 8:
                        test[0] = this.selectItems[i];
                        test[1] = test[3] = this.ScheduleDisable;
                        test[4] = this.CheckScheduleDisabled(this.ScheduleDisable, this.ScheduleName.Split(":".ToCharArray()), this.ScheduleName);
                        break;
                    case 7:
                        test[0] = this.selectItems[i];
                        test[1] = test[3] = this.ScheduleNotActive;
                        test[4] = this.CheckScheduleNotActive(this.ScheduleNotActive, this.ScheduleName.Split(":".ToCharArray()), this.ScheduleName);
                        break;
                    case 10:
                        test[0] = this.selectItems[i];
                        test[1] = test[3] = this.WeekScheduleAnalogInputOnValue;
                        test[4] = this.CheckAndSetWeekScheduleAnalogInputValue(this.WeekScheduleAnalogInputOnValue, this.ScheduleName.Split(":".ToCharArray()), this.ScheduleName);
                        break;
                    case 11:
                        test[0] = this.selectItems[i];
                        test[1] = test[3] = this.WeekScheduleAnalogInputOffValue;
                        test[4] = this.CheckAndSetWeekScheduleAnalogInputValue(this.WeekScheduleAnalogInputOffValue, this.ScheduleName.Split(":".ToCharArray()), this.ScheduleName);
                        break;
                    default:
                        break;
                }

                // The label comes from the parallel NSPNames entry and is written after the
                // switch, so the cases never need to set column 2.
                test[2] = this.NSPNames[i];

                reporter.NewRow();
                // A problem row shows four normal cells, then the message moved into test[0] and
                // shown red as one cell.
                if (problem)
                {
                    reporter.InsertCols(test, 4, this.ColumnWidth);
                    test[0] = test[4];
                    reporter.InsertColsRed(test, 1);
                }
                else
                {
                    reporter.InsertCols(test, 5, this.ColumnWidth);
                }

                reporter.CloseRow();
            }

            // Length over 3 leaves out empty and ON. HOLI or CALEN prefixes (any case) expand into
            // the linked schedule's rows; any other longer value is reported red as a link to
            // something that is not a schedule.
            if (this.WeekScheduleHolidayControl.Length > 3)
            {
                if (this.WeekScheduleHolidayControl.StartsWith("HOLI", true, CultureInfo.CurrentCulture) || this.WeekScheduleHolidayControl.StartsWith("CALEN", true, CultureInfo.CurrentCulture))
                {
                    this.ProcessTheExtendSchedule(this.WeekScheduleHolidayControl, reporter);
                }
                else
                {
                    test[1] = test[3] = this.WeekScheduleHolidayControl;
                    test[0] = "HOLID";
                    test[2] = string.Empty;
                    test[4] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.NON_SCHEDULE_LINK);
                    reporter.NewRow();
                    reporter.InsertCols(test, 4, this.ColumnWidth);
                    test[0] = test[4];
                    reporter.InsertColsRed(test, 1);
                    reporter.CloseRow();
                }
            }

            // Closes the gray table. The Dpt, SelectAv and SelectDv reports follow, then the
            // closes of the tables, blank column and row opened around them.
            reporter.CloseTable();

            this.ReportDptObject(reporter);
            this.ReportSlectAvObject(reporter);
            this.ReportSlectDvObject(reporter);

            reporter.CloseTable();
            reporter.CloseTable();
            reporter.CloseColumnBlank();
            reporter.CloseRow();
            reporter.CloseTable();

            // Always returns false.
            return false;
        }

        /// <summary>
        /// Jsutify the analog input object to be reported.
        /// </summary>
        /// <param name="weekScheduleAnalogInputValue">The analog input value being reported.</param>
        /// <param name="test1">the split value that normally generates the table name for the SlecAv.</param>
        /// <param name="scheduleName">The name of the schedule these objects were created from.</param>
        /// <returns>If the object was found the report message referencing it.</returns>
        private string CheckAndSetWeekScheduleAnalogInputValue(string weekScheduleAnalogInputValue, string[] test1, string scheduleName)
        {
            string retVal = string.Empty;
            // Only the exact, case-sensitive "NA" is skipped; an empty value is still checked.
            // Example: schedule "WEEK:A1" looks for block "SlectAv:WEEK A1".
            if (weekScheduleAnalogInputValue != "NA")
            {
                if (this.CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectAv:{0} {1}", test1[0], test1[1])))
                {
                    retVal = string.Format(CultureInfo.CurrentCulture, @"See SlectAv:{0} Object for usage", scheduleName);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Justify the command of no action to be reported.
        /// </summary>
        /// <param name="scheduleNotActive">The no action command to test.</param>
        /// <param name="test1">the split value that normally generates the table name for the SlecDv.</param>
        /// <param name="scheduleName">The name of the schedule these objects were created from.</param>
        /// <returns>If the command is not Off and the object was found a report message.</returns>
        private string CheckScheduleNotActive(string scheduleNotActive, string[] test1, string scheduleName)
        {
            string retVal = string.Empty;

            // Every value except OFF in any case, empty included, leads to a check for the NoAct
            // SlectDv block. Without that block an empty string is returned.
            if (string.Compare(scheduleNotActive, "OFF", true, CultureInfo.CurrentCulture) != 0)
            {
                if (this.CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectDv:{0} {1} NoAct", test1[0], test1[1])))
                {
                    retVal = string.Format(CultureInfo.CurrentCulture, @"See SlectDv:{0} NoAct  Object for usage", scheduleName);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Justify the command of disable to be reported.
        /// </summary>
        /// <param name="scheduleDisable">The disable command to test.</param>
        /// <param name="test1">the split value that normally generates the table name for the SlecDv.</param>
        /// <param name="scheduleName">The name of the schedule these objects were created from.</param>
        /// <returns>If the command is not Off and the object was found, a report message.</returns>
        private string CheckScheduleDisabled(string scheduleDisable, string[] test1, string scheduleName)
        {
            string retVal = string.Empty;
            // Same rule as the NoAct check, but the lookup uses the Disab suffix on the SlectDv
            // name.
            if (string.Compare(scheduleDisable, "OFF", true, CultureInfo.CurrentCulture) != 0)
            {
                if (this.CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectDv:{0} {1} Disab", test1[0], test1[1])))
                {
                    retVal = string.Format(CultureInfo.CurrentCulture, @"See SlectDv:{0} Disab  Object for usage", scheduleName);
                }
            }

            return retVal;
        }

        /// <inheritdoc />
        public override void ReportDptObject(NW8000HTMLFile reporter)
        {
            // Matches LocData tables by exact, case-sensitive name against three forms: the plain
            // Dpt, and Dpt with the Disab or NoAct suffix.
            string[] reportDef = this.ScheduleName.Split(":".ToCharArray());
            foreach (DataTable dt in LocData)
            {
                if (dt.TableName.Equals(string.Format("DPT:{0} {1}", reportDef[0], reportDef[1])) ||
                    dt.TableName.Equals(string.Format("DPT:{0} {1} Disab", reportDef[0], reportDef[1])) ||
                    dt.TableName.Equals(string.Format("DPT:{0} {1} NoAct", reportDef[0], reportDef[1])))
                {
                    this.BuildReportTable(dt, reporter);
                }
            }
        }

        /// <inheritdoc />
        public override void ReportSlectAvObject(NW8000HTMLFile reporter)
        {
            string[] reportDef = this.ScheduleName.Split(":".ToCharArray());
            foreach (DataTable dt in LocData)
            {
                // Only the one SlectAv table built from the first two name parts is reported.
                if (dt.TableName.Equals(string.Format("SlectAv:{0} {1}", reportDef[0], reportDef[1])))
                {
                    this.BuildReportTable(dt, reporter);
                }
            }
        }

        /// <inheritdoc />
        public override void ReportSlectDvObject(NW8000HTMLFile reporter)
        {
            string[] reportDef = this.ScheduleName.Split(":".ToCharArray());
            foreach (DataTable dt in LocData)
            {
                // Reports both SlectDv variants, Disab and NoAct, in the order they appear in
                // LocData.
                if (dt.TableName.Equals(string.Format("SlectDv:{0} {1} Disab", reportDef[0], reportDef[1])) ||
                    dt.TableName.Equals(string.Format("SlectDv:{0} {1} NoAct", reportDef[0], reportDef[1])))
                {
                    this.BuildReportTable(dt, reporter);
                }
            }
        }

        /// <inheritdoc />
        public override string Links()
        {
            // A week schedule returns null rather than a link string.
            return null;
        }

        /// <inheritdoc />
        public override string ScheduleName
        {
            get
            {
                // Backed by myTableName, which the constructor sets from the DataTable name.
                return this.myTableName;
            }

            set
            {
                this.myTableName = value;
            }
        }

        /// <summary>
        /// Sets the Week schedule up date and time value.
        /// </summary>
        public short WeekScheduleUpDateTime
        {
            set
            {
                // Setter only; the value is kept in the struct for the record.
                this.WeekSchedule.UpDateTime = value;
            }
        }

        /// <summary>
        /// Sets the Week schedule units index value.
        /// </summary>
        public short WeekScheduleUnitIndex
        {
            set
            {
                this.WeekSchedule.UnitsIndex = value;
            }
        }

        /// <summary>
        /// Sets the Week schedule units value.
        /// </summary>
        public string WeekScheduleUnit
        {
            set
            {
                this.WeekSchedule.Units = value;
            }
        }

        /// <summary>
        /// Gets or sets the Week schedule active days value.
        /// </summary>
        public short WeekScheduleActiveDays
        {
            get
            {
                // A bit mask where bit n stands for day n + 1 in the XML day numbering.
                return this.WeekSchedule.ActiveDays;
            }

            set
            {
                this.WeekSchedule.ActiveDays = value;
            }
        }

        /// <summary>
        /// Gets or sets the Week schedule activation time value.
        /// </summary>
        public short WeekScheduleOnTime
        {
            get
            {
                return this.WeekSchedule.OnTime;
            }

            set
            {
                this.WeekSchedule.OnTime = value;
            }
        }

        /// <summary>
        /// Gets or sets the Week schedule deactivation time value.
        /// </summary>
        public short WeekScheduleOffTime
        {
            get
            {
                return this.WeekSchedule.OffTime;
            }

            set
            {
                this.WeekSchedule.OffTime = value;
            }
        }

        /// <summary>
        /// Gets or sets the Week schedule holiday activation time value.
        /// </summary>
        public short WeekScheduleHolidayOnTime
        {
            get
            {
                return this.WeekSchedule.HolidayOnTime;
            }

            set
            {
                this.WeekSchedule.HolidayOnTime = value;
            }
        }

        /// <summary>
        /// Gets or sets the Week schedule holiday deactivation time value.
        /// </summary>
        public short WeekScheduleHolidayOffTime
        {
            get
            {
                return this.WeekSchedule.HolidayOffTime;
            }

            set
            {
                this.WeekSchedule.HolidayOffTime = value;
            }
        }

        /// <summary>
        /// Gets or sets the Scheduling not active command value.
        /// </summary>
        public string ScheduleNotActive
        {
            get
            {
                return this.WeekSchedule.NotActive;
            }

            set
            {
                this.WeekSchedule.NotActive = value;
            }
        }

        /// <summary>
        /// Gets or sets the Scheduling disable command value.
        /// </summary>
        public string ScheduleDisable
        {
            get
            {
                return this.WeekSchedule.Disable;
            }

            set
            {
                this.WeekSchedule.Disable = value;
            }
        }

        /// <summary>
        /// Gets or sets the Week schedule holiday control command value.
        /// </summary>
        public string WeekScheduleHolidayControl
        {
            get
            {
                return this.WeekSchedule.HolidayControl;
            }

            set
            {
                // Never null after DefineWeek, which maps DBNull to empty; FullReport reads its
                // Length without a null check.
                this.WeekSchedule.HolidayControl = value;
            }
        }

       /// <summary>
        /// Gets or sets the write time analog on value.
        /// </summary>
        public string WeekScheduleAnalogInputOnValue
        {
            get
            {
                return this.WeekSchedule.AnalogInputOnValue;
            }

            set
            {
                this.WeekSchedule.AnalogInputOnValue = value;
            }
        }

        /// <summary>
        /// Gets or sets the write time analog off value.
        /// </summary>
        public string WeekScheduleAnalogInputOffValue
        {
            get
            {
                return this.WeekSchedule.AnalogInputOffValue;
            }

            set
            {
                this.WeekSchedule.AnalogInputOffValue = value;
            }
        }

        /// <summary>
        /// Define the week schedule values from the incoming data table.
        /// </summary>
        /// <param name="week">The data table containing the schedule.</param>
        private void DefineWeek(DataTable week)
        {
            // Each call to Select filters rows by NW8Name, and only the first match is read, so
            // every one of the twelve names must have at least one row or rw[0] throws.
            int i = 0;
            DataRow[] rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            // The value is unboxed as int before narrowing, so IntValue must hold a boxed Int32;
            // any other numeric type throws InvalidCastException.
            this.WeekScheduleUpDateTime = (short)(int)rw[0]["IntValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleUnitIndex = (short)(int)rw[0]["IntValue"];
            // DBNull becomes empty, so the string fields are never null after loading.
            this.WeekScheduleUnit = DBNull.Value.Equals(rw[0]["StrValue"]) ? string.Empty : (string)rw[0]["StrValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleActiveDays = (short)(int)rw[0]["IntValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleOnTime = (short)(int)rw[0]["IntValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleOffTime = (short)(int)rw[0]["IntValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleHolidayOnTime = (short)(int)rw[0]["IntValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleHolidayOffTime = (short)(int)rw[0]["IntValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.ScheduleNotActive = DBNull.Value.Equals(rw[0]["StrValue"]) ? string.Empty : (string)rw[0]["StrValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.ScheduleDisable = DBNull.Value.Equals(rw[0]["StrValue"]) ? string.Empty : (string)rw[0]["StrValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleHolidayControl = DBNull.Value.Equals(rw[0]["StrValue"]) ? string.Empty : (string)rw[0]["StrValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleAnalogInputOnValue = DBNull.Value.Equals(rw[0]["StrValue"]) ? string.Empty : (string)rw[0]["StrValue"];

            rw = week.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[i++]));
            this.WeekScheduleAnalogInputOffValue = DBNull.Value.Equals(rw[0]["StrValue"]) ? string.Empty : (string)rw[0]["StrValue"];

            // Links are tested only after every value is loaded, since the test receives this
            // whole object.
            this.ScheduleFoundLinks = this.TestAllLinks(this);
            if (!this.ScheduleFoundLinks)
            {
                // The array slot is reused to point at the table's first row. The issue is
                // recorded there, and AcceptChanges commits the edits so the row state becomes
                // Unchanged.
                rw[0] = week.Rows[0];
                rw[0]["Results1"] = string.Format("{0} Was not migrated", week.TableName);
                rw[0]["Issues"] = true;
                rw[0]["Results2"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.SCHEDULE_LINK);
                rw[0]["IssueNumber"] = Messages.Issues.SCHEDULE_LINK;
                week.AcceptChanges();
                // Adds one to the issue count through the additive setter.
                this.FoundIssues = 1;
            }
        }

        /// <summary>
        /// Test any analog input links for missing schedules.
        /// </summary>
        /// <returns>True if success false if not.</returns>
        private bool TestForAnalogLink()
        {
            // Passes the current schedule name to the base test.
            return this.TestForAnalogLink(this.ScheduleName);
        }

        /// <summary>
        /// Test any NoAct or Disable links for missing schedules.
        /// </summary>
        /// <returns>True if success false if not.</returns>
        private bool TestForNoActDisableLink()
        {
            // Passes the current schedule name to the base NoAct and Disable test.
            return this.TestForNoActDisableLink(this.ScheduleName);
        }

        /// <inheritdoc />
        public override void ProcessTheExtendSchedule(string tableName, NW8000HTMLFile reporter)
        {
            string[] retVal = new string[5];
            // Splits on both ':' and '/'. Example: "CALEN:X/Y" gives parts "CALEN", "X", "Y", and
            // the schedule "CALEN:X" is requested.
            string[] parts = tableName.Split(":/".ToCharArray());
            NW8000Schedules tE = this.RequestSchedule(parts[0] + ":" + parts[1]);
            retVal[0] = parts[0];
            retVal[1] = parts[1];
            retVal[4] = "Holiday and Week schedules combined.";
            retVal[2] = retVal[3] = string.Empty;
            reporter.NewRow();
            // A bold header row names the linked schedule before its detail rows.
            reporter.InsertColsBold(retVal, 5, this.ColumnWidth);
            reporter.CloseRow();
            retVal[4] = string.Empty;
            // The test here is exact and case-sensitive, while FullReport's prefix test ignores
            // case; every value that is not exactly HOLI is handled as a calendar.
            if (parts[0] == "HOLI")
            {
                // Casting null gives null, so the null test after the cast still guards the
                // holiday branch.
                NW8000ScheduleHoliday tmp = (NW8000ScheduleHoliday)tE;
                if (tE != null)
                {
                    int hNum = tmp.NumberOfHolidays;
                    int tempTime = tmp.HolidayChangeTime;
                    retVal[0] = "CHTIM";
                    this.CalculateTime(retVal, tempTime, true);
                    retVal[2] = "Holiday Start Time";
                    reporter.NewRow();
                    reporter.InsertCols(retVal, 5, this.ColumnWidth);
                    reporter.CloseRow();

                    // Each holiday gives a start-date row (SDAn) and an end-date row (DURn); n
                    // counts from 1.
                    for (int hCount = 0; hCount < hNum; hCount++)
                    {
                        retVal[0] = string.Format(CultureInfo.CurrentCulture, "SDA{0}", hCount + 1);
                        this.CalculateDate(retVal, (int)tmp.HolidayStartDate(hCount), true);
                        retVal[2] = "Holiday Start Date";
                        reporter.NewRow();
                        reporter.InsertCols(retVal, 5, this.ColumnWidth);
                        reporter.CloseRow();
                        retVal[0] = string.Format(CultureInfo.CurrentCulture, "DUR{0}", hCount + 1);
                        this.CalculateEndDate(retVal, (int)tmp.HolidayStartDate(hCount), (int)tmp.HolidayDuration(hCount));
                        retVal[4] = string.Empty;
                        // Column 1 shows the raw duration, while column 3 holds the end date from
                        // CalculateEndDate.
                        retVal[1] = string.Format(CultureInfo.CurrentCulture, "{0}", tmp.HolidayDuration(hCount));
                        retVal[2] = "Holiday End Date";

                        // Special consideration for holidays that are past and cause converstion problems.
                        string[] chkYear = retVal[3].Split(":".ToCharArray());
                        if (string.Compare(chkYear[2], this.currentYear, true, CultureInfo.CurrentCulture) >= 0)
                        {
                            reporter.NewRow();
                            reporter.InsertCols(retVal, 5, this.ColumnWidth);
                            reporter.CloseRow();
                        }
                    }
                }
            }
            else
            {
                // The same direct cast rule as the holiday branch: a schedule of another type
                // throws InvalidCastException.
                NW8000ScheduleCalen tmp2 = (NW8000ScheduleCalen)tE;
                if (tmp2 != null)
                {
                    retVal[0] = "MODE";
                    retVal[1] = string.Format(CultureInfo.CurrentCulture, "{0}", tmp2.CalendarModeIndex);
                    retVal[2] = "Calendar Mode";
                    retVal[3] = tmp2.CalendarMode;
                    reporter.NewRow();
                    reporter.InsertCols(retVal, 5, this.ColumnWidth);
                    reporter.CloseRow();

                    retVal[0] = "ONDAT";
                    this.CalculateDate(retVal, (int)tmp2.CalendarOnDate, true);
                    retVal[2] = "Start Date";
                    reporter.NewRow();
                    reporter.InsertCols(retVal, 5, this.ColumnWidth);
                    reporter.CloseRow();

                    retVal[0] = "ONTIM";
                    // The start and end times shown are this week schedule's holiday times, not
                    // the calendar schedule's own times.
                    this.CalculateTime(retVal, this.WeekSchedule.HolidayOnTime, true);
                    retVal[2] = "Start Time";
                    reporter.NewRow();
                    reporter.InsertCols(retVal, 5, this.ColumnWidth);
                    reporter.CloseRow();

                    retVal[0] = "OFDAT";
                    this.CalculateDate(retVal, (int)tmp2.CalendarOffDate, true);
                    retVal[2] = "End Date";
                    reporter.NewRow();
                    reporter.InsertCols(retVal, 5, this.ColumnWidth);
                    reporter.CloseRow();

                    retVal[0] = "OFTIM";
                    this.CalculateTime(retVal, this.WeekSchedule.HolidayOffTime, true);
                    retVal[2] = "End Time";
                    reporter.NewRow();
                    reporter.InsertCols(retVal, 5, this.ColumnWidth);
                    reporter.CloseRow();
                }
            }
        }

        /// <summary>
        /// Plain value type with all fields public. Its shorts default to 0, its strings to null
        /// and foundLinks to false until DefineWeek fills them.
        /// </summary>
        public struct weekType
        {
            public short UpDateTime;
            public short UnitsIndex;
            public string Units;
            public short ActiveDays;
            public short OnTime;
            public short OffTime;
            public short HolidayOnTime;
            public short HolidayOffTime;
            public string NotActive;
            public string Disable;
            public string HolidayControl;
            public string AnalogInputOnValue;
            public string AnalogInputOffValue;
            public bool foundLinks;
            public int issueCount;
        }
    }
}
