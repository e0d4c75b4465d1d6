/*
 * Writes one HTML 4.01 report page to disk through a FileStream and StreamWriter pair that
 * CreateFile opens and CloseFile or Dispose releases. Callers build the page as a series of raw
 * text writes: headings and labels, then tables opened by a CreateTable variant, filled row by row
 * with NewRow, an Insert method and CloseRow, and ended with CloseTable. Each write goes straight
 * to the writer with no escaping and no check on structure, so the caller's order of calls alone
 * decides whether tags nest correctly. The fields rowCount and useRowCount carry state between
 * calls so that a collapsible table shows only its first row.
 */
using System;
using System.IO;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Implements IDisposable so a using block releases the stream. Every write method needs
    /// CreateFile to have run first, because the writer field is null until then and any call
    /// throws NullReferenceException.
    /// </summary>
    public class NW8000HTMLFile : IDisposable
    {
        /// <summary>holds the name of the html file</summary>
        private string myFileName;

        /// <summary>output stream</summary>
        private System.IO.FileStream HTMLOutput;

        /// <summary>the writer</summary>
        private System.IO.StreamWriter HTMLWrite;

        /// <summary>table collpase counter number of rows in the table?</summary>
        private int rowCount;

        /// <summary>do we use a row count</summary>
        private bool useRowCount;

        /// <summary>
        /// Creates the file
        /// </summary>
        /// <param name="FileName">the file name</param>
        /// <returns>true if created OK</returns>
        public bool CreateFile(string FileName)
        {
            myFileName = FileName;

            // An existing file with the same name is deleted before the stream is opened, so each
            // run starts from an empty file.
            if (System.IO.File.Exists(FileName))
            {
                System.IO.File.Delete(FileName);
            }

            // FileShare.Write lets other handles open the file for writing while this one is open,
            // but not for reading.
            HTMLOutput = new System.IO.FileStream(myFileName,
                System.IO.FileMode.Create, System.IO.FileAccess.Write,
                System.IO.FileShare.Write);

            HTMLWrite = new System.IO.StreamWriter(HTMLOutput);

            if (HTMLWrite != null)
            {
                // The preamble writes the doctype, the HTML and HEAD openings and the cache meta
                // tags. The BODY tag is written without a newline, so the next write continues on
                // the same line.
                HTMLWrite.WriteLine("<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.01//EN\" \"http://www.w3.org/TR/html4/strict.dtd\">");
                HTMLWrite.WriteLine("<HTML lang=\"en-US\">");
                HTMLWrite.WriteLine("<HEAD>");
                HTMLWrite.WriteLine("<meta http-equiv=\"content-type\" content=\"text/html; charset=UTF-8\">");
                HTMLWrite.WriteLine("<meta http-equiv=\"Pragma\" content=\"no-cache\"/>");
                HTMLWrite.WriteLine("<meta http-equiv=\"Expires\" content=\"0\"/>");
                HTMLWrite.Write("<BODY BGCOLOR=\"#CCCCCC\">");

                // A new file starts with row hiding off, so rows written before any collapsible
                // table are all visible.
                useRowCount = false;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Write heading?
        /// </summary>
        /// <param name="Label">the ehading</param>
        public void WriteHeading1(string Label)
        {
            // Label is written as-is, with no HTML escaping, so any markup in it becomes part of
            // the page. The same holds for every text and cell writer in the class.
            HTMLWrite.WriteLine("<H1 Align=Center>" + Label + "</H1>");
        }

        /// <summary>
        /// Write heading?
        /// </summary>
        /// <param name="Label">the ehading</param>
        public void WriteHeading2(string Label)
        {
            HTMLWrite.WriteLine("<H2>" + Label + "</H2>");
        }

        /// <summary>
        /// Write heading?
        /// </summary>
        /// <param name="Label">the ehading</param>
        public void WriteHeading3(string Label)
        {
            HTMLWrite.WriteLine("<H3>" + Label + "</H3>");
        }

        /// <summary>
        /// Write heading?
        /// </summary>
        /// <param name="Label">the ehading</param>
        public void WriteHeading4(string Label)
        {
            // The four non-breaking spaces indent this heading. WriteIndentLabel below uses eight
            // and ends with a line break instead of a heading tag.
            HTMLWrite.WriteLine("<H4>&nbsp;&nbsp;&nbsp;&nbsp;" + Label + "</H4>");
        }

        /// <summary>
        /// Write heading?
        /// </summary>
        /// <param name="Label">the ehading</param>
        public void WriteIndentLabel(string Label)
        {
            HTMLWrite.WriteLine("&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + Label + "<br>");
        }

        /// <summary>
        /// Writes a lable
        /// </summary>
        /// <param name="label">the text</param>
        public void WriteLabel(string label)
        {
            HTMLWrite.WriteLine(label);
        }

        /// <summary>
        /// A new paragraph
        /// </summary>
        public void NewParagraph()
        {
            // The output is a horizontal rule, not a paragraph tag.
            HTMLWrite.WriteLine("<HR SIZE=4>");
        }

        /// <summary>
        /// A new collapsible table
        /// </summary>
        /// <param name="HeaderLine">the table headers</param>
        /// <param name="Columns">the number of columns</param>
        /// <returns>true if OK</returns>
        public bool CreateTableCollapse(string[] HeaderLine, int Columns, string tableName)
        {
            // The onclick handler passes this table's own element to toggleDisplay, finding it by
            // the ID built from tableName. tableName should therefore be unique on the page, so
            // the lookup finds this table.
            HTMLWrite.WriteLine("<TABLE onclick=\"toggleDisplay(document.getElementById('" + tableName + "'))\"" +
" Border=\"1\" ALIGN=CENTER ID=\"" + tableName + @""" WIDTH=""780"" BGCOLOR=""#FFFFFF"" style=""FONT-SIZE:10px"" ROW-Height:14px FRAME=BOX>" +
"<THEAD>");

            HTMLWrite.Write("<TR ALIGN=CENTER>");
            // At most nine header cells are written, however large Columns is. HeaderLine needs at
            // least min(Columns, 9) entries or indexing throws IndexOutOfRangeException. For
            // example, a Columns of 12 writes nine headers.
            for (int c = 0; c < 9 && c < Columns; c++)
            {
                HTMLWrite.Write("<TH BGCOLOR=\"#FFFFA0\">" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            // Turning the flag on makes NewRow count rows from zero, so the first row is shown and
            // every later row is written hidden.
            rowCount = 0;
            useRowCount = true;

            // The return value is false in every case, as it is for the other table openers, so it
            // carries no status.
            return false;
        }

        /// <summary>
        /// a new table
        /// </summary>
        /// <param name="HeaderLine">the header line</param>
        /// <param name="Columns">the number of columns</param>
        /// <returns>true if OK</returns>
        public bool CreateNarrowTableGray(string[] HeaderLine, int Columns)
        {
            // Unlike CreateTableGray, this sets no WIDTH, so the table is sized to its content.
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" ALIGN=CENTER COLS=\"" + Columns.ToString() + "\" BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX><THEAD>");

            HTMLWrite.Write("<TR>");
            for (int c = 0; c < 9 && c < Columns; c++)
            {
                HTMLWrite.Write("<TH BGCOLOR=\"#FFFFA0\">" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            return false;
        }

        /// <summary>
        /// a new table
        /// </summary>
        /// <param name="HeaderLine">the header line</param>
        /// <param name="Columns">the number of columns</param>
        /// <returns>true if OK</returns>
        public bool CreateTableGray(string[] HeaderLine, int Columns)
        {
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=CENTER COLS=\"" + Columns.ToString() + "\" BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX><THEAD>");

            HTMLWrite.Write("<TR>");
            for (int c = 0; c < 9 && c < Columns; c++)
            {
                HTMLWrite.Write("<TH BGCOLOR=\"#FFFFA0\">" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            return false;
        }

        /// <summary>
        /// a new table
        /// </summary>
        /// <param name="HeaderLine">the header line</param>
        /// <param name="Columns">the number of columns</param>
        /// <returns>true if OK</returns>
        public bool CreateTableGray(int[] colSpan, string[] HeaderLine, int Columns)
        {
            // COLS is written from the caller's count before the loop below changes Columns.
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=\"CENTER\" COLS=\"" + Columns.ToString() + "\" BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX><THEAD>");

            HTMLWrite.Write("<TR>");
            Columns++;
            // The bound shrinks by each written span while the index grows. With Columns 4 and
            // colSpan {2, 2}, Columns becomes 5; c=0 writes span 2 and leaves 3; c=1 writes span 2
            // and leaves 1; c=2 stops. Two headers covering four columns result.
            for (int c = 0; (c < 9 && c < Columns); Columns -= colSpan[c], c++)
            {
                HTMLWrite.Write("<TH BGCOLOR=\"#FFFFA0\" COLSPAN=\"" + colSpan[c].ToString() + "\" >" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            return false;
        }

        /// <summary>
        /// a new table
        /// </summary>
        /// <param name="HeaderLine">the header line</param>
        /// <param name="Columns">the number of columns</param>
        /// <returns>true if OK</returns>
        public bool CreateTableGray(string[] HeaderLine, int Columns, int[] CW)
        {
            // CW gives each header cell a width in pixels and needs one entry per header written.
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=CENTER COLS=\"" + Columns.ToString() + "\" BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX><THEAD>");

            HTMLWrite.Write("<TR ALIGN=CENTER>");
            for (int c = 0; c < 9 && c < Columns; c++)
            {
                HTMLWrite.Write("<TH WIDTH=\"" + CW[c].ToString() + "\"BGCOLOR=\"#FFFFA0\">" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            return false;
        }

        /// <summary>
        /// a new table
        /// </summary>
        /// <param name="HeaderLine">the header line</param>
        /// <param name="Columns">the number of columns</param>
        /// <returns>true if OK</returns>
        public bool CreateTableGray(string[] HeaderLine, int Columns, int[] CW,bool PercentWidth)
        {
            // A percent sign is appended to each width, so CW values are shares of the 780-pixel
            // table. No COLS attribute is written.
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=CENTER BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX><THEAD>");

            HTMLWrite.Write("<TR ALIGN=CENTER>");
            for (int c = 0; c < 9 && c < Columns; c++)
            {
                HTMLWrite.Write("<TH WIDTH=\"" + CW[c].ToString() + "%\" BGCOLOR=\"#FFFFA0\">" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            return false;
        }

        public bool CreateTable()
        {
            // This table has no THEAD or TBODY, yet CloseTable still writes a closing TBODY after
            // it.
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=CENTER BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX>");
            return false;
        }

        public bool CreateTableDark()
        {
            // This opens TBODY with no header row and turns row hiding off, so all rows of this
            // table are shown even if a collapsible table was never closed.
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=CENTER BORDERCOLOR=\"blue\" BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX ><TBODY>");

            useRowCount = false;
            return false;
        }

        public void InsertColumnBlank()
        {
            // The cell is left open. Anything written next lands inside it until CloseColumnBlank
            // writes the closing tag, so the two calls go in pairs.
            HTMLWrite.Write("<TD ALIGN=CENTER WIDTH=\"770\">");
        }

        public void CloseColumnBlank()
        {
            HTMLWrite.Write("</TD>");
        }

        public bool CreateTable(string[] HeaderLine, int Columns)
        {
            HTMLWrite.WriteLine("\n\r<TABLE Border=\"1\" WIDTH=\"780\" ALIGN=CENTER COLS=\"" + Columns.ToString() + "\" BGCOLOR=\"#FFFFFF\" style=\"FONT-SIZE:10px\" ROW-Height:14px FRAME=BOX><THEAD>");

            HTMLWrite.Write("<TR ALIGN=CENTER>");
            for (int c = 0; c < 9 && c < Columns; c++)
            {
                // These header cells get no background colour, unlike the Gray variants, and are
                // likewise capped at nine.
                HTMLWrite.Write("<TH>" + HeaderLine[c] + "</TH>");
            }
            HTMLWrite.WriteLine("</TR></THEAD><TBODY>");

            return false;
        }

        public bool NewRow()
        {
            // With hiding on, rowCount is 1 for the first row, and only that row is visible. After
            // CreateTableCollapse, three NewRow calls give one visible row and two rows styled
            // DISPLAY:none.
            if (useRowCount)
            {
                rowCount++;

                if (rowCount > 1)
                {
                    HTMLWrite.Write("<TR style=\"DISPLAY:none\">");
                }
                else
                {
                    HTMLWrite.Write("<TR>");
                }
            }
            else
            {
                HTMLWrite.Write("<TR>");
                // Resetting here stops a stale count from carrying into later rows while hiding is
                // off.
                rowCount = 0;
            }
            return true;
        }

        public bool CloseRow()
        {
            // Pairs with NewRow, because the cell writers never emit row tags themselves.
            HTMLWrite.WriteLine("</TR>");
            return true;
        }

        public bool InsertHeaderYellow(string[] HeaderLine, int Columns, int[] ColumnWidth)
        {
            // Adds a further header row inside a table that is already open, capped at nine cells.
            // ColumnWidth and HeaderLine need that many entries.
            HTMLWrite.Write("<TR ALIGN=CENTER>");

            for (int c = 0; c < 9 && c < Columns; c++)
            {
                HTMLWrite.Write("<TH BGCOLOR=\"#FFFFA0\" WIDTH=\"" + ColumnWidth[c].ToString() + "\">" + HeaderLine[c] + "</TH>");
            }

            HTMLWrite.WriteLine("</TR>");

            return false;
        }

        public bool InsertColsWithBreak(string[] Value, int Columns, int[] CW, bool line)
        {
            // Cell loops have no cap of nine, unlike the header loops: Value and CW each need
            // Columns entries. WORD-BREAK:BREAK-ALL lets long unbroken values wrap within the
            // given width.
            for (int c = 0; c < Columns; c++)
            {
                HTMLWrite.Write("<TD style=\"FONT-SIZE:10px;WORD-BREAK:BREAK-ALL\" WIDTH=\"" + CW[c].ToString() + "\" HEIGHT=12>" + Value[c] + "</TD>");
            }

            return false;
        }

        public bool InsertCols(string[] Value, int Columns, int[] CW)
        {
            for (int c = 0; c < Columns; c++)
            {
                HTMLWrite.Write("<TD style=\"FONT-SIZE:10px\" WIDTH=\"" + CW[c].ToString() + "\" HEIGHT=12>" + Value[c] + "</TD>");
            }

            return false;
        }

        public bool InsertColsBold(string[] Value, int Columns, int[] CW)
        {
            for (int c = 0; c < Columns; c++)
            {
                HTMLWrite.Write("<TD style=\"FONT-SIZE:10px\" WIDTH=\"" + CW[c].ToString() + "\" HEIGHT=12><B>" + Value[c] + "</B></TD>");
            }

            return false;
        }

        public bool InsertColsRed(string[] Value, int Columns)
        {
            for (int c = 0; c < Columns; c++)
            {
                // No width is set here, so cell sizes follow the table's header widths.
                HTMLWrite.Write("<TD style=\"FONT-SIZE:10px\" HEIGHT=12><FONT COLOR=\"Red\">" + Value[c] + "</FONT></TD>");
            }

            return false;
        }

        public bool InsertColsRight(string[] Value, int Columns, int[] CW)
        {
            // The alignment array has three entries, so Columns must be at most 3. A fourth column
            // throws IndexOutOfRangeException.
            string[] ColumAllign = { "Left", "Center", "Left" };

            for (int c = 0; c < Columns; c++)
            {
                HTMLWrite.Write("<TD style=\"FONT-SIZE:10px\" WIDTH=\"" + CW[c].ToString() + "\" HEIGHT=12 align=\"" + ColumAllign[c] + "\" >" + Value[c] + "</TD>");
            }
            return false;
        }

        public bool InsertNodeColsRight(string[] Value, int Columns, int[] CW)
        {
            // Nine alignments, one per column, matching the nine-header cap of the table openers.
            // A tenth column throws IndexOutOfRangeException.
            string[] ColumAllign = { "Center", "Right", "Right", "Center", "Right", "Right", "Center","Right","Right"};

            for (int c = 0; c < Columns; c++)
            {
                HTMLWrite.Write("<TD style=\"FONT-SIZE:10px\" WIDTH=\"" + CW[c].ToString() + "\" HEIGHT=12 align=\"" + ColumAllign[c] + "\" >" + Value[c] + "</TD>");
            }
            return false;
        }

        public bool CloseTable()
        {
            // Resetting both fields ends row hiding, so a later table's rows are visible unless
            // that table is again opened with CreateTableCollapse.
            HTMLWrite.WriteLine("</TBODY></TABLE>");
            useRowCount = false;
            rowCount = 0;
            return false;
        }

        /// <summary>
        /// Dispose
        /// </summary>
        /// <param name="disposing">true then dispos</param>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Close flushes buffered text into the stream. The stream is disposed last because
                // the writer writes through it. Calling this before CreateFile throws, since both
                // fields are still null.
                HTMLWrite.Close();
                HTMLWrite.Dispose();
                HTMLOutput.Dispose();
            }
        }

        /// <summary>
        /// Clean up
        /// </summary>
        public void Dispose()
        {
            // Dispose of the resource and suppress garbage collection
            Dispose(true);
            // GC.SuppressFinalize matters only when a finalizer exists, and this class declares
            // none.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Close the file
        /// </summary>
        /// <returns>If completed ok</returns>
        public bool CloseFile()
        {
            // The closing tags must be written before Dispose, because the writer is closed
            // afterwards and further writes throw ObjectDisposedException.
            HTMLWrite.WriteLine("</BODY>");
            HTMLWrite.WriteLine("</HTML>");
            HTMLWrite.Flush();

            // Disposing here releases the file, so no method of this object can write after
            // CloseFile. The method returns false even when the close succeeds.
            Dispose();
            return false;
        }
    }
}
