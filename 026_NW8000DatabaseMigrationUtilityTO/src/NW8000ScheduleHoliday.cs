/*
 * Loads a holiday schedule's settings from a DataTable of name/value rows into the HolidayType
 * struct and checks them during construction. The constructor records the table name and current
 * year and zeroes the issue count. DefineHoliday then looks up each expected setting by NW8Name,
 * reading IntValue for the count, change time and 16 start/duration pairs, and StrValue for the
 * not-active and disable settings. While loading, each used start date whose year is before the
 * current year adds one issue, and a schedule with no links is marked on the table's first row as
 * not migrated. The indexed HolidayStartDate and HolidayDuration methods map a zero-based index
 * onto the numbered fields for the conversion and report code.
 */
using System;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    public partial class NW8000ScheduleHoliday : NW8000Schedules
    {
        #region Properties

        /// <summary>
        /// Mutable value type holding every loaded setting. Because it is a struct kept in the
        /// HolidaySchedule field, the class's properties change it in place only by going through
        /// that field; a copy taken into a local variable would change independently and leave the
        /// field untouched.
        /// </summary>
        public struct HolidayType
        {
            #region Variables
            /// <summary>
            /// Number of slots in use; only the first this many start/duration pairs are checked
            /// while loading, listed in the report and written as XML exceptions.
            /// </summary>
            private short _NumberOfHolidays;
            /// <summary>
            /// Passed to CreateHolidayScheduleExceptions as both time arguments and shown in the
            /// report as CHTIM.
            /// </summary>
            private short _ChangeOverTime;
            private short _StartDate1;
            private short _Duration1;
            private short _StartDate2;
            private short _Duration2;
            private short _StartDate3;
            private short _Duration3;
            private short _StartDate4;
            private short _Duration4;
            private short _StartDate5;
            private short _Duration5;
            private short _StartDate6;
            private short _Duration6;
            private short _StartDate7;
            private short _Duration7;
            private short _StartDate8;
            private short _Duration8;
            private short _StartDate9;
            private short _Duration9;
            private short _StartDate10;
            private short _Duration10;
            private short _StartDate11;
            private short _Duration11;
            private short _StartDate12;
            private short _Duration12;
            private short _StartDate13;
            private short _Duration13;
            private short _StartDate14;
            private short _Duration14;
            private short _StartDate15;
            private short _Duration15;
            private short _StartDate16;
            private short _Duration16;
            /// <summary>
            /// Raw StrValue text of NOACT and DISAB; the report treats OFF in any letter case as
            /// not set.
            /// </summary>
            private string _NotActive;
            private string _Disable;
            /// <summary>
            /// Set from TestScheduleLinks while loading; false makes DefineHoliday mark the source
            /// row as not migrated.
            /// </summary>
            private bool _foundLinks;
            /// <summary>
            /// Running issue total; it only grows, through the FoundIssues setter.
            /// </summary>
            private int _issueCount;
            #endregion Variables

            #region Get/Set
            public short NumberOfHolidays { get { return _NumberOfHolidays; } set { _NumberOfHolidays = value; } }
            public short ChangeOverTime { get { return _ChangeOverTime; } set { _ChangeOverTime = value; } }
            public short StartDate1 { get { return _StartDate1; } set { _StartDate1 = value; } }
            public short Duration1 { get { return _Duration1; } set { _Duration1 = value; } }
            public short StartDate2 { get { return _StartDate2; } set { _StartDate2 = value; } }
            public short Duration2 { get { return _Duration2; } set { _Duration2 = value; } }
            public short StartDate3 { get { return _StartDate3; } set { _StartDate3 = value; } }
            public short Duration3 { get { return _Duration3; } set { _Duration3 = value; } }
            public short StartDate4 { get { return _StartDate4; } set { _StartDate4 = value; } }
            public short Duration4 { get { return _Duration4; } set { _Duration4 = value; } }
            public short StartDate5 { get { return _StartDate5; } set { _StartDate5 = value; } }
            public short Duration5 { get { return _Duration5; } set { _Duration5 = value; } }
            public short StartDate6 { get { return _StartDate6; } set { _StartDate6 = value; } }
            public short Duration6 { get { return _Duration6; } set { _Duration6 = value; } }
            public short StartDate7 { get { return _StartDate7; } set { _StartDate7 = value; } }
            public short Duration7 { get { return _Duration7; } set { _Duration7 = value; } }
            public short StartDate8 { get { return _StartDate8; } set { _StartDate8 = value; } }
            public short Duration8 { get { return _Duration8; } set { _Duration8 = value; } }
            public short StartDate9 { get { return _StartDate9; } set { _StartDate9 = value; } }
            public short Duration9 { get { return _Duration9; } set { _Duration9 = value; } }
            public short StartDate10 { get { return _StartDate10; } set { _StartDate10 = value; } }
            public short Duration10 { get { return _Duration10; } set { _Duration10 = value; } }
            public short StartDate11 { get { return _StartDate11; } set { _StartDate11 = value; } }
            public short Duration11 { get { return _Duration11; } set { _Duration11 = value; } }
            public short StartDate12 { get { return _StartDate12; } set { _StartDate12 = value; } }
            public short Duration12 { get { return _Duration12; } set { _Duration12 = value; } }
            public short StartDate13 { get { return _StartDate13; } set { _StartDate13 = value; } }
            public short Duration13 { get { return _Duration13; } set { _Duration13 = value; } }
            public short StartDate14 { get { return _StartDate14; } set { _StartDate14 = value; } }
            public short Duration14 { get { return _Duration14; } set { _Duration14 = value; } }
            public short StartDate15 { get { return _StartDate15; } set { _StartDate15 = value; } }
            public short Duration15 { get { return _Duration15; } set { _Duration15 = value; } }
            public short StartDate16 { get { return _StartDate16; } set { _StartDate16 = value; } }
            public short Duration16 { get { return _Duration16; } set { _Duration16 = value; } }
            public string NotActive { get { return _NotActive; } set { _NotActive = value; } }
            public string Disable { get { return _Disable; } set { _Disable = value; } }
            public bool foundLinks { get { return _foundLinks; } set { _foundLinks = value; } }
            public int issueCount { get { return _issueCount; } set { _issueCount = value; } }
            #endregion Get/Set
        };

        #endregion Properties

        #region Variables

        private string myTableName;                 // Name of schedule in Access database
        /// <summary>
        /// Starts as the all-default struct value; DefineHoliday fills it through the wrapper
        /// properties.
        /// </summary>
        HolidayType HolidaySchedule;
        /// <summary>
        /// Current year as text, set before loading; compared as text in CheckOutdated and the
        /// report, and converted to a number in TestOldScheduleEntry.
        /// </summary>
        private string currentYear;
        /// <summary>
        /// Set by CreateNSPScheduleXML to the writer it was given.
        /// </summary>
        private NW8000XmlWriter localWriter;

        /// <summary>
        /// Starts true; FullReport writes only while it is true, and the constructor records a
        /// not-migrated result on the source table when it is false.
        /// </summary>
        bool LocalMigrate = true;

        #endregion Variables

        #region Constructors
// The current holiday object is an object that performs a calendar off of a date.  The time is fixed to 00:00 but can be changed with
// an IDApt object in NW8000.  For NSP the schedule is moved to the 'backburner' and the holiday scheduele applies all day.

        public NW8000ScheduleHoliday(DataTable inTable) : base()
        {
            ScheduleName = inTable.TableName;
            // Must be set before DefineHoliday, whose outdated checks compare start-date years
            // against it.
            currentYear = SetCurrentYear();
            // Reset before loading because the FoundIssues setter adds to this count rather than
            // overwriting it.
            HolidaySchedule.issueCount = 0;
            // Loads every setting and runs the outdated and link checks in the same call.
            DefineHoliday(inTable,inTable.Select());
            // These writes go to the table's first row and are committed with AcceptChanges, so
            // the row shows no pending changes afterwards.
            if (!LocalMigrate)
            {
                inTable.Rows[0]["Results1"] = ScheduleName;
                inTable.Rows[0]["Results2"] = " Not Migrated";
                inTable.Rows[0]["Results3"] = "No Links Found";
                inTable.Rows[0]["Converted"] = false;
                inTable.AcceptChanges();
            }
        }
        #endregion Constructors

        #region Get/Set

        /// <summary>
        /// Builds the start date's parts with the two-argument CalculateDate and compares parts[0]
        /// numerically with currentYear, returning false only when that year is earlier. Both must
        /// parse as integers or Convert.ToInt32 throws. CheckOutdated differs: it takes the year
        /// from parts[3] and compares text.
        /// </summary>
        private bool TestOldScheduleEntry (int i)
        {
            string[] parts = new string[7];
            CalculateDate(parts, HolidayStartDate(i));
            if (Convert.ToInt32(parts[0]) < Convert.ToInt32(currentYear))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Kept in the struct with the other loaded values; DefineHoliday sets it and FullReport
        /// reads it to flag the first start row.
        /// </summary>
        public override bool ScheduleFoundLinks
        {
            get { return HolidaySchedule.foundLinks; }
            set { HolidaySchedule.foundLinks = value; }
        }

        /// <summary>
        /// Passes this schedule's own name to the base overload.
        /// </summary>
        private bool TestForNoActDisableLink()
        {
            return TestForNoActDisableLink (ScheduleName);
        }

        #region OLD - Get All Variables in Current Version of Holidays
        /// <summary>
        /// Bounds the loops in FullReport and CreateNSPScheduleXML and which slots DefineHoliday
        /// checks. Only 16 slots exist, so with a count above 16 the extra indexes read as 0 from
        /// HolidayStartDate and HolidayDuration.
        /// </summary>
        public short NumberOfHolidays { get { return HolidaySchedule.NumberOfHolidays; } set { HolidaySchedule.NumberOfHolidays = value; } }
        public short HolidayChangeTime { get { return HolidaySchedule.ChangeOverTime; } set { HolidaySchedule.ChangeOverTime = value; } }

        /// <summary>
        /// Maps a zero-based index to the numbered field: index 0 returns HolidayDuration1 and
        /// index 15 returns HolidayDuration16. Any other index, negative or 16 and above, matches
        /// no case and returns 0.
        /// </summary>
        public short HolidayDuration (int index)
        {
            short result = 0;
            switch (index)
            {
                case 0:
                    result = HolidayDuration1;
                    break;
                case 1:
                    result = HolidayDuration2;
                    break;
                case 2:
                    result = HolidayDuration3;
                    break;
                case 3:
                    result = HolidayDuration4;
                    break;
                case 4:
                    result = HolidayDuration5;
                    break;
                case 5:
                    result = HolidayDuration6;
                    break;
                case 6:
                    result = HolidayDuration7;
                    break;
                case 7:
                    result = HolidayDuration8;
                    break;
                case 8:
                    result = HolidayDuration9;
                    break;
                case 9:
                    result = HolidayDuration10;
                    break;
                case 10:
                    result = HolidayDuration11;
                    break;
                case 11:
                    result = HolidayDuration12;
                    break;
                case 12:
                    result = HolidayDuration13;
                    break;
                case 13:
                    result = HolidayDuration14;
                    break;
                case 14:
                    result = HolidayDuration15;
                    break;
                case 15:
                    result = HolidayDuration16;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Same mapping for start dates: index 4 returns HolidayStartDate5, and an index outside 0
        /// to 15 returns 0, which callers pass on to the date helpers unchanged.
        /// </summary>
        public short HolidayStartDate (int index)
        {
            short result = 0;
            switch (index)
            {
                case 0:
                    result = HolidayStartDate1;
                    break;
                case 1:
                    result = HolidayStartDate2;
                    break;
                case 2:
                    result = HolidayStartDate3;
                    break;
                case 3:
                    result = HolidayStartDate4;
                    break;
                case 4:
                    result = HolidayStartDate5;
                    break;
                case 5:
                    result = HolidayStartDate6;
                    break;
                case 6:
                    result = HolidayStartDate7;
                    break;
                case 7:
                    result = HolidayStartDate8;
                    break;
                case 8:
                    result = HolidayStartDate9;
                    break;
                case 9:
                    result = HolidayStartDate10;
                    break;
                case 10:
                    result = HolidayStartDate11;
                    break;
                case 11:
                    result = HolidayStartDate12;
                    break;
                case 12:
                    result = HolidayStartDate13;
                    break;
                case 13:
                    result = HolidayStartDate14;
                    break;
                case 14:
                    result = HolidayStartDate15;
                    break;
                case 15:
                    result = HolidayStartDate16;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Private numbered wrappers that DefineHoliday writes each slot through and the indexed
        /// methods read from.
        /// </summary>
        private short HolidayStartDate1 { get { return HolidaySchedule.StartDate1; } set { HolidaySchedule.StartDate1 = value; } }
        private short HolidayStartDate2 { get { return HolidaySchedule.StartDate2; } set { HolidaySchedule.StartDate2 = value; } }
        private short HolidayStartDate3 { get { return HolidaySchedule.StartDate3; } set { HolidaySchedule.StartDate3 = value; } }
        private short HolidayStartDate4 { get { return HolidaySchedule.StartDate4; } set { HolidaySchedule.StartDate4 = value; } }
        private short HolidayStartDate5 { get { return HolidaySchedule.StartDate5; } set { HolidaySchedule.StartDate5 = value; } }
        private short HolidayStartDate6 { get { return HolidaySchedule.StartDate6; } set { HolidaySchedule.StartDate6 = value; } }
        private short HolidayStartDate7 { get { return HolidaySchedule.StartDate7; } set { HolidaySchedule.StartDate7 = value; } }
        private short HolidayStartDate8 { get { return HolidaySchedule.StartDate8; } set { HolidaySchedule.StartDate8 = value; } }
        private short HolidayStartDate9 { get { return HolidaySchedule.StartDate9; } set { HolidaySchedule.StartDate9 = value; } }
        private short HolidayStartDate10 { get { return HolidaySchedule.StartDate10; } set { HolidaySchedule.StartDate10 = value; } }
        private short HolidayStartDate11 { get { return HolidaySchedule.StartDate11; } set { HolidaySchedule.StartDate11 = value; } }
        private short HolidayStartDate12 { get { return HolidaySchedule.StartDate12; } set { HolidaySchedule.StartDate12 = value; } }
        private short HolidayStartDate13 { get { return HolidaySchedule.StartDate13; } set { HolidaySchedule.StartDate13 = value; } }
        private short HolidayStartDate14 { get { return HolidaySchedule.StartDate14; } set { HolidaySchedule.StartDate14 = value; } }
        private short HolidayStartDate15 { get { return HolidaySchedule.StartDate15; } set { HolidaySchedule.StartDate15 = value; } }
        private short HolidayStartDate16 { get { return HolidaySchedule.StartDate16; } set { HolidaySchedule.StartDate16 = value; } }
        private short HolidayDuration1 { get { return HolidaySchedule.Duration1; } set { HolidaySchedule.Duration1 = value; } }
        private short HolidayDuration2 { get { return HolidaySchedule.Duration2; } set { HolidaySchedule.Duration2 = value; } }
        private short HolidayDuration3 { get { return HolidaySchedule.Duration3; } set { HolidaySchedule.Duration3 = value; } }
        private short HolidayDuration4 { get { return HolidaySchedule.Duration4; } set { HolidaySchedule.Duration4 = value; } }
        private short HolidayDuration5 { get { return HolidaySchedule.Duration5; } set { HolidaySchedule.Duration5 = value; } }
        private short HolidayDuration6 { get { return HolidaySchedule.Duration6; } set { HolidaySchedule.Duration6 = value; } }
        private short HolidayDuration7 { get { return HolidaySchedule.Duration7; } set { HolidaySchedule.Duration7 = value; } }
        private short HolidayDuration8 { get { return HolidaySchedule.Duration8; } set { HolidaySchedule.Duration8 = value; } }
        private short HolidayDuration9 { get { return HolidaySchedule.Duration9; } set { HolidaySchedule.Duration9 = value; } }
        private short HolidayDuration10 { get { return HolidaySchedule.Duration10; } set { HolidaySchedule.Duration10 = value; } }
        private short HolidayDuration11 { get { return HolidaySchedule.Duration11; } set { HolidaySchedule.Duration11 = value; } }
        private short HolidayDuration12 { get { return HolidaySchedule.Duration12; } set { HolidaySchedule.Duration12 = value; } }
        private short HolidayDuration13 { get { return HolidaySchedule.Duration13; } set { HolidaySchedule.Duration13 = value; } }
        private short HolidayDuration14 { get { return HolidaySchedule.Duration14; } set { HolidaySchedule.Duration14 = value; } }
        private short HolidayDuration15 { get { return HolidaySchedule.Duration15; } set { HolidaySchedule.Duration15 = value; } }
        private short HolidayDuration16 { get { return HolidaySchedule.Duration16; } set { HolidaySchedule.Duration16 = value; } }
        /// <summary>
        /// Hold the StrValue text of NOACT and DISAB.
        /// </summary>
        private string ScheduleNotActive { get { return HolidaySchedule.NotActive; } set { HolidaySchedule.NotActive = value; } }
        private string ScheduleDisable { get { return HolidaySchedule.Disable; } set { HolidaySchedule.Disable = value; } }
        #endregion OLD - Get All Variables in Current Version of Holidays
        #endregion Get/Set

        /// <summary>
        /// Each lookup takes the next name from ColumnOrder through index++, so the statements
        /// below must stay in the array's order: NOFHO, CHTIM, SDA1/DUR1 through SDA16/DUR16, then
        /// NOACT and DISAB. Each Select filters the whole table by NW8Name and uses only the first
        /// match; a name with no row leaves found empty and found[0] throws.
        /// </summary>
        private void DefineHoliday (DataTable Holiday, DataRow[] schedule)
        {
            string[] ColumnOrder = new string[]{"NOFHO","CHTIM","SDA1","DUR1","SDA2","DUR2","SDA3","DUR3","SDA4","DUR4","SDA5","DUR5","SDA6","DUR6","SDA7","DUR7"
                                                ,"SDA8","DUR8","SDA9","DUR9","SDA10","DUR10","SDA11","DUR11","SDA12","DUR12","SDA13","DUR13","SDA14","DUR14","SDA15","DUR15","SDA16",
                                                "DUR16","NOACT","DISAB" };
            int index = 0;
            DataRow[] found = null;

            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            // IntValue is unboxed as int, so the column must hold Int32 values; the cast to short
            // keeps only the low 16 bits in the default unchecked context, so 70000 would become
            // 4464.
            NumberOfHolidays = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayChangeTime = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA1
            HolidayStartDate1 = (short)((int)found[0]["IntValue"]);
            // A start date is checked only when its slot is in use: with NumberOfHolidays = 3,
            // SDA1 to SDA3 are checked and SDA4 onward are read but not checked. Each outdated
            // date adds one issue.
            if (NumberOfHolidays > 0 && CheckOutdated(HolidayStartDate1) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration1 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA2
            HolidayStartDate2 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 1 && CheckOutdated(HolidayStartDate2) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration2 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA3
            HolidayStartDate3 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 2 && CheckOutdated(HolidayStartDate3) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration3 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA4
            HolidayStartDate4 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 3 && CheckOutdated(HolidayStartDate4) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration4 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA5
            HolidayStartDate5 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 4 && CheckOutdated(HolidayStartDate5) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration5 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA6
            HolidayStartDate6 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 5 && CheckOutdated(HolidayStartDate6) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration6 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA7
            HolidayStartDate7 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 6 && CheckOutdated(HolidayStartDate7) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration7 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA8
            HolidayStartDate8 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 7 && CheckOutdated(HolidayStartDate8) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration8 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA9
            HolidayStartDate9 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 8 && CheckOutdated(HolidayStartDate9) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration9 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA10
            HolidayStartDate10 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 9 && CheckOutdated(HolidayStartDate10) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration10 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA11
            HolidayStartDate11 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 10 && CheckOutdated(HolidayStartDate11) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration11 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA12
            HolidayStartDate12 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 11 && CheckOutdated(HolidayStartDate12) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration12 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA13
            HolidayStartDate13 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 12 && CheckOutdated(HolidayStartDate13) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration13 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA14
            HolidayStartDate14 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 13 && CheckOutdated(HolidayStartDate14) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration14 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA15
            HolidayStartDate15 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 14 && CheckOutdated(HolidayStartDate15) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration15 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));    // SDA16
            HolidayStartDate16 = (short)((int)found[0]["IntValue"]);
            if (NumberOfHolidays > 15 && CheckOutdated(HolidayStartDate16) == true)
            {
                FoundIssues = 1;
            }
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            HolidayDuration16 = (short)((int)found[0]["IntValue"]);
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            // NOACT and DISAB are read from StrValue and cast to string; a DBNull in that column
            // would make the cast throw.
            ScheduleNotActive = (string)found[0]["StrValue"];
            found = Holiday.Select(string.Format("NW8Name = '{0}'", ColumnOrder[index++]));
            ScheduleDisable = (string)found[0]["StrValue"];

            // Check to see if the Schedule Object is applied to another object
            ScheduleFoundLinks = TestScheduleLinks(this);

            // If not then report as non-migrated and report the reason
            if (!ScheduleFoundLinks)
            {
                // found is reused to hold the table's first row, so the not-migrated result lands
                // there rather than on the DISAB row just found; AcceptChanges commits the edits
                // and one issue is added.
                found[0] = Holiday.Rows[0];
                found[0]["Results1"] = string.Format("{0} Was not migrated", Holiday.TableName);
                found[0]["Issues"] = true;
                found[0]["Results2"] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.SCHEDULE_LINK);
                found[0]["IssueNumber"] = Messages.Issues.SCHEDULE_LINK;
                Holiday.AcceptChanges();
                FoundIssues = 1;
            }
        }
        /// <summary>
        /// Returns true when the start date's year is earlier than currentYear. The year is the
        /// third colon-separated piece of parts[3] from the three-argument CalculateDate, compared
        /// as text ignoring case, so it agrees with numeric order only for years of equal length;
        /// fewer than three pieces would throw.
        /// </summary>
        private bool CheckOutdated (short CalendarOffDate)
        {
            bool outdated = false;
            string[] parts = new string[7];
            CalculateDate(parts, CalendarOffDate, true);
            if (string.Compare(parts[3].Split(":".ToCharArray())[2], currentYear, true, CultureInfo.CurrentCulture) < 0)
            {
                outdated = true;
            }
            return outdated;
        }
    }
}
