/*
 * Checks ASD bus addresses in MicroNet tables for range errors and duplicates, rewriting bad
 * values to 0 and tagging the rows with issue numbers the summary report tallies as ASD address
 * issues.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    class NW8000TestAsdBusObjects
    {
        /// <summary>
        /// One slot per possible address. It belongs to the instance, so duplicates are detected
        /// across every MN table in a call and across calls.
        /// </summary>
        readonly bool[] addressTableMN = new bool[256];
        readonly bool[] addressTableZone = new bool[256];

        public void TestObjectAddresses(Collection<DataTable> allObjects)
        {
            foreach (DataTable table in allObjects)
            {
                // Case-sensitive prefix test, so only tables named with a leading "MN" are
                // checked.
                if (table.TableName.StartsWith("MN"))
                {
                    TestMicroNet(table);
                }
            }
        }

        private void TestMicroNet(DataTable dt)
        {
            // The filter picks only the rows whose NW8Name is ADDR.
            foreach (DataRow check in dt.Select("NW8Name = 'ADDR'"))
            {
                int chk_address = (int)check["intValue"];
                // Checked before the array lookup, which keeps the index inside the 256-entry
                // table; a negative value is caught here too. An out-of-range address is reset to
                // 0 and not recorded.
                if (chk_address > 254 || chk_address < 0)
                {
                    check["intValue"] = 0;
                    check["Results1"] = String.Format("{0} was {1}", NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.ADDRESS_RANGE), chk_address);
                    check["IssueNumber"] = Messages.Issues.ADDRESS_RANGE;
                    check["Issues"] = true;
                    // Row 0 is flagged too, so the block-level Issues flag used by the report is
                    // set.
                    dt.Rows[0]["Issues"] = true;
                    dt.AcceptChanges();
                    continue;
                }
                if (addressTableMN[chk_address])
                {
                    // Address 0 may repeat without being flagged. Example: two tables at address 5
                    // leave the second with intValue 0 and DUPLICATE_ADDRESS.
                    if (chk_address > 0)
                    {
                        check["intValue"] = 0;
                        check["Results1"] = String.Format("{0} was {1}", NW8000MigrationPropertyMessages.ErrorLine(Messages.Issues.DUPLICATE_ADDRESS), chk_address);
                        check["IssueNumber"] = Messages.Issues.DUPLICATE_ADDRESS;
                        check["Issues"] = true;
                        dt.Rows[0]["Issues"] = true;
                        dt.AcceptChanges();
                    }
                }
                // The first table to use an address claims it, and later users are the ones
                // flagged.
                addressTableMN[chk_address] = true;
            }
        }
    }

}
