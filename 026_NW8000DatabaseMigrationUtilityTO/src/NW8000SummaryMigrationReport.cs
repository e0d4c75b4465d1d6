/*
 * Builds an HTML summary of a NETWORK 8000 to StruxureWare migration from a collection of block
 * tables. Row 0 of each table holds the block-level flags (Migrate, Converted, Schedule, Issues)
 * and the names shown in the report, and further rows may carry an IssueNumber. CreateReport opens
 * the output file, writes a header, then four summary counts that link to anchors, then four
 * detail tables, and closes the file. Counts and tables sort blocks with row-0 flag tests, except
 * the with-issues count, which scans each block's issue rows and fills the per-category counter
 * fields as a side effect. Poll and schedule totals are taken from NW8000Process when its Poll or
 * Schedule member is set.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion {
    class NW8000SummaryMigrationReport {

        /// <summary>
        /// Every write goes through this one writer. CreateReport opens it before any heading is
        /// written and closes it after the last table.
        /// </summary>
        readonly NW8000HTMLFile OutFile = new NW8000HTMLFile();

        /// <summary>
        /// Passed to every InsertCols call, one width for each of the two header columns the tables
        /// declare.
        /// </summary>
        readonly int[] ColWidth = { 200, 350 };
        /// <summary>
        /// Set from the header's block count, not from the number of tables in Blocks.
        /// </summary>
        int BlockCount = 0;
        /// <summary>
        /// Issue tallies from here down are filled by BlocksMigratedWithIssues and its helpers.
        /// Nothing in this class resets them, so a second CreateReport on the same instance adds to
        /// the totals of the first.
        /// </summary>
        int NotSupportedObjects = 0;
        int TrendIssues = 0;
        int ScheduleIssues = 0;
        /// <summary>
        /// Stays 0 unless NW8000Process.Poll is set when BlocksMigratedWithIssues runs.
        /// </summary>
        int pollIssues;
        int AsdAddressIssues = 0;
        int LinkErrorCount = 0;
        int UnitsErrorCount = 0;
        int DefaultErrorCount = 0;
        int BlocksWithNoLinks = 0;
        /// <summary>
        /// Compared with a block's NW8Type: ignoring case in IsScheduleType, case-sensitively in
        /// CheckScheduleType.
        /// </summary>
        readonly string[] scheduleTypes = {"CALEN", "DAILY", "OSS", "HOLI", "WEEK"};

        const string NotMigrated = "The following table list the blocks that were not migrated.";
        const string Migrated = "The following table lists the blocks that were migrated to StruxureWare objects.";
        const string Converted = "The following table lists the blocks that were converted to StruxureWare objects.";
        const string Issues = "The following table list the blocks that were migrated to StruxureWare objects, however, there were some issues with the migration.  Converted objects with issues will be displayed as converted.";

        #region Header Information

        /// <summary>
        /// Writes the user information, the network path, the current time, the conversion version
        /// and the block total from the header object, in that order.
        /// </summary>
        private void PrintHeader(int BlockCount, Collection<DataTable> Blocks, NW8000HeaderInformation header)
        {
            
            OutFile.WriteHeading1(header.gUserInformation);
            OutFile.WriteHeading2("NET" + header.GetHost + ":TORRIDOR" + header.GetTORRIDOR + ":Local");

            // The "F" specifier uses the current culture's full date and long time pattern.
            OutFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "{0:F}", DateTime.Now));
            OutFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "Conversion created using version: {0}", header.GetTransitionVersion())); 
            OutFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "Total Blocks = {0}", BlockCount));

        }
        #endregion


        #region Summary

        /// <summary>
        /// FailedBlockCount applies the same row-0 test that CreateNotMigrated uses to fill its
        /// table, and the link jumps to that table's anchor.
        /// </summary>
        private void FailedMigration(Collection<DataTable> Blocks)
        {

            string line;
            int bcount = FailedBlockCount(Blocks);
            line = string.Format(CultureInfo.CurrentCulture, "<A href=\"#NotConvert\">Blocks Not Migrated or Converted = {0}</A>", bcount);
            OutFile.WriteHeading4(line);

        }

        private void ConvertedBlockCount(Collection<DataTable> Blocks)
        {
            string line;
            int bcount = ConvertedBlocksCount(Blocks);
            line = string.Format(CultureInfo.CurrentCulture, "<A href=\"#Converted\">Blocks Converted = {0}</A>", bcount);
            OutFile.WriteHeading4(line);

        }
        /// <summary>
        /// Writes the with-issues count and then one indented line per issue category from the
        /// counter fields.
        /// </summary>
        private void MigratedWithIssues(Collection<DataTable> Blocks)
        {
            string line;
            // This call must come before the lines below, because it is what fills the counters
            // they print. With it moved after them, every category would show its earlier value, 0
            // on a first run.
            int bcount = BlocksMigratedWithIssues(Blocks);
            line = string.Format(CultureInfo.CurrentCulture, "<A href=\"#Issues\">Blocks Migrated With Issues = {0}</A>", bcount);
            
            OutFile.WriteHeading4(line);
            OutFile.WriteHeading4("Issues:");
                       
            line = string.Format(CultureInfo.CurrentCulture, "Block types not supported = {0}", NotSupportedObjects);
            OutFile.WriteIndentLabel(line);

            line = string.Format(CultureInfo.CurrentCulture, "Links not found = {0}", LinkErrorCount);
            OutFile.WriteIndentLabel(line);

            line = string.Format(CultureInfo.CurrentCulture, "Units not migrated = {0}", UnitsErrorCount);
            OutFile.WriteIndentLabel(line);

            line = string.Format(CultureInfo.CurrentCulture, "Setpoint outside defined Limits = {0}", DefaultErrorCount);
            OutFile.WriteIndentLabel(line);
            
            line = string.Format(CultureInfo.CurrentCulture, "Trend object issues = {0}", TrendIssues);
            OutFile.WriteIndentLabel(line);

            line = string.Format(CultureInfo.CurrentCulture, "Schedule object issues = {0}", ScheduleIssues);
            OutFile.WriteIndentLabel(line);

            line = string.Format(CultureInfo.CurrentCulture, "Poll object issues = {0}", pollIssues);
            OutFile.WriteIndentLabel(line);

            line = string.Format(CultureInfo.CurrentCulture, "ASD Network items with address issues = {0}", AsdAddressIssues);
            OutFile.WriteIndentLabel(line);
        }

        private void MigratedCompletely(Collection<DataTable> Blocks)
        {
            string line;
            int bcount = BlocksMigratedNoIssues(Blocks);
            line = string.Format(CultureInfo.CurrentCulture, "<A href=\"#Migrated\">Blocks Migrated With No Issues = {0}</A>", bcount);

            OutFile.WriteHeading4(line);
        }
        #endregion

        /// <summary>
        /// The four summary lines come first in the page and the four detail tables after them,
        /// each table opened by a paragraph, a heading holding an anchor, and a label.
        /// </summary>
        public void CreateReport(Collection<DataTable> Blocks, NW8000HeaderInformation header, string fileName)
        {
            
            OutFile.CreateFile(fileName);
            BlockCount = header.GetBlockCount;

            PrintHeader(BlockCount, Blocks, header);

            // The summary order differs from the table order. MigratedWithIssues runs last among
            // the counts, but the table methods do not read the counters, so this order has no
            // effect on them.
            MigratedCompletely(Blocks);
            ConvertedBlockCount(Blocks);
            FailedMigration(Blocks);
            MigratedWithIssues(Blocks);

            CreateNotMigrated(Blocks);
            CreateConverted(Blocks);
            CreateMigratedWithIssues(Blocks);
            CreateMigrated(Blocks);

            OutFile.CloseFile();

          
        }


        /// <summary>
        /// Lists blocks whose row 0 has Migrate false, Converted false or null, and Schedule false
        /// or null. Tables with no rows are skipped.
        /// </summary>
        private void CreateNotMigrated(Collection<DataTable> Blocks)
        {

            OutFile.NewParagraph();

            OutFile.WriteHeading2("<A name=\"NotConvert\">NETWORK 8000 Blocks Not Migrated or Converted</A>");
            OutFile.WriteLabel(NotMigrated);
   
            string[] header = {"Blocks Not Migrated", "Display Name"};
            string[] cols = new string[2];
            bool First = true;
            bool ModFlag = false;
            foreach (DataTable BlockTable in Blocks)
            {
                if (BlockTable.Rows.Count > 0)
                {
                    if (!(bool) BlockTable.Rows[0]["Migrate"])
                    {
                        // A null Converted or Schedule cell counts as false, so such a block still
                        // lands in this list.
                        if (DBNull.Value.Equals(BlockTable.Rows[0]["Converted"]) || !((bool)BlockTable.Rows[0]["Converted"]))
                        {
                            if (DBNull.Value.Equals(BlockTable.Rows[0]["Schedule"]) || !((bool)BlockTable.Rows[0]["Schedule"]))
                            {
                                // The gray table is opened only when the first matching block
                                // appears. ModFlag records that, so CloseTable is paired with
                                // exactly one open.
                                if (First)
                                {
                                    OutFile.CreateNarrowTableGray(header, 1);
                                    First = false;
                                    ModFlag = true;
                                }
                                // Only the first column is filled, as type and name joined by a
                                // colon, for example "AI" and "ZONE1" give "AI:ZONE1".
                                cols[0] = (string)BlockTable.Rows[0]["NSPType"] + ":" +  (string)BlockTable.Rows[0]["NSPName"];
                                OutFile.NewRow();
                                OutFile.InsertCols(cols, 1, ColWidth);
                                OutFile.CloseRow();
                            }
                        }
                    }
                }
            }
            // With no matching block no table was opened, so a sentence is written in place of a
            // close.
            if (ModFlag)
            {
                OutFile.CloseTable();
            }
            else
            {
                OutFile.WriteHeading4("All blocks were migrated or converted to StruxureWare objects.");
            }
        }

        /// <summary>
        /// Lists converted blocks with the same test ConvertedBlocksCount uses for the summary
        /// count.
        /// </summary>
        private void CreateConverted(Collection<DataTable> Blocks)
        {

            OutFile.NewParagraph();

            OutFile.WriteHeading2("<A name=\"Converted\">NETWORK 8000 Blocks Converted to StruxureWare Objects</A>");
            OutFile.WriteLabel(Converted);
 
            string[] header = {"Converted Object", "Display Name"};
            string[] cols = new string[2];
            bool First = true;
            bool ModFlag = false;
            foreach (DataTable BlockTable in Blocks)
            {
                if (BlockTable.Rows.Count > 0)
                {
                    // A block qualifies if it is converted and either not migrated, of NW8 type
                    // "OSS", or of an NSP type starting with "TREND" (case-sensitive). It also
                    // qualifies if its Schedule flag is true. Either way its NSP type must not
                    // start with "NSP" in any case. Example: Converted true, Migrate true, NW8Type
                    // "OSS", NSPType "AI" qualifies. The same block with NW8Type "AI" does not.
                    if (((bool)BlockTable.Rows[0]["Converted"] && ((!(bool) BlockTable.Rows[0]["Migrate"])
                         || ((string) BlockTable.Rows[0]["NW8Type"]).Equals("OSS")
                         || ((string) BlockTable.Rows[0]["NSPType"]).StartsWith("TREND", false, CultureInfo.CurrentCulture)) &&
                         !((string) BlockTable.Rows[0]["NSPType"]).StartsWith("NSP", true, CultureInfo.CurrentCulture)) ||
                          (!DBNull.Value.Equals(BlockTable.Rows[0]["Schedule"]) &&
                        (bool) BlockTable.Rows[0]["Schedule"] && !((string)BlockTable.Rows[0]["NSPType"]).StartsWith("NSP", true, CultureInfo.CurrentCulture)))
                    {
                        if (First)
                        {
                            OutFile.CreateNarrowTableGray(header, 1);
                            First = false;
                            ModFlag = true;
                        }
                        cols[0] = (string) BlockTable.Rows[0]["NSPType"] + ":" + (string) BlockTable.Rows[0]["NSPName"];
                        OutFile.NewRow();
                        OutFile.InsertCols(cols, 1, ColWidth);
                        OutFile.CloseRow();
                     }                    
                }
            }
            if (ModFlag)
            {
                OutFile.CloseTable();
            }
            else
            {
                OutFile.WriteHeading4("There were no blocks found requiring conversion.");
            }
        }

        /// <summary>
        /// Lists blocks that are migrated, not converted, and have row 0's Issues flag set. The
        /// summary count comes instead from the issue-row scan in BlocksMigratedWithIssues, so the
        /// two need not match.
        /// </summary>
        private void CreateMigratedWithIssues(Collection<DataTable> Blocks)
        {
            OutFile.NewParagraph();

            OutFile.WriteHeading2("<A name=\"IMigrated\">NETWORK 8000 Blocks Migrated With Issues</A>");
            OutFile.WriteLabel(Issues);

            string[] header = { "Objects Migrated With Issues", "Display Name" };
            string[] cols = new string[2];
            bool First = true;
            bool ModFlag = false;
            foreach (DataTable BlockTable in Blocks)
            {
                if (BlockTable.Rows.Count > 0)
                {
                    // Converted is cast directly here, unlike the DBNull check in
                    // CreateNotMigrated, so this test needs a non-null Converted on row 0.
                    if ((bool)BlockTable.Rows[0]["Migrate"] && (bool)BlockTable.Rows[0]["Issues"] &&
                        !(bool)BlockTable.Rows[0]["Converted"])
                    {
                        if (First)
                        {
                            OutFile.CreateNarrowTableGray(header, 1);
                            First = false;
                            ModFlag = true;
                        }
                        cols[0] = (string) BlockTable.Rows[0]["NSPType"] + ":" + (string) BlockTable.Rows[0]["NSPName"];
                        OutFile.NewRow();
                        OutFile.InsertCols(cols, 1, ColWidth);
                        OutFile.CloseRow();
                    }
                }
            }
            if (ModFlag)
            {
                OutFile.CloseTable();
            }
            else
            {
                OutFile.WriteHeading4("There were no blocks migrated with issues.");
            }
        }

        /// <summary>
        /// Complement of the with-issues list. Migrated, not converted blocks whose row-0 Issues
        /// flag is false end up here.
        /// </summary>
        private void CreateMigrated(Collection<DataTable> Blocks)
        {
            OutFile.NewParagraph();

            OutFile.WriteHeading2("<A name=\"Migrated\">NETWORK 8000 Blocks Migrated</A>");
            OutFile.WriteLabel(Migrated);
  
            string[] header = {"Object Migrated", "Display Name"};
            string[] cols = new string[2];
            bool First = true;
            bool ModFlag = false;
            foreach (DataTable BlockTable in Blocks)
            {
                if (BlockTable.Rows.Count > 0)
                {
                    if ((bool)BlockTable.Rows[0]["Migrate"] && !(bool)BlockTable.Rows[0]["Issues"] &&
                        !(bool)BlockTable.Rows[0]["Converted"])
                    {
                        if (First)
                        {
                            OutFile.CreateNarrowTableGray(header, 1);
                            First = false;
                            ModFlag = true;
                        }
                        cols[0] = (string) BlockTable.Rows[0]["NSPType"] + ":" + (string) BlockTable.Rows[0]["NSPName"];
                        OutFile.NewRow();
                        OutFile.InsertCols(cols, 1, ColWidth);
                        OutFile.CloseRow();
                    }
                }
            }
            if (ModFlag)
            {
                OutFile.CloseTable();
            }
            else
            {
                OutFile.WriteHeading4("There were no blocks found that migrated directly to StruxureWare.");
            }
        }
        

        /// <summary>
        /// Same row-0 test as CreateMigrated, but with no empty-table check. Every table must have
        /// at least one row, or Rows[0] throws.
        /// </summary>
        private int BlocksMigratedNoIssues(Collection<DataTable> Blocks)
        {
            int total = 0;
            int filecount = 0;

            foreach (DataTable BlockTable in Blocks)
            {
                filecount++;
                if ((bool)BlockTable.Rows[0]["Migrate"] && !((bool)BlockTable.Rows[0]["Issues"]) && !((bool)BlockTable.Rows[0]["Converted"]))
                {
                    total++;
                }
                
            }
            
            return total;
        }

        /// <summary>
        /// Counts a block once if any of its issue rows marks an error, while the helpers add one
        /// to a category counter per matching row. Schedule and poll totals are gathered along the
        /// way.
        /// </summary>
        private int BlocksMigratedWithIssues(Collection<DataTable> Blocks)
        {
            int total = 0;


            bool errorFlag = false;
            bool first = true;
            // CountIssues fills this five-slot buffer, and only element 1 is kept, as the poll
            // figure.
            int[] issueCounter = new int[5];
            if (NW8000Process.Poll != null)
            {
                NW8000Process.Poll.CountIssues(issueCounter);
                pollIssues = issueCounter[1];
            }
            
            foreach (DataTable BlockTable in Blocks)
            {
                // Runs for every block before its rows are scanned, whether or not the block ends
                // up counted.
                CheckScheduleIssues(BlockTable);
               

                // Select() with no filter returns every row, so row 0 is seen first and gets its
                // own rules.
                foreach (DataRow workRow in BlockTable.Select())
                {
                   
                    // Row 0 goes through CheckFirstRowIssues, which also sets the starting error
                    // flag. Every later row goes through TestForWorkRowIssues, which carries that
                    // flag forward.
                    if (first)
                    {
                        first = CheckFirstRowIssues(workRow, out errorFlag);

                    }
                    else
                    {
                        errorFlag = TestForWorkRowIssues(BlockTable, workRow, errorFlag);
                    }
                    // first is still true only when row 0 was NOT_SUPPORTED. The scan of that
                    // block stops there, with its error flag false.
                    if (first)
                    {
                        break;
                    }
                        
                }
                // Example: row 0 LINK_NOT_FOUND sets the flag, and a later BAD_UNITS row keeps it.
                // UnitsErrorCount rises by 1 and the block total by 1.
                if (errorFlag)
                {
                    total++;
                }
                // Both are reset, so each block starts with a fresh row-0 check.
                errorFlag = false;
                first = true;
            }
            return total;
        }

        /// <summary>
        /// Maps one non-first row's issue number to a counter. Issue numbers not listed are
        /// ignored, and so is a null IssueNumber.
        /// </summary>
        private bool TestForWorkRowIssues(DataTable blockTable, DataRow workRow, bool error)
        {
            bool errorFlag;
            errorFlag = error;
            if (!DBNull.Value.Equals(workRow["IssueNumber"]))
            {
                switch ((Messages.Issues)(workRow["IssueNumber"]))
                {
                    case Messages.Issues.CREATE_SCHEDULE:
                    // These are tallied as trend issues but leave the error flag unchanged, so
                    // they alone do not count the block.
                    case Messages.Issues.TREND_CLEAR:
                    case Messages.Issues.TREND_STRING:
                        TrendIssues++;
                        break;
                    case Messages.Issues.MISSING_REFERENCE:
                    case Messages.Issues.NO_DEFINE_LINK:
                    case Messages.Issues.LINK_NOT_FOUND:
                    case Messages.Issues.NON_SCHEDULE_LINK:
                    case Messages.Issues.MISSING_INPUT_LINK:
                    case Messages.Issues.EXTERNAL_LINK:
                        LinkErrorCount++;
                        errorFlag = true;
                        break;
                    // The flag is assigned, not combined, from TestBadLinkItems. On a Trend or
                    // Poll table it can turn an earlier true back to false.
                    case Messages.Issues.BAD_LINK:
                        bool x;
                        TestBadLinkItems(blockTable, out x);
                        errorFlag = x;
                        break;
                    // Counted as a link error but leaves the error flag as it was.
                    case Messages.Issues.SCHEDULE_LINK:
                        LinkErrorCount++;
                        
                        break;
                    case Messages.Issues.BAD_UNITS:
                        UnitsErrorCount++;
                        errorFlag = true;
                        break;

                    case Messages.Issues.RANGE_CHECK:
                        DefaultErrorCount++;
                        errorFlag = true;
                        break;
                        
                    case Messages.Issues.DUPLICATE_ADDRESS:
                    case Messages.Issues.ADDRESS_RANGE:
                        AsdAddressIssues++;
                        errorFlag = true;
                        break;
                }
            }

                            
            return errorFlag;

        }

        /// <summary>
        /// The counter choice uses a case-sensitive "TREND" test, and the error choice uses
        /// ignore-case "Trend" and "Poll" tests. Example: table "trendLog" adds to LinkErrorCount,
        /// yet errdef stays false.
        /// </summary>
        private void TestBadLinkItems(DataTable blockTable, out bool errdef)
        {
            errdef = false;
            if (blockTable.TableName.StartsWith("TREND", false, CultureInfo.CurrentCulture))
            {
                TrendIssues++;
            }
            else
            {
                LinkErrorCount++;
            }
            if (!blockTable.TableName.StartsWith("Trend", true, CultureInfo.CurrentCulture))
            {
                if (!blockTable.TableName.StartsWith("Poll", true, CultureInfo.CurrentCulture))
                {
                    errdef = true;
                }
            }
        }

        /// <summary>
        /// Returns true only for NOT_SUPPORTED, which tells the caller to stop scanning the block.
        /// errdef carries row 0's error state: set for LINK_NOT_FOUND and any issue not listed,
        /// left false for a null IssueNumber.
        /// </summary>
        private bool CheckFirstRowIssues(DataRow workRow, out bool errdef)
        {
            bool flag = false;
            errdef = false;
            bool nochk = true;
            if (!DBNull.Value.Equals(workRow["IssueNumber"]))
            {
                switch ((Messages.Issues)(workRow["IssueNumber"]))
                {
                    case Messages.Issues.NOT_SUPPORTED:
                        NotSupportedObjects++;
                        flag = true;
                        break;
                    case Messages.Issues.LINK_NOT_FOUND:
                        BlocksWithNoLinks++;
                        errdef = true;
                        break;
                    // Tallied as a trend issue without marking the block as an error.
                    case Messages.Issues.NO_LOG_POINT:
                        TrendIssues++;
                        break;
                    case Messages.Issues.TREND_CLEAR:
                    case Messages.Issues.SCHEDULE_LINK:
                    case Messages.Issues.TREND_STRING:
                        break;
                    // Any other issue number on row 0 marks the block as an error but adds to no
                    // category counter.
                    default:
                        errdef = true;
                        break;
                }
                
            }
            if (!flag)
            {
                nochk = false;
            }

            return nochk;
        }

        /// <summary>
        /// Adds the schedule object's issue count for blocks whose NW8Type is a schedule type. When
        /// NW8000Process.Schedule is null, nothing is added.
        /// </summary>
        private void CheckScheduleIssues(DataTable blockTable)
        {
            if (IsScheduleType(blockTable))
            {
                NW8000Schedules Schedule = null;
                if (NW8000Process.Schedule != null)
                {
                    Schedule = NW8000Process.Schedule;
                    ScheduleIssues += Schedule.IssueCount(blockTable);
                }
            }
        }

        /// <summary>
        /// Counts blocks not migrated, not converted, and not flagged as a schedule. Converted must
        /// be non-null here, while Schedule may be null.
        /// </summary>
        private int FailedBlockCount(Collection<DataTable> Blocks)
        {
            int total = 0;
            foreach (DataTable BlockTable in Blocks)
            {
                if (BlockTable.Rows.Count > 0)
                {
                    DataRow itemCheck = BlockTable.Select()[0];
                    if (!((bool) itemCheck["Migrate"]) && !((bool)itemCheck["Converted"]))
                    {
                        if (DBNull.Value.Equals(itemCheck["Schedule"]) || !((bool)itemCheck["Schedule"]))
                        {
                            total++;
                        }
                    }
                }                
            }
            return total;

        }

        /// <summary>
        /// Case-insensitive match of row 0's NW8Type against scheduleTypes. The loop does not stop
        /// at a match, which does not change the result.
        /// </summary>
        private bool IsScheduleType(DataTable BlockTable)
        {
            bool Yes = false;
            for (int i = 0; i < scheduleTypes.Length; i++)
            {
                if (string.Compare((string)BlockTable.Rows[0]["NW8Type"], scheduleTypes[i], true, CultureInfo.CurrentCulture) == 0)
                {
                    Yes = true;
                }
            }
            return Yes;
        }

        /// <summary>
        /// The if and else branches are the two halves of the OR in CreateConverted, so a block
        /// adds 1 at most once. No empty-table check is made.
        /// </summary>
        private int ConvertedBlocksCount(Collection<DataTable> Blocks)
        {
            int total = 0;
            foreach (DataTable BlockTable in Blocks)
            {
                if ((bool)BlockTable.Rows[0]["Converted"] && ((!(bool)BlockTable.Rows[0]["Migrate"]) ||
                     ((string)BlockTable.Rows[0]["NW8Type"]).Equals("OSS") ||
                     ((string)BlockTable.Rows[0]["NSPType"]).StartsWith("TREND", false, CultureInfo.CurrentCulture)) &&
                     !((string)BlockTable.Rows[0]["NSPType"]).StartsWith("NSP", true, CultureInfo.CurrentCulture))
                {                    
                    total++;
                }
                else
                {
                    if (!DBNull.Value.Equals(BlockTable.Rows[0]["Schedule"]) &&
                         (bool)BlockTable.Rows[0]["Schedule"] && !((string)BlockTable.Rows[0]["NSPType"]).StartsWith("NSP", true, CultureInfo.CurrentCulture))
                        {
                            total++;
                        }
                    
                }
            }
            return total;
        }

        /// <summary>
        /// Case-sensitive variant of IsScheduleType that also requires the row's Converted flag to
        /// be false.
        /// </summary>
        private bool CheckScheduleType(DataRow check)
        {
            bool Yes = false;
            for (int i = 0; i < scheduleTypes.Length; i++)
            {
                if (string.Compare((string)check["NW8Type"], scheduleTypes[i], false, CultureInfo.CurrentCulture) == 0 &&
                    !((bool)check["Converted"]))
                {
                    Yes = true;
                }
            }
            return Yes;
        }

        


        }

}
