using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Text;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Summary description for NW8000CsvDataRead.
    /// </summary>
    [SuppressMessage("StyleCop.CSharp.MaintainabilityRules", "SA1401:FieldsMustBePrivate", 
            Justification = "Ignore TELNORIO Coding")]
    public class NW8000CsvDataRead : IDisposable
    {
        /// <summary>
        /// The table being filled. After a read it is also the last entry in BlockDefine, and it is
        /// the only table Dispose releases.
        /// </summary>
        DataTable myData;
        /// <summary>
        /// Set once pos reaches length and never cleared in this class; every later item then reads
        /// as end of data.
        /// </summary>
        bool EOS;
        bool EOL;
        int pos;
        int length;
        /// <summary>
        /// Each byte is taken as one char by value, without text decoding.
        /// </summary>
        byte[] CsvData;
        /// <summary>
        /// A block is added only when the next Block row starts another one; the last is added
        /// after the loop in BuildInternalTable. If no Block row is met, that last entry is null.
        /// </summary>
        Collection<DataTable> BlockDefine = new Collection<DataTable>();

        /// <summary>
        /// Character states found while scanning the CSV data
        /// </summary>
        private enum CharState
        {
            OCCURRENCE_NORMAL = 0,
            OCCURRENCE_END_OF_SECTION = 1,
            OCCURRENCE_END_OF_STRING = 2,
            OCCURRENCE_COMMA = 3
        }

        /// <summary>
        /// Method ReadCsvData
        /// </summary>
        /// <param name="fileName">String containing name of file to process</param>
        /// <returns><see cref="DataTable">Datatable</see></returns>
        public Collection<DataTable> ReadCsvData(string fileName)
        {
            // Read the CSV data file - Capture Sheet
            CsvData = NW8000ReadData.ReadAllCsvBytes(fileName);

            // Check that data exists
            if ((CsvData != null) && (CsvData.Length > 10))
            {
                // Establish parameters
                length = CsvData.Length;

                // Build the table and associated data
                BuildInternalTable();
            }

            // Files of ten bytes or fewer add nothing, so the collection comes back as it was.
            return BlockDefine;
        }

        ///<remarks>
        /// Accepts a string from NW8000 data capture sheet,
        /// and loads it into the internal data structure.
        ///</remarks>
        ///<summary>
        /// Method BuildInternalTable
        /// </summary>
        void BuildInternalTable()
        {
            // Establish basic structure
            string captureBlock = string.Empty;
            // Carried between rows and reset to false by each Block row.
            bool doCapture = false;

            // Build up the table from the NW8000 file
            for(string[] values = this.GetNextRow(); values != null; values = this.GetNextRow())
            {
                // Check that the row holds enough items
                if (values.Length >= 9)
                {
                    // GetNextRow appends "NW8000toNSP" to any row of more than five items, Block
                    // rows included, so that text also becomes a column name and each data row
                    // fills it.
                    string capture;
                    
                    // Check if "block" has been found and if capture has previously been started
                    doCapture = this.BuildANewDataCapture(values, doCapture, captureBlock, out capture);

                    // The description taken from a block's first data row stays in force for its
                    // later rows, until the next block's first data row replaces it.
                    captureBlock = capture;

                    // Check for capture
                    if (doCapture)
                    {
                        // Check for capture start row
                        if (myData.Rows.Count == 1)
                        {
                            // Set table name
                            myData.TableName = captureBlock;
                        }

                        // Capture descriptor into table
                        if (values.Length > 10)
                        {
                            values[10] = captureBlock;
                        }
                        
                        // Add row
                        myData.Rows.Add(values);
                    }
                }
            }

            // Add last block to datatable
            BlockDefine.Add(myData);
        }

        /// <summary>
        /// Method BuildANewDataCapture
        /// </summary>
        /// <param name="row">Array Of String</param>
        /// <param name="DoCapture">Boolean capture indicator</param>
        /// <param name="captureBlock">String contain the capture block (site)</param>
        /// <param name="captureBlockOut">out String containing the capture block (site)</param>
        /// <returns>Boolean</returns>
        bool BuildANewDataCapture(string[] row, bool DoCapture, string captureBlock, out string captureBlockOut)
        {
            // Rows that are neither a Block row nor a block's first data row keep the incoming
            // description.
            captureBlockOut = captureBlock;

            // Check for "Block" in row
            if (row[0].Trim() == "Block")
            {
                // Stop capture of data
                DoCapture = false;

                // ADD last block to block collection
                if (myData != null)
                {
                    // Add active data capture block to collection
                    this.BlockDefine.Add(myData);

                    // Remove existing datatable
                    myData = null;
                }

                // Start new block
                myData = new System.Data.DataTable() { Locale = System.Globalization.CultureInfo.CurrentCulture };

                // Foreach column/item in row
                foreach (string header in row)
                {
                    // Check for item exists
                    if ((header != null) && (header.Length > 0) && !myData.Columns.Contains(header))
                    {
                        // Add item to column
                        myData.Columns.Add(header, typeof(System.String));
                    }
                    else
                    {
                        // Keep one column per item, using a default column name
                        myData.Columns.Add(string.Empty, typeof(System.String));
                    }
                }
            }
            else
            {
                // If capture is NOT enabled - Check for header row
                if (!DoCapture)
                {
                    // Determine site to be captured - attempt to import "Description"
                    captureBlockOut = row[1].Trim();

                    // Check for blank description
                    if (captureBlockOut.Length < 1)
                    {
                        // Override the description with "Block" number
                        captureBlockOut = row[0].Trim();
                    }

                    // Enable Capture after the first row has been checked
                    DoCapture = true;
                }
            }

            // False for a Block row, so the header row is not stored as data; true from the
            // block's first data row on.
            return DoCapture;
        }

        ///<summary>
        /// Retrieves the next row from the CSV data file
        /// </summary>
        /// <returns>Returns an array of Strings of for the row, null if no more rows located</returns>
        string[] GetNextRow()
        {
            // Build row from sections
            ArrayList rowArray = new ArrayList();

            // Obtain string
            while (true)
            {
                // Acquire next item in string data
                string nextItem = this.GetNextItem();

                // Check position
                if (nextItem == null)
                {
                    // Check for NSP data
                    if (rowArray.Count > 5)
                    {
                        // Add ProductType parameter
                        rowArray.Add("NW8000toNSP");
                    }

                    // Check for rows
                    if (rowArray.Count > 1 || !this.EOS)
                    {
                        // Array of string from string collection
                        return (string[])rowArray.ToArray(typeof(string));
                    }
                    
                    // Return no rows left in CVS string
                    return null;
                }
                else
                {
                     // Add item to array
                    rowArray.Add(nextItem.Trim());
                }
            }
        }

        /// <summary>
        /// Method GetNextItem
        /// </summary>
        /// <returns>String.</returns>
        string GetNextItem()
        {
            // Check for end of line - return null
            if (this.EOL)
            {
                // A carriage return has already returned the row's last item and set this flag;
                // returning null here ends the row in GetNextRow. For "a,b\r\n" the calls yield
                // "a", "b", then null.
                EOL = false;

                // Signal end of row
                return null;
            }

            // Build section of string from current postion in CSV file
            StringBuilder stringBuilder = new StringBuilder();

            // Evaluate portion of string
            while (true)
            {
                // Get the current Character
                char currentChar = this.GetNextChar(true);

                // End of data is tested before the character, so the zero char GetNextChar returns
                // past the end is never appended to an item.
                switch (this.TestCurrentState(currentChar))
                {
                    // The row ends after this item, so the item is returned even when empty.
                    case (int)CharState.OCCURRENCE_END_OF_SECTION:
                        return stringBuilder.ToString();
                    case (int)CharState.OCCURRENCE_END_OF_STRING:
                        // Test for old portion string
                        if (stringBuilder.Length > 0)
                        {
                            // Return end of running string
                            return stringBuilder.ToString();
                        }
                        
                        // Reached at end of data with no pending text. A row holding fewer than
                        // two items then makes GetNextRow return null, which ends the loop in
                        // BuildInternalTable.
                        return null;
                    // Adjacent commas give an empty item, which keeps later items in their column
                    // positions.
                    case (int)CharState.OCCURRENCE_COMMA:
                        // return the string
                        return stringBuilder.ToString();

                    default:
                        // Append Character to string
                        stringBuilder.Append(currentChar);
                        break;
                }
            }
        }

        /// <summary>
        /// Only a carriage return ends a row, and a line feed right after it is consumed; any other
        /// line feed, and every quote, stays in the item text. Each comma splits an item.
        /// </summary>
        int TestCurrentState(char c)
        {
            // Test for End of String
            if (this.EOS)
            {
                // Return end of string
                return (int)CharState.OCCURRENCE_END_OF_STRING;
            }

            // Check for Comma
            if (c == ',')
            {
                // Indicate a Comma
                return (int)CharState.OCCURRENCE_COMMA;
            }

            // Check for CR
            if (c == '\r') 
            {
                // Notify that end of line has occurred
                EOL = true;

                // Check for extended string
                if(this.GetNextChar(false) == '\n')
                {
                    // Remove line feed
                    this.GetNextChar(true);
                }

                // Simulate end of section
                return (int)CharState.OCCURRENCE_END_OF_SECTION;
            }

            // State normal progression
            return (int)CharState.OCCURRENCE_NORMAL;
        }

        ///<remarks>
        /// Method GetNextChar
        /// </remarks>
        /// <param name="skip">if set to <c>true</c> [skip].</param>
        /// <returns>Char.</returns>
        char GetNextChar(bool skip)
        {
            // Validate Length
            if (this.pos < this.length)
            {
                // Check for skip of section
                if (skip)
                {
                    // Returns a Character from CSV Data and advances position
                    return (char)this.CsvData[this.pos++];
                }
                else
                {
                    // Retrieve Character
                    return (char)this.CsvData[this.pos];
                }
            }
            else
            {
                // Notify end of data
                this.EOS = true;
                
                // Return blank
                return (char)0;
            }
        }

        /// <summary>
        /// Method Dispose
        /// </summary>
        /// <param name="disposing">if set to <c>true</c> [disposing].</param>
        protected virtual void Dispose(bool disposing)
        {
            // Check currency of object
            if (disposing && myData != null)
            {
                // Dispose of managed resources.
                myData.Dispose();
            }
        }

        /// <summary>
        /// Method Dispose
        /// </summary>
        public void Dispose()
        {
            // Dispose of resources.
            Dispose(true);

            // Suppress finalization.
            GC.SuppressFinalize(this);
        }
    }
}
