/*
 * Builds an HTML migration report for a set of NETWORK 8000 blocks. Each block is a DataTable
 * whose first row carries the block's Migrate, Converted, Issues and Schedule flags, and whose
 * later rows carry its parameters. GenerateReport resets counters and opens the file.
 * PopulateItems then writes the summary, the object index, and the not-migrated, converted,
 * migrated-with-issues and migrated sections in that order, after which node and field controller
 * lists are appended and the file is closed. Every writer shares the single OutFile, and anchors
 * written in the sections are the targets of links in the summary and index.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// GenerateReport writes into the OutFile created with the instance, and Dispose closes and
    /// releases that same file object.
    /// </summary>
    public class NW8000MigrationFullReport : IDisposable
    {
        /// <summary>
        /// Single writer used by every section; methods that take an NW8000HTMLFile parameter are
        /// handed this same object.
        /// </summary>
        private NW8000HTMLFile OutFile = new NW8000HTMLFile();
        private string TORRIDOR_User;
        private string TORRIDOR_Header;
        /// <summary>
        /// Copied from the header's block count and printed as the total, rather than derived from
        /// the number of tables passed in.
        /// </summary>
        private int BlockCount;

        // statistics
        private int NotSupportedObjects;
        /// <summary>
        /// These counters are filled while BlocksMigratedWithIssues walks the tables and are
        /// printed in the Issues list of the summary.
        /// </summary>
        private int TrendIssues;
        private int ScheduleIssues;
        /// <summary>
        /// Taken from slot 1 of the poll object's issue array, not counted from the tables.
        /// </summary>
        private int pollIssues;
        private int AsdAddressIssues;
        private int LinkErrorCount;
        private int UnitsErrorCount;
        private int DefaultErrorCount;
        /// <summary>
        /// Incremented for a first-row LINK_NOT_FOUND issue in BlocksMigratedWithIssues.
        /// </summary>
        private int BlocksWithNoLinks;

        // internal defines
        private NW8000HeaderInformation header;
        /// <summary>
        /// Introductory texts written by WriteLabel directly under each section heading.
        /// </summary>
        private const string indexDefine = "The following table lists the migrated objects by StruxureWare Folder location.  Special characters '< > = ~ *' have been replaced with lower case letters 'l g e t _' ";
        private const string NotMigrated = "The following table list the blocks that were not migrated and the reason why.";
        private const string Migrated = "The following table lists the blocks that were migrated to StruxureWare objects.";
        private const string Converted = "The following table lists the blocks that were converted to StruxureWare objects.  Issues with the objects are identified in the comments column.";
        private const string Issues = "The following table list the blocks that were migrated to StruxureWare objects, however, there were some issues with the migration.  Converted items with issues remain in the converted area.  Converted objects with issues will be displayed as converted.";

        /// <summary>
        /// Captions of the five-column parameter table opened under each block's header row; its
        /// rows use the CW widths.
        /// </summary>
        private string[] HeaderLine = { "Parameters", "Display Name", "Value", "Units", "Comments" };
        /// <summary>
        /// Captions of the not-migrated table, whose rows use the CWNM widths.
        /// </summary>
        private string[] NotHeaderLine = { "NETWORK 8000", "Display Name", "", "", "Comments" };
        private string[] indexHeader = { "Base Folder", "Sub Folder", "Object" };
        /// <summary>
        /// Order matters: InsertObjectIndex treats the first five entries as application folders,
        /// each with an Application row and any link test, and the last three as network folders
        /// listed only for migrated blocks.
        /// </summary>
        private string[] FolderList =
            {
                "Control",
                "Points",
                "Notification",
                "Schedules",
                "Trends",
                "ASD Network",
                "GCS Network",
                "LCM Network"
            };
        /// <summary>
        /// Passed to CreateTableGray together with a two-entry caption array built from
        /// baseHeaderLine whenever a block's header table is opened.
        /// </summary>
        private int[] colSpan = { 2, 2, 0, 0 };
        private string[] baseHeaderLine = { "NETWORK 8000", "StruxureWare", "", "" };

        /// <summary>
        /// Column widths: CW for parameter rows, CWNM for not-migrated rows, CW4Col for the
        /// four-column block row.
        /// </summary>
        private int[] CW = { 100, 140, 160, 100, 240 };
        private int[] CWNM = { 100, 140, 120, 80, 300 };
        private int[] CW4Col = { 100, 140, 220, 280 };

        /// <summary>
        /// Matched as table-name prefixes in TestForScheduleLink and as whole NW8Type values,
        /// ignoring case, in IsScheduleType.
        /// </summary>
        private string[] scheduleTypes = { "WEEK", "CALEN", "OSS", "HOLI", "DAILY" };

        /// <summary>
        /// Class constructor
        /// </summary>
        public NW8000MigrationFullReport()
        {
        }

        /// <summary>
        /// Runs the whole report into fileName: counters are reset, the file is created, the
        /// summary and sections are written from blocks, then the node and field controller lists
        /// are appended before closing. Exceptions from the field controller list are not caught
        /// here, so CloseFile is only reached when it succeeds.
        /// </summary>
        public void GenerateReport(Collection<DataTable> blocks, NW8000HeaderInformation header, string fileName)
        {
            // Kept because CreateHeaderInformation reads the transition version from it.
            this.header = header;

            BlockCount = header.GetBlockCount;

            LinkErrorCount = 0;
            UnitsErrorCount = 0;
            DefaultErrorCount = 0;
            BlocksWithNoLinks = 0;

            TrendIssues = 0;
            ScheduleIssues = 0;
            AsdAddressIssues = 0;

            // Must precede every write; all sections below write to this file.
            OutFile.CreateFile(fileName);

            // Example: host 3, TORRIDOR 5 and LCM 0 give "NET03 :TORRIDOR05:Local"; LCM 12 gives "NET03
            // :TORRIDOR05:12".
            TORRIDOR_Header = string.Format(CultureInfo.CurrentCulture, "NET{0:D2} :TORRIDOR{1:D2}:{2}", header.GetHost, header.GetTORRIDOR, header.GetLCM == 0 ? "Local" : Convert.ToString(header.GetLCM, CultureInfo.CurrentCulture));

            TORRIDOR_User = header.gUserInformation;

            // Writes the summary and the five block sections, so they come before the controller
            // lists in the file.
            PopulateItems(blocks);

            NW8000TorridorNodeList listTORRIDOR = new NW8000TorridorNodeList();
            // A failure in the node list is logged to the process report file and the field
            // controller list is still written.
            try
            {
                listTORRIDOR.GenerateReport(blocks, header, OutFile);
            }
            catch (Exception exception)
            {
                NW8000Process.WriteLineToReportFile(exception.Message);
            }

            NW8000TorridorFieldControllerList listGFC = new NW8000TorridorFieldControllerList();
            listGFC.GenerateReport(blocks, header, OutFile);
            OutFile.CloseFile();
        }

        private void PopulateItems(Collection<DataTable> blocks)
        {
            // The position is passed from section to section: the index adds 7, the not-migrated
            // and issues sections add one per table, and the other two return it unchanged.
            var nextReportPosition = 0;
            // Summary first, because its counts and anchor links point at the sections written
            // after it.
            CreateHeaderInformation(blocks);
            nextReportPosition = InsertObjectIndex(blocks, nextReportPosition);
            nextReportPosition = InsertNotMigrated(blocks, nextReportPosition);
            nextReportPosition = ConvertedBlocks(blocks, nextReportPosition);
            nextReportPosition = MigratedWithIssues(blocks, nextReportPosition);
            nextReportPosition = MigratedBlocks(blocks, nextReportPosition);
        }

        /// <summary>
        /// Writes the page heading, identification, date, version and total, then the four linked
        /// counts and the issue counters. BlocksMigratedWithIssues is called before the Issues
        /// lines because that call is what fills those counters; printing them earlier would show
        /// values from before the scan.
        /// </summary>
        private void CreateHeaderInformation(Collection<DataTable> blocks)
        {
            // Header with User Name and copy write at top of page
            OutFile.WriteHeading1(TORRIDOR_User);

            // TORRIDOR identification comes as second header
            OutFile.WriteHeading2(TORRIDOR_Header);

            // define temporary variable for running operation
            string temp;

            // add date
            // "F" is the current culture's full date and long time pattern.
            OutFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "{0:F}", DateTime.Now));

            // add a line identifying the version of NW8 conversion utility used for this conversion
            OutFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture,
                "Conversion created using version: {0}", header.GetTransitionVersion()));

            // add a line identifying the 8000 block count found in the file
            OutFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture,
                "Total Blocks = {0}", BlockCount));

            // add a line identifying how many blocks successfully migrated
            int migrateCount = BlocksMigratedNoIssues(blocks);
            // The href targets match the anchor names written by MigratedBlocks, ConvertedBlocks,
            // InsertNotMigrated and MigratedWithIssues.
            temp = string.Format(CultureInfo.CurrentCulture, "<A href=\"#Migrated\">Blocks Migrated With No Issues = {0}</A>", migrateCount);
            OutFile.WriteHeading4(temp);

            // add a line identifying how many blocks were converted
            int convertCount = ConvertedBlocksCount(blocks);
            temp = string.Format(CultureInfo.CurrentCulture, "<A href=\"#Convert\">Blocks Converted = {0}</A>", convertCount);
            OutFile.WriteHeading4(temp);

            // add a line identifying how many blocks did not migrate
            int failedCount = FailedBlockCount(blocks);
            temp = string.Format(CultureInfo.CurrentCulture, "<A href=\"#NotConvert\">Blocks Not Migrated or Converted = {0}</A>", failedCount);
            OutFile.WriteHeading4(temp);

            // add a line identifying how many blocks what migrated but with issues
            int issueCount = BlocksMigratedWithIssues(blocks);
            temp = string.Format(CultureInfo.CurrentCulture, "<A href=\"#Issues\">Blocks Migrated With Issues = {0}</A>", issueCount);
            OutFile.WriteHeading4(temp);

            // We not need to add additional lines identifying the various problems encountered during migration
            OutFile.WriteHeading4("Issues:");

            // The counters below were set by the BlocksMigratedWithIssues call above, except
            // pollIssues, which comes from the poll object's CountIssues.
            temp = string.Format(CultureInfo.CurrentCulture, "Block types not supported = {0}", NotSupportedObjects);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "Links not found = {0}", LinkErrorCount);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "Units not migrated = {0}", UnitsErrorCount);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "Setpoint outside defined Limits = {0}", DefaultErrorCount);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "Trend object issues = {0}", TrendIssues);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "Schedule object issues = {0}", ScheduleIssues);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "Poll object issues = {0}", pollIssues);
            OutFile.WriteIndentLabel(temp);

            temp = string.Format(CultureInfo.CurrentCulture, "ASD Network items with address issues = {0}", AsdAddressIssues);
            OutFile.WriteIndentLabel(temp);
        }

        /// <summary>
        /// True when the block's first row is marked Converted and the table name begins with TREND
        /// in that exact case. Any exception, such as a table with no rows or a DBNull flag, is
        /// logged and yields false.
        /// </summary>
        private bool TestForTrendLink(DataTable dt)
        {
            bool linkFound = false;

            try
            {
                if ((bool)dt.Rows[0]["Converted"] && dt.TableName.StartsWith("TREND", false, CultureInfo.CurrentCulture))
                {
                    linkFound = true;
                }
            }
            catch (Exception exception)
            {
                NW8000Process.WriteLineToReportFile(exception.Message);
            }

            return linkFound;
        }

        /// <summary>
        /// True when the name begins with a scheduleTypes entry and the first row is not marked
        /// Migrate, or whenever the name begins with OSS. The Migrate cast runs on each loop pass,
        /// so if it throws, the OSS check after the loop is skipped and false is returned. Example:
        /// WEEK3 with Migrate false gives true; OSS1 with Migrate true gives true through the
        /// second check.
        /// </summary>
        private bool TestForScheduleLink(DataTable dt)
        {
            bool linkFound = false;

            try
            {
                for (int i = 0; i < scheduleTypes.Length; i++)
                {
                    if (!(bool)dt.Rows[0]["Migrate"] && dt.TableName.StartsWith(scheduleTypes[i], false, CultureInfo.CurrentCulture))
                    {
                        linkFound = true;
                    }
                }

                if (dt.TableName.StartsWith("OSS", false, CultureInfo.CurrentCulture))
                {
                    linkFound = true;
                }
            }
            catch (Exception exception)
            {
                NW8000Process.WriteLineToReportFile(exception.Message);
            }

            return linkFound;
        }

        /// <summary>
        /// True for converted blocks whose name contains POLL but neither DPT nor APT; all three
        /// name checks are case-sensitive. The Converted flag is read only once the name contains
        /// POLL. Example: POLL7 converted gives true, DPTPOLL gives false.
        /// </summary>
        private bool TestForPollLink(DataTable dt)
        {
            bool linkFound = false;

            try
            {
                if (dt.TableName.Contains("POLL") && (bool)dt.Rows[0]["Converted"] && !dt.TableName.Contains("DPT") && !dt.TableName.Contains("APT"))
                {
                    linkFound = true;
                }
            }
            catch (Exception exception)
            {
                NW8000Process.WriteLineToReportFile(exception.Message);
            }

            return linkFound;
        }

        /// <summary>
        /// True for blocks that are migrated but not converted, unless the name starts with
        /// Schedule or Trend; the prefix checks are case-sensitive, so a name such as TREND1 is not
        /// excluded here.
        /// </summary>
        private bool TestForMigrateLink(DataTable dt)
        {
            bool linkFound = false;

            try
            {
                if ((bool)dt.Rows[0]["Migrate"] &&
                    !(bool)dt.Rows[0]["Converted"] &&
                    !dt.TableName.StartsWith("Schedule", false, CultureInfo.CurrentCulture) &&
                    !dt.TableName.StartsWith("Trend", false, CultureInfo.CurrentCulture))
                {
                    linkFound = true;
                }
            }
            catch (Exception exception)
            {
                NW8000Process.WriteLineToReportFile(exception.Message);
            }

            return linkFound;
        }

        // this section displays all "links" according to the folder where they are being posted
        private int InsertObjectIndex(Collection<DataTable> blocks, int Position)
        {
            // The returned position is the input plus a fixed 7, independent of how many rows the
            // index receives.
            int tempPosition = Position + 7;

            string[] htmlThreeValues = { "<B>Application</B>", "", "" };
            string[] htmlTwoValues = { "", "Control", "" };

            int[] indexColumns = { 120, 120, 500 };

            OutFile.NewParagraph();

            OutFile.WriteHeading2("NW8000 Object Index");
            OutFile.WriteLabel(indexDefine);

            // create table for this
            OutFile.CreateTableDark();
            OutFile.NewRow();
            OutFile.InsertColumnBlank();

            OutFile.CreateTableGray(indexHeader, 3);

            int i;
            // Covers FolderList indices 0 to 4, Control through Trends; i keeps its final value
            // for the network loop below.
            for (i = 0; i < FolderList.Length - 3; i++)
            {
                // Each application folder starts with an Application caption row before its
                // entries.
                OutFile.NewRow();
                OutFile.InsertCols(htmlThreeValues, 3, indexColumns);
                OutFile.CloseRow();

                // The folder name fills the middle column of every entry row in this folder; the
                // shared array is updated in place and passed down.
                htmlTwoValues[1] = string.Format("<B>{0}</B>", FolderList[i]);
                foreach (DataTable dtTemp in blocks)
                {
                    try
                    {
                        // A block is listed when any of the four link tests passes, and the folder
                        // match is checked inside FullReport_BuildThisLinkTable. Short-circuit
                        // evaluation means a block passing TestForMigrateLink is not run through
                        // the other tests.
                        if (TestForMigrateLink(dtTemp) ||
                            TestForTrendLink(dtTemp) ||
                            TestForScheduleLink(dtTemp) ||
                            TestForPollLink(dtTemp))
                        {
                            FullReport_BuildThisLinkTable(dtTemp, FolderList, OutFile, htmlTwoValues, indexColumns, i);
                        }
                    }
                    catch (Exception exception)
                    {
                        // An error from one block is logged and the scan continues with the next
                        // block.
                        NW8000Process.WriteLineToReportFile(exception.Message);
                    }
                }
            }

            // Network folders put the folder name in the first column and leave the middle blank;
            // the link column is overwritten for each entry.
            htmlTwoValues[1] = "";
            htmlTwoValues[2] = "";
            for (; i < FolderList.Length; i++)
            {
                htmlTwoValues[0] = string.Format("<B>{0}</B>", FolderList[i]);

                foreach (DataTable dtTemp in blocks)
                {
                    // Unlike the loop above, exceptions here are not caught per block.
                    FullReport_BuildThisOutFileTable(dtTemp, FolderList, htmlTwoValues, indexColumns, i);
                }
            }
            // Closes the gray index table; the next call closes the outer dark table.
            OutFile.CloseTable();

            // close/delete table
            OutFile.CloseTable();
            return tempPosition;
        }

        /// <summary>
        /// Adds one index row linking to the block's anchor when the first row's Folder matches
        /// FolderList[i] ignoring case; a DBNull Folder skips the block. Link text and target both
        /// use the NW8CheckBadCharacter result, the same transform used where MigratedWithIssues
        /// and MigratedBlocks write anchors, so the two must stay in step. The OutFile parameter
        /// hides the field of the same name and receives the field itself.
        /// </summary>
        private void FullReport_BuildThisLinkTable(DataTable dt, string[] FolderList, NW8000HTMLFile OutFile, string[] HTML2Line, int[] indexColumns, int i)
        {
            if (!DBNull.Value.Equals(dt.Rows[0]["Folder"]))
            {
                if (string.Compare((string)(dt.Rows[0]["Folder"]), FolderList[i], true, CultureInfo.CurrentCulture) == 0)
                {
                    OutFile.NewRow();

                    // remove any bad characters from this string
                    var workString = NW8000BlockVariable.NW8CheckBadCharacter(dt.TableName);
                    // Only slot 2 of the caller's array is written, so the folder columns set by
                    // InsertObjectIndex are kept. Example: a table AHU1 whose name needs no change
                    // gives <A HRef=#AHU1>AHU1</A>.
                    HTML2Line[2] = string.Format("<A HRef=#{0}>{0}</A>", workString);
                    OutFile.InsertCols(HTML2Line, 3, indexColumns);
                    OutFile.CloseRow();
                }
            }
        }

        /// <summary>
        /// Network-folder variant: Migrate and Folder must both be non-null, Migrate must be true,
        /// and Folder must match ignoring case before the same link row is written; the Converted
        /// flag is not read.
        /// </summary>
        private void FullReport_BuildThisOutFileTable(DataTable dt, string[] FolderList, string[] HTML2Line, int[] indexColumns, int i)
        {
            if (!DBNull.Value.Equals(dt.Rows[0]["Migrate"]) && !DBNull.Value.Equals(dt.Rows[0]["Folder"]))
            {
                if ((bool)dt.Rows[0]["Migrate"])
                {
                    if (string.Compare((string)(dt.Rows[0]["Folder"]), FolderList[i], true, CultureInfo.CurrentCulture) == 0)
                    {
                        OutFile.NewRow();

                        // remove any bad characters from this string
                        var workString = NW8000BlockVariable.NW8CheckBadCharacter(dt.TableName);
                        HTML2Line[2] = string.Format("<A HRef=#{0}>{0}</A>", workString);
                        OutFile.InsertCols(HTML2Line, 3, indexColumns);
                        OutFile.CloseRow();
                    }
                }
            }
        }

        // this section displays those blocks that were NOT migrated
        private int InsertNotMigrated(Collection<DataTable> blocks, int nPosition)
        {
            // Incremented once per table, whether or not the table produces a row.
            int newPosition = nPosition;
            // Stays true until a row is written, and selects the fallback message after the table.
            bool isEmpty = true;
            string[] HTMLLine = new string[5];

            OutFile.NewParagraph();

            // report on blocks not migrated
            OutFile.WriteHeading2("<A name=\"NotConvert\">NETWORK 8000 Blocks Not Migrated</A>");
            OutFile.WriteLabel(NotMigrated);

            // write header for this table
            OutFile.CreateTableGray(NotHeaderLine, 5);

            // build report
            foreach (DataTable table in blocks)
            {
                newPosition++;

                DataRow[] dtRows = table.Select();

                bool isFirstLine = true;

                foreach (DataRow workRow in dtRows)
                {
                    // Only the first row of each table is considered. Migrate, Converted or
                    // Schedule set on it skips the block, and once the row is written the
                    // !isFirstLine test ends the loop at the second row. Migrate is cast without a
                    // DBNull check, while Converted and Schedule treat DBNull as false.
                    if ((bool)workRow["Migrate"] || !isFirstLine)
                    {
                        break;
                    }
                    else if (!DBNull.Value.Equals(workRow["Converted"]) && (bool)workRow["Converted"])
                    {
                        break;
                    }
                    else if (!DBNull.Value.Equals(workRow["Schedule"]) && (bool)workRow["Schedule"])
                    {
                        break;
                    }
                    else
                    {
                        AddItemsToReportRows(workRow, HTMLLine, OutFile);
                        isFirstLine = false;
                        isEmpty = false;
                    }
                }
            }

            // Closed whether or not rows were added, so the gray header still appears above the
            // fallback message.
            OutFile.CloseTable();

            // write out feedback if nothing was added to the table
            if (isEmpty)
            {
                OutFile.WriteHeading4("All Blocks were migrated or converted to StruxureWare objects.");
            }

            // add separater line
            OutFile.WriteHeading2("&nbsp;");
            return newPosition;
        }

        /// <summary>
        /// Writes a five-column row holding the type in bold, the name, two blank cells and
        /// Results2 in red. A second red row follows holding Results3 when it has more than one
        /// character. HTMLLine is a buffer reused across calls, so each slot used is reassigned
        /// first.
        /// </summary>
        private void AddItemsToReportRows(DataRow workRow, string[] HTMLLine, NW8000HTMLFile OutFile)
        {
            HTMLLine[0] = string.Format("<B>{0}</B>", workRow["NW8Type"]);
            HTMLLine[1] = (string)workRow["NW8Name"];
            HTMLLine[2] = "&nbsp;";
            HTMLLine[3] = "&nbsp;";
            HTMLLine[4] = DBNull.Value.Equals(workRow["Results2"]) ? "&nbsp;" : "<FONT COLOR=\"Red\">" + (string)workRow["Results2"] + "</FONT>";
            OutFile.NewRow();
            OutFile.InsertCols(HTMLLine, 5, CWNM);
            OutFile.CloseRow();

            if (!DBNull.Value.Equals(workRow["Results3"]))
            {
                // A one-character Results3 is treated as having nothing to show.
                if (((string)workRow["Results3"]).Length > 1)
                {
                    HTMLLine[0] = "&nbsp;";
                    HTMLLine[1] = "&nbsp;";
                    HTMLLine[2] = "&nbsp;";
                    HTMLLine[3] = "&nbsp;";
                    HTMLLine[4] = (string)workRow["Results3"];
                    OutFile.NewRow();
                    OutFile.InsertColsRed(HTMLLine, 5);
                    OutFile.CloseRow();
                }
            }
        }

        // this section displays those blocks that were SUCCESSFULLY CONVERTED TO STRUXUREWARE
        private int ConvertedBlocks(Collection<DataTable> blocks, int nPosition)
        {
            int newPosition = nPosition;

            // Passed through the schedule and trend reports, which return it updated; it decides
            // between the empty message and closing a table.
            bool isEmpty = true;

            OutFile.NewParagraph();

            // report on blocks converted
            OutFile.WriteHeading2("<A name=\"Convert\">NETWORK 8000 Blocks Converted to StruxureWare Objects</A>");
            OutFile.WriteLabel(Converted);

            // Schedules next
            OutFile.WriteHeading3("Schedules");

            // handle Schedules
            NW8000Schedules sched = new NW8000Schedules();
            // Schedules first, then trends, then polling, all written into the same converted
            // section.
            isEmpty = NW8000Schedules.Report(blocks, OutFile, isEmpty);

            // handle trends next
            NW8000Trend trend = new NW8000Trend();
            isEmpty = trend.Report(blocks, OutFile, isEmpty);

            // handle polling
            if (NW8000Process.Poll != null)
            {
                NW8000Process.Poll.ReportPoll(OutFile);
            }

            // write feedback if nothing was added to the table
            if (isEmpty)
            {
                OutFile.WriteHeading4("There were no Blocks found requiring conversion.");
            }
            else
            {
                // A table is closed here only when isEmpty came back false from the schedule and
                // trend reports.
                OutFile.CloseTable();
            }

            // add separater line
            OutFile.WriteHeading2(" ");
            // Position is returned unchanged.
            return newPosition;
        }

        // this section displays those blocks that were MIGRATED but with issues
        private int MigratedWithIssues(Collection<DataTable> blocks, int nPosition)
        {
            // Position grows by one per table.
            int newPosition = nPosition;
            string[] HTMLLine = new string[5];

            OutFile.NewParagraph();

            // report on blocks migrated with issues
            OutFile.WriteHeading2("<A name=\"Issues\">NETWORK 8000 Blocks Migrated With Issues</A>");
            OutFile.WriteLabel(Issues);

            // build report
            foreach (DataTable table in blocks)
            {
                newPosition++;

                DataRow[] dtRows = table.Select();

                bool isFirstLine = true;

                foreach (DataRow workRow in dtRows)
                {
                    // modify 4-12-14
                    // prevent adding display name tab to list of leaf values that are migrated even if base type names were not migrated.
                    bool breakRequired;
                    // The return value tells whether the first row is still pending. breakRequired
                    // stops the scan when the first row does not qualify, so blocks without issues
                    // contribute nothing.
                    isFirstLine = BuildReportTAbleRows(workRow, table, OutFile, HTMLLine, isFirstLine, out breakRequired);
                    if (breakRequired)
                        break;
                }

                // close this table
                if (!isFirstLine)
                {
                    // Closes in reverse order of opening: the inner gray parameter table, the
                    // blank column, the row, then the outer dark table. This is done only when the
                    // block header was written.
                    OutFile.CloseTable();
                    OutFile.CloseColumnBlank();
                    OutFile.CloseRow();
                    OutFile.CloseTable();
                }
            }
            return newPosition;
        }

        /// <summary>
        /// For the first row, opens the block's nested tables when it is migrated, has issues and
        /// is not converted; otherwise sets breakRequired. For later rows, writes a parameter row
        /// when the row is migrated, or when it is an alarm-type row named PRINT or Type, so those
        /// rows appear even if not migrated. Returns false once the header is written.
        /// </summary>
        private bool BuildReportTAbleRows(DataRow workRow, DataTable BlockTable, NW8000HTMLFile OutFile, string[] HTMLLine, bool firstLine, out bool breakRequired)
        {
            breakRequired = false;
            if (firstLine)
            {
                if ((bool)workRow["Migrate"] && (bool)workRow["Issues"] && !(bool)workRow["Converted"])
                {
                    OutFile.CreateTableDark();
                    OutFile.NewRow();
                    OutFile.InsertColumnBlank();
                    // Two captions: the NETWORK 8000 caption prefixed by the block's anchor, and
                    // the StruxureWare caption.
                    string[] HTMLThreeLine = new string[2];
                    HTMLThreeLine[1] = baseHeaderLine[1];
                    // The anchor name must equal the link target the index builds from the same
                    // NW8CheckBadCharacter result.
                    HTMLThreeLine[0] = string.Format("<A NAME=\"{0}\"/>{1}", NW8000BlockVariable.NW8CheckBadCharacter(BlockTable.TableName), baseHeaderLine[0]);
                    OutFile.CreateTableGray(colSpan, HTMLThreeLine, 4);

                    // Block row pairing the NW8 type and name with the NSP type and name, at
                    // CW4Col widths.
                    HTMLLine[0] = string.Format("<B>{0}</B>", workRow["NW8Type"]);
                    HTMLLine[1] = (string)workRow["NW8Name"];
                    HTMLLine[2] = (string)workRow["NSPType"];
                    HTMLLine[3] = (string)workRow["NSPName"];
                    OutFile.NewRow();
                    OutFile.InsertCols(HTMLLine, 4, CW4Col);

                    // Opens the parameter table that the later rows of this block are written
                    // into.
                    OutFile.CreateTableGray(HeaderLine, 5);
                    firstLine = false;
                }
                else
                {
                    breakRequired = true;
                }
            }
            else if ((bool)workRow["Migrate"] ||
                ((CheckAlarmType(workRow) && CheckPrintGroup(workRow))))
            {
                // does not have to be migrated but type is in list for printgroup
                MigrateNotFirstLineOfTable(workRow, HTMLLine, OutFile);
            }

            return firstLine;
        }

        /// <summary>
        /// Writes one parameter row. A TAB row becomes a bold Property Editor Tab line with raw
        /// StrValue and StrUnits. Other rows show abbreviation, attribute name, value and units,
        /// with EMPTY shown as NA. The fifth column is written by a separate one-cell InsertColsRed
        /// call: blank for TAB rows, Results1 for the others. The TAB test is an exact,
        /// case-sensitive comparison.
        /// </summary>
        private void MigrateNotFirstLineOfTable(DataRow workRow, string[] HTMLLine, NW8000HTMLFile OutFile)
        {
            // add parameter
            // modify 4-12-14
            if ((string)workRow["NW8Name"] == "TAB")
            {
                HTMLLine[0] = string.Format(CultureInfo.CurrentCulture, "&nbsp;");
                HTMLLine[1] = string.Format(CultureInfo.CurrentCulture, " Property Editor Tab =");

                HTMLLine[3] = FillLineThreeOnTabRow(workRow);
                HTMLLine[2] = FillLineTwoOnTabRow(workRow);

                HTMLLine[4] = "&nbsp;";
                OutFile.NewRow();
                OutFile.InsertColsBold(HTMLLine, 4, CW);
                HTMLLine[0] = "&nbsp;";
                // HTMLLine[0] is reused as the fifth cell's text, and InsertColsRed is given only
                // that one cell.
                OutFile.InsertColsRed(HTMLLine, 1);
                OutFile.CloseRow();
            }
            else
            {
                HTMLLine[0] = string.Format(CultureInfo.CurrentCulture, " {0}",
                    DBNull.Value.Equals(workRow["NSPAbbrev"]) ? " " : (string)workRow["NSPAbbrev"]);
                HTMLLine[1] = string.Format(CultureInfo.CurrentCulture, " - {0}",
                    (string)workRow["NSPAttribName"]);
                // Units: DBNull gives a space, EMPTY gives NA, anything else is shown as is.
                HTMLLine[3] = string.Format(CultureInfo.CurrentCulture, "{0}",
                    DBNull.Value.Equals(workRow["StrUnits"]) ? " " : ((string)workRow["StrUnits"]).Equals("EMPTY") ? "NA" : (string)workRow["StrUnits"]);

                DetermineValueToUseAndProcess(workRow, HTMLLine);

                HTMLLine[4] = "&nbsp;";
                OutFile.NewRow();

                // Values of 24 characters or more are written with InsertColsWithBreak instead of
                // InsertCols.
                if (HTMLLine[2].Length < 24)
                    OutFile.InsertCols(HTMLLine, 4, CW);
                else
                    OutFile.InsertColsWithBreak(HTMLLine, 4, CW, true);

                // Results1 supplies the red comments cell; DBNull shows a blank.
                HTMLLine[0] = DBNull.Value.Equals(workRow["Results1"]) ? "&nbsp;" : (string)workRow["Results1"];
                OutFile.InsertColsRed(HTMLLine, 1);
                OutFile.CloseRow();
            }
        }

        /// <summary>
        /// Raw StrValue for a TAB row, or a space for DBNull; unlike BuildLineTwo, EMPTY is not
        /// mapped to NA.
        /// </summary>
        private string FillLineTwoOnTabRow(DataRow workRow)
        {
            return string.Format(CultureInfo.CurrentCulture, "{0}", DBNull.Value.Equals(workRow["StrValue"]) ? " " : (string)workRow["StrValue"]);
        }

        /// <summary>
        /// Raw StrUnits for a TAB row, or a space for DBNull, with no EMPTY-to-NA mapping.
        /// </summary>
        private string FillLineThreeOnTabRow(DataRow workRow)
        {
            return string.Format(CultureInfo.CurrentCulture, "{0}",
                       DBNull.Value.Equals(workRow["StrUnits"]) ? " " : (string)workRow["StrUnits"]);
        }

        /// <summary>
        /// IntValue is used when it is non-negative and StrValue is shorter than two characters;
        /// otherwise the string path is taken. Example: IntValue 3 with StrValue "" gives "3";
        /// IntValue -1 with StrValue "EMPTY" gives "NA". StrValue is cast before BuildLineTwo's
        /// DBNull check, so a non-negative IntValue needs a string StrValue.
        /// </summary>
        private void DetermineValueToUseAndProcess(DataRow workRow, string[] HTMLLine)
        {
            if (((int)workRow["IntValue"] > -1) && ((string)workRow["StrValue"]).Length < 2)
                HTMLLine[2] = string.Format(CultureInfo.CurrentCulture, "{0}", (int)workRow["IntValue"]);
            else
                HTMLLine[2] = BuildLineTwo(workRow);
        }

        /// <summary>
        /// A DBNull StrValue gives a space, an empty StrValue falls back to DefStrVal, and EMPTY in
        /// whichever value is chosen becomes NA. Example: StrValue "" with DefStrVal "72" gives
        /// "72"; StrValue "On" gives "On".
        /// </summary>
        private string BuildLineTwo(DataRow workRow)
        {
            return string.Format(CultureInfo.CurrentCulture, "{0}", DBNull.Value.Equals(workRow["StrValue"]) ? " " : ((string)workRow["StrValue"]).Length < 1 ? ((string)workRow["DefStrVal"]).Equals("EMPTY") ? "NA" : (string)workRow["DefStrVal"] : ((string)workRow["StrValue"]).Equals("EMPTY") ? "NA" : (string)workRow["StrValue"]);
        }

        // this section displays those blocks that were SUCCESSFULLY MIGRATED
        private int MigratedBlocks(Collection<DataTable> blocks, int nPosition)
        {
            // A block is opened here when its first row is migrated, without issues and not
            // converted. This is the complement of the issues section's Issues test, so each
            // migrated, unconverted block falls into exactly one of the two sections.
            string[] HTMLLine = new string[5];

            OutFile.NewParagraph();

            // report on blocks migrated
            OutFile.WriteHeading2("<A name=\"Migrated\">NETWORK 8000 Blocks Migrated</A>");
            OutFile.WriteLabel(Migrated);

            // build report
            foreach (DataTable table in blocks)
            {
                DataRow[] dtRows = table.Select();

                bool isFirstLine = true;

                foreach (DataRow workRow in dtRows)
                {
                    // The first row decides the whole block: any failing flag breaks out before
                    // anything is written.
                    if (isFirstLine)
                    {
                        if (!(bool)workRow["Migrate"])
                        {
                            break;
                        }

                        if ((bool)workRow["Issues"])
                        {
                            break;
                        }

                        if ((bool)workRow["Converted"])
                        {
                            break;
                        }

                        // Same header layout as BuildReportTAbleRows: outer dark table, blank
                        // column, captioned block row carrying the anchor, then the five-column
                        // parameter table.
                        OutFile.CreateTableDark();
                        OutFile.NewRow();
                        OutFile.InsertColumnBlank();
                        string[] HTMLThreeLine = new string[2];
                        HTMLThreeLine[1] = baseHeaderLine[1];
                        HTMLThreeLine[0] = string.Format("<A NAME=\"{0}\"/>{1}", NW8000BlockVariable.NW8CheckBadCharacter(table.TableName), baseHeaderLine[0]);
                        OutFile.CreateTableGray(colSpan, HTMLThreeLine, 4);

                        HTMLLine[0] = string.Format("<B>{0}</B>", workRow["NW8Type"]);
                        HTMLLine[1] = (string)workRow["NW8Name"];
                        HTMLLine[2] = (string)workRow["NSPType"];
                        HTMLLine[3] = (string)workRow["NSPName"];
                        OutFile.NewRow();
                        OutFile.InsertCols(HTMLLine, 4, CW4Col);

                        OutFile.CreateTableGray(HeaderLine, 5);
                        isFirstLine = false;
                    }
                    else
                    {
                        // Same row filter and rendering as MigrateNotFirstLineOfTable, written
                        // inline; changes to one should be made to both.
                        if ((bool)workRow["Migrate"] ||
                            ((CheckAlarmType(workRow) && CheckPrintGroup(workRow))))
                        {
                            // add parameter
                            // More 4-12-14
                            if ((string)workRow["NW8Name"] == "TAB")
                            {
                                HTMLLine[0] = string.Format(CultureInfo.CurrentCulture, "&nbsp;");
                                HTMLLine[1] = string.Format(CultureInfo.CurrentCulture, " Property Editor Tab =");

                                HTMLLine[3] = FillLineThreeOnTabRow(workRow);
                                HTMLLine[2] = FillLineTwoOnTabRow(workRow);

                                HTMLLine[4] = "&nbsp;";
                                OutFile.NewRow();
                                OutFile.InsertColsBold(HTMLLine, 4, CW);
                                HTMLLine[0] = "&nbsp;";
                                OutFile.InsertColsRed(HTMLLine, 1);
                                OutFile.CloseRow();
                            }
                            else
                            {
                                HTMLLine[0] = string.Format(CultureInfo.CurrentCulture, " {0}",
                                    DBNull.Value.Equals(workRow["NSPAbbrev"]) ? " " : (string)workRow["NSPAbbrev"]);

                                HTMLLine[1] = string.Format(CultureInfo.CurrentCulture, " - {0}",
                                    (string)workRow["NSPAttribName"]);
                                HTMLLine[3] = string.Format(CultureInfo.CurrentCulture, "{0}",
                                    DBNull.Value.Equals(workRow["StrUnits"]) ? " " : ((string)workRow["StrUnits"]).Equals("EMPTY") ? "NA" : (string)workRow["StrUnits"]);

                                // Same value rule as DetermineValueToUseAndProcess and
                                // BuildLineTwo.
                                if (((int)workRow["IntValue"] > -1) && ((string)workRow["StrValue"]).Length < 2)
                                {
                                    HTMLLine[2] = string.Format(CultureInfo.CurrentCulture, "{0}", (int)workRow["IntValue"]);
                                }
                                else
                                {
                                    HTMLLine[2] = string.Format(CultureInfo.CurrentCulture, "{0}",
                                        DBNull.Value.Equals(workRow["StrValue"])
                                            ? " "
                                            : ((string) workRow["StrValue"]).Length < 1
                                                ? ((string) workRow["DefStrVal"]).Equals("EMPTY")
                                                    ? "NA"
                                                    : (string) workRow["DefStrVal"]
                                                : ((string) workRow["StrValue"]).Equals("EMPTY")
                                                    ? "NA"
                                                    : (string) workRow["StrValue"]);
                                }

                                HTMLLine[4] = "&nbsp;";
                                OutFile.NewRow();
                                if (HTMLLine[2].Length < 24)
                                    OutFile.InsertCols(HTMLLine, 4, CW);
                                else
                                    OutFile.InsertColsWithBreak(HTMLLine, 4, CW, true);

                                HTMLLine[0] = DBNull.Value.Equals(workRow["Results1"]) ? "&nbsp;" : (string)workRow["Results1"];
                                OutFile.InsertColsRed(HTMLLine, 1);
                                OutFile.CloseRow();
                            }
                        }
                    }
                }

                // close this table
                if (!isFirstLine)
                {
                    // Same reverse-order close as in MigratedWithIssues, done only when the block
                    // header was written.
                    OutFile.CloseTable();
                    OutFile.CloseColumnBlank();
                    OutFile.CloseRow();
                    OutFile.CloseTable();
                }
            }
            // Position is returned unchanged.
            return nPosition;
        }

        /// <summary>
        /// True when the row's NW8Type equals COS, MTR, ALARM or SGRP2, ignoring case. It is
        /// combined with CheckPrintGroup so that PRINT and Type rows of these types are listed even
        /// when not migrated.
        /// </summary>
        private static bool CheckAlarmType(DataRow checkRow)
        {
            // NW8Type
            string[] alarmTypes = { "COS", "MTR", "ALARM", "SGRP2" };
            for (int i = 0; i < alarmTypes.Length; i++)
            {
                if (string.Compare((string)checkRow["NW8Type"], alarmTypes[i], true, CultureInfo.CurrentCulture) == 0)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// True when NW8Name is PRINT or Type, ignoring case, so "type" and "TYPE" match too.
        /// </summary>
        private static bool CheckPrintGroup(DataRow checkRow)
        {
            // NW8Name
            string[] printOptions = { "PRINT", "Type" };
            for (int i = 0; i < printOptions.Length; i++)
            {
                if (string.Compare((string)checkRow["NW8Name"], printOptions[i], true, CultureInfo.CurrentCulture) == 0)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Counts tables whose first row has Migrate set and neither Issues nor Converted, the test
        /// MigratedBlocks applies to a block's first row. Rows[0] is read unguarded, so every table
        /// needs at least one row.
        /// </summary>
        private static int BlocksMigratedNoIssues(Collection<DataTable> blocks)
        {
            int counter = 0;

            foreach (DataTable table in blocks)
            {
                if ((bool)table.Rows[0]["Migrate"])
                {
                    if (!(bool)table.Rows[0]["Issues"])
                    {
                        if (!(bool)table.Rows[0]["Converted"])
                        {
                            counter++;
                        }
                    }
                }
            }

            return counter;
        }

        /// <summary>
        /// Counts blocks marked by at least one issue and, as a side effect, fills the issue
        /// counters printed in the summary. The first row's IssueNumber is classified one way and
        /// later rows another way. A first-row NOT_SUPPORTED ends that block's scan after the row.
        /// The count follows IssueNumber values, not the Issues flag that MigratedWithIssues uses
        /// to select its blocks.
        /// </summary>
        private int BlocksMigratedWithIssues(Collection<DataTable> blocks)
        {
            int counter = 0;

            // issueFound and isFirstLine are reset after each table; notSupportedFound is reset as
            // soon as it is used.
            bool issueFound = false;
            bool isFirstLine = true;
            bool notSupportedFound = false;

            // prepare to report on poll conversion issues
            int[] issueReport = new int[5];
            // CountIssues fills the five-slot array, and only slot 1 is kept as the poll issue
            // count.
            if (NW8000Process.Poll != null)
            {
                NW8000Process.Poll.CountIssues(issueReport);
                pollIssues = issueReport[1];
            }

            // prepare to issues by referencing NSS names
            foreach (DataTable table in blocks)
            {
                // ASD/GCS Network have addressing issues and schedule issues and has to be assessed here
                if (IsScheduleType(table))
                {
                    // Schedule issues come from the process-wide schedule object, summed per
                    // schedule-type table, and do not mark the block.
                    NW8000Schedules ns = null;

                    if (NW8000Process.Schedule != null)
                    {
                        ns = NW8000Process.Schedule;
                        ScheduleIssues += ns.IssueCount(table);
                    }
                }

                // assess different issues here
                // capturing issues from the conversion
                DataRow[] dtRows = table.Select();

                foreach (DataRow workRow in dtRows)
                {
                    if (isFirstLine)
                    {
                        if (!DBNull.Value.Equals(workRow["IssueNumber"]))
                        {
                            // First-row classification: TREND_CLEAR, SCHEDULE_LINK and
                            // TREND_STRING are ignored, NO_LOG_POINT counts as a trend issue
                            // without marking the block, and any other number not listed marks the
                            // block.
                            switch ((Messages.Issues)workRow["IssueNumber"])
                            {
                                // make sure here not to count schedule issues or trend issues
                                case Messages.Issues.TREND_CLEAR:
                                case Messages.Issues.SCHEDULE_LINK:
                                case Messages.Issues.TREND_STRING:
                                    break;

                                // Counts the unsupported type without marking the block; the flag
                                // set here keeps isFirstLine true so the loop stops after this
                                // row.
                                case Messages.Issues.NOT_SUPPORTED:
                                    NotSupportedObjects++;
                                    notSupportedFound = true;
                                    break;

                                case Messages.Issues.LINK_NOT_FOUND:
                                    BlocksWithNoLinks++;
                                    issueFound = true;
                                    break;

                                case Messages.Issues.NO_LOG_POINT:
                                    TrendIssues++;
                                    break;

                                default:
                                    issueFound = true;
                                    break;
                            }
                        }

                        // Example: a first row with NOT_SUPPORTED leaves isFirstLine true and
                        // clears the flag, so the break below ends this table. A DBNull
                        // IssueNumber instead moves on to the parameter rows.
                        if (!notSupportedFound)
                        {
                            isFirstLine = false;
                        }
                        else
                        {
                            notSupportedFound = false;
                        }
                    }
                    else
                    {
                        if (!DBNull.Value.Equals(workRow["IssueNumber"]))
                        {
                            switch ((Messages.Issues)workRow["IssueNumber"])
                            {
                                // These count as trend issues but do not mark the block.
                                case Messages.Issues.CREATE_SCHEDULE:
                                case Messages.Issues.TREND_CLEAR:
                                case Messages.Issues.TREND_STRING:
                                    TrendIssues++;
                                    break;

                                // Link problems add to the link error count and mark the block.
                                case Messages.Issues.MISSING_REFERENCE:
                                case Messages.Issues.NO_DEFINE_LINK:
                                case Messages.Issues.LINK_NOT_FOUND:
                                case Messages.Issues.NON_SCHEDULE_LINK:
                                case Messages.Issues.MISSING_INPUT_LINK:
                                case Messages.Issues.EXTERNAL_LINK:
                                    LinkErrorCount++;
                                    issueFound = true;
                                    break;
                                case Messages.Issues.BAD_LINK:
                                    // The choice between the trend and link counters uses a
                                    // case-sensitive TREND prefix, while the marking test below
                                    // ignores case for Trend and Poll. Example: TREND5 adds a
                                    // trend issue only; POLL2 adds a link error without marking;
                                    // AHU1 adds a link error and marks the block.
                                    if (table.TableName.StartsWith("TREND", false, CultureInfo.CurrentCulture))
                                    {
                                        TrendIssues++;
                                    }
                                    else
                                    {
                                        LinkErrorCount++;
                                    }

                                    if (!table.TableName.StartsWith("Trend", true, CultureInfo.CurrentCulture) &&
                                        !table.TableName.StartsWith("Poll", true, CultureInfo.CurrentCulture))
                                    {
                                        issueFound = true;
                                    }
                                    break;
                                // Counted as a link error without marking the block.
                                case Messages.Issues.SCHEDULE_LINK:
                                    LinkErrorCount++;
                                    break;

                                case Messages.Issues.BAD_UNITS:
                                    UnitsErrorCount++;
                                    issueFound = true;
                                    break;

                                case Messages.Issues.RANGE_CHECK:
                                    DefaultErrorCount++;
                                    issueFound = true;
                                    break;

                                // Address problems feed the ASD Network counter and mark the
                                // block.
                                case Messages.Issues.DUPLICATE_ADDRESS:
                                case Messages.Issues.ADDRESS_RANGE:
                                    AsdAddressIssues++;
                                    issueFound = true;
                                    break;

                                default:
                                    break;
                            }
                        }
                    }
                    // True here only after a first-row NOT_SUPPORTED, so the rest of that table is
                    // skipped.
                    if (isFirstLine)
                    {
                        break;
                    }
                }

                // Each block counts at most once, however many issues its rows carry. Example:
                // rows with BAD_UNITS and RANGE_CHECK add one to each of those counters but only
                // one to the result.
                if (issueFound)
                {
                    counter++;
                }

                issueFound = false;
                isFirstLine = true;
            }

            return counter;
        }

        /// <summary>
        /// True when the first row's NW8Type equals any scheduleTypes entry, ignoring case. Unlike
        /// TestForScheduleLink, it looks at the type column rather than the table name, and it
        /// keeps looping after a match.
        /// </summary>
        private bool IsScheduleType(DataTable BlockTable)
        {
            bool isScheduleType = false;

            for (int i = 0; i < scheduleTypes.Length; i++)
            {
                if (string.Compare((string)(BlockTable.Rows[0]["NW8Type"]), scheduleTypes[i], true, CultureInfo.CurrentCulture) == 0)
                {
                    isScheduleType = true;
                }
            }

            return isScheduleType;
        }

        /// <summary>
        /// Counts tables whose first row is neither migrated nor converted and whose Schedule is
        /// DBNull or false, mirroring the filter InsertNotMigrated applies to its rows. Tables
        /// without rows are skipped here, unlike the counters that read Rows[0] directly.
        /// </summary>
        private static int FailedBlockCount(Collection<DataTable> blocks)
        {
            int counter = 0;

            foreach (DataTable table in blocks)
            {
                if (table.Rows.Count > 0)
                {
                    DataRow workRow = table.Select()[0];

                    if (!(bool)workRow["Migrate"])
                    {
                        if (!(bool)workRow["Converted"])
                        {
                            if (DBNull.Value.Equals(workRow["Schedule"]))
                            {
                                counter++;
                            }
                            else
                            {
                                if (!(bool)workRow["Schedule"])
                                {
                                    counter++;
                                }
                            }
                        }
                    }
                }
            }

            return (counter);
        }

        /// <summary>
        /// A block counts as converted when its first row is Converted and it is not migrated, has
        /// NW8Type OSS, or has an NSPType starting with TREND, provided NSPType does not start with
        /// NSP in any case. Failing that, a Schedule flag of true counts it under the same NSP
        /// exclusion. Example: Converted, Migrate true, NW8Type AI and NSPType TREND1 counts; with
        /// NSPType NSPX it does not.
        /// </summary>
        private static int ConvertedBlocksCount(Collection<DataTable> blocks)
        {
            int counter = 0;

            foreach (DataTable table in blocks)
            {
                // This is confusing but if object is in migrate state then all leaf values get changed to migrated.
                // If that NSP was converted then it will appear in converted category as well as being migrated
                // When this count is taken the converted only assessment is used to see how many were converted.
                // Also need to count Schedules and include those as converted

                // This is for migrated that get converted
                // We need to count the converted and exclude the migrated that were not converted
                if ((bool)table.Rows[0]["Converted"] &&
                    (((!(bool)table.Rows[0]["Migrate"]) || ((string)table.Rows[0]["NW8Type"]).Equals("OSS") || ((string)table.Rows[0]["NSPType"]).StartsWith("TREND", false, CultureInfo.CurrentCulture)) && !((string)table.Rows[0]["NSPType"]).StartsWith("NSP", true, CultureInfo.CurrentCulture)))
                {
                    counter++;
                }
                else
                {
                    if (!DBNull.Value.Equals(table.Rows[0]["Schedule"]) && (bool)(table.Rows[0]["Schedule"]))
                    {
                        if ((!((string)table.Rows[0]["NSPType"]).StartsWith("NSP", true, CultureInfo.CurrentCulture)))
                        {
                            counter++;
                        }
                    }
                }
            }

            return (counter);
        }

        /// <summary>
        /// Closes and releases OutFile when disposing is true; being virtual, it lets a derived
        /// class add its own cleanup.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                OutFile.CloseFile();
                OutFile.Dispose();
            }
        }

        /// <summary>
        /// Runs the managed cleanup, then suppresses finalization for this instance.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
