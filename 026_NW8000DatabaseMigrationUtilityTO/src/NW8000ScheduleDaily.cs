using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using static NW8000DatabaseMigrationUtility.TORRIDOR_Conversion.Messages;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// class NW8000ScheduleDaily
    /// </summary>
    internal class NW8000ScheduleDaily : NW8000Schedules
    {
        #region Fields

        private string myTableName;
        private dailyType DailySchedule;
        private NW8000XmlWriter localWriter;

        /// <summary>
        /// Attribute data base schedule items
        /// </summary>
        private string[] selectItems = {
                    "UPTIM", "UNITS", "ONTIM", "OFTIM", "NOACT",
                    "DISAB", "ONVAL", "OFVAL"
                };

        /// <summary>
        /// NSP schedule attribute names
        /// </summary>
        public string[] NSPNames = {
                    "", "", "On Time", "Off Time", "",
                    "", "", ""
                };

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="NW8000ScheduleDaily"/> class.
        /// </summary>
        /// <param name="inTable">The in table.</param>
        public NW8000ScheduleDaily(DataTable inTable)
        {
            ScheduleName = inTable.TableName;
            // DailySchedule is a struct held in a field, so this writes straight into it. The
            // count is zeroed before defineDaily because that method may add one issue through
            // FoundIssues.
            DailySchedule.issueCount = 0;
            defineDaily(inTable);
        }

        #endregion

        #region Create functions

        /// <summary>
        /// Creates the NSP schedule.
        /// </summary>
        /// <returns></returns>
        public override DataTable CreateNSPSchedule()
        {
            return CreateDigitalSchedule(this, NW8000Schedules.BlockType.Daily);
        }

        /// <summary>
        /// Creates the DPT.
        /// </summary>
        /// <returns></returns>
        public override DataTable CreateDpt()
        {
            // modify any links to the OFF state
            ModifyAttachedDILinks(ScheduleName);

            return CreateDptObject(NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName));
        }

        /// <summary>
        /// Creates the select av.
        /// </summary>
        /// <returns></returns>
        public override DataTable CreateSelectAV()
        {
            // A SelectAV object is built only when an analog link exists. Otherwise the base class
            // result is returned.
            if (TestForAnalogLink())
            {
                // modify any links associated with this schedule
                ModifyAttachedAILinks(ScheduleName);

                // The on and off values passed here are the StrValue texts read from ONVAL and
                // OFVAL.
                return CreateSelectAVObject(NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName), DailySchedule.AnalogInputOnValue, DailySchedule.AnalogInputOffValue);
            }

            return base.CreateSelectAV();
        }

        /// <summary>
        /// Creates the select dv.
        /// </summary>
        /// <returns></returns>
        public override Collection<DataTable> CreateSelectDV()
        {
            // When there is no NoAct/Disab link, an empty collection is returned, so Migrate adds
            // nothing for this step.
            Collection<DataTable> dt = new Collection<DataTable>();

            if (TestForNoActDisableLink())
            {
                // The trailing 1 is passed through unchanged to CreateSelectDVObject.
                dt = CreateSelectDVObject(NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName), this.DailySchedule.Disable, this.DailySchedule.NotActive, 1);
            }

            return dt;
        }

        /// <summary>
        /// Migrates this instance.
        /// </summary>
        /// <returns></returns>
        public override Collection<DataTable> Migrate()
        {
            Collection<DataTable> retValue = new Collection<DataTable>();

            // Tables are added in the order Dpt, SelectAV, SelectDV, then schedule. Each Create
            // call also runs its link changes, so this order decides the order of those changes.
            retValue.Add(CreateDpt());
            retValue.Add(CreateSelectAV());

            foreach (DataTable n in CreateSelectDV())
            {
                retValue.Add(n);
            }

            retValue.Add(CreateNSPSchedule());

            return retValue;
        }

        #endregion

        #region Reporting Functions

        /// <summary>
        /// Provide the full migration report on DailySchedule object
        /// </summary>
        /// <param name="reporter"></param>
        /// <returns></returns>
        public override bool FullReport(NW8000HTMLFile reporter)
        {
            string[] myVar = new string[12];
            // The name is split on ':' into parts. The NoAct/Disab checks and the report lookups
            // below index [0] and [1], so the name needs at least one colon. test and test1 are
            // separate arrays holding the same parts.
            string[] test1 = this.ScheduleName.Split(":".ToCharArray());
            string[] test = this.ScheduleName.Split(":".ToCharArray());

            // build slect name
            for (int i = 0; i < test1.Length; i++)
            {
                // This copies the name parts into the leading cells. Cells 2 and 3 are then
                // overwritten just below.
                myVar[i] = test1[i];
            }

            myVar[2] = "Schedule:" + this.ScheduleName;
            myVar[3] = "Digital Schedule";

            // create a table to hold two columns side by side
            reporter.CreateTableDark();
            reporter.NewRow();
            reporter.InsertColumnBlank();

            BuildNW8TopRow(myVar, this.ScheduleName);
            reporter.CreateTableGray(this.ScheduleHeader, 5);

            // f runs from 2 to 7, which skips UPTIM and UNITS. The index selects the same
            // attribute in selectItems, NSPNames and the switch cases, so all three must stay
            // aligned.
            for (int f = 2; f < 8; f++)
            {
                myVar[0] = this.selectItems[f];
                myVar[2] = this.NSPNames[f];
                // Cells are cleared each pass so values from the previous attribute do not carry
                // into this row.
                myVar[1] = myVar[3] = myVar[4] = string.Empty;

                bool bad = false;

                // The cleaned name is used for display text. The NoAct/Disab block lookups use the
                // raw split parts instead.
                string myScheduleName = NW8000BlockVariable.NW8CheckBadCharacter(this.ScheduleName);

                // according to my records there are only a few here I am interested in.
                switch (f)
                {
                    case 2:
                        CalculateTime(myVar, this.DailyOnTime, true);
                        myVar[4] = string.Format(CultureInfo.CurrentCulture, "See Dpt:{0} Object for interface", myScheduleName);
                        break;

                    case 3:
                        CalculateTime(myVar, this.DailyOffTime, true);

                        // Only the Off Time row carries the no-links error, so the issue shows
                        // once per schedule.
                        if (!this.ScheduleFoundLinks)
                        {
                            bad = true;
                            myVar[4] = NW8000MigrationPropertyMessages.ErrorLine(Issues.SCHEDULE_LINK);
                        }

                        break;

                    case 4:
                        myVar[1] = myVar[3] = this.ScheduleNotActive;
                        myVar[4] = CheckAndSetScheduleNotActive(this.ScheduleNotActive, test, myScheduleName);
                        break;

                    case 5:
                        myVar[1] = myVar[3] = this.ScheduleDisabled;
                        myVar[4] = CheckAndSetScheduleDisabled(this.ScheduleDisabled, test, myScheduleName);
                        break;

                    case 6:
                        myVar[1] = myVar[3] = this.DailyAnalogOnValue;
                        myVar[4] = CheckAndSetDailyAnalogOnOffValue(this.DailyAnalogOnValue, myScheduleName);
                        break;

                    case 7:
                        myVar[1] = myVar[3] = this.DailyAnalogOffValue;
                        myVar[4] = CheckAndSetDailyAnalogOnOffValue(this.DailyAnalogOffValue, myScheduleName);
                        break;
                }

                reporter.NewRow();

                // A flagged row writes four normal columns, then moves the error text into cell 0
                // and writes it as a single red column in place of the fifth.
                if (bad)
                {
                    reporter.InsertCols(myVar, 4, this.ColumnWidth);
                    myVar[0] = myVar[4];
                    reporter.InsertColsRed(myVar, 1);
                }
                else
                {
                    reporter.InsertCols(myVar, 5, this.ColumnWidth);
                }

                reporter.CloseRow();
            }

            reporter.CloseTable();

            this.ReportDptObject(reporter);
            this.ReportSlectAvObject(reporter);
            this.ReportSlectDvObject(reporter);

            // These closes pair with the tables, row and blank column opened at the top of this
            // method. Their count and order must change together with those opens.
            reporter.CloseTable();

            reporter.CloseTable();
            reporter.CloseColumnBlank();
            reporter.CloseRow();
            reporter.CloseTable();

            // This method returns false on every path.
            return false;
        }

        /// <summary>
        /// Checks the and set daily analog on off value.
        /// </summary>
        /// <param name="dailyAnalogOnOffValue">The daily analog on off value.</param>
        /// <param name="locSchedName">Name of the loc sched.</param>
        /// <returns></returns>
        private string CheckAndSetDailyAnalogOnOffValue(string dailyAnalogOnOffValue, string locSchedName)
        {
            string value = string.Empty;

            // "NA" means no analog value. The match is case-sensitive, unlike the case-insensitive
            // "OFF" checks used for NoAct and Disab.
            if (dailyAnalogOnOffValue != "NA" && BlockExists(string.Format(CultureInfo.CurrentCulture, "SlectAv:{0}", locSchedName)))
            {
                value = string.Format(CultureInfo.CurrentCulture, "See SlectAv:{0} Object for usage", locSchedName);
            }

            return value;
        }

        /// <summary>
        /// Checks the and set schedule disabled.
        /// </summary>
        /// <param name="scheduleDisabled">The schedule disabled.</param>
        /// <param name="test1">The test1.</param>
        /// <param name="locSchedName">Name of the loc sched.</param>
        /// <returns></returns>
        private string CheckAndSetScheduleDisabled(string scheduleDisabled, string[] test1, string locSchedName)
        {
            string value = string.Empty;

            // Any value other than "OFF", in any letter case, counts as in use. A note is written
            // only when the matching SlectDv block was generated.
            if (string.Compare(scheduleDisabled, "OFF", true, CultureInfo.CurrentCulture) != 0 && CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectDv:{0} {1} Disab", test1[0], test1[1])))
            {
                value = string.Format(CultureInfo.CurrentCulture, "See SlectDv:{0} Disab  Object for usage", locSchedName);
            }

            return value;
        }

        /// <summary>
        /// Checks the and set schedule not active.
        /// </summary>
        /// <param name="scheduleNotActive">The schedule not active.</param>
        /// <param name="test1">The test1.</param>
        /// <param name="locSchedName">Name of the loc sched.</param>
        /// <returns></returns>
        private string CheckAndSetScheduleNotActive(string scheduleNotActive, string[] test1, string locSchedName)
        {
            string value = string.Empty;

            if (string.Compare(scheduleNotActive, "OFF", true, CultureInfo.CurrentCulture) != 0 && CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectDv:{0} {1} NoAct", test1[0], test1[1])))
            {
                value = string.Format(CultureInfo.CurrentCulture, "See SlectDv:{0} NoAct  Object for usage", locSchedName);
            }

            return value;
        }

        /// <summary>
        /// Reports the DPT object.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        public override void ReportDptObject(NW8000HTMLFile reporter)
        {
            string[] temp = this.ScheduleName.Split(":".ToCharArray());

            foreach (DataTable dt in NW8000Schedules.LocData)
            {
                // Block names replace the colon in the schedule name with a space. For example, a
                // name "A:B" matches "DPT:A B", "DPT:A B Disab" and "DPT:A B NoAct".
                if (dt.TableName.Equals(string.Format("DPT:{0} {1}", temp[0], temp[1])) ||
                    dt.TableName.Equals(string.Format("DPT:{0} {1} Disab", temp[0], temp[1])) ||
                    dt.TableName.Equals(string.Format("DPT:{0} {1} NoAct", temp[0], temp[1])))
                {
                    this.BuildReportTable(dt, reporter);
                }
            }
        }

        /// <summary>
        /// Reports the slect av object.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        public override void ReportSlectAvObject(NW8000HTMLFile reporter)
        {
            string[] temp = this.ScheduleName.Split(":".ToCharArray());

            foreach (DataTable dt in NW8000Schedules.LocData)
            {
                // Only the one SlectAv block built from the two name parts is reported.
                if (dt.TableName.Equals(string.Format("SlectAv:{0} {1}", temp[0], temp[1])))
                {
                    this.BuildReportTable(dt, reporter);
                }
            }
        }

        /// <summary>
        /// Reports the slect dv object.
        /// </summary>
        /// <param name="reporter">The reporter.</param>
        public override void ReportSlectDvObject(NW8000HTMLFile reporter)
        {
            string[] temp = this.ScheduleName.Split(":".ToCharArray());

            foreach (DataTable dt in NW8000Schedules.LocData)
            {
                // Both SlectDv companions, Disab and NoAct, are reported, each only if it exists
                // in LocData.
                if (dt.TableName.Equals(string.Format("SlectDv:{0} {1} Disab", temp[0], temp[1])) ||
                    dt.TableName.Equals(string.Format("SlectDv:{0} {1} NoAct", temp[0], temp[1])))
                {
                    this.BuildReportTable(dt, reporter);
                }
            }
        }
        #endregion Reporting Functions

        #region Sets and Gets

        /// <summary>
        /// Links not handled by daily schedule
        /// </summary>
        /// <returns></returns>
        public override string Links()
        {
            // Link text is not provided for daily schedules, so callers receive null.
            return null;
        }

        /// <summary>
        /// Sets or Gets TableName
        /// </summary>
        public override string ScheduleName
        {
            get { return this.myTableName; }
            set { this.myTableName = value; }
        }

        /// <summary>
        /// Creates the NSP schedule XML.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <returns></returns>
        public override bool CreateNSPScheduleXML(NW8000XmlWriter writer)
        {
            // The writer is kept in a field so that CreateDay can write into the same open object.
            this.localWriter = writer;

            string[] strTemp = new string[5];

            // Need 5 strings 1-Object type, 2-Object Name, 3-Description, 4-Bitmap, 5-Size

            // Object type
            strTemp[0] = string.Format(CultureInfo.CurrentCulture, "schedule.{0}", "NSPDigitalSchedule");

            // Object Name
            strTemp[1] = string.Format(CultureInfo.CurrentCulture, "Schedule:{0}", NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));

            // Description
            strTemp[2] = string.Format(CultureInfo.CurrentCulture, "Generated Schedule");

            // Bitmap
            strTemp[3] = string.Format(CultureInfo.CurrentCulture, "Schedule.gif");

            // Size
            strTemp[4] = string.Format(CultureInfo.CurrentCulture, "400");

            // Create object
            this.localWriter.CreateObjectWithOIAttribute(strTemp);

            // Create 7 days of same schedule since no differences in TORRIDOR days.
            for (int i = 0; i < 7; i++)
            {
                // The identical on/off pair is written for all seven days, with day numbers 1 to
                // 7, and the object is closed after the last day.
                this.CreateDay(this.DailyOnTime, this.DailyOffTime, "1", null, i + 1, false);
            }

            // Daily
            this.localWriter.CloseObject();

            return true;
        }

        /// <summary>
        /// Sets or Gets ScheduleFoundLinks
        /// </summary>
        public override bool ScheduleFoundLinks
        {
            get
            {
                return this.DailySchedule.foundLinks;
            }

            set
            {
                this.DailySchedule.foundLinks = value;
            }
        }

        /// <summary>
        /// Sets Get FoundIssues
        /// </summary>
        public override int FoundIssues
        {
            get
            {
                return this.DailySchedule.issueCount;
            }

            set
            {
                // This setter adds value to the current count. Assigning 1 increments by one, and
                // assigning 0 leaves the count unchanged.
                this.DailySchedule.issueCount += value;
            }
        }

        /// <summary>
        /// Sets DailyUpdateTime
        /// </summary>
        public short DailyUpdate
        {
            set
            {
                this.DailySchedule.UpDateTime = value;
            }
        }

        /// <summary>
        /// Sets DailyUnitsIndex
        /// </summary>
        public short DailyUnitsIndex
        {
            set
            {
                this.DailySchedule.UnitsIndex = value;
            }
        }

        /// <summary>
        /// Sets DailyUnits.
        /// </summary>
        public string DailyUnits
        {
            set
            {
                this.DailySchedule.Units = value;
            }
        }

        /// <summary>
        /// Returns or sets DailyOnTime.
        /// </summary>
        public short DailyOnTime
        {
            get
            {
                return this.DailySchedule.OnTime;
            }

            set
            {
                this.DailySchedule.OnTime = value;
            }
        }

        /// <summary>
        /// Returns or sets DailyOffTime.
        /// </summary>
        public short DailyOffTime
        {
            get
            {
                return this.DailySchedule.OffTime;
            }

            set
            {
                this.DailySchedule.OffTime = value;
            }
        }

        /// <summary>
        /// Returns or sets DailyNotActive.
        /// </summary>
        public string ScheduleNotActive
        {
            get
            {
                return this.DailySchedule.NotActive;
            }

            set
            {
                this.DailySchedule.NotActive = value;
            }
        }

        /// <summary>
        /// Returns or sets DailyDisable.
        /// </summary>
        public string ScheduleDisabled
        {
            get
            {
                return this.DailySchedule.Disable;
            }

            set
            {
                this.DailySchedule.Disable = value;
            }
        }

        /// <summary>
        /// Returns or sets DailyAnalogOnValue.
        /// </summary>
        public string DailyAnalogOnValue
        {
            get
            {
                return this.DailySchedule.AnalogInputOnValue;
            }

            set
            {
                this.DailySchedule.AnalogInputOnValue = value;
            }
        }

        /// <summary>
        /// Returns or sets DailyAnalogOffValue.
        /// </summary>
        public string DailyAnalogOffValue
        {
            get
            {
                return this.DailySchedule.AnalogInputOffValue;
            }

            set
            {
                this.DailySchedule.AnalogInputOffValue = value;
            }
        }
        #endregion Sets and Gets

        #region Data Structures

        public struct dailyType
        {
            /// <summary>
            /// Update info
            /// </summary>
            public short UpDateTime;

            /// <summary>
            /// Index to Units
            /// </summary>
            public short UnitsIndex;

            /// <summary>
            /// Units on or off
            /// </summary>
            public string Units;

            /// <summary>
            /// On time in hours and minutes
            /// </summary>
            public short OnTime;

            /// <summary>
            /// Off time in hours and minutes
            /// </summary>
            public short OffTime;

            /// <summary>
            /// Not Active from Block "Select**:Object NoAct"
            /// </summary>
            public string NotActive;

            /// <summary>
            /// Disabled from Block "Select**:Object Disab"
            /// </summary>
            public string Disable;

            /// <summary>
            /// Determine if schedule was controlling analog object
            /// </summary>
            public string AnalogInputOnValue;

            /// <summary>
            /// Determine if schedule was controlling analog object
            /// </summary>
            public string AnalogInputOffValue;

            /// <summary>
            /// Found links to schedule
            /// </summary>
            public bool foundLinks;

            /// <summary>
            /// Count issues in migration from this object.
            /// </summary>
            public int issueCount;
        }
        #endregion Data Structures

        #region Private Functions
        /// <summary>
        /// Checks whether a block with the given name exists
        /// </summary>
        /// <returns></returns>
        private static bool BlockExists(string BlockName)
        {
            foreach (DataTable n in NW8000Schedules.LocData)
            {
                // The match is exact and case-sensitive on the table name. The loop returns on the
                // first hit.
                if (n.TableName == BlockName)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Specific test for this schedule type.
        /// </summary>
        /// <returns></returns>
        private bool TestForAnalogLink()
        {
            // This overload passes the cleaned name, while the NoAct/Disable test below passes the
            // raw name.
            return TestForAnalogLink(NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));
        }

        /// <summary>
        /// Tests for no act disable link.
        /// </summary>
        /// <returns></returns>
        private bool TestForNoActDisableLink()
        {
            return TestForNoActDisableLink(this.ScheduleName);
        }

        /// <summary>
        ///  function - using defintion in NW8 to assign
        /// </summary>
        /// <param name="Daily"></param>
        private void defineDaily(DataTable Daily)
        {
            int x = 0;
            DataRow[] tRow = null;

            // The selectItems entries are read in array order by the post-incremented x, so each
            // block below must stay in the same order as selectItems. Select returns every row
            // whose NW8Name matches, and only the first one is used. If no row matches, tRow[0]
            // throws.
            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            // The (short)(int) double cast unboxes first, so IntValue must hold a boxed int. Any
            // other boxed type throws an InvalidCastException here. Values above short range wrap
            // instead of failing.
            this.DailyUpdate = (short)(int)tRow[0]["IntValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            // The UNITS row carries both an index in IntValue and a text in StrValue.
            this.DailyUnitsIndex = (short)(int)tRow[0]["IntValue"];
            this.DailyUnits = (string)tRow[0]["StrValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            this.DailyOnTime = (short)(int)tRow[0]["IntValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            this.DailyOffTime = (short)(int)tRow[0]["IntValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            this.ScheduleNotActive = (string)tRow[0]["StrValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            this.ScheduleDisabled = (string)tRow[0]["StrValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            this.DailyAnalogOnValue = (string)tRow[0]["StrValue"];

            tRow = Daily.Select(string.Format(CultureInfo.CurrentCulture, "NW8Name = '{0}'", this.selectItems[x++]));
            this.DailyAnalogOffValue = (string)tRow[0]["StrValue"];

            // TestAllLinks receives this whole object, so it runs only after every field above has
            // been filled.
            this.ScheduleFoundLinks = TestAllLinks(this);

            if (!this.ScheduleFoundLinks)
            {
                // This overwrites the array slot only, not the table. The issue flags then land on
                // the first row of the table rather than on the DISAB/OFVAL row found last.
                tRow[0] = Daily.Rows[0];
                tRow[0]["Results1"] = string.Format("{0} Was not migrated", Daily.TableName);
                tRow[0]["Issues"] = true;
                tRow[0]["Results2"] = NW8000MigrationPropertyMessages.ErrorLine(Issues.SCHEDULE_LINK);
                tRow[0]["IssueNumber"] = Issues.SCHEDULE_LINK;
                // AcceptChanges commits these edits, so the row reads as unchanged and not as
                // modified afterwards.
                Daily.AcceptChanges();
                // FoundIssues adds to the count rather than replacing it, so this records one more
                // issue.
                this.FoundIssues = 1;
            }
        }
        #endregion Private Functions
    }
}
