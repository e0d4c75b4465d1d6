/*
 * Reads a SQLite database file and builds a map from each TGML object type name to its stored
 * path. Setting the filename opens the file, runs the query and refills the map straight away, so
 * tgmlDetails always reflects the file that was last set. close deletes that file from disk and
 * clears the filename.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;

namespace TGML_XBK_Extractor
{
    class EVBETIXDatabase
    {

        private SQLiteConnection sqlConn { get; set; }

        public Dictionary<String, String> tgmlDetails { get; set; }

        public String databaseFilename { get; set; }

        /// <summary>
        /// The query selects object instances whose type has base tgml.TGML and a name starting
        /// with "private", joined to their paths. The index fields below depend on this column
        /// order.
        /// </summary>
        public String sqlQuery = "SELECT ObjectInstance.Id, ObjectInstance.TypeName, ObjectInstance.NAME," +
            " ObjectInstancePath.Path FROM ObjectInstance INNER JOIN ObjectInstancePath" +
            "    ON ObjectInstance.Id = ObjectInstancePath.ID WHERE ObjectInstance.TypeName In" +
            "    (SELECT Name" +
            "        FROM ObjectType" +
            "        WHERE Base = \"tgml.TGML\"" +
            "        AND Name LIKE \"private%\") ";
        /// <summary>
        /// These indices follow the SELECT order (Id, TypeName, NAME, Path), so Id at index 0 is
        /// never read.
        /// </summary>
        private int idxTypeName = 1;
        private int idxName = 2;
        private int idxPath = 3;

        public EVBETIXDatabase() { }

        public EVBETIXDatabase(String databaseFilename)
        {
            setDatabaseFilename(databaseFilename);
        }

        public void setDatabaseFilename(String databaseFilename)
        {
            this.databaseFilename = databaseFilename;
            // Because the build runs here, the filename constructor also queries the database
            // during construction.
            buildTGMLDetails();
        }

        public void close()
        {
            if (databaseFilename != null)
            {
                // This removes the database file itself, not only a connection, so the caller must
                // not need the file afterwards.
                File.Delete(databaseFilename);
            }
            databaseFilename = null;
        }

        private void buildTGMLDetails()
        {
            // A new dictionary is made on each build, so entries from a previously set file are
            // dropped.
            tgmlDetails = new Dictionary<String, String>();
            String sqlFilenameRef = new SQLiteConnectionStringBuilder { DataSource = databaseFilename }.ConnectionString;
            using (SQLiteConnection cnn = new SQLiteConnection(sqlFilenameRef))
            {
                cnn.Open();
                using (SQLiteCommand cmd = new SQLiteCommand(sqlQuery, cnn))
                {
                    using (SQLiteDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            String typename = rdr.GetString(idxTypeName);
                            String path = rdr.GetString(idxPath);
                            String name = rdr.GetString(idxName); // Not used
                            // If two rows share a TypeName, only the first path read is kept.
                            if (!tgmlDetails.ContainsKey(typename))
                                tgmlDetails.Add(typename, path);
                        }
                    }
                }
                cnn.Close();
            }

        }

    }
}
