/*
 * Builds an HTML cross reference of block links from the converted program blocks. Every row whose
 * VType matches IN_* or *_REF has its StrValue split on '/', and rows whose first segment contains
 * ':' are grouped under that segment. Grouping uses a case-insensitive sorted dictionary, so
 * referenced blocks are listed alphabetically, each with its uses in scan order. The report then
 * writes the headings, followed by either a gray four-column table or a "No records found.." line.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Writes the cross reference report: for each referenced block, the blocks and attributes
    /// that link to it.
    /// </summary>
    public class NW8000MigrationCrossReferenceReport
    {
        private readonly string[] header = { "Referenced Block", "Output", "Used By Block", "Attribute" };

        /// <summary>
        /// Widths pair with header entries by position, so both arrays must keep four entries in
        /// the same order.
        /// </summary>
        private readonly int[] columnWidth = { 220, 100, 220, 120 };

        /// <summary>
        /// Creates the cross reference report file.
        /// </summary>
        public void GenerateReport(Collection<DataTable> programBlocks, NW8000HeaderInformation headerInfo, string fileName)
        {
            SortedDictionary<string, List<string[]>> references = new SortedDictionary<string, List<string[]>>(StringComparer.OrdinalIgnoreCase);
            foreach (DataTable block in programBlocks)
            {
                // The DataTable filter syntax treats '*' as a wildcard, so "IN_PV" and "AI_REF"
                // both match.
                foreach (DataRow row in block.Select("VType LIKE 'IN_*' OR VType LIKE '*_REF'"))
                {
                    // Formatting through "{0}" turns a DBNull value into an empty string. That
                    // gives a one-element split, which the length check below skips.
                    string[] link = string.Format("{0}", row["StrValue"]).Split('/');
                    if (link.Length > 1 && link[0].Contains(":"))
                    {
                        if (!references.ContainsKey(link[0]))
                        {
                            references.Add(link[0], new List<string[]>());
                        }

                        // Row cells follow the header, so "AI:Temp1/Val/PV" gives "AI:Temp1",
                        // "PV", the using block's table name and the attribute name.
                        references[link[0]].Add(new[] { link[0], link[link.Length - 1], block.TableName, (string)row["NW8Name"] });
                    }
                }
            }

            NW8000HTMLFile file = new NW8000HTMLFile();
            file.CreateFile(fileName);
            file.WriteHeading1(headerInfo.gUserInformation);
            file.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "Net{0}:TORRIDOR{1}:Local", headerInfo.GetHost, headerInfo.GetTORRIDOR));
            file.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "{0:F}", DateTime.Now));
            file.WriteHeading2(string.Format(CultureInfo.CurrentCulture, "Conversion created using version: {0}", headerInfo.GetTransitionVersion()));
            file.NewParagraph();
            if (references.Count == 0)
            {
                file.WriteHeading4("No records found..");
            }
            else
            {
                // The column count 4 must equal the lengths of header and columnWidth.
                file.CreateTableGray(this.header, 4, this.columnWidth);
                foreach (List<string[]> uses in references.Values)
                {
                    foreach (string[] use in uses)
                    {
                        file.NewRow();
                        file.InsertCols(use, 4, this.columnWidth);
                        file.CloseRow();
                    }
                }

                file.CloseTable();
            }

            file.CloseFile();
        }
    }
}
