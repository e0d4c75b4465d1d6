/*
 * Reads one OSS block's rows into a schedule value when constructed, then turns it into migration
 * output, an XML digital schedule and an HTML report. The constructor fills the OssSchedule struct
 * by looking up each row by its NW8Name and taking IntValue or StrValue. Every later method reads
 * that struct, ScheduleName and the inherited LocData tables. Migrate runs CreateDpt before
 * CreateNSPSchedule, so the block's A_REF and D_REF rows in LocData are rewritten to point at the
 * schedule first. A holiday reference of "ON", "HOLI:..." or "CALEN:..." decides whether weekday
 * times are written, replaced by holiday times, or followed by holiday or calendar exceptions.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// This class provides a means to retrieve information from a defined NW8000 Oss block
    /// </summary>
    class NW8000ScheduleOss : NW8000Schedules
    {
        #region Private Members

        /// <summary>
        /// Backing field for ScheduleName; the constructor fills it from the table name.
        /// </summary>
        private string myTableName;

        /// <summary>
        /// Holds the writer passed to CreateNSPScheduleXML, and stays null until that method has
        /// run.
        /// </summary>
        private NW8000XmlWriter localWriter = null;

        /// <summary>
        /// Row keys in the exact order defineOss fills the struct fields and FullReport indexes
        /// them. Sixteen are time values read from IntValue; the seventeenth, HOSCH, is the holiday
        /// reference read from StrValue.
        /// </summary>
        private string[] selectItems = new string[] { "OCCMO","VACMO","OCCTU","VACTU","OCCWE","VACWE","OCCTH","VACTH",
                                                      "OCCFR","VACFR","OCCSA","VACSA","OCCSU","VACSU","OCCHO","VACHO",
                                                      "HOSCH"};
        /// <summary>
        /// Display labels kept parallel to selectItems by index. FullReport uses only the first
        /// sixteen.
        /// </summary>
        public string[] NSPNames = new string[] {"Occupied Monday", "Unoccupied Monday", "Occupied Tuesday",
                                                 "Unoccupied Tuesday", "Occupied Wednesday", "Unoccupied Wednesday",
                                                 "Occupied Thursday", "Unoccupied Thursday", "Occupied Friday",
                                                 "Unoccupied Friday", "Occupied Saturday", "Unoccupied Saturday",
                                                 "Occupied Sunday", "Unoccupied Sunday", "Occupied Holiday",
                                                 "Unoccupied Holiday", "Holiday Schedule"};
        #endregion

        #region Public Members

        /// <summary>
        /// A struct held in a field, so the assignments in this class change its fields in place.
        /// </summary>
        public ossType OssSchedule;

        #endregion
        /// <summary>
        /// One block's settings: an occupied and a vacancy time for each weekday and for holidays,
        /// plus the holiday reference text.
        /// </summary>
        public struct ossType
        {
            public Int16 OccupiedTimeMonday;
            public Int16 VacancyTimeMonday;
            public Int16 OccupiedTimeTuesday;
            public Int16 VacancyTimeTuesday;
            public Int16 OccupiedTimeWednesday;
            public Int16 VacancyTimeWednesday;
            public Int16 OccupiedTimeThursday;
            public Int16 VacancyTimeThursday;
            public Int16 OccupiedTimeFriday;
            public Int16 VacancyTimeFriday;
            public Int16 OccupiedTimeSaturday;
            public Int16 VacancyTimeSaturday;
            public Int16 OccupiedTimeSunday;
            public Int16 VacancyTimeSunday;
            public Int16 OccupiedTimeHoliday;
            public Int16 VacancyTimeHoliday;
            /// <summary>
            /// Either "ON", which applies the holiday times to all seven days, or a reference such
            /// as "HOLI:name" or "CALEN:name" with optional "/"-separated parts after it.
            /// </summary>
            public string HolidaySchedule;

            /// <summary>
            /// Set at the end of defineOss and exposed through ScheduleFoundLinks.
            /// </summary>
            public bool foundLinks;

            /// <summary>
            /// Starts at zero in the constructor and only grows through the FoundIssues setter.
            /// </summary>
            public int issueCount;
        }

        /// <summary>
        /// Needs a table holding a row for every key in selectItems. The table name becomes the
        /// schedule name, and the report methods later split that name on ':' and expect at least
        /// two parts.
        /// </summary>
        public NW8000ScheduleOss(DataTable inTable)
        {
            ScheduleName = inTable.TableName;
            OssSchedule.issueCount = 0;
            // Throws if any key has no row, because defineOss reads element zero of each lookup.
            defineOss(inTable, inTable.Select());
        }


        #region Virtual Methods Implementation        
        /// <summary>
        /// This is a virtual function which creates a NSP schedules.
        /// </summary>
        public override DataTable CreateNSPSchedule()
        {

            // Builds the NSP table through the shared base helper, tagged as an Oss block.
            return CreateDigitalSchedule(this, BlockType.Oss);
        }
        /// <summary>
        /// This is a virtual function which creates a DPT schedules.
        /// </summary>
        public override DataTable CreateDpt()
        {
            // Rewrites the block's reference rows in LocData before the base DPT is built. Migrate
            // depends on this call running ahead of CreateNSPSchedule.
            ModifyBaseOss();

            return base.CreateDpt();
        }
        /// <summary>
        /// This is a virtual function which creates SELECTAV schedules.
        /// </summary>
        public override DataTable CreateSelectAV()
        {
            // No OSS-specific change; the base result is returned as is.
            return base.CreateSelectAV();
        }
        /// <summary>
        /// This is a virtual function which creates SELECTDV schedules.
        /// </summary>
        public override Collection<DataTable> CreateSelectDV()
        {
            return base.CreateSelectDV();
        }        
        
        public override bool CreateNSPScheduleXML(NW8000XmlWriter writer)
        {
            // Kept in the field as well as used through the parameter below.
            localWriter = writer;

            // Opens the schedule object named "Schedule:" plus the cleaned schedule name. Every
            // day and exception entry below is written inside it until CloseObject.
            localWriter.CreateObjectWithOIAttribute(string.Format("schedule.{0}", "NSPDigitalSchedule"),
                                                     string.Format("Schedule:{0}", NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName)),
                                                     string.Format("Generated Schedule"),
                                                     string.Format("Schedule.gif"),
                                                     string.Format("400"));

            //no holidays on this day
            if (string.IsNullOrEmpty(OssSchedule.HolidaySchedule) ||
                string.Compare(OssSchedule.HolidaySchedule, "ON",
                               true, System.Globalization.CultureInfo.CurrentCulture) != 0)
            {
                // Weekday entries are written unless the holiday reference equals "ON" ignoring
                // case. Day numbers run 1 for Monday to 7 for Sunday. With "ON", these are skipped
                // and CreateTheExtendSchedule writes the holiday times for all seven days instead.
                // Lowercase "on" also skips them but matches no case there, so no days are
                // written. A value such as "HOLI:X" gets the weekdays here and then its
                // exceptions.
                CreateDay(OssSchedule.OccupiedTimeMonday, OssSchedule.VacancyTimeMonday, "1", null, 1);

                CreateDay(OssSchedule.OccupiedTimeTuesday, OssSchedule.VacancyTimeTuesday, "1", null, 2);

                CreateDay(OssSchedule.OccupiedTimeWednesday, OssSchedule.VacancyTimeWednesday, "1", null, 3);

                CreateDay(OssSchedule.OccupiedTimeThursday, OssSchedule.VacancyTimeThursday, "1", null, 4);

                CreateDay(OssSchedule.OccupiedTimeFriday, OssSchedule.VacancyTimeFriday, "1", null, 5);

                CreateDay(OssSchedule.OccupiedTimeSaturday, OssSchedule.VacancyTimeSaturday, "1", null, 6);

                CreateDay(OssSchedule.OccupiedTimeSunday, OssSchedule.VacancyTimeSunday, "1", null, 7);
            }
            //has holidays on this schedule
            if (!string.IsNullOrEmpty(OssSchedule.HolidaySchedule))
            {
                // Any non-empty value goes here. Only values starting "ON", "On", "HOLI" or "CALEN"
                // produce output; anything else writes nothing.
                CreateTheExtendSchedule(OssSchedule.HolidaySchedule, writer);
            }
            // Closes the object opened above, after any holiday entries.
            localWriter.CloseObject();

            // Reports success unconditionally.
            return true;
        }

        /// <summary>
        /// THis method reports on the full setup of the OSS
        /// This content when added to the base report will
        /// provide good documentation of the requested setup.
        /// </summary>        
        public override bool FullReport(NW8000HTMLFile reporter)
        {
            // Eleven slots hold the ':'-split schedule name. Only the first five are passed to
            // InsertCols, and a name with more than eleven parts would overflow the copy loop.
            string[] parameter = new string[11];
            string[] localValue = ScheduleName.Split(":".ToCharArray());

            for (int i = 0; i < localValue.Length; i++)
            {
                // For a name "A:B", slot 0 gets "A" and slot 1 gets "B"; slots 2 and 3 are then
                // overwritten below.
                parameter[i] = localValue[i];
            }
            parameter[2] = "Schedule:" + ScheduleName;
            parameter[3] = "Digital Schedule";

            //place report on Web Page
            reporter.CreateTableDark();
            reporter.NewRow();
            reporter.InsertColumnBlank();
            // add header
            BuildNW8TopRow(parameter, ScheduleName);
            // Opens the gray table that holds the value rows; it is closed after the holiday rows.
            reporter.CreateTableGray(ScheduleHeader, 5);

            //report the OSS values..
            for (int j = 0; j < 16; j++)
            {
                // Sixteen rows are written: HOSCH at index 16 is text, and its detail is reported
                // separately below.
                parameter[0] = selectItems[j];
                parameter[2] = NSPNames[j];
                // Clears the columns that CalculateTime fills, so no value carries over from the
                // previous row.
                parameter[4] = parameter[1] = parameter[3] = "";

                try
                {
                    // Case j selects the struct field matching selectItems[j]; the Int16 value is
                    // widened to Int32 for CalculateTime.
                    switch (j)
                    {
                        case 0:
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeMonday, true);
                            break;
                        case 1:
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeMonday, true);
                            break;
                        case 2:
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeTuesday, true);
                            break;
                        case 3:
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeTuesday, true);
                            break;
                        case 4:
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeWednesday, true);
                            break;
                        case 5:
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeWednesday, true);
                            break;
                        case 6:
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeThursday, true);
                            break;
                        case 7:
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeThursday, true);
                            break;
                        case 8:
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeFriday, true);
                            break;
                        case 9:
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeFriday, true);
                            break;
                        case (10):
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeSaturday, true);
                            break;
                        case (11):
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeSaturday, true);
                            break;
                        case (12):
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeSunday, true);
                            break;
                        case (13):
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeSunday, true);
                            break;
                        case (14):
                            CalculateTime(parameter, (Int32)OssSchedule.OccupiedTimeHoliday, true);
                            break;
                        case (15):
                            CalculateTime(parameter, (Int32)OssSchedule.VacancyTimeHoliday, true);
                            break;
                    }
                    reporter.NewRow();
                    // Writes five columns: key, raw value, label, converted value and note.
                    reporter.InsertCols(parameter, 5, ColumnWidth);
                    reporter.CloseRow();
                }
                catch (Exception e)
                {
                    // A failure before NewRow skips only that row; the error goes to the report
                    // file and the loop continues with the next key.
                    NW8000Process.WriteLineToReportFile(">>> NW8000ScheduleOss.cs FullReport failed while processing:");
                    NW8000Process.WriteLineToReportFile(this.ScheduleName);
                    NW8000Process.WriteLineToReportFile("With the error:");
                    NW8000Process.WriteLineToReportFile(e.Message);
                }
            }

            // add holiday schedule in column data areas only if we use an extended schedule.
            if (OssSchedule.HolidaySchedule.StartsWith("HOLI") || OssSchedule.HolidaySchedule.StartsWith("CALEN"))
            {
                // Only HOLI and CALEN references get detail rows; "ON" is already shown by the two
                // holiday time rows.
                ProcessTheExtendSchedule(OssSchedule.HolidaySchedule, reporter);
            }

            // Closes the gray value table before the raw block table is appended.
            reporter.CloseTable();  // end gray table


            // Appends the original block's table from LocData, matched by exact name.
            ReportOssObject(reporter);      // generate report of original Block.

            reporter.CloseTable();  //end grey table switch... 
            // These closes, together with the column, row and final table closes below, balance
            // the dark table, blank column and row opened at the top.
            reporter.CloseTable();  // end dark table

            reporter.CloseColumnBlank();
            reporter.CloseRow();

            reporter.CloseTable(); //end full table

            // Returns false whatever was written.
            return false;
        }


        public override string Links()
        {
            // The OSS block supplies no link text.
            return null;
        }

        public override string ScheduleName
        {
            get { return myTableName; }
            set { this.myTableName = value; }
        }
        #endregion

        private void ReportOssObject(NW8000HTMLFile reporter)
        {
            // Only the first table whose name equals ScheduleName is reported; if none matches,
            // nothing is written.
            foreach (DataTable locTable in LocData)
            {
                if (locTable.TableName.Equals(ScheduleName))
                {
                    BuildReportTable(locTable, reporter);
                    return;
                }
            }
        }

        public override void ReportDptObject(NW8000HTMLFile reporter)
        {
            // Needs at least two ':' parts. Matching is by substring, so the first table in
            // LocData order whose name contains "DPT" and both parts is used.
            string[] idx = ScheduleName.Split(":".ToCharArray());

            foreach (DataTable td in LocData)
            {
                if (td.TableName.Contains("DPT") && td.TableName.Contains(idx[0]) && td.TableName.Contains(idx[1]))
                {
                    BuildReportTable(td, reporter);
                    return;
                }
            }
        }

        public override void ReportSlectAvObject(NW8000HTMLFile reporter)
        {
            // Same matching as ReportDptObject, but on tables whose name contains "SLECT".
            string[] idx = ScheduleName.Split(":".ToCharArray());

            foreach (DataTable td in LocData)
            {
                if (td.TableName.Contains("SLECT") && td.TableName.Contains(idx[0]) && td.TableName.Contains(idx[1]))
                {
                    BuildReportTable(td, reporter);
                    return;
                }
            }
        }

        public override bool ScheduleFoundLinks
        {
            // Reads and writes the flag inside the shared struct.
            get { return OssSchedule.foundLinks; }
            set { OssSchedule.foundLinks = value; }
        }

        #region Local Functions



        /// <summary>
        /// The following method will update an OSSnn base tabele
        /// for DPT and SELA.
        /// It will modify both the A_REF and D_REF to the correct
        /// Oss being a Schedule.
        /// </summary>
        private void ModifyBaseOss()
        {
            // Every table named ScheduleName is processed, since the loop does not stop at the
            // first match. Each one needs at least one row, or Rows[0] throws.
            foreach (DataTable osst in LocData)
            {
                if (osst.TableName.Equals(ScheduleName))
                {
                    //indicate that this row was modified.
                    osst.Rows[0]["Converted"] = true;

                    // Only reference rows are rewritten; other rows of the block keep their
                    // values.
                    DataRow[] osstRow = osst.Select("VType = 'A_REF' OR VType = 'D_REF'");

                    // For a cleaned name "X", A_REF becomes
                    // "Schedules/Schedule:X/TimeToNextTransition" and D_REF becomes
                    // "Schedules/Schedule:X/Value".
                    String name = NW8000BlockVariable.NW8CheckBadCharacter(ScheduleName);

                    foreach (DataRow ndr in osstRow)
                    {
                        switch ((string)ndr["VType"])
                        {
                            case "A_REF":
                                ndr["StrValue"] = string.Format("Schedules/Schedule:{0}/TimeToNextTransition", name);
                                break;
                            case "D_REF":
                                ndr["StrValue"] = string.Format("Schedules/Schedule:{0}/Value", name);
                                break;
                        }
                        // AcceptChanges commits every pending edit in the table, including the
                        // Converted flag set above.
                        osst.AcceptChanges();   // Always accept changes after modifications                        
                    }
                }
            }
        }

        private void CreateTheExtendSchedule(string p, NW8000XmlWriter writer)
        {
            // Only the part before the first '/' is used. "HOLI:S/a/b" gives "HOLI:S", and its
            // keyword "HOLI" picks the case.
            string[] locvar = p.Split("/".ToCharArray());

            string[] localsplit = locvar[0].Split(":".ToCharArray());

            switch (localsplit[0])
            {
                // Matching here is case-sensitive: only "ON" and "On" write the holiday times for
                // days 1 to 7.
                case "ON":
                case "On":      //this is "ON" HOLI:SCHED:+/test1:+/test2
                    for (int i = 0; i <= 6; i++)
                    {
                        CreateDay(this.OssSchedule.OccupiedTimeHoliday, this.OssSchedule.VacancyTimeHoliday, "1", null, i + 1);
                    }
                    break;
                case "HOLI":
                    // Looks up the holiday block by its full "HOLI:name" key. A null result writes
                    // nothing, and a schedule of another type makes the cast throw.
                    NW8000ScheduleHoliday lochol = (NW8000ScheduleHoliday)RequestSchedule(locvar[0]);
                    if (lochol != null)
                    {
                        for (int r = 0; r < lochol.NumberOfHolidays; r++)
                        {
                            // Writes one exception per holiday, indexed from zero, each using the
                            // block's holiday times and the shared change time.
                            CreateHolidayScheduleExceptions((UInt16)lochol.HolidayStartDate(r),
                                                            (UInt16)lochol.HolidayDuration(r),
                                                            (UInt16)OssSchedule.OccupiedTimeHoliday,
                                                            (UInt16)OssSchedule.VacancyTimeHoliday,
                                                            (UInt16)lochol.HolidayChangeTime,
                                                            lochol.ScheduleName);
                        }
                    }
                    break;
                case "CALEN":
                    NW8000ScheduleCalen locCal = (NW8000ScheduleCalen)RequestSchedule(locvar[0]);
                    if (locCal != null)
                    {
                        // Writes a single exception spanning the on and off dates and times; the
                        // mode flag is true only when CalendarModeIndex is 1.
                        CreateCalenScheduleExceptions((int)locCal.CalendarOnDate,
                                                      (int)locCal.CalendarOffDate,
                                                      (int)OssSchedule.OccupiedTimeHoliday,
                                                      (int)OssSchedule.VacancyTimeHoliday,
                                                      (int)locCal.CalendarOnTime,
                                                      (int)locCal.CalendarOffTime,
                                                      (locCal.CalendarModeIndex == 1),
                                                      locCal.ScheduleName);
                    }
                    break;

            }

            return;
        }
        #endregion

        /// <summary>
        /// The collection initializer adds its items in order, so the DPT table is always built
        /// before the NSP schedule.
        /// </summary>
        public override Collection<DataTable> Migrate()
        {
            return new Collection<DataTable> { CreateDpt(), CreateNSPSchedule() };
        }

        public override void ProcessTheExtendSchedule(string tableName, NW8000HTMLFile reporter)
        {
            string[] parameter = new string[5];

            // Splits on both ':' and '/': "HOLI:S/x" gives "HOLI", "S", "x". The schedule is then
            // looked up as "HOLI:S", so at least two parts are required.
            string[] locvar = tableName.Split(":/".ToCharArray());
            NW8000Schedules masterSchedule = RequestSchedule(locvar[0] + ":" + locvar[1]);

            parameter[0] = locvar[0];
            parameter[1] = locvar[1];
            parameter[4] = "Holiday/Calendar and Oss schedules combined.";
            parameter[2] = parameter[3] = "";

            // The bold header row shows the type, the name and the combined-schedule note.
            reporter.NewRow();
            reporter.InsertColsBold(parameter, 5, ColumnWidth);
            reporter.CloseRow();

            // Detail rows carry no note.
            parameter[4] = "";
            if(locvar[0] == "HOLI")
            {
                // Cast to the holiday type on the strength of the "HOLI" prefix; a null lookup
                // result makes the property reads below throw.
                NW8000ScheduleHoliday holiday = (NW8000ScheduleHoliday)masterSchedule;
                int numOfHols = holiday.NumberOfHolidays;
                var changeTime = holiday.HolidayChangeTime;

                // First writes the change-time row, then two rows per holiday.
                parameter[0] = "CHTIM";
                CalculateTime(parameter, changeTime, true);
                parameter[2] = "Holiday Start Time";

                reporter.NewRow();
                reporter.InsertCols(parameter, 5, ColumnWidth);
                reporter.CloseRow();

                for (int i = 0; i < numOfHols; i++)
                {
                    // Holiday i produces key SDA(i+1) with its start date, then DUR(i+1) with its
                    // computed end date; i = 0 gives SDA1 and DUR1.
                    parameter[0] = string.Format("SDA{0}", i + 1);
                    CalculateDate(parameter, (Int32)holiday.HolidayStartDate(i), true);
                    parameter[4] = "";
                    parameter[2] = "Holiday Start Date";

                    reporter.NewRow();
                    reporter.InsertCols(parameter, 5, ColumnWidth);
                    reporter.CloseRow();

                    parameter[0] = string.Format("DUR{0}", i + 1);
                    CalculateEndDate(parameter, (Int32)holiday.HolidayStartDate(i), (Int32)holiday.HolidayDuration(i));
                    parameter[4] = "";
                    // Column 1 is overwritten with the raw duration after CalculateEndDate has
                    // filled the columns.
                    parameter[1] = string.Format("{0}", holiday.HolidayDuration(i));
                    parameter[2] = "Holiday End Date";

                    reporter.NewRow();
                    reporter.InsertCols(parameter, 5, ColumnWidth);
                    reporter.CloseRow();
                }
            }
            else if (locvar[0] == "CALEN")
            {
                NW8000ScheduleCalen calendar = (NW8000ScheduleCalen)masterSchedule;

                // Writes five fixed rows in order: mode, start date, start time, end date, end
                // time.
                for (int i = 0; i < 5; i++)
                {
                    switch (i)
                    {
                        case 0:
                            parameter[0] = "MODE";
                            parameter[1] = string.Format("{0}", calendar.CalendarModeIndex);
                            parameter[2] = "Calendar Mode";
                            // Column 1 holds the raw mode index and column 3 its text.
                            parameter[3] = calendar.CalendarMode;
                            break;
                        case 1:
                            parameter[0] = "ONDAT";
                            CalculateDate(parameter, (Int32)calendar.CalendarOnDate, true);
                            parameter[2] = "Start Date";
                            break;
                        case 2:
                            parameter[0] = "ONTIM";
                            CalculateTime(parameter, (Int32)calendar.CalendarOnTime, true);
                            parameter[2] = "Start Time";
                            break;
                        case 3:
                            parameter[0] = "OFDAT";
                            CalculateDate(parameter, (Int32)calendar.CalendarOffDate, true);
                            parameter[2] = "End Date";
                            break;
                        case 4:
                            parameter[0] = "OFTIM";
                            CalculateTime(parameter, (Int32)calendar.CalendarOffTime, true);
                            parameter[2] = "End Time";
                            break;
                    }
                    reporter.NewRow();
                    reporter.InsertCols(parameter, 5, ColumnWidth);
                    reporter.CloseRow();
                }
            }
        }

        public override int FoundIssues
        {
            // The total accumulated since construction.
            get { return OssSchedule.issueCount; }
            // Assignment adds rather than replaces: setting 2 twice leaves a count of 4.
            set { OssSchedule.issueCount += value; }
        }




        /// <summary>
        /// Fills the struct in selectItems order, with the post-increment keeping index and field
        /// aligned. Each key must match at least one row, and the first match is used. Unboxing
        /// IntValue requires it to hold an Int32, which is then narrowed to Int16.
        /// </summary>
        private void defineOss(DataTable Oss, DataRow[] schedule)
        {
            int i = 0;
            DataRow[] dr = null;

            // The key is placed in quotes inside a DataTable filter expression.
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeMonday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeMonday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeTuesday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeTuesday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeWednesday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeWednesday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeThursday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeThursday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeFriday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeFriday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeSaturday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeSaturday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeSunday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeSunday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.OccupiedTimeHoliday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            OssSchedule.VacancyTimeHoliday = (Int16)(Int32)dr[0]["IntValue"];
            dr = Oss.Select(string.Format("NW8Name = '{0}'", selectItems[i++]));
            // The holiday reference comes from StrValue rather than IntValue; a DBNull there makes
            // the string cast throw.
            OssSchedule.HolidaySchedule = (string)dr[0]["StrValue"];

            // Setting this flag marks the block as defined once every value has been read.
            this.ScheduleFoundLinks = true;
        }

    }
}
