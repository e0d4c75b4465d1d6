using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Writes three sections in a row into a caller-owned HTML file: field controllers with
    /// addresses, controller groups, and external link blocks. All three share the nine-entry
    /// TableReport buffer, and every write clears it again.
    /// </summary>
    internal class NW8000TorridorFieldControllerList
    {
        /// <summary>
        /// This is the HTML file we create as results of the conversion.
        /// </summary>
        private NW8000HTMLFile locOutFile;

        /// <summary>
        /// The FLO2 blocks in HBox4 group off to the left.
        /// </summary>
        private const int MicroFlo2 = 0;

        /// <summary>
        /// Shared row buffer. Every header and row writer resets all nine entries to "", so no cell
        /// carries over from one row to the next.
        /// </summary>
        private string[] TableReport { get; set; } = new string[9];
        /// <summary>
        /// NSPType values that count as external link blocks. Both the outer loop and
        /// TestForExternalLink compare against this list.
        /// </summary>
        private string[] ExternalLinkBlockType { get; } = { "Apt", "Dpt", "PollDv", "PollAv", "RlcmAv",
                                                "RlcmDv", "RnetAv", "RnetDv", "Sgcm"};

        /// <summary>
        /// This routine will create the file we are going to use for the report,
        /// generate the header and then start filling in the data we found in the
        /// block list. This is a three part report following the process of the
        /// Legacy DM tool as:
        /// 
        /// NETWORK 8000 Field Controller List
        /// Field Controller Groups
        /// Other Links (Outside StruxureWare NW8000)
        /// </summary>
        /// <param name="Blocks">The file we are reading that was changed to MicroFlo II's.</param>
        /// <param name="header">Information about the TORRIDOR we read.</param>
        /// <param name="OutFile">The report file we will write to.</param>
        public void GenerateReport(Collection<DataTable> Blocks, NW8000HeaderInformation header, NW8000HTMLFile OutFile)
        {
            // The file is owned by the caller. This class only writes headings and tables into it
            // and never opens or closes the file itself.
            locOutFile = OutFile;

            // This order sets the section order in the report. Each section leaves TableReport
            // cleared for the next one.
            CreateReportTable(Blocks);

            CreateGroupReport(Blocks);

            CreateExternalLinkReport(Blocks);
        }

        /// <summary>
        /// This routine goes through the large list of blocks, picks out the ones
        /// linked to address outside of StruxureWire NW8000.
        /// </summary>
        /// <param name="Blocks">Our list of blocks to read from.</param>
        private void CreateExternalLinkReport(Collection<DataTable> Blocks)
        {
            bool FirstTime = true;
            int j = 0;

            locOutFile.WriteHeading1("Other Links (Outside StruxureWare NW8000)");
            foreach (DataTable dt in Blocks)
            {
                // Tables with no rows are skipped, because the block type is read from row 0.
                if (dt.Rows.Count > 0) //Pretties up the code
                {
                    DataRow testBlock = dt.Rows[0];
                    for (int i = 0; i < ExternalLinkBlockType.Length; i++)
                    {
                        // The NSPType must match the list exactly, and TestForExternalLink must
                        // also agree based on NW8Type. The break stops one block from being added
                        // twice.
                        if (((string)testBlock["NSPType"] == ExternalLinkBlockType[i]) && TestForExternalLink(dt))
                        {
                            FirstTime = AddItemToReportTable(testBlock, j, FirstTime, out j);
                            break;
                        }
                    }
                }
            }
            // FirstTime is still true when no block matched. In that case no table was ever
            // opened, so only the "None to report" note is written.
            if (!FirstTime)
            {
                // AddItemToReportTable has already written each row and cleared the buffer. This
                // last call writes an all-blank row before the table is closed.
                WriteLinkRow();
                locOutFile.CloseTable();
                return;
            }
            locOutFile.WriteHeading4("None to report");
        }

        /// <summary>
        /// Add the item to the to be put in the report.
        /// </summary>
        /// <param name="testBlock">The block we are testing.</param>
        /// <param name="j">Counter into the table.</param>
        /// <param name="FirstTime">If this is the first time we are in this.</param>
        /// <param name="out_j">Will be what was passed in as j when leaving the routine.</param>
        /// <returns></returns>
        private bool AddItemToReportTable(DataRow testBlock, int j, bool FirstTime, out int out_j)
        {
            if (FirstTime)
            {
                Report3Header();
                FirstTime = false;
            }
            // The j++ always makes j at least 1, so the check below always passes. Every item
            // therefore becomes its own row, and out_j always comes back as 0.
            TableReport[j++] = string.Format(CultureInfo.CurrentCulture, "{0}:{1}", testBlock["NSPType"], testBlock["NSPName"]);
            if (j > 0)
            {
                WriteLinkRow();
                j = 0;
            }
            out_j = j;
            return FirstTime;
        }

        /// <summary>
        /// This will see if this block is an external link block, needs to abort if not.
        /// </summary>
        /// <param name="testItem">The block we are fixing.</param>
        /// <returns></returns>
        private bool TestForExternalLink(DataTable testItem)
        {
            bool test = false;
            DataRow dr = testItem.Rows[0];
            for (int i = 0; i < ExternalLinkBlockType.Length; i++)
            {
                // Compared ignoring case, unlike the exact match in the caller. Any match lets the
                // NW8Type switch decide.
                if (string.Compare((string)dr["NSPType"], ExternalLinkBlockType[i], true, CultureInfo.CurrentCulture) == 0)
                {
                    switch ((string)dr["NW8Type"])
                    {
                        case "APT": case "DPT":
                            // APT and DPT blocks count as links only when their name contains
                            // POLL, in any case.
                            if(((string)dr["NSPName"]).ToUpper().Contains("POLL"))
                            {
                                test = true;
                            }
                            break;
                        case "POLL": case "RLCM": case "RNET": case "SGCM":
                            test = true; 
                            break;
                            default:
                            break;
                    }
                }
            }
            return test;
        }

        /// <summary>
        /// This routine goes through the large list of blocks, picks out the ones
        /// GROUP value to build our 'Group' blocks for output.
        /// </summary>
        /// <param name="Blocks">Our list of blocks to read from.</param>
        private void CreateGroupReport(Collection<DataTable> Blocks)
        {
            bool FirstTime = true;
            int j = 0;

            locOutFile.WriteHeading1("Field Controller Groups");
            foreach (DataTable dt in Blocks)
            {
                if (dt.TableName.StartsWith("SGRP",true, CultureInfo.CurrentCulture))
                {
                    if (FirstTime)
                    {
                        Report2Header();
                        FirstTime = false;
                    }
                    // Type is passed by value and both out results are discarded, so Type stays 7
                    // here. Because MicroFlo2 is 0, CheckAndReportMicroFlo2 writes nothing for
                    // this call.
                    int Type = 7;
                    // Only the Group and CType rows fill the group row. Group fills column 2,
                    // CType fills column 1, and both fill column 0 with the block name.
                    DataRow[] checkSGRP = dt.Select("NSPName = 'Group' OR NSPName = 'CType'");
                    foreach (DataRow SGRP in checkSGRP)
                    {
                        CheckAndSetFloGroupAndFloType(j, Type, SGRP, dt, out _, out _);
                    }
                    // One row per SGRP table. It is written even when no selected row had UseXML
                    // set, and then it is blank.
                    WriteGroupRow();
                    CheckAndReportMicroFlo2(Type, Blocks, j);
                }
            }
            if (!FirstTime)
            {
                locOutFile.CloseTable();
                return;
            }
            locOutFile.WriteHeading4("None to report");
        }

        /// <summary>
        /// This will take a look at the SGRP and set the props named and values so we can output
        /// the correct SGRP report table.
        /// </summary>
        /// <param name="floGroup">The field controller group we are on in the list.</param>
        /// <param name="floType">The type of device we are using as a field controller group.</param>
        /// <param name="sgrp">An find of the NSPName with 'Group' or 'CType' in it.</param>
        /// <param name="dt">The table we are checking for group data.</param>
        /// <param name="floTypeOut">The floType, changed if we found one.</param>
        /// <param name="floGroupOut">The floGroup, changed if we found one.</param>
        private void CheckAndSetFloGroupAndFloType(int floGroup, int floType, DataRow sgrp, DataTable dt,
                                                 out int floTypeOut, out int floGroupOut)
        {
            floGroupOut = floGroup;
            floTypeOut = floType;
            // Rows with UseXML false leave TableReport untouched, so those cells stay blank.
            if ((bool)sgrp["UseXML"])
            {
                if (((string)sgrp["NSPName"] == "Group"))
                {
                    TableReport[2] = string.Format(CultureInfo.CurrentCulture, "<CENTER>Group {0}</CENTER>", (int)sgrp["IntValue"]);
                    floGroupOut = (int)sgrp["IntValue"];
                }
                else
                {
                    TableReport[1] = string.Format(CultureInfo.CurrentCulture, "{0}", NameRepair((string)sgrp["StrValue"]));
                    // The returned type is IntValue + 1. An IntValue of 0 gives 1.
                    floTypeOut = (int)sgrp["IntValue"] + 1;
                }
                DataRow homeT = dt.Rows[0];
                // The type is left-aligned and padded to 5 characters. For example, "Sgrp2" and
                // "Bldg" give "Sgrp2:Bldg".
                TableReport[0] = string.Format(CultureInfo.CurrentCulture, "{0,-5}:{1}", (string)homeT["NSPType"],
                                                                                         (string)homeT["NSPName"]);
            }
        }

        /// <summary>
        /// This looks to see if we have a mixed board in our table reported here.
        /// </summary>
        /// <param name="floType">The field controller type we are working with.</param>
        /// <param name="blocks">Our list of blocks to work with.</param>
        /// <param name="floGroup">The field controller group we are working with.</param>
        private void CheckAndReportMicroFlo2(int floType, Collection<DataTable> blocks, int floGroup)
        {
            if (floType == MicroFlo2)
            {
                // Clears the name and type cells, so the extra rows show only the FLO2 table name
                // in the group column.
                TableReport[0] = TableReport[1] = "";
                foreach (DataTable dt in blocks)
                {
                    if (dt.TableName.StartsWith("FLO2"))
                    {
                        // Only the first GROUP row of each FLO2 table is compared against
                        // floGroup.
                        DataRow[] getRepRecord = dt.Select("NW8Name = 'GROUP'");
                        if(getRepRecord.Length != 0)
                        {
                            if ((int)getRepRecord[0]["IntValue"] == floGroup)
                            {
                                TableReport[2] = dt.TableName;
                                WriteGroupRow();
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Correct names used for different field controllers.
        /// </summary>
        /// <param name="m_strName">Incoming raw string.</param>
        /// <returns>Modified name as a string.</returns>
        private string NameRepair(string m_strName)
        {
            string[] FixedName = { "MicroFlo II", "MicroZone II", "PEM 1", "Lighting Interface Module" };
            string[] CheckString = { "MicroFlo", "MicroZone", "Pem1", "Lighting" };

            // The first prefix that matches, ignoring case, wins. A name that matches none of them
            // comes back unchanged.
            for (int i = 0; i < 4; i++)
            {
                if (m_strName.StartsWith(CheckString[i], true, CultureInfo.CurrentCulture))
                {
                    return FixedName[i];
                }
            }
            return m_strName;
        }


        /// <summary>
        /// This one will write a row to the table we are creating.
        /// </summary>
        private void WriteLinkRow()
        {
            int[] CellSi = { 200, 200 };
            locOutFile.NewRow();
            // Only the first of the two cells from TableReport is passed, so each link row shows a
            // single Type:Name entry.
            locOutFile.InsertCols(TableReport, CellSi.Length - 1, CellSi);
            locOutFile.CloseRow();
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }

        /// <summary>
        /// This one will write a row to the table we are creating.
        /// </summary>
        private void WriteGroupRow()
        {
            int[] CellSi = { 170, 170, 170 };
            locOutFile.NewRow();
            // Writes the block name, device type and group columns. The remaining buffer entries
            // are not used.
            locOutFile.InsertCols(TableReport, CellSi.Length, CellSi);
            locOutFile.CloseRow();
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }


        /// <summary>
        /// This routine goes through the list of tables and
        /// </summary>
        /// <param name="Blocks">Collection of all tables we are converting and making connections with.</param>
        private void CreateReportTable(Collection<DataTable> Blocks)
        {
            string blockType = "";
            string BlockName = "";
            int GcsAddress = 0;
            bool FirstTime = true;

            int j = 0;

            locOutFile.WriteHeading1("NETWORK 8000 Field Controller List");
            for (int i = 0; i < Blocks.Count; i++)
            {
                // The pending row is flushed at the start of each later pass, so every valid block
                // gets its own row. The row for the last block is flushed after the loop.
                if (j > 0)
                {
                    WriteTableRow();
                    j = 0;
                }

                DataTable dt = Blocks[i];
                if(ValidType(dt))
                {
                    if (FirstTime)
                    {
                        Report1Header();
                        FirstTime = false;
                    }

                    // Prefers the Addr attribute. When Addr is missing, AddGcsAddressToReport
                    // falls back to CvvNu.
                    DataRow[] ReportAddrRows = dt.Select("NSPAbbrev = 'Addr'");
                    if (ReportAddrRows.Length != 0)
                    {
                        GcsAddress = (int)ReportAddrRows[0]["IntValue"];
                        blockType = (string)dt.Rows[0]["NSPType"];
                        BlockName = (string)dt.Rows[0]["NSPName"];
                    }
                    else
                    {
                        // -1 marks "no Addr row". Blocks with that marker still get a name cell
                        // from the CvvNu lookup when one exists.
                        GcsAddress = -1;
                    }
                    AddGcsAddressToReport(ReportAddrRows, blockType, BlockName, GcsAddress, dt, j, out j);
                }
            }

            if (!FirstTime)
            {
                WriteTableRow();
                locOutFile.CloseTable();
                return;
            }
            locOutFile.WriteHeading4("None to report");
        }

        /// <summary>
        /// This will add the GCS address to the report.
        /// </summary>
        /// <param name="ReportAddrRows">If we found an ADDR attribute in the block.</param>
        /// <param name="blockType">The block type.</param>
        /// <param name="BlockName">The name of this block.</param>
        /// <param name="GcsAddress">The GCS address for this report.</param>
        /// <param name="TableForReport">Table for the block.</param>
        /// <param name="j">Index into the table.</param>
        /// <param name="out_j">The updated index into the table.</param>
        private void AddGcsAddressToReport(DataRow[] ReportAddrRows, string blockType, string BlockName,
                                        int GcsAddress, DataTable TableForReport, int j, out int out_j)
        {
            out_j = j;
            if (ReportAddrRows.Length != 0)
            {
                TableReport[out_j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0}:{1,-15}</CENTER>", blockType, BlockName);
                // Addresses of -1 and 255 get a name cell but an empty address cell.
                if ((GcsAddress != -1) && (GcsAddress != 255))
                {
                    TableReport[out_j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0:D}</CENTER>", GcsAddress);
                }
            }
            if (ReportAddrRows.Length < 1)
            {
                // Used only when the block has no Addr row. A block with neither Addr nor CvvNu
                // adds nothing, and its pending row is blank.
                DataRow[] GcsLocalAddress = TableForReport.Select("NSPAbbrev = 'CvvNu'");
                if (GcsLocalAddress.Length != 0)
                {
                    GcsAddress = (int)GcsLocalAddress[0]["IntValue"];
                    blockType = (string)TableForReport.Rows[0]["NSPType"];
                    BlockName = (string)TableForReport.Rows[0]["NSPName"];
                }
                if (GcsLocalAddress.Length != 0)
                {
                    TableReport[out_j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0}:{1,-15}</CENTER>", blockType, BlockName);
                    if ((GcsAddress != -1) && (GcsAddress != 255))
                    {
                        TableReport[out_j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0:D}</CENTER>", GcsAddress);
                    }
                }
            }
        }

        /// <summary>
        /// The headr for the report we are creating of HBoxes in this file.
        /// </summary>
        private void Report1Header()
        {
            TableReport[0] = "POINT BLOCK";
            TableReport[1] = "ADDRS";
            TableReport[2] = ""; 
            TableReport[3] = "";
            int[] CellSizes = { 0, 1, 2, 2 };
            // The cell-size array and count 2 describe how the header columns are laid out. This
            // method passes them on and does not interpret them.
            locOutFile.CreateTableGray(CellSizes, TableReport, 2);
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }

        /// <summary>
        /// The headr for the GROUP report we are creating of HBoxes in this file.
        /// </summary>
        private void Report2Header()
        {
            TableReport[0] = "Block Name";
            TableReport[1] = "Device Type";
            TableReport[2] = "Group Address";
            locOutFile.CreateTableGray(TableReport, 3);
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }

        /// <summary>
        /// The headr for the external link report we are creating in this file.
        /// </summary>
        private void Report3Header()
        {
            // Both header entries carry the same text. Only the first two buffer entries are set.
            TableReport[0] = TableReport[1] = "Block Type:Name";

            int[] CellSize = { 2, 0 };
            locOutFile.CreateTableGray(CellSize, TableReport, 2);
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }

        /// <summary>
        /// Sees if this is one of the types we need to fill our table correctly, will have gaps
        /// if we write the width as present on the end points.
        /// </summary>
        /// <param name="TableToCheck">The block table we are checking.</param>
        /// <returns>True, if this tag is in our list of valid Tags.</returns>
        private bool ValidType(DataTable TableToCheck)
        {
            string[] ValidTypes = { "VVBOX", "FLO2", "LIM", "MN", "MNFLO", "PEM1", "ZONE2"};

            for (int i = 0; i < ValidTypes.Length; i++)
            {
                // Matches the exact, case-sensitive NW8Type of row 0. Empty tables are never
                // valid.
                if ((TableToCheck.Rows.Count > 0) && (ValidTypes[i] == (string)TableToCheck.Rows[0]["NW8Type"]))
                {
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// This will write the row of information we have decocded from this node.
        /// </summary>
        private void WriteTableRow()
        {
            locOutFile.NewRow();
            int[] TableCols = { 110, 60, 110, 60, 110, 60 };
            // Writes the buffer with a count of 2, which matches the name and address cells filled
            // for each block.
            locOutFile.InsertNodeColsRight(TableReport, 2, TableCols);
            locOutFile.CloseRow();
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }

    }
}
