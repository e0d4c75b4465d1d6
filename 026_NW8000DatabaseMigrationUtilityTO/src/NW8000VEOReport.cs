using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;


namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// This class is used to capture and report the view edit override blocks.
    /// </summary>
    /// <remarks>Was include within the NW8000MigrationUtility class</remarks>
    public class NW8000VEOReport
    {
        private class BlockDefines
        {
            /// <summary>
            /// Fixed field widths within each VEO record: 6 bytes of type, 9 of name and 6 of
            /// attribute, 21 bytes in all.
            /// </summary>
            internal char[] BlockType = new char[6];
            internal char[] blockName = new char[9];
            internal char[] blockAttrib = new char[6];
        }


        private byte[] ObjectData;
        private byte[] CurrentStatus;
        private int[] CW = new int[] { 200, 200 };

        List<byte[]> VeoBlocks = new List<byte[]>();

        public NW8000VEOReport(byte[] WorkData)
        {
            ObjectData = WorkData;
        }

        /// <summary>
        /// This function captures the information contained within the VEO blocks...
        /// </summary>
        public void CaptureVEOBlocks()
        {
            // The current-status block is 420 bytes at offset 894 and becomes VeoBlocks[0].
            // ObjectData must hold at least 894+420 bytes.
            int j = 894;
            CurrentStatus = new byte[420];
            System.Array.Copy(ObjectData, j, CurrentStatus, 0, 420);
            VeoBlocks.Add(CurrentStatus);

            j = 1818;
            // Ten more 420-byte blocks follow, starting at 1818 with a 421-byte stride, so one
            // byte between blocks is skipped. The last block ends at 1818 + 9*421 + 420 = 6027.
            for (int i = 0; i < 10; i++)
            {
                byte[] veoTable = new byte[420];
                System.Array.Copy(ObjectData, j, veoTable, 0, 420);
                VeoBlocks.Add(veoTable);
                j += 421;
            }
        }

        /// <summary>
        /// This function creates the output HTML to describe the VEO blocks
        /// </summary>
        /// <param name="ProgramBlocks">The converted program blocks to search for the ones that look like:VEO00:LABEL</param>
        /// <param name="header">The header to be used in the HTML file</param>
        /// <param name="nFilename">The output Filename and, another perhaps, that calls this file.</param>
        public void CreateReport(Collection<DataTable> ProgramBlocks, NW8000HeaderInformation header, string nFilename)
        {
            NW8000HTMLFile myFile = new NW8000HTMLFile();
            BlockDefines blockDefines = new BlockDefines();

            myFile.CreateFile(nFilename);
            myFile.WriteHeading1(header.gUserInformation);
            myFile.WriteHeading2(string.Format("Net{0}:TORRIDOR{1}:Local", header.GetHost, header.GetTORRIDOR));
            myFile.WriteHeading2(string.Format("{0:F}", System.DateTime.Now));
            myFile.WriteHeading2(string.Format("Conversion created using version: {0}", header.GetTransitionVersion()));
            myFile.NewParagraph();

            int reportItems = 0;
            // Every captured VeoBlock is reported: the status block plus all ten tables.
            for (int i = 0; i < VeoBlocks.Count; i++)
            {
                bool newTable = true;
                DataTable useTable = LocateLabelBlock(ProgramBlocks, i);
                byte[] locBytes = new byte[420];
                System.Array.Copy(VeoBlocks[i], locBytes, 420);

                int itemLocation = 0;

                // Each 420-byte block holds exactly twenty 21-byte entries, so j ends at 420. A
                // change in field width would overrun the block.
                for (int j = 0; j < 420;)
                {
                    // The arrays cleared here are replaced by the copy calls below, so the clear
                    // does not affect the values that are read.
                    ClearTheArrays(blockDefines.BlockType, blockDefines.blockAttrib, blockDefines.blockName);

                    blockDefines.BlockType = DoCopyBlockType(locBytes, j, out j);
                    blockDefines.blockName = DoCopyBlockName(locBytes, j, out j);
                    blockDefines.blockAttrib = DoCopyBlockAttrib(locBytes, j, out j);

                    // An entry whose type starts with 'N' or with NUL is treated as unused. It
                    // still advances itemLocation, so the label rows stay aligned by slot.
                    if ((blockDefines.BlockType[0] != 'N') && blockDefines.BlockType[0] != 0)
                    {
                        CreateNewTableAndPopulate(newTable, useTable, myFile, itemLocation, i, blockDefines);
                        newTable = false;
                        reportItems++;
                    }
                    itemLocation++;
                }
                // A table is opened only when the first used entry in a block is found. Without
                // one, nothing is closed.
                if (!newTable)
                {
                    myFile.CloseTable();
                }
            }
            CheckReportItemsAndCloseFile(reportItems, myFile);
        }

        //
        // This function creates the new table and then populates the table from the information
        //  contained within the class.
        private void CreateNewTableAndPopulate(bool newTable, DataTable useTable, NW8000HTMLFile reportFile, int itemLocation, int i, BlockDefines blockDefines)
        {
            // Fields are NUL-padded fixed-width ASCII, so padding and spaces are trimmed before
            // display.
            string blkType = new string(blockDefines.BlockType).Trim("\0 ".ToCharArray());
            string blkName = new string(blockDefines.blockName).Trim("\0 ".ToCharArray());
            string blkAttrib = new string(blockDefines.blockAttrib).Trim("\0 ".ToCharArray());

            if (newTable)
            {
                CreateNewTable(useTable, i, reportFile);
            }
            reportFile.NewRow();
            string[] item = new string[2];
            item[0] = string.Format("{0}:{1}/{2}", blkType, blkName, blkAttrib);
            if (useTable != null)
            {
                DataRow[] result = useTable.Select();
                // Label rows are offset by five: row 4 holds the heading (see CreateNewTable) and
                // rows 5 and up hold one label per entry slot. A LABEL table with fewer rows
                // throws.
                item[1] = (string)(result[itemLocation + 5]["StrValue"]);
            }
            else
            {
                item[1] = " ";
            }
            reportFile.InsertCols(item, 2, CW);
            reportFile.CloseRow();
        }

        //
        // This function checks for the number of valid items found in the report, creating the appropriate closure
        private void CheckReportItemsAndCloseFile(int reportItems, NW8000HTMLFile reportFile)
        {
            // With no items, nothing was opened, so only the file is closed. Otherwise the final
            // CloseTable adds to the ones already done per block.
            if (reportItems == 0)
            {
                reportFile.WriteIndentLabel("View/Edit/Override Report");
                reportFile.WriteHeading1("No Objects Defined.");
                reportFile.CloseFile();
            }
            else
            {
                reportFile.CloseTable();
                reportFile.CloseFile();
            }
        }

        //
        // This function copies the block attribute out of the table
        private char[] DoCopyBlockAttrib(byte[] locBytes, int j, out int next)
        {
            int index = 0;
            char[] blockAttrib = new char[6];
            bool ignoreRest = false;
            while (index < 6)
            {
                if (!ignoreRest)
                {
                    // Copying stops at the first NUL, but j still advances across the full field
                    // width, so the next field starts at the fixed offset.
                    if (locBytes[j] == 0)
                    {
                        ignoreRest = true;
                    }
                    else
                    {
                        blockAttrib[index++] = (char)locBytes[j++];
                    }
                }
                else
                {
                    j++;
                    index++;
                }
            }
            next = j;
            return blockAttrib;
        }

        //
        // This function copies the name of the table from the object.
        private char[] DoCopyBlockName(byte[] locBytes, int j, out int next)
        {
            int index = 0;
            char[] ret = new char[9];
            bool ignoreRest = false;

            while (index < 9)
            {
                if (!ignoreRest)
                {
                    if (locBytes[j] == 0)
                    {
                        ignoreRest = true;
                    }
                    else
                    {
                        ret[index++] = (char)locBytes[j++];
                    }
                }
                else
                {
                    j++;
                    index++;
                }
            }
            next = j;
            return ret;
        }

        //
        // This function copies the block type for the item
        private char[] DoCopyBlockType(byte[] locBytes, int j, out int next)
        {
            int index = 0;
            char[] blockType = new char[6];
            bool ignoreRest = false;

            while (index < 6)
            {
                if (!ignoreRest)
                {
                    if (locBytes[j] == 0)
                    {
                        ignoreRest = true;
                    }
                    else
                    {
                        blockType[index++] = (char)locBytes[j++];
                    }
                }
                else
                {
                    j++;
                    index++;
                }
            }
            next = j;
            return blockType;
        }
        //
        // This function finds the "useTable" item that specifies the items associated with the VEO block.
        private DataTable LocateLabelBlock(Collection<DataTable> programBlocks, int i)
        {
            foreach (DataTable dt in programBlocks)
            {
                // The match is by substring, so any table name containing both "LABEL" and, for
                // example, "VEO03" is taken, and the first one wins.
                if (dt.TableName.Contains("LABEL"))
                {
                    string newLocal = string.Format("VEO{0:D2}", i);
                    if (dt.TableName.Contains(newLocal))
                    {
                        return dt;
                    }
                }
            }
            return null;
        }

        //
        // This function clears the entire block attribute, block type and block name arrays, only the used values
        //  however, are reported
        private void ClearTheArrays(char[] blockType, char[] blockAttrib, char[] blockName)
        {
            for (int index = 0; index < 6; index++)
            {
                blockAttrib[index] = '\0';
                blockType[index] = '\0';
            }
            for (int i = 0; i < 9; i++)
            {
                blockName[i] = '\0';
            }
        }

        //
        // This function creates the new table to contain the VEO and copies the items that are configured into
        //  this file...
        private void CreateNewTable(DataTable useTable, int i, NW8000HTMLFile reportFile)
        {
            string[] item = new string[2];

            if (useTable != null)
            {
                DataRow[] result = useTable.Select();
                reportFile.WriteHeading4((string)result[4]["StrValue"]);
            }
            else
            {
                reportFile.WriteHeading4(string.Format("View Edit #{0:D2}", i));
            }
            // Index 0 is the current-status block captured separately from the numbered VEO
            // tables.
            if (i == 0)
            {
                item[0] = string.Format("Current Status");
            }
            else
            {
                item[0] = string.Format("VEO{0:D2} Item List", i);
            }
            if (useTable != null)
            {
                item[1] = string.Format("{0} Labels", useTable.TableName);
            }
            else
            {
                item[1] = "<FONT COLOR=\"Red\">Names not available</FONT>";
            }
            reportFile.CreateTableGray(item, 2);
        }
    }
}
