/*
 * Turns one holiday schedule into migration output and an HTML report. Migrate collects four kinds
 * of tables in a fixed order: the DPT table, the select-analog table, any select-digital tables,
 * then the NSP digital schedule table. Before building, CreateDpt and CreateSelectAV each first
 * adjust attached links through base helpers. FullReport writes a nested table with the change
 * time, a start row and an end row per holiday, and the not-active and disable settings, then
 * appends the matching DPT, SlectAv and SlectDv tables from LocData. CreateNSPScheduleXML writes
 * the same holidays as XML exceptions through the writer it keeps in localWriter.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    public partial class NW8000ScheduleHoliday
    {
        public override DataTable CreateNSPSchedule ()
        {
            // Built as a holiday-type digital schedule from this object's own fields.
            return CreateDigitalSchedule(this, NW8000Schedules.BlockType.Holiday);
        }

        public override DataTable CreateDpt ()
        {
            // Attached digital-input links are modified before the DPT table is built; the link
            // call gets the raw name, while the table name goes through NW8CheckBadCharacter.
            ModifyAttachedDILinks(ScheduleName);
            return CreateDptObject(NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));
        }

        public override DataTable CreateSelectAV ()
        {
            // Attached analog-input links are adjusted first, then the base class builds the
            // table.
            ModifyAttachedAILinks(ScheduleName);
            return base.CreateSelectAV();
        }

        public override Collection<DataTable> CreateSelectDV ()
        {
            Collection<DataTable> tables = new Collection<DataTable>();
            // When no not-active or disable link is found the empty collection is returned, so
            // Migrate adds nothing for this step.
            if (TestForNoActDisableLink())
            {
                tables = CreateSelectDVObject(NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName),
                    HolidaySchedule.Disable, HolidaySchedule.NotActive, 1);
            }
            return tables;
        }

        public override Collection<DataTable> Migrate ()
        {
            Collection<DataTable> tables = new Collection<DataTable>();

            // The returned collection keeps this order: DPT, select analog, each select digital
            // table, then the schedule table.
            tables.Add(CreateDpt());
            tables.Add(CreateSelectAV());
            foreach (DataTable table in CreateSelectDV())
            {
                tables.Add(table);
            }
            tables.Add(CreateNSPSchedule());
            return tables;
        }

        public override bool FullReport (NW8000HTMLFile reporter)
        {
            // When LocalMigrate is false nothing is written; either way the method returns false.
            if (LocalMigrate)
            {
                string[] parts = new string[12];
                // The colon-separated pieces of ScheduleName are copied into the first slots of
                // the 12-slot parts array, so a name with more than 12 pieces would overrun it.
                // parentLinks holds the same pieces and later builds the SlectDv block names.
                string[] scheduleName = ScheduleName.Split(":".ToCharArray());
                string[] parentLinks = ScheduleName.Split(":".ToCharArray());
                for (int i = 0; i < scheduleName.Length; i++)
                {
                    parts[i] = scheduleName[i];
                }

                parts[2] = "Schedule:" + ScheduleName;
                parts[3] = "Digital Schedule";
                reporter.CreateTableDark();
                reporter.NewRow();
                reporter.InsertColumnBlank();
                BuildNW8TopRow(parts, ScheduleName);

                // Create the Interface to the table object
                reporter.CreateTableGray(ScheduleHeader, 5);
                parts[0] = "CHTIM";
                CalculateTime(parts, HolidayChangeTime, true);
                parts[2] = "Holiday Start Time";
                parts[4] = string.Format("See Dpt:{0} Object for interface", ScheduleName);
                reporter.NewRow();
                reporter.InsertCols(parts, 5, ColumnWidth);
                reporter.CloseRow();

                // Add in the start and end date of each holiday
                parts[4] = "";
                // The holiday rows are written once, when i reaches 2; the extra i++ then skips
                // index 3, and the other passes of this loop write nothing.
                for (int i = 0; i < 6; i++)
                {
                    if (i == 2)
                    {
                        for (int index = 0; index < NumberOfHolidays; index++)
                        {
                            bool usedError = false;
                            // Each holiday gets a start row SDA<n> and an end row DUR<n>, with n
                            // one-based: index 0 gives SDA1 and DUR1.
                            parts[0] = string.Format("SDA{0}", index + 1);
                            CalculateDate(parts, HolidayStartDate(index), true);
                            parts[2] = string.Format("Start Date {0}", index + 1);
                            // The missing-link error is attached only to the first start row, so
                            // it appears once per schedule.
                            if (index == 0 && ScheduleFoundLinks == false)
                            {
                                usedError = true;
                                parts[4] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.SCHEDULE_LINK);
                            }
                            reporter.NewRow();
                            // On error the first four columns are written normally, then the
                            // message moves into slot 0 and is written as one red cell; slot 4 is
                            // cleared so the message does not reach the next row.
                            if (usedError)
                            {
                                reporter.InsertCols(parts, 4, ColumnWidth);
                                parts[0] = parts[4];
                                parts[4] = "";
                                reporter.InsertColsRed(parts, 1);
                                usedError = false;
                            }
                            else
                            {
                                reporter.InsertCols(parts, 5, ColumnWidth);
                            }
                            reporter.CloseRow();

                            parts[0] = string.Format("DUR{0}", index + 1);
                            parts[1] = string.Format("{0}", HolidayDuration(index));
                            // parts[1] already holds the duration as text when the end date is
                            // calculated from the same start and duration.
                            CalculateEndDate(parts, HolidayStartDate(index), HolidayDuration(index));
                            parts[4] = "";
                            // The third colon-separated piece of parts[3] is compared as text with
                            // currentYear, ignoring case; a year that sorts before it flags the
                            // holiday as past. Being a text compare, it matches numeric order only
                            // when both years have the same number of digits.
                            if (string.Compare(parts[3].Split(":".ToCharArray())[2], currentYear, true, CultureInfo.CurrentCulture) < 0)
                            {
                                parts[4] = NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.EMPTY_SCHEDULE);
                                usedError = true;
                            }

                            parts[2] = string.Format("End Date {0}", index + 1);
                            reporter.NewRow();
                            if (usedError)
                            {
                                reporter.InsertCols(parts, 4, ColumnWidth);
                                parts[0] = parts[4];
                                parts[4] = "";
                                reporter.InsertColsRed(parts, 1);
                            }
                            else
                            {
                                reporter.InsertCols(parts, 5, ColumnWidth);
                            }
                            reporter.CloseRow();
                        }
                        i++;
                    }
                }

                parts[0] = "NOACT";
                parts[1] = parts[3] = ScheduleNotActive;
                parts[2] = "Schedule Not Active";
                // The pointer text is set only when the setting is not OFF in any letter case and
                // the block 'SlectDv:<piece0> <piece1> NoAct' exists; otherwise column 5 keeps the
                // text it already held.
                if (string.Compare(ScheduleNotActive, "OFF", true, CultureInfo.CurrentCulture) != 0 &&
                    CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectDv:{0} {1} NoAct", parentLinks[0], parentLinks[1])))
                {
                    parts[4] = string.Format(CultureInfo.CurrentCulture, "See SlectDv:{0} Object for usage", ScheduleName);
                }
                reporter.NewRow();
                reporter.InsertCols(parts, 5, ColumnWidth);
                reporter.CloseRow();

                parts[0] = "DISAB";
                parts[1] = parts[3] = ScheduleDisable;
                parts[2] = "Schedule Disabled";
                if (string.Compare(ScheduleDisable, "OFF", true, CultureInfo.CurrentCulture) != 0 &&
                    CheckBlockExists(string.Format(CultureInfo.CurrentCulture, "SlectDv:{0} {1} Disab", parentLinks[0], parentLinks[1])))
                {
                    parts[4] = string.Format(CultureInfo.CurrentCulture, "See SlectDv:{0} Object for usage", ScheduleName);
                }
                reporter.NewRow();
                reporter.InsertCols(parts, 5, ColumnWidth);
                reporter.CloseRow();
                // This closes the gray table; after the three object reports the remaining closes
                // unwind the outer layout opened at the top, so opens and closes must stay paired
                // if rows are added.
                reporter.CloseTable();
                ReportDptObject(reporter);
                ReportSlectAvObject(reporter);
                ReportSlectDvObject(reporter);
                reporter.CloseTable();
                reporter.CloseTable();
                reporter.CloseColumnBlank();
                reporter.CloseRow();
                reporter.CloseTable();
            }
            return false;
        }

        public override void ReportDptObject (NW8000HTMLFile reporter)
        {
            // ScheduleName must contain at least one ':' or parts[1] is out of range. Every
            // LocData table named with the base DPT name or its Disab or NoAct variant is
            // reported, in LocData order.
            string[] parts = ScheduleName.Split(":".ToCharArray());

            // parts[0] = Parent Object Descriptor (SlectDI, SlectDV...)
            // parts[1] = Name of Parent Schedule (Which is one of (~Day,~WK,~HO,~Av,~Run).
            foreach (DataTable table in LocData)
            {
                if (table.TableName.Equals(string.Format("DPT:{0} {1}",parts[0],parts[1])) 
                    || table.TableName.Equals(string.Format("DPT:{0} {1} Disab", parts[0], parts[1])) 
                    || table.TableName.Equals(string.Format("DPT:{0} {1} NoAct", parts[0], parts[1])))
                {
                    BuildReportTable(table, reporter);
                }
            }
        }

        public override void ReportSlectAvObject (NW8000HTMLFile reporter)
        {
            string[] parts = ScheduleName.Split(":".ToCharArray());

            // parts[0] = Parent Object Descriptor (SlectDI, SlectDV...)
            // parts[1] = Name of Parent Schedule (Which is one of (~Day,~WK,~HO,~Av,~Run).
            foreach (DataTable table in LocData)
            {
                // Only the single SlectAv name is matched; each matching LocData table is
                // rendered.
                if (table.TableName.Equals(string.Format("SlectAv:{0} {1}",parts[0],parts[1])))
                {
                    BuildReportTable(table, reporter);
                }
            }
        }

        public override void ReportSlectDvObject (NW8000HTMLFile reporter)
        {
            string[] parts = ScheduleName.Split(":".ToCharArray());

            // parts[0] = Parent Object Descriptor (SlectDI, SlectDV...)
            // parts[1] = Name of Parent Schedule (Which is one of (~Day,~WK,~HO,~Av,~Run).
            foreach (DataTable table in LocData)
            {
                // Only the Disab and NoAct variants are matched, the same two block names
                // FullReport checks with CheckBlockExists.
                if (table.TableName.Equals(string.Format("SlectDv:{0} {1} Disab", parts[0], parts[1]))
                    || table.TableName.Equals(string.Format("SlectDv:{0} {1} NoAct", parts[0], parts[1])))
                {
                    BuildReportTable(table, reporter);
                }
            }
        }

        public override string Links()
        {
            // Returns null, so callers get no link text for a holiday schedule.
            return null;
        }

        /// <summary>
        /// Backed by myTableName, which the constructor sets from the source table's name.
        /// </summary>
        public override string ScheduleName { get { return myTableName; } set { myTableName = value; } }

        public override bool CreateNSPScheduleXML(NW8000XmlWriter writer)
        {
            // The writer is kept in localWriter; the object opened by CreateObjectWithOIAttribute
            // is closed by localWriter.CloseObject only after every holiday exception is written.
            localWriter = writer;
            string[] parts = new string[12];

            parts[0] = string.Format("schedule.{0}", "NSPDigitalSchedule");
            parts[1] = string.Format("Schedule:{0}", NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));
            parts[2] = string.Format("Generated Schedule");
            parts[3] = string.Format("Schedule.gif");
            parts[4] = string.Format("400");
            localWriter.CreateObjectWithOIAttribute(parts);

            DefineDayCalendar();
            short index = 0;
            // One exception per holiday, for index 0 up to NumberOfHolidays minus one, with the
            // change time passed for both time arguments; a count of zero writes no exceptions.
            for (short numberOfHolidays = NumberOfHolidays; index < numberOfHolidays; ++index)
                this.CreateHolidayScheduleExceptions(HolidayStartDate(index), HolidayDuration(index), HolidayChangeTime,
                    HolidayChangeTime, NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName));

            localWriter.CloseObject();

            // Returns true in every case.
            return true;
        }

        /// <summary>
        /// Reading gives the running count; assigning adds to it, so FoundIssues = 1 raises the
        /// count by one rather than setting it to one.
        /// </summary>
        public override int FoundIssues
        {
            get { return HolidaySchedule.issueCount; }
            set
            {
                HolidaySchedule.issueCount += value;
            }
        }
    }
}
