/*
 * Copies an input DataTable row by row into a new table with columns labelled by
 * NW8000BlockVariable, lowering IntValue by one on rows whose NW8Name is CTYPE. The copy is kept
 * in a field and disposed with the object.
 */
using System;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    using System.Data;
    using System.Globalization;

    class NW8000SGroup2 : IDisposable
    {
        private System.Data.DataTable myData;

        public DataTable CreateConversionSGrp2(System.Data.DataTable SGrp2Define)
        {
            string[] TableAddress = SGrp2Define.TableName.Split(':');
            NW8000BlockVariable.FindTheBaseTable(null, TableAddress);

            return ParseInputData(SGrp2Define);
        }

        private DataTable ParseInputData(DataTable input)
        {
            myData = new DataTable(input.TableName);
            myData.Locale = CultureInfo.CurrentCulture;
            NW8000BlockVariable.SetColumnLabels(myData);

            foreach (DataRow dr1 in input.Select())
            {
                DataRow newRow = myData.NewRow();

                if (dr1["NW8Name"].Equals("CTYPE"))
                {
                    // The decrement is written to the input row before copying, so both tables
                    // change; for example, 3 becomes 2 in each.
                    dr1["IntValue"] = (int) dr1["IntValue"] - 1;
                }

                for (int i = 0; i < input.Columns.Count; i++)
                {
                    // Copies by position, so the new table needs at least as many columns as the
                    // input.
                    newRow[i] = dr1[i];
                }

                myData.Rows.Add(newRow);
            }

            // Marks the copied rows Unchanged, so the result carries no pending additions.
            myData.AcceptChanges();

            return myData;
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                myData?.Dispose();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
