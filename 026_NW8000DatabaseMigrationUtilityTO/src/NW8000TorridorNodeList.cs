using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Lists physical point blocks, meaning every block whose NW8Type is not a field controller
    /// type. Up to three blocks share a row, with name, PT and GCS cells for each.
    /// </summary>
    internal class NW8000TorridorNodeList
    {
        /// <summary>
        /// This is the HTML file we create as results of the conversion.
        /// </summary>
        private NW8000HTMLFile locOutFile;

        private string[] TableReport { get; set; } = new string[9];

        /// <summary>
        /// This routine will fill in the report file with the data we found in the
        /// block list.
        /// </summary>
        /// <param name="Blocks">The file we are reading that was changed to MicroFlo II's.</param>
        /// <param name="header">Information about the TORRIDOR we read.</param>
        /// <param name="OutFile">The report file we will write to.</param>
        public void GenerateReport(Collection<DataTable> Blocks, NW8000HeaderInformation header, NW8000HTMLFile OutFile)
        {
            locOutFile = OutFile;

            CreateReportTable(Blocks);
        }

        /// <summary>
        /// This routine goes through the list of tables and
        /// </summary>
        /// <param name="Blocks">Collection of all tables we are converting and making connections with.</param>
        private void CreateReportTable(Collection<DataTable> Blocks)
        {
            int j = 0;
            string blockType = "";
            string blockName = "";
            int gcsPt = 0;
            int gcsAddress = 0;
            bool FirstTime = true;

            locOutFile.WriteHeading1("NETWORK 8000 Physical Point List");
            // These header cells are set before the loop and are used only on the first call to
            // StartTheOutputTableAndFill. After that the buffer is cleared.
            TableReport[0] = "POINT BLOCK";
            TableReport[1] = "GCS";
            TableReport[2] = "PT";
            TableReport[3] = "";
            TableReport[4] = "";
            // Entries 5 and 8 copy "PT". The other header entries 6 and 7 are never set and stay
            // null.
            TableReport[5] = TableReport[8] = TableReport[2];

            foreach (DataTable dt in Blocks)
            {
                // Each block adds three cells, so a full row of three blocks is flushed before the
                // next block is added.
                if (j > 2)
                {
                    WriteTableRow();
                    j = 0;
                }

                if (ValidType(dt))
                {
                    // The abbreviation looked up here is "Addrs", not the "Addr" used in the field
                    // controller list.
                    DataRow[] ReportAddrRows = dt.Select("NSPAbbrev = 'Addrs'");
                    gcsAddress = -1;
                    if (ReportAddrRows.Length != 0)
                    {
                        gcsAddress = (int)ReportAddrRows[0]["IntValue"];
                        blockType = (string)dt.Rows[0]["NSPType"];
                        blockName = (string)dt.Rows[0]["NSPName"];
                    }
                    // gcsPt is read only when an Addrs row was found. When gcsAddress is -1, gcsPt
                    // keeps the value from the previous block, but the Virtual path does not print
                    // it.
                    if ((gcsAddress != -1) || (gcsAddress == 255))
                    {
                        gcsPt = DetermineGcsPt(dt);
                    }
                    // Blocks without Addrs are left out completely and do not use a slot in the
                    // row.
                    if (ReportAddrRows.Length != 0)
                    {
                        j = StartTheOutputTableAndFill(FirstTime, j, blockType, blockName, gcsPt, gcsAddress);
                        FirstTime = false;
                    }
                }
            }
            PutTheTableToOutput(FirstTime);
        }

        /// <summary>
        /// This will put the file to the output when we are done filling it in.
        /// </summary>
        /// <param name="firstTime">If we found put anything into our table.</param>
        private void PutTheTableToOutput(bool firstTime)
        {
            if (!firstTime)
            {
                WriteTableRow();
                locOutFile.CloseTable();
                return;
            }
            locOutFile.WriteHeading4("None to report");
        }

        /// <summary>
        /// This gets the GCS PT value.
        /// </summary>
        /// <param name="tableForReport">The block we are using.</param>
        /// <returns>int GCS PT value from the block.</returns>
        private int DetermineGcsPt(DataTable tableForReport)
        {
            DataRow[] GCSPtAddr = tableForReport.Select("NSPAbbrev = 'GcsAd'");
            int test;
            if (GCSPtAddr.Length != 0)
            {
                test = (int)GCSPtAddr[0]["IntValue"];
            }
            else
            {
                // A block with no GcsAd row reports PT 0.
                test = 0;
            }
            return test;
        }

        /// <summary>
        /// This will start up the output to the report and fill in the starting part of
        /// the first table.
        /// </summary>
        /// <param name="firstTime">True if this is our first time here.</param>
        /// <param name="j">Our index into the output updated by a routine call.</param>
        /// <param name="blockType">The type of device we are writing about.</param>
        /// <param name="blockName">The block we are working on.</param>
        /// <param name="gcsPt">GCS PT value from the block.</param>
        /// <param name="gcsAddress">GCS Address value from the block.</param>
        /// <returns></returns>
        private int StartTheOutputTableAndFill(bool firstTime, int j, string blockType, string blockName, int gcsPt, int gcsAddress)
        {
            if (firstTime)
            {
                int[] CellSi = { 0, 1, 1, 3, 3 };
                locOutFile.CreateTableGray(CellSi, TableReport, 3);
                // j is reused as the counter that clears the buffer. It is set back to 0 so the
                // first block starts at cell 0.
                j = 0;
                for (; j < 9; j++)
                {
                    TableReport[j] = "";
                }
                j = 0;
            }

            TableReport[j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0}:{1,-15}</CENTER>", blockType, blockName);
            // Addresses of -1 and 255 are shown as "Virtual" in the third cell, and the PT cell
            // stays blank. Either way, j moves forward by exactly 3.
            if ((gcsAddress != -1) && (gcsAddress != 255))
            {
                TableReport[j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0:D}</CENTER>", gcsPt);
                TableReport[j++] = string.Format(CultureInfo.CurrentCulture, "<CENTER>{0:D}</CENTER>", gcsAddress);
            }
            else
            {
                j++;
                TableReport[j++] = string.Format("<CENTER>Virtual</CENTER>");
            }

            return j;
        }

        /// <summary>
        /// Sees if this is one of the types we need to fill our table correctly, will have gaps
        /// if we write the width as present on the end points.
        /// </summary>
        /// <param name="TableToCheck">The block table we are checking.</param>
        /// <returns>False, if this tag is in our list of field controller Tags.</returns>
        private bool ValidType(DataTable TableToCheck)
        {
            // The check is inverted compared with the field controller list. Field controller
            // types are excluded, and empty tables count as valid, even though they would then
            // fail at dt.Rows[0].
            string[] ValidTypes = { "VVBOX", "FLO2", "LIM", "MN", "MNFLO", "PEM1", "ZONE2"};

            for (int i = 0; i < ValidTypes.Length; i++)
            {
                if ((TableToCheck.Rows.Count > 0) && (ValidTypes[i] == (string)TableToCheck.Rows[0]["NW8Type"]))
                {
                    return false;
                }
            }
            return true;
        }


        /// <summary>
        /// This will write the row of information we have decocded from this node.
        /// </summary>
        private void WriteTableRow()
        {
            locOutFile.NewRow();
            int[] TableCols = { 90, 40, 40, 90, 40, 40, 90, 40, 40 };
            // Count 3 matches the three blocks per row, and the nine widths give name, PT and GCS
            // for each block.
            locOutFile.InsertNodeColsRight(TableReport, 3, TableCols);
            locOutFile.CloseRow();
            for (int i = 0; i < 9; i++)
            {
                TableReport[i] = "";
            }
        }

    }
}
