/*
 * Writes an HTML report of print groups from a nested collection: a header block, then one
 * numbered gray table per group with one row per entry. The constructor stores the collection, and
 * CreatePrintGroupReport opens the file, writes the headings, loops over groups and entries, and
 * closes the file. The HTML writer is created with the instance and released through Dispose.
 */
using NW8000DatabaseMigrationUtility.TORRIDOR_Conversion;
using System;
using System.Collections.ObjectModel;
using System.Windows;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    class NW8000PrintGroupReport : IDisposable
    {
        /// <summary>
        /// Outer collection holds the groups and each inner collection holds a group's entries;
        /// groups are numbered from 1 in iteration order.
        /// </summary>
        private Collection<Collection<NW8000PrintGroup>> PrintDefine;
        private NW8000HTMLFile OutFile = new NW8000HTMLFile();

        public NW8000PrintGroupReport(Collection<Collection<NW8000PrintGroup>> nPrintDefine)
        {
            PrintDefine = nPrintDefine;
        }

        public void CreatePrintGroupReport(NW8000HeaderInformation header, string nFilename)
        {
            string[] headings = new string[] { "Type", "Host Name", "Node Address" };
            // Reused for every row, so it is cleared before each row to keep an earlier row's
            // values out of the blank columns.
            string[] data = new string[3];
            int[] width = new int[] { 200, 200, 200 };

            OutFile.CreateFile(nFilename);

            OutFile.WriteHeading1(header.gUserInformation);
            // For example, host 5 and TORRIDOR 2 give "NET5:TORRIDOR2:Local".
            OutFile.WriteHeading2("NET" + header.GetHost.ToString() + ":TORRIDOR" + header.GetTORRIDOR.ToString() + ":Local");
            OutFile.WriteHeading2(string.Format(System.Globalization.CultureInfo.CurrentCulture, "{0:F}", DateTime.Now));
            OutFile.WriteHeading2(string.Format(System.Globalization.CultureInfo.CurrentCulture, "Conversion created using version: {0}", header.GetTransitionVersion()));
            OutFile.WriteHeading2("Print Group Report");

            int groupNumber = 1;
            foreach (Collection<NW8000PrintGroup> group in PrintDefine)
            {
                // Post-increment, so the first group is labelled "Print Group#1".
                OutFile.WriteHeading4(String.Format(System.Globalization.CultureInfo.CurrentUICulture, "Print Group#{0}", groupNumber++));

                OutFile.CreateTableGray(headings, 3);

                foreach (NW8000PrintGroup tier2 in group)
                {
                    OutFile.NewRow();
                    data[0] = data[1] = data[2] = "";
                    // A DeviceType other than 0, 1 or 2 inserts no columns, leaving an empty row
                    // between NewRow and CloseRow.
                    switch (tier2.DeviceType)
                    {
                        case 0:
                            data[0] = "Not Used";
                            OutFile.InsertCols(data, 3, width);
                            break;
                        case 1:
                            data[0] = "Host Name";
                            data[1] = tier2.HostLogicalName;
                            OutFile.InsertCols(data, 3, width);
                            break;
                        case 2:
                            data[0] = "Port Address";
                            // The port address goes in the third column, under "Node Address",
                            // leaving the Host Name column blank.
                            data[2] = tier2.PortAddress;
                            OutFile.InsertCols(data, 3, width);
                            break;
                    }
                    OutFile.CloseRow();
                }
                OutFile.CloseTable();
            }
            OutFile.CloseFile();
        }

        protected virtual void Dispose(bool disposing)
        {
            // The writer is disposed only on the true path, which the public Dispose takes.
            if (disposing)
            {
                OutFile.Dispose();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
