using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// This will go through the list of FLO2 blocks found in the input NGC file, print
    /// out reports showing the parameters and settings of each block.
    /// </summary>
    internal class NW8000Flo2Report
    {
        /// <summary>
        /// The HTML we output in this class, our report at the end of the program.
        /// </summary>
        private NW8000HTMLFile outFile;

        /// <summary>
        /// Local reference to header information.
        /// </summary>
        private NW8000HeaderInformation header;

        /// <summary>
        /// Block type names we check for.
        /// </summary>
        private string[] CheckStrings = { "DccFix", "DccComp", "EnthlRh", "EnthlDew", "Loop", "LoopRst", "Logic", "Invert",
                                          "Math", "MathSqRt", "MathFilt", "Mn", "MnHpfc", "MtrState", "MtrDays", "MtrTime",
                                          "MtrCycle", "PollAv", "PollDv", "RlcmAv", "RlcmDv", "RnetAv", "RnetDv", "SeqLin",
                                          "SeqRot", "SeqBin", "Sgrp2", "SgrpFlo2", "SlectAv", "SlectDv", "Tstat", "TstatFlt" };

        /// <summary>
        /// Index into CheckReplace for each entry in CheckStrings.
        /// </summary>
        private int[] CheckReplacePointer = { 0, 0, 1, 1, 2, 2, 3, 3, 4, 4, 4, 5, 5, 6, 6, 6,
                                              6, 7, 7, 8, 8, 9, 9, 10, 10, 10, 11, 11, 12, 12, 13, 13 };

        /// <summary>
        /// Replacement block type names.
        /// </summary>
        private string[] CheckReplace = { "DCC", "ENTHL", "LOOP", "LOGIC", "MATH", "MN", "MTR", "POLL", "RLCM",
                                          "RNET", "SEQ", "SGRP2", "SLECT", "TSTAT" };

        /// <summary>
        /// This will go through the list of MicroFlo II blocks and report their settings.
        /// </summary>
        /// <param name="ProgramBlocks">Our list of blocks to report about.</param>
        /// <param name="nHeader">Information about the NGC file we read.</param>
        /// <param name="nFilename">Where to write our output.</param>
        public void CreateReport(Collection<DataTable> ProgramBlocks, NW8000HeaderInformation nHeader, string nFilename)
        {
            // Set to true once any table name contains FLO2. It is only used to decide whether the
            // "No records found.." note is written instead of a table.
            bool blank = false;
            header = nHeader;

            // The file and its headings must exist before any table is written, because
            // BuildTheReport and WriteEmptyReport both write through outFile.
            CreateFile(nFilename);

            foreach (DataTable T in ProgramBlocks)
            {
                // The match is case-sensitive and can occur anywhere in the table name, so a name
                // such as "XFLO2" also gets a section.
                if (T.TableName.Contains("FLO2"))
                {
                    blank = true;
                    BuildTheReport(T);
                }
            }
            if (!blank)
            {
                WriteEmptyReport();
            }

            // Closed once, after every FLO2 table or the empty note has been written. Nothing may
            // write to outFile after this.
            outFile.CloseFile();
        }

        /// <summary>
        /// Iterate through the rows here, since we do not know the order they
        /// will come to us in.
        /// </summary>
        /// <param name="Flo2">The FLO2 table we are working with.</param>
        private void BuildTheReport( DataTable Flo2)
        {
            string[] TableCol = new string[3] { "Parameter", "Description", "Setting" };
            // Each FLO2 table gets its own label and its own three-column gray table, so the
            // report has one section per block.
            outFile.WriteIndentLabel(Flo2.TableName);
            outFile.CreateTableGray(TableCol, 3);
            // Select() with no filter returns every row in the table's current order. That order
            // is not checked, so the first row skipped below is just whichever row comes first.
            DataRow[] DRs = Flo2.Select();
            bool FirstTime = true;
            foreach (DataRow DR in DRs)
            {
                // Rows whose NW8Name contains "TAB" are dropped before the first-row check, so
                // they never count as the skipped row.
                if (!((string)DR["NW8Name"]).Contains("TAB"))
                {
                    // The first row that is not a TAB row is always left out of the report. Every
                    // later row goes on to the type filter.
                    if(FirstTime)
                    {
                        FirstTime = false;
                        continue;
                    }
                    PopulateTheOutFile(outFile, DR);
                }
            }
            outFile.CloseTable();
        }

        /// <summary>
        /// This will write a row to the OutFile HTML report, check the variable type and filter
        /// on that as well.
        /// </summary>
        /// <param name="outFile">HTML output file.</param>
        /// <param name="dr">The row of information we will output.</param>
        private void PopulateTheOutFile(NW8000HTMLFile outFile, DataRow dr)
        {
            // Pixel widths for the Parameter, Description and Setting columns, in that order.
            int[] CellSi = new int[3] { 180, 260, 180 };

            // Input and output point rows (VType containing IN_DI, IN_AI or OUT_) and UNITS rows
            // are left out. Only the remaining parameters get a row.
            if ((!((string)dr["VType"]).Contains("IN_DI") &&
                 !((string)dr["VType"]).Contains("IN_AI")) &&
                 !((string)dr["VType"]).Contains("OUT_") &&
                 !((string)dr["NW8Name"]).Contains("UNITS")) //Just in case
            {
                outFile.NewRow();
                string[] WriteCols = new string[3];
                // The cast needs StrValue to be a non-null string. A DBNull in that column makes
                // this throw InvalidCastException.
                string strValue = (string)dr["StrValue"];
                WriteCols[0] = (string)dr["NW8Name"];
                WriteCols[1] = ((string)dr["NSPAttribName"]).ToUpper();

                // A non-empty string value takes priority over IntValue. An IntValue of -1 counts
                // as no value.
                if(strValue.Length > 0)
                {
                    WriteCols[2] = string.Format("{0}", strValue.ToUpper());
                }
                else if ((int)dr["IntValue"] != -1)
                {
                    // When StrValue is empty and IntValue is -1, WriteCols[2] stays null and the
                    // Setting cell is written with no value.
                    WriteCols[2] = string.Format("{0}", (int)dr["IntValue"]);
                }
                outFile.InsertCols(WriteCols, 3, CellSi);
                outFile.CloseRow();
            }
        }


        /// <summary>
        /// This will do some of the HTML setup and create the file for us.
        /// </summary>
        /// <param name="nFilename">The name that we will be using.</param>
        private void CreateFile(string nFilename)
        {
            outFile = new NW8000HTMLFile();
            outFile.CreateFile(nFilename);
            // string.Format with one argument and no placeholders returns that text unchanged. Any
            // braces in the site name would make it throw FormatException.
            outFile.WriteHeading1(header.gUserInformation);
            // With host 2 and TORRIDOR 5 this gives "Net2:TORRIDOR5:Local".
            outFile.WriteHeading2(string.Format("Net{0}:TORRIDOR{1}:Local", header.GetHost, header.GetTORRIDOR));

            // The "F" format gives the full date and the long time in the current culture, so the
            // heading depends on the machine's regional settings.
            outFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "{0:F}", DateTime.Now));
            outFile.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "Conversion created using version: {0}", header.GetTransitionVersion()));
            outFile.NewParagraph();
        }

        /// <summary>
        /// Write a note that no FLO2 blocks were found for this report.
        /// </summary>
        private void WriteEmptyReport()
        {
            outFile.WriteHeading4("No records found..");
        }
    }
}
